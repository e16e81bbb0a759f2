Imports miroTra

Public Class AssistentTests
    <Fact>
    Public Sub AssistentBlaettertVorUndZurueckUndMeldetSeineSchritte()
        Using frm As New Form With {.Width = 400, .Height = 300}
            Dim tabs As New TabControl
            For i As Integer = 0 To 2
                Dim seite As New TabPage("Schritt " & i)
                seite.Controls.Add(New Label With {.Name = "lbl" & i, .Text = "Inhalt " & i})
                tabs.TabPages.Add(seite)
            Next
            frm.Controls.Add(tabs)
            Dim assistent As New calriNix With {.Dock = DockStyle.Fill}
            frm.Controls.Add(assistent)
            assistent.AssistTabs = tabs
            assistent.LifeMode = True
            Dim gemeldet As New List(Of Integer)
            Dim sperren As Boolean = False
            AddHandler assistent.ContentChanged, Sub(iStep As Integer, way As calriNix.eChangedWay) gemeldet.Add(iStep)
            AddHandler assistent.CheckStep, Sub(iStep As Integer, ByRef abort As Boolean, way As calriNix.eChangedWay) abort = sperren
            frm.Show()
            Application.DoEvents()
            Dim box As Control = assistent.Controls("gpAssist")
            Assert.Equal("Schritt 0", box.Text)
            Assert.NotNull(box.Controls("lbl0"))
            Assert.Equal({0}, gemeldet)

            assistent.NextStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.NotNull(box.Controls("lbl1"))
            Assert.Null(box.Controls("lbl0"))
            assistent.NextStep()
            Assert.False(assistent.ForwardButton.Enabled)
            assistent.BackStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.True(assistent.BackwardButton.Enabled)

            sperren = True
            assistent.NextStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.Equal({1, 2, 1}, gemeldet.Skip(gemeldet.Count - 3).ToArray())
        End Using
    End Sub
End Class
