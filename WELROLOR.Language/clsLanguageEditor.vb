' Loads, edits and saves a two-column language table of keys and texts, stored as XML .lng files.
' Readfile and NewLanguageFile replace the current table. AddDatensatz appends rows typed into
' frmEingabe. CopyGermanToClipboard exports the text column, and CopyLanguagedFromClipboard writes
' edited lines back to rows matched by position. These four raise LanguageHasChanged, while
' SaveFile only writes the current table and returns False while none exists.
Imports System.IO

Friend Class clsLanguageEditor
    Private mstrLanguagePath As String = ""
    Private mstrSaveFile As String = ""
    ''' <summary>
    ''' Folder used as the fallback source for missing files and for the german.lng template.
    ''' </summary>
    Private mstrLanguageStandartPath As String = ""
    ''' <summary>
    ''' Current table, shared by every method; it stays Nothing until LanguageTable, Readfile or
    ''' NewLanguageFile sets it.
    ''' </summary>
    Private modtLanguage As DataTable
    Public Event LanguageHasChanged()

    Public ReadOnly Property LanguageTable() As DataTable
        Get
            If modtLanguage Is Nothing Then
                modtLanguage = New DataTable
            End If
            Return modtLanguage
        End Get
    End Property

    Public Function NewLanguageFile() As DataTable
        Dim odt As DataTable = Nothing
        Try
            ' When german.lng exists it is the template, so the new language starts with all
            ' German keys and texts.
            If File.Exists(Me.mstrLanguageStandartPath & "\german.lng") Then
                odt = Me.Readfile(Me.mstrLanguageStandartPath & "\german.lng")
                ' Readfile has just made the German table current, so this writes it as
                ' englisch.lng relative to the working directory and renames the table to
                ' englisch.
                If Me.SaveFile("englisch") = False Then
                    Throw New Exception("Neuanlage wird abgebrochen")
                End If
            Else
                ' Without a template the new table is empty, with the Key and realtext columns
                ' only.
                odt = Me.CreateNewLanguageTable
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on errors too, but the exception then propagates and the assignment below is
            ' skipped.
            If odt Is Nothing Then
                odt = New DataTable
            End If
        End Try
        Me.modtLanguage = odt
        RaiseEvent LanguageHasChanged()
        Return odt
    End Function

    Public Sub AddDatensatz()
        Dim oNewRow As DataRow
        Dim ofrmEingabe As frmEingabe = Nothing
        Try
            If Not Me.modtLanguage Is Nothing Then
                ofrmEingabe = New frmEingabe
                ' ShowDialog blocks until the form closes; with its checkbox set the form collects
                ' several rows before that.
                ofrmEingabe.ShowDialog()
                For Each orowEingabe As DataRow In ofrmEingabe.Eingaben.Rows
                    oNewRow = Me.modtLanguage.NewRow
                    ' Column 0 holds the key, column 1 the text, which the form fills with the key
                    ' when no translation was typed.
                    oNewRow(0) = orowEingabe(0)
                    oNewRow(1) = orowEingabe(1)
                    Me.modtLanguage.Rows.Add(oNewRow)
                Next
                RaiseEvent LanguageHasChanged()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub CopyGermanToClipboard()
        Dim strNewtext As String
        Try
            strNewtext = ""
            ' Reads the table in memory, so rows added or changed since the last save are copied too.
            For Each orow As DataRow In Me.LanguageTable.Rows
                ' Empty texts produce no line, so pasting back only matches when no row text is
                ' empty.
                If orow(1).ToString.Length <> 0 Then
                    ' Texts starting with % keep embedded newlines as <newline>, so "%a" CR LF "b"
                    ' becomes one line "%a<newline>b"; other texts are copied unchanged.
                    If orow(1).ToString.Substring(0, 1) <> "%" Then
                        strNewtext &= orow(1) & Environment.NewLine
                    Else
                        strNewtext &= orow(1).ToString.Replace(Environment.NewLine, "<newline>") & Environment.NewLine
                    End If
                End If
            Next
            Clipboard.SetText(strNewtext, TextDataFormat.UnicodeText)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Sub CopyLanguagedFromClipboard()
        Dim strNewText As String = ""
        ' CChar keeps only the first character of the newline: the carriage return of Windows'
        ' CR LF, or the line feed itself where the newline is LF alone (Mono).
        Dim chNewLine As Char = CChar(Environment.NewLine)
        Dim lngCounter As Integer
        Try
            strNewText = Clipboard.GetText()
            ' CopyGermanToClipboard ends every line with a newline; the last one starts no row.
            If strNewText.EndsWith(Environment.NewLine) Then strNewText = strNewText.Substring(0, strNewText.Length - Environment.NewLine.Length)
            If Not Me.modtLanguage Is Nothing Then
                ' Lines map to rows by position, so the count must match: 3 rows and "x" CR LF "y"
                ' CR LF "z" give 3 pieces. On a mismatch nothing changes, but the event is still
                ' raised.
                If Me.modtLanguage.Rows.Count = strNewText.Split(chNewLine).Length Then
                    For lngCounter = 0 To strNewText.Split(chNewLine).Length - 1
                        If lngCounter = 0 Then
                            ' The first piece has no leading line feed, so nothing is cut off.
                            Me.modtLanguage.Rows(lngCounter).Item(1) = strNewText.Split(chNewLine)(lngCounter).ToString.Replace("<newline>", Environment.NewLine)
                        Else
                            ' After splitting on CR, each later piece starts with the LF of the
                            ' pair, which is dropped: "a\r\nb" gives "a" and "\nb". With LF alone
                            ' nothing is left over to drop.
                            Me.modtLanguage.Rows(lngCounter).Item(1) = strNewText.Split(chNewLine)(lngCounter).ToString.Replace("<newline>", Environment.NewLine).Substring(Environment.NewLine.Length - 1)
                        End If
                    Next
                End If
                RaiseEvent LanguageHasChanged()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Errors are passed on to the caller, after an empty table has become the current one.
    ''' </summary>
    Public Function Readfile(ByVal str As String) As DataTable
        Dim odt As New DataTable

        Try
            Dim fi As New FileInfo(str)

            If fi.Exists Then
                Dim ods As New DataSet("Languages")
                ods.ReadXml(str)
                ' The XML must give exactly one table, the shape SaveFile writes.
                If ods.Tables.Count <> 1 Then
                    Throw New Exception("Keine standart WELROLOR languagefile")
                End If
                odt = ods.Tables.Item(0)
                ' The table name is the file name without its four-character extension:
                ' "german.lng" gives "german".
                odt.TableName = fi.Name.Substring(0, fi.Name.Length - 4)
                ' The file last read. After a fallback it holds the path in the standard folder.
                Me.mstrSaveFile = fi.FullName
            Else
                ' Fallback order: the same file name in the standard folder, then german.lng
                ' there.
                If Me.mstrLanguageStandartPath <> "" Then
                    fi = New FileInfo(Me.mstrLanguageStandartPath & "\" & fi.Name)
                    If fi.Exists Then
                        odt = Me.Readfile(fi.FullName)
                        If Directory.Exists(Me.mstrLanguageStandartPath) Then
                            ' Copies the standard file to the requested path, overwriting it, so
                            ' the next read finds it there.
                            File.Copy(fi.FullName, str, True)
                        End If
                    Else
                        fi = New FileInfo(Me.mstrLanguageStandartPath & "\german.lng")
                        If fi.Exists Then
                            odt = Me.Readfile(fi.FullName)
                        Else
                            Throw New Exception("Sprachdatei konnte nicht gefunden werden." & Environment.NewLine & "Auch die standart Sprache konnte nicht ermittelt werden.")
                        End If
                    End If
                Else
                    Throw New Exception("Sprachdatei konnte nicht gefunden werden!" & Environment.NewLine & "Zudem wurde kein standartpfad für Sprachdateien angegeben.")
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If odt Is Nothing Then
                odt = New DataTable
            End If
            Me.modtLanguage = odt
            RaiseEvent LanguageHasChanged()
        End Try
        Return odt
    End Function

    Public Function SaveFile(ByVal str As String) As Boolean
        Dim blnLngEnding As Boolean = False
        Try
            If Me.modtLanguage Is Nothing Then
                Return False
            End If
            If str.Length = 0 Then
                Return False
            Else
                ' Appends the extension only when missing: "fr" becomes "fr.lng", while "fr.lng"
                ' stays as it is.
                If str.Length > 4 Then
                    If str.Substring(str.Length - 4) = ".lng" Then
                        blnLngEnding = True
                    End If
                End If
                If Not blnLngEnding Then
                    str &= ".lng"
                End If
                Dim fi As New IO.FileInfo(str)
                ' WriteXml names each row element after the table, and Readfile later derives the
                ' same name from the file name.
                Me.modtLanguage.TableName = fi.Name.Substring(0, fi.Name.Length - 4)
                Me.modtLanguage.WriteXml(fi.FullName)
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function CreateNewLanguageTable() As DataTable
        ' The column order is fixed because the other methods address the key and the text by
        ' index 0 and 1.
        Dim odt As New DataTable("Text")
        odt.Columns.Add("Key", GetType(String))
        odt.Columns.Add("realtext", GetType(String))
        Return odt
    End Function

    ''' <summary>
    ''' The standard path is joined with "\" and a file name, so it is expected without a trailing
    ''' backslash.
    ''' </summary>
    Public Sub New(ByVal pfad As String, ByVal standartPath As String)
        Me.mstrLanguagePath = pfad
        Me.mstrLanguageStandartPath = standartPath
    End Sub

End Class
