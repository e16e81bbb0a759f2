Imports miroTra

Public Class AssistentTests
    <Fact>
    Public Sub AssistentBlaettertVorUndZurueckUndMeldetSeineSchritte()
        Using frm As New Form With {.Width = 400, .Height = 300}
            Dim gemeldet As New List(Of String)
            Dim assistent As calriNix = ZeigeAssistent(frm, gemeldet)
            ' Each entry holds a step number and a direction, as in "1 Forward"; this keeps the
            ' number before the first space, so "1 Forward" gives 1.
            Dim schritte As Func(Of IEnumerable(Of Integer)) = Function() gemeldet.Select(Function(s) CInt(s.Split(" "c)(0)))
            Dim sperren As Boolean = False
            ' The lambda reads sperren each time CheckStep fires, so setting sperren to True later
            ' vetoes moves without adding a new handler.
            AddHandler assistent.CheckStep, Sub(iStep As Integer, ByRef abort As Boolean, way As calriNix.eChangedWay) abort = sperren
            ' gpAssist shows the current page: its Text is that tab's caption and it holds that
            ' page's controls.
            Dim box As Control = assistent.Controls("gpAssist")
            Assert.Equal("Schritt 0", box.Text)
            Assert.NotNull(box.Controls("lbl0"))
            ' Showing the form has already reported step 0.
            Assert.Equal({0}, schritte())

            assistent.NextStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.NotNull(box.Controls("lbl1"))
            ' Leaving a page takes its controls out of the box again.
            Assert.Null(box.Controls("lbl0"))
            assistent.NextStep()
            ' The second NextStep reached step 2, the last page, and that disables the forward
            ' button.
            Assert.False(assistent.ForwardButton.Enabled)
            assistent.BackStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.True(assistent.BackwardButton.Enabled)

            ' From here CheckStep sets abort, so the wizard stays on step 1 and reports nothing;
            ' the last three reports stay 1, 2, 1 from the two forward steps and the back step.
            sperren = True
            assistent.NextStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.Equal({1, 2, 1}, schritte().Skip(gemeldet.Count - 3).ToArray())
        End Using
    End Sub

    ''' <summary>A wizard of three pages ("Schritt 0" to "Schritt 2", each with a label lbl0 to lbl2)
    ''' shown on frm; every ContentChanged adds step and direction to gemeldet.</summary>
    Private Function ZeigeAssistent(ByVal frm As Form, ByVal gemeldet As List(Of String)) As calriNix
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
        AddHandler assistent.ContentChanged, Sub(iStep As Integer, way As calriNix.eChangedWay) gemeldet.Add(iStep & " " & way.ToString)
        frm.Show()
        ' DoEvents runs the queued window messages, so the first page is in place and reported
        ' before the wizard is returned.
        Application.DoEvents()
        Return assistent
    End Function

    <Fact>
    Public Sub NextStepAufDerLetztenSeiteBleibtDortUndBackStepGehtZurueck()
        Using frm As New Form With {.Width = 400, .Height = 300}
            Dim gemeldet As New List(Of String)
            Dim assistent As calriNix = ZeigeAssistent(frm, gemeldet)
            Dim box As Control = assistent.Controls("gpAssist")

            ' The third call starts on the last page and stays on step 2.
            assistent.NextStep()
            assistent.NextStep()
            assistent.NextStep()
            Assert.Equal("Schritt 2", box.Text)
            assistent.BackStep()
            Assert.Equal("Schritt 1", box.Text)
            Assert.NotNull(box.Controls("lbl1"))
            ' After going back, lbl2 is again on its own tab page.
            Assert.NotNull(assistent.AssistTabs.TabPages(2).Controls("lbl2"))
        End Using
    End Sub

    <Fact>
    Public Sub ZugewieseneKnoepfeBlaetternUndErsetzenDieEigenen()
        Using frm As New Form With {.Width = 400, .Height = 300}
            Dim gemeldet As New List(Of String)
            Dim assistent As calriNix = ZeigeAssistent(frm, gemeldet)
            Dim box As Control = assistent.Controls("gpAssist")
            Dim alteKnoepfe As Button() = {assistent.BackwardButton, assistent.ForwardButton}
            Dim cmdZurueck As New Button With {.Text = "<"}
            Dim cmdWeiter As New Button With {.Text = ">"}
            frm.Controls.Add(cmdZurueck)
            frm.Controls.Add(cmdWeiter)
            cmdZurueck.BringToFront()
            cmdWeiter.BringToFront()

            ' Assigning new buttons takes the wizard's original buttons out of gpAssist, and
            ' clicks on the new buttons turn the pages.
            assistent.BackwardButton = cmdZurueck
            assistent.ForwardButton = cmdWeiter
            Assert.DoesNotContain(alteKnoepfe(0), box.Controls.Cast(Of Control))
            Assert.DoesNotContain(alteKnoepfe(1), box.Controls.Cast(Of Control))
            cmdWeiter.PerformClick()
            Assert.Equal("Schritt 1", box.Text)
            cmdZurueck.PerformClick()
            Assert.Equal("Schritt 0", box.Text)
            ' Skip(1) drops the report from showing the form; each click then adds the step and
            ' the way, as ContentChanged passes them.
            Assert.Equal({"1 Forward", "0 Backward"}, gemeldet.Skip(1))
        End Using
    End Sub
End Class
