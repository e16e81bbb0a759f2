' Translates the visible text of a Windows Forms window and its nested controls, using a table
' read from an XML ".lng" file whose rows pair a key with a realtext. translateWindow loads the
' table through OpenFile and caches it in odtLanguage, then walks the controls with
' TranslateControl, which calls GetTextFromVar for each text. GetTextFromVar looks up in either
' direction, so the same walk can turn keys into text or revert text back into keys.
' ChangeLanguage relies on this order: it reverts the window with the old cached table, clears the
' cache, translates with the new language, then raises LanguageChanged.
#Region "CLi Language Class"

Public Class clsLanguage

    ''' <summary>
    ''' Raised only by ChangeLanguage, after the window has been translated into the new language,
    ''' with the new and the previous language name.
    ''' </summary>
    Public Event LanguageChanged(ByVal Language As String, ByVal LastLanguage As String)

    ''' <summary>
    ''' Used whenever translateWindow receives no form; when it is also Nothing, translateWindow
    ''' still loads the table but translates nothing.
    ''' </summary>
    Private moForm As Form
    Private mstrLanguageFolder As String = ""
    ''' <summary>
    ''' Used as the file name without the ".lng" extension, so "German" resolves to "German.lng" in
    ''' the language folder.
    ''' </summary>
    Private mstrLanguage As String = "German"
    ''' <summary>
    ''' Fallback folder that OpenFile searches when a file is missing from the language folder; an
    ''' empty value means there is no fallback and a missing file throws.
    ''' </summary>
    Private mstrstandart As String = ""
    Private mstrLastLanguage As String = "German"
    ''' <summary>
    ''' Cached table for the current language; Nothing makes the next call of the first
    ''' translateWindow overload reload it from disk.
    ''' </summary>
    Private odtLanguage As DataTable

    Public ReadOnly Property Language() As String
        Get
            Return mstrLanguage
        End Get
    End Property

    Public ReadOnly Property LanguageFolder() As String
        Get
            Return mstrLanguageFolder
        End Get
    End Property

    Public ReadOnly Property LanguageFolderStandart() As String
        Get
            Return mstrstandart
        End Get
    End Property

    ''' <summary>
    ''' Creates a new instance of clsLanguage
    ''' The Language can also be a filepath
    ''' </summary>
    ''' <param name="Form">The Form that should be translated</param>
    ''' <remarks>The Language can also be a filepath</remarks>
    Sub New(ByVal Form As Form, ByVal Language As String, ByVal LanguageFolder As String, ByVal standartLanguageFolder As String)
        moForm = Form
        mstrLanguageFolder = LanguageFolder
        ' Nothing converts to 0 here, so this tests for a non-empty string; an empty Language
        ' keeps the default "German".
        If Language.Length <> Nothing Then
            mstrLanguage = Language
        End If
        mstrstandart = standartLanguageFolder
    End Sub

    ''' <summary>
    ''' Translates a Window. If you changed the language withe the Changelanguage() Function you should revert the old languege.
    ''' </summary>
    ''' <param name="Form">The Form that should be translated (default ist the assigned Form)</param>
    ''' <param name="Revert">Should the language be reverted or translated</param>
    ''' <param name="IgnoreText">Should the text be ignored</param>
    ''' <remarks></remarks>
    Public Function translateWindow(Optional ByVal Form As Object = Nothing, Optional ByVal Revert As Boolean = False, Optional ByVal IgnoreText As Boolean = False) As Boolean
        Try
            Dim path As String = ""
            If Form Is Nothing Then
                If Not moForm Is Nothing Then
                    Form = moForm
                End If
            End If
            ' The file is read only once and reused until ChangeLanguage clears the cache or the
            ' other overload replaces it.
            If odtLanguage Is Nothing Then
                If mstrLanguageFolder.Length <> 0 Then
                    path = Me.mstrLanguageFolder
                End If
                ' An empty folder gives a path such as "\English.lng", which resolves against the
                ' root of the current drive.
                odtLanguage = OpenFile(path & "\" & Me.mstrLanguage & ".lng")
            End If
            If Not odtLanguage Is Nothing Then
                If Not Form Is Nothing Then
                    ' Form is late bound, so any object with a text property and a Controls
                    ' collection works; with Revert the title's current text is looked up to find
                    ' its key.
                    Form.text = GetTextFromVar(Form.text, Revert)
                    Dim control As Control
                    For Each control In Form.Controls
                        TranslateControl(control, Revert, IgnoreText)
                    Next
                End If
                ' Returns True even when no form was available, because only the table load is
                ' required.
                Return True
            Else
                Throw New Exception("Languagedatei konnte nicht ermittelt werden.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Translates a Window from a to another language. The Lanuage can also be a filepath.
    ''' </summary>
    ''' <param name="Form">The Form that should be translated (default ist the assigned Form)</param>
    ''' <param name="FromLanguage">The language from which you want to translate</param>
    ''' <param name="toLanguage">The language to which you want to translate</param>
    ''' <param name="ignoreText">Should the text be ignored</param>
    ''' <remarks></remarks>
    Public Sub translateWindow(ByVal Form As Object, ByVal FromLanguage As String, ByVal toLanguage As String, Optional ByVal ignoreText As Boolean = False)
        Try
            Dim path As String = ""
            If Form Is Nothing Then
                If Not moForm Is Nothing Then
                    Form = moForm
                End If
            End If
            ' If either language name is empty, nothing is translated and the cached table is
            ' kept.
            If FromLanguage.Length <> 0 AndAlso toLanguage.Length <> 0 Then
                ' The FromLanguage file is used only for the revert pass and then dropped.
                If mstrLanguageFolder.Length <> 0 Then
                    path = Me.mstrLanguageFolder
                End If
                ' Unlike the first overload, this one translates only the controls and leaves the
                ' window title untouched in both passes.
                odtLanguage = OpenFile(path & "\" & FromLanguage & ".lng")
                If Not odtLanguage Is Nothing Then
                    If Not Form Is Nothing Then
                        Dim control As Control
                        For Each control In Form.controls
                            TranslateControl(control, True, ignoreText)
                        Next
                    End If
                End If
                odtLanguage = Nothing
                ' The toLanguage file is read and stays cached, as the window now shows it.
                If odtLanguage Is Nothing Then
                    If mstrLanguageFolder.Length <> 0 Then
                        path = Me.mstrLanguageFolder
                    End If
                    odtLanguage = OpenFile(path & "\" & toLanguage & ".lng")
                End If
                If Not odtLanguage Is Nothing Then
                    If Not Form Is Nothing Then
                        Dim controll As Control
                        For Each controll In Form.Controls
                            TranslateControl(controll, False, ignoreText)
                        Next
                    End If
                Else
                    Throw New Exception("Languagedatei konnte nicht ermittelt werden.")
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Changes the Language and raises the LanguageChangedEvent
    ''' </summary>
    ''' <param name="Language">The new Language. It can also be a filepath</param>
    ''' <remarks></remarks>
    Public Sub ChangeLanguage(ByVal Language As String)
        Try
            If Not moForm Is Nothing Then
                ' Reverting first needs the old table; if the cache was empty, translateWindow
                ' loads the current language before reverting. Nothing for IgnoreText converts to
                ' False.
                translateWindow(, True, Nothing)
            End If
            mstrLastLanguage = mstrLanguage
            mstrLanguage = Language
            odtLanguage = Nothing
            ' Empty arguments take the defaults: the assigned form, translation rather than
            ' revert, and text boxes included. If the new file cannot be opened, the exception
            ' propagates after mstrLanguage has changed, and LanguageChanged is not raised.
            translateWindow(, , )
            RaiseEvent LanguageChanged(mstrLanguage, mstrLastLanguage)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Translates a Text
    ''' </summary>
    ''' <param name="TextToTranslate">The Text that should be translated</param>
    ''' <remarks></remarks>
    Public Function Translatetext(ByVal TextToTranslate As String) As String
        ' Uses whatever table is cached and never loads one, so before the first translateWindow
        ' the input comes back unchanged.
        Return GetTextFromVar(TextToTranslate)
    End Function

#Region "Private"


    ''' <summary>
    ''' Translates a Control
    ''' </summary>
    ''' <param name="control">The control that should be translated</param>
    ''' <remarks></remarks>
    Private Sub TranslateControl(ByVal control As Object, Optional ByVal Revert As Boolean = False, Optional ByVal ignoreText As Boolean = False)
        ' Dispatches on the runtime type, and the first matching branch wins, so TabPage must stay
        ' ahead of Panel to get its Text translated. Objects of any unmatched type are skipped
        ' together with their children.
        Try
            If TypeOf control Is Button Then
                CType(control, Button).Text = GetTextFromVar(CType(control, Button).Text, Revert)
            ElseIf TypeOf control Is CheckBox Then
                CType(control, CheckBox).Text = GetTextFromVar(CType(control, CheckBox).Text, Revert)
            ElseIf TypeOf control Is ComboBox Then
                ' Only String items are replaced; items of other types keep their own display
                ' text.
                For i As Integer = 0 To CType(control, ComboBox).Items.Count - 1
                    If TypeOf CType(control, ComboBox).Items(i) Is String Then
                        CType(control, ComboBox).Items(i) = GetTextFromVar(CType(CType(control, ComboBox).Items(i), String), Revert)
                    End If
                Next
            ElseIf TypeOf control Is Label Then
                CType(control, Label).Text = GetTextFromVar(CType(control, Label).Text, Revert)
            ElseIf TypeOf control Is LinkLabel Then
                CType(control, LinkLabel).Text = GetTextFromVar(CType(control, LinkLabel).Text, Revert)
            ElseIf TypeOf control Is ListView Then
                ' Only each item's main Text is translated; subitems and column headers are not.
                For Each c As ListViewItem In CType(control, ListView).Items
                    c.Text = GetTextFromVar(c.Text, Revert)
                Next
            ElseIf TypeOf control Is MenuStrip Then
                ' The strip's own Text is translated before its items are walked, and each item
                ' recurses into the ToolStripMenuItem branch below.
                CType(control, MenuStrip).Text = GetTextFromVar(CType(control, MenuStrip).Text, Revert)
                For Each c As System.Windows.Forms.ToolStripMenuItem In CType(control, MenuStrip).Items
                    TranslateControl(c, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is MenuItem Then
                CType(control, MenuItem).Text = GetTextFromVar(CType(control, MenuItem).Text, Revert)
                For Each c As MenuItem In CType(control, MenuItem).MenuItems
                    TranslateControl(c, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is TabControl Then
                For i As Integer = 0 To CType(control, TabControl).TabPages.Count - 1
                    TranslateControl(CType(control, TabControl).TabPages(i), Revert, ignoreText)
                Next
            ElseIf TypeOf control Is TabPage Then
                CType(control, TabPage).Text = GetTextFromVar(CType(control, TabPage).Text, Revert)
                For i As Integer = 0 To CType(control, TabPage).Controls.Count - 1
                    TranslateControl(CType(control, TabPage).Controls(i), Revert, ignoreText)
                Next
            ElseIf TypeOf control Is TextBox Then
                ' IgnoreText affects only text boxes, so that user-entered content is not looked
                ' up as a key.
                If Not ignoreText Then
                    control.Text = GetTextFromVar(control.Text, Revert)
                End If
            ElseIf TypeOf control Is ToolStrip Then
                ' Only the strip's own Text is translated; its items are not visited.
                control.Text = GetTextFromVar(control.Text, Revert)
            ElseIf TypeOf control Is ToolStripContainer Then
                control.Text = GetTextFromVar(control.Text, Revert)
            ElseIf TypeOf control Is RadioButton Then
                control.Text = GetTextFromVar(control.Text, Revert)
            ElseIf TypeOf control Is ToolStripMenuItem Then
                CType(control, ToolStripMenuItem).Text = GetTextFromVar(CType(control, ToolStripMenuItem).Text, Revert)
                For Each item In CType(control, ToolStripMenuItem).DropDownItems
                    ' Separators carry no text and are skipped.
                    If Not TypeOf item Is ToolStripSeparator Then
                        TranslateControl(item, Revert, ignoreText)
                    End If
                Next
            ElseIf TypeOf control Is GroupBox Then
                control.text = GetTextFromVar(CType(control, GroupBox).Text, Revert)
                For Each item In CType(control, GroupBox).Controls
                    TranslateControl(item, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is ListBox Then
                ' The Long counter is narrowed with CInt for each item access.
                For i As Long = 0 To CType(control, ListBox).Items.Count - 1
                    If TypeOf CType(control, ListBox).Items.Item(CInt(i)) Is String Then
                        CType(control, ListBox).Items.Item(CInt(i)) = GetTextFromVar(CType(control, ListBox).Items.Item(CInt(i)), Revert)
                    End If
                Next
            ElseIf TypeOf control Is Panel Then
                For Each item In CType(control, Panel).Controls
                    TranslateControl(item, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is SplitContainer Then
                For Each item In CType(control, SplitContainer).Panel1.Controls
                    TranslateControl(item, Revert, ignoreText)
                Next
                For Each item In CType(control, SplitContainer).Panel2.Controls
                    TranslateControl(item, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is TreeView Then
                ' Each root node recurses into the TreeNode branch, which then walks its child
                ' nodes in turn.
                For Each Node In CType(control, TreeView).Nodes
                    TranslateControl(Node, Revert, ignoreText)
                Next
            ElseIf TypeOf control Is TreeNode Then
                CType(control, TreeNode).Text = GetTextFromVar(CType(control, TreeNode).Text, Revert)
                For Each Node In CType(control, TreeNode).Nodes
                    TranslateControl(Node, Revert, ignoreText)
                Next
            ElseIf control.ToString = "miroTra.calriNix" Then
                control.text = GetTextFromVar(control.text, Revert)
                For Each item In control.Controls
                    TranslateControl(item, Revert, ignoreText)
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the language table or throws; in every case that returns, the result is a DataTable
    ''' and never Nothing.
    ''' </summary>
    Public Function OpenFile(ByVal str As String) As DataTable
        Dim table As New DataTable
        Try
            Dim filename As New IO.FileInfo(str)
            If filename.Exists Then
                Dim Dataset As New DataSet("Languages")
                Dataset.ReadXml(str)
                ' The XML must yield exactly one table, whose rows GetTextFromVar reads through
                ' the key and realtext columns.
                If Dataset.Tables.Count <> 1 Then Throw New Exception("Keine standart WELROLOR languagefile")
                table = Dataset.Tables(0)
                ' Names the table after the file minus its last four characters, so "English.lng"
                ' gives "English".
                table.TableName = filename.Name.Substring(0, filename.Name.Length - 4)
            ElseIf mstrstandart <> "" Then
                filename = New IO.FileInfo(mstrstandart & "\" & filename.Name)
                If filename.Exists Then
                    ' The found file is loaded recursively, then copied over the requested path,
                    ' replacing any existing file, but only if the language folder exists.
                    table = OpenFile(filename.FullName)
                    If IO.Directory.Exists(mstrLanguageFolder) Then
                        IO.File.Copy(filename.FullName, str, True)
                    End If
                Else
                    ' As a last resort, german.lng in the standard folder is loaded, but it is not
                    ' copied into the language folder.
                    filename = New IO.FileInfo(mstrstandart & "\german.lng")
                    If filename.Exists Then
                        table = OpenFile(filename.FullName)
                    Else
                        Throw New Exception("Sprachdatei konnte nicht gefunden werden." & Environment.NewLine & "Auch die standart Sprache konnte nicht ermittelt werden.")
                    End If
                End If
            Else
                Throw New Exception("Sprachdatei konnte nicht gefunden werden!" & Environment.NewLine & "Zudem wurde kein standartpfad für Sprachdateien angegeben.")
            End If
        Catch ex As IO.IOException
            ' I/O failures are rethrown as a plain Exception that keeps only the message.
            Throw New Exception("Dateizugriffsfehler: " & ex.Message)
        Catch ex As Exception
            Throw ex
        Finally
            If table Is Nothing Then
                table = New DataTable
            End If
        End Try
        Return table
    End Function

    ''' <summary>
    ''' Gets Text from TranslationTable
    ''' </summary>
    ''' <param name="Variablename">The Variablename</param>
    ''' <param name="Revert">Should the funktion revert</param>
    ''' <returns>The Text</returns>
    ''' <remarks></remarks>
    Private Function GetTextFromVar(ByVal Variablename As String, Optional ByVal Revert As Boolean = False) As String
        ' Without Revert, the key is matched and its realtext returned; with Revert, the realtext
        ' is matched and its key returned.
        Dim ret As String = ""
        Try
            If Not odtLanguage Is Nothing Then
                ' Single quotes are doubled so the text stays a valid filter literal, for example
                ' "Don't" becomes Key='Don''t'.
                Dim filterValue As String = Replace(Variablename, "'", "''")
                If Not Revert Then
                    ' Only the first matching row is used; if two keys share one realtext,
                    ' reverting returns the first row's key, which may not be the key the text
                    ' came from.
                    For Each row As DataRow In odtLanguage.Select("Key='" & filterValue & "'")
                        ret = CStr(row("realtext"))
                        Exit For
                    Next
                Else
                    For Each row As DataRow In odtLanguage.Select("realtext='" & filterValue & "'")
                        ret = CStr(row("key"))
                        Exit For
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Length compared with Nothing means length 0, so when no row matched or the match is
            ' empty, the original text is returned and a control is never blanked.
            If ret.Length = Nothing Then
                ret = Variablename
            End If
        End Try
        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Passes the given path and the standard folder to the editor form and blocks until the dialog
    ''' is closed.
    ''' </summary>
    Public Sub ShowEdit(ByVal LanguagePath As String)
        Dim frmlang As New frmLanguageEditorlinux(LanguagePath, mstrstandart)
        frmlang.ShowDialog()
    End Sub

End Class
#End Region
