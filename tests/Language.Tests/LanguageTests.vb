Imports WELROLOR.Language

' Forms need a display: run under xvfb-run, with MONO_IOMAP=all (clsLanguage joins paths with "\").
Public Class LanguageTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty folder under the
    ''' temp path, and Dispose removes it when the test ends.
    ''' </summary>
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "LanguageTests_" & Guid.NewGuid().ToString("N"))

    ' Writes a language file the way clsLanguageEditor.SaveFile does: a Key/realtext table as XML.
    Private Sub WriteLng(ByVal name As String, ParamArray pairs() As String)
        ' CreateDirectory does nothing when the folder already exists, so one test can call
        ' WriteLng several times.
        Directory.CreateDirectory(mstrFolder)
        ' The table is named after the language, and WriteXml writes that name into the file with
        ' each row.
        Dim odt As New DataTable(name)
        odt.Columns.Add("Key")
        odt.Columns.Add("realtext")
        ' The pairs are read two at a time, key first and then text. ("lblHallo", "Hallo Welt",
        ' "btnOk", "Übernehmen") gives two rows. An odd count would fail at pairs(i + 1).
        For i As Integer = 0 To pairs.Length - 1 Step 2
            odt.Rows.Add(pairs(i), pairs(i + 1))
        Next
        ' The file name is the language name plus ".lng" in the test folder, which is where the
        ' clsLanguage built below is pointed with the same folder and language name.
        odt.WriteXml(Path.Combine(mstrFolder, name & ".lng"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The folder is deleted recursively, so it also takes any file the editor saved there.
        If Directory.Exists(mstrFolder) Then Directory.Delete(mstrFolder, True)
    End Sub

    ''' <summary>
    ''' Every text on this form, the form's own title included, is a key from the language files, so
    ''' a translation shows as a changed Text. The label and button come back through ByRef so the
    ''' test can check them.
    ''' </summary>
    Private Function NewForm(ByRef lbl As Label, ByRef btn As Button) As Form
        Dim frm As New Form With {.Text = "frmTitel"}
        lbl = New Label With {.Text = "lblHallo"}
        btn = New Button With {.Text = "btnOk"}
        frm.Controls.Add(lbl)
        frm.Controls.Add(btn)
        Return frm
    End Function

    <Fact>
    Public Sub TranslateWindow_TranslatesAndReverts()
        ' The three keys cover a label, a button and the form's title.
        WriteLng("German", "lblHallo", "Hallo Welt", "btnOk", "Übernehmen", "frmTitel", "Titel")
        Dim lbl As Label = Nothing, btn As Button = Nothing
        Using frm As Form = NewForm(lbl, btn)
            ' The window to translate is given here, so translateWindow without arguments works on
            ' this form.
            Dim lang As New clsLanguage(frm, "German", mstrFolder, "")
            Assert.True(lang.translateWindow())
            Assert.Equal("Titel", frm.Text)
            Assert.Equal("Hallo Welt", lbl.Text)
            Assert.Equal("Übernehmen", btn.Text)
            ' The second optional argument True puts back the texts the controls had before
            ' translating, so the keys must have been kept.
            lang.translateWindow(, True)
            Assert.Equal("frmTitel", frm.Text)
            Assert.Equal("lblHallo", lbl.Text)
            Assert.Equal("btnOk", btn.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeLanguage_SwitchesAndRaisesLanguageChanged()
        WriteLng("German", "lblHallo", "Hallo Welt", "btnOk", "Übernehmen", "frmTitel", "Titel")
        WriteLng("English", "lblHallo", "Hello world", "btnOk", "Apply", "frmTitel", "Title")
        Dim lbl As Label = Nothing, btn As Button = Nothing
        Using frm As Form = NewForm(lbl, btn)
            Dim lang As New clsLanguage(frm, "German", mstrFolder, "")
            Dim raised As String = Nothing
            ' The handler gets the new language first and the old one second; "English<German"
            ' records both and their order.
            AddHandler lang.LanguageChanged, Sub(neu, alt) raised = neu & "<" & alt
            ' The window is translated into German first, so ChangeLanguage starts from German
            ' texts and must still reach the English ones.
            lang.translateWindow()
            lang.ChangeLanguage("English")
            Assert.Equal("Title", frm.Text)
            Assert.Equal("Hello world", lbl.Text)
            Assert.Equal("Apply", btn.Text)
            Assert.Equal("English", lang.Language)
            Assert.Equal("English<German", raised)
        End Using
    End Sub

    <Fact>
    Public Sub TranslateWindow_FromToLoadsTheTargetLanguage()
        WriteLng("German", "lblHallo", "Hallo Welt", "btnOk", "Übernehmen")
        WriteLng("English", "lblHallo", "Hello world", "btnOk", "Apply")
        Dim lbl As Label = Nothing, btn As Button = Nothing
        Using frm As Form = NewForm(lbl, btn)
            Dim lang As New clsLanguage(frm, "German", mstrFolder, "")
            lang.translateWindow()
            ' Here the window, the current language and the target are given. The controls already
            ' show German texts, and these must lead to the English entries of the loaded target
            ' file.
            lang.translateWindow(frm, "German", "English")
            Assert.Equal("Hello world", lbl.Text)
            Assert.Equal("Apply", btn.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TranslateWindow_TranslatesComboItemsAndTreeNodes()
        WriteLng("German", "cboEins", "Eins", "nodWurzel", "Wurzel", "nodKind", "Kind")
        ' A non-string item must be left alone. Version compares by value, so the array check
        ' below sees it unchanged at index 1.
        Dim item As New Version(1, 2)
        Using frm As New Form
            Dim cbo As New ComboBox
            cbo.Items.AddRange(New Object() {"cboEins", item})
            Dim tvw As New TreeView
            ' A nested node checks that translation goes below the top level of the tree.
            tvw.Nodes.Add("nodWurzel").Nodes.Add("nodKind")
            frm.Controls.Add(cbo)
            frm.Controls.Add(tvw)
            Dim lang As New clsLanguage(frm, "German", mstrFolder, "")
            lang.translateWindow()
            Assert.Equal(New Object() {"Eins", item}, cbo.Items.Cast(Of Object).ToArray())
            Assert.Equal("Wurzel", tvw.Nodes(0).Text)
            Assert.Equal("Kind", tvw.Nodes(0).Nodes(0).Text)
            ' Reverting also restores combo items and nested nodes, not only control texts.
            lang.translateWindow(, True)
            Assert.Equal("cboEins", cbo.Items(0))
            Assert.Equal("nodWurzel", tvw.Nodes(0).Text)
            Assert.Equal("nodKind", tvw.Nodes(0).Nodes(0).Text)
        End Using
    End Sub

    Private Shared Function OpenForm(ByVal typeName As String) As Form
        ' Forms are matched by type name and must be visible, so a dialog that has been hidden
        ' counts as gone.
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = typeName AndAlso f.Visible Then Return f
        Next
        Return Nothing
    End Function

    Private Shared Sub Click(ByVal frm As Form, ByVal name As String)
        ' Find with True searches nested containers too. (0) throws when there is no such control.
        Dim btn As Button = CType(frm.Controls.Find(name, True)(0), Button)
        ' Clicked after the tick returns, since the click may open the next modal dialog.
        frm.BeginInvoke(New MethodInvoker(AddressOf btn.PerformClick))
    End Sub

    <Fact>
    Public Sub ShowEdit_AddsEntryAndSavesIt()
        WriteLng("german", "lblHallo", "Hallo Welt")
        Dim file As String = Path.Combine(mstrFolder, "german.lng")
        ' No window is given; only the editor is used. The file itself is passed to ShowEdit.
        Dim lang As New clsLanguage(Nothing, "german", mstrFolder, mstrFolder)
        ' The timer drives the dialogs one step per tick, because ShowEdit does not return until
        ' the editor is closed. schritt counts the steps that have been done.
        Dim schritt As Integer = 0
        Dim ende As Date = Date.Now.AddSeconds(30)
        ' Tick runs on the UI thread inside the modal loop of ShowEdit, so it can reach the open
        ' dialogs.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                Dim editor As Form = OpenForm("frmLanguageEditorlinux")
                Dim eingabe As Form = OpenForm("frmEingabe")
                If Date.Now > ende Then
                    ' Stuck: end the dialogs so the test fails instead of hanging.
                    If eingabe IsNot Nothing Then eingabe.Visible = False
                    ' A modal input dialog leaves the editor disabled, so it is enabled before
                    ' Close. Closing it ends ShowEdit, and the test then fails on schritt instead
                    ' of hanging.
                    If editor IsNot Nothing Then editor.Enabled = True : editor.Close()
                ElseIf schritt = 0 AndAlso editor IsNot Nothing Then
                    ' schritt moves on before the click, which only runs later, so the next tick
                    ' cannot click a second time.
                    schritt = 1
                    Click(editor, "btnNeu")
                ElseIf schritt = 1 AndAlso eingabe IsNot Nothing Then
                    schritt = 2
                    ' Controls(name) looks only at direct children of the dialog.
                    eingabe.Controls("txtstandart").Text = "btnNeu"
                    eingabe.Controls("txtlang").Text = "Neuer Knopf"
                    CType(eingabe.Controls("CheckBox1"), CheckBox).Checked = False
                    Click(eingabe, "Button1")
                ElseIf schritt = 2 AndAlso eingabe Is Nothing AndAlso editor IsNot Nothing Then
                    schritt = 3
                    ' Both clicks are queued on the form and run in order: save, then close.
                    Click(editor, "btnSpeichern")
                    Click(editor, "btnSchliessen")
                End If
            End Sub
        tmr.Start()
        lang.ShowEdit(file)
        tmr.Dispose()

        ' Reaching 3 shows that every step ran before the deadline.
        Assert.Equal(3, schritt)
        Dim odt As DataTable = lang.OpenFile(file)
        ' Two rows: the lblHallo entry from the file and the new btnNeu.
        Assert.Equal(2, odt.Rows.Count)
        Assert.Equal("Neuer Knopf", odt.Select("Key='btnNeu'")(0)("realtext"))
    End Sub

    <Fact>
    Public Sub KopierenEinfuegen_PutsEachClipboardLineIntoItsRow()
        WriteLng("english", "lblA", "Weiter", "lblB", "Ziel wählen")
        Dim file As String = Path.Combine(mstrFolder, "english.lng")
        Dim lang As New clsLanguage(Nothing, "english", mstrFolder, mstrFolder)
        Dim kopiert As String = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                Dim editor As Form = OpenForm("frmLanguageEditorlinux")
                ' Ticks before the editor shows do nothing.
                If editor Is Nothing Then Exit Sub
                ' The timer stops first, so these one-time steps run once only.
                tmr.Stop()
                ' A row added in the grid and not saved yet.
                Dim dgv As DataGridView = CType(editor.Controls.Find("dgvSprache", True)(0), DataGridView)
                ' The row goes straight into the grid's bound table and is not saved yet.
                CType(dgv.DataSource, DataTable).Rows.Add("lblC", "Beenden")
                ' PerformClick runs now, so the clipboard holds the copied text before GetText
                ' reads it.
                CType(editor.Controls.Find("btnKopieren", True)(0), Button).PerformClick()
                kopiert = Clipboard.GetText()
                ' One translated line per row, in the form CopyGermanToClipboard gives.
                Clipboard.SetText(kopiert.Replace("Weiter", "Continue").Replace("Ziel wählen", "Choose target").Replace("Beenden", "Exit"))
                CType(editor.Controls.Find("btnEinfuegen", True)(0), Button).PerformClick()
                Click(editor, "btnSpeichern")
                Click(editor, "btnSchliessen")
            End Sub
        tmr.Start()
        lang.ShowEdit(file)
        tmr.Dispose()

        Dim nl As String = Environment.NewLine
        ' The test expects only the texts, one line per row, each ending in a newline. The unsaved
        ' row is included.
        Assert.Equal("Weiter" & nl & "Ziel wählen" & nl & "Beenden" & nl, kopiert)
        Dim odt As DataTable = lang.OpenFile(file)
        ' Paste wrote line n into row n, and saving kept the three translations in row order.
        Assert.Equal({"Continue", "Choose target", "Exit"}, odt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("realtext"))))
    End Sub

    <Fact>
    Public Sub ShowEdit_LeavesAnUnreadableFileAsItIs()
        Directory.CreateDirectory(mstrFolder)
        Dim file As String = Path.Combine(mstrFolder, "german.lng")
        ' The file holds plain text, not a table that OpenFile can read.
        IO.File.WriteAllText(file, "keine Sprachdatei")
        Dim lang As New clsLanguage(Nothing, "german", mstrFolder, mstrFolder)
        Dim ende As Date = Date.Now.AddSeconds(30)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                Dim meldung As Form = OpenForm("MessageBoxForm")
                Dim editor As Form = OpenForm("frmLanguageEditorlinux")
                If meldung IsNot Nothing Then
                    ' Any message box about the unreadable file is closed first, so the editor can
                    ' take input again.
                    meldung.Close()
                ElseIf editor IsNot Nothing AndAlso editor.Enabled Then
                    ' What a user would do in an editor showing an empty table.
                    tmr.Stop()
                    Click(editor, "btnSpeichern")
                    Click(editor, "btnSchliessen")
                ElseIf Date.Now > ende AndAlso editor IsNot Nothing Then
                    ' Past the deadline the editor is closed, so ShowEdit returns and the assert
                    ' below decides.
                    editor.Close()
                End If
            End Sub
        tmr.Start()
        lang.ShowEdit(file)
        tmr.Dispose()

        ' Saving the empty table must not have replaced the file's content.
        Assert.Equal("keine Sprachdatei", IO.File.ReadAllText(file))
    End Sub

End Class
