' Starts the data backup assistant, either as an interactive window or as an unattended verbose
' backup. Main reads the command line through ParseCommands into module flags, then opens the
' restore or backup dialog, or calls VerboseBackup when "/verbose" was given. VerboseBackup loads
' the job settings named by GetCommand("config") and runs the backup. The handlers at the end
' relay the backup object's progress events to a progress window. The backup log goes to a
' timestamped text file, and status and errors go to the Windows event log.
Imports WELROLOR.Backup
Imports WELROLOR.Tools
Imports WELROLOR.Zip

Module modMain
    ''' <summary>
    ''' Declared WithEvents so that the handlers in the Backup Events region are attached as soon as
    ''' VerboseBackup assigns a new instance.
    ''' </summary>
    Private WithEvents moBackup As clsBackup
    Private ofrmVerbose As frmVerbose

    Private mblnRestore As Boolean = False
    Private mblnVerbose As Boolean = False
    Private mblnShutdown As Boolean = False

    Private mintMandantID As Integer = -1
    Private mstrJobFile As String = ""
    ''' <summary>
    ''' Holds the file name from the most recent ZipProgress event, so that ZipFileProgress, which
    ''' receives no name, can label the second bar.
    ''' </summary>
    Private mstrLastFileToCompress As String = ""


    ''' <summary>
    ''' Every entry this module writes to the Windows event log uses this text as its source name.
    ''' </summary>
    Public pstrLogSource As String = "WELROLOR Data Datensicherungsassistent"

    <STAThread()> _
    Public Sub Main()

        ListEnvironmentVariables()

        Dim owForm As System.Windows.Forms.Form = Nothing
        Dim blnOK As Boolean = False

        Try


            EventLog.WriteEntry(pstrLogSource, "Der WELROLOR Data Datensicherungsassisten wird gestartet", EventLogEntryType.Information)


            Windows.Forms.Application.EnableVisualStyles()
            ' An exception that leaves an event handler is shown in the error dialog and the window
            ' stays open, as Windows Forms lets the user go on after its exception dialog.
            AddHandler Windows.Forms.Application.ThreadException, AddressOf Application_ThreadException

            ' Must run before the form is chosen, because it sets the restore and verbose flags
            ' tested just below.
            ParseCommands()


            If mblnRestore Then
                owForm = New frmRestore()
            Else
                owForm = New frmBackup()
            End If

            If owForm IsNot Nothing Then
                ' In verbose mode the dialog created above is never shown, and the backup runs
                ' without user input.
                If Not mblnVerbose Then
                    owForm.ShowDialog()


                Else
                    VerboseBackup()
                End If
            End If


        Catch ex As Exception

            EventLog.WriteEntry(pstrLogSource, "Während der Ausführung ist ein schwerwiegender Fehler aufgetreten." & ex.Message, EventLogEntryType.Error)
            Dim errHandler As New brabeDex.clsErrorHandler
            errHandler.ShowError(Nothing, ex, 0, 0, MsgBoxStyle.OkOnly)

        Finally
            ' Sits in Finally, so the closing entry is written after both a normal end and a
            ' caught error.
            EventLog.WriteEntry(pstrLogSource, "Wird beendet", EventLogEntryType.Information)
            If owForm IsNot Nothing Then
                owForm = Nothing
            End If
        End Try

    End Sub

    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Dim errHandler As New brabeDex.clsErrorHandler
        errHandler.ShowError(Nothing, e.Exception, 0, 0, MsgBoxStyle.OkOnly)
    End Sub

    Private Sub VerboseBackup()
        Dim strtext As String = ""

        Try
            ' The progress window is created before the backup object, so it already exists when
            ' backup events arrive; it is only made visible and is not shown modally.
            ofrmVerbose = New frmVerbose
            moBackup = New WELROLOR.Backup.clsBackup(Windows.Forms.Application.StartupPath)
            ofrmVerbose.Visible = True

            ' A non-empty job path counts as true; the path comes either from a "/config=..."
            ' argument or from a job file found by ParseCommands.
            If GetCommand("config").ToString.Length Then

                strtext = "Der WELROLOR Data Datensicherungsassisten wird im Verbose Mode ausgeführt." & Environment.NewLine


                strtext &= "" & Environment.NewLine

                moBackup.Config.LoadOptions(GetCommand("config").ToString)

                strtext &= "Konfiguration: " & Environment.NewLine
                ' Only the first enabled medium is named, in the order CD, FTP, local disk, vault.
                If moBackup.Config.CD Then
                    strtext &= "Sicherungsmedium CD" & Environment.NewLine
                ElseIf moBackup.Config.FTP Then
                    strtext &= "Sicherungsmedium FTP Server" & Environment.NewLine
                ElseIf moBackup.Config.OnDisk Then
                    strtext &= "Sicherungsmedium auf Lokalen Datenträger" & Environment.NewLine
                ElseIf moBackup.Config.WELROLORTresor Then
                    strtext &= "Sicherungsmedium WELROLOR Tresor" & Environment.NewLine
                End If
                strtext &= "" & Environment.NewLine

                strtext &= "Start Backup" & Environment.NewLine

                moBackup.BackItUp()

                WriteLog(moBackup.Log)

            Else
                AddToEventLog("Es wurde keine Datei angegeben um den Verbosemode nutzen zu können." & Environment.NewLine & "Programm wird beendet", EventLogEntryType.Error)
            End If


        Catch ex As Exception
            Dim strSINGLEtxt As String
            ' Adds the backup log collected so far to the text, so it is written to the event log
            ' by the Finally block.
            For Each strSINGLEtxt In moBackup.Log
                strtext &= strSINGLEtxt & Environment.NewLine
            Next
            AddToEventLog("Während der Ausführung ist ein schwerwiegender Fehler aufgetreten." & Environment.NewLine & ex.Message & Environment.NewLine & "Trace: " & Environment.NewLine & ex.StackTrace, EventLogEntryType.Error)


        Finally
            ' The collected text is written as one information entry, whether or not the backup
            ' succeeded.
            If strtext.Length Then AddToEventLog(strtext, EventLogEntryType.Information)

        End Try

    End Sub

    Public Sub WriteLog(ByVal ar As String())

        Dim sw As IO.StreamWriter
        Dim strLine As String

        Try
            ' Nothing is written unless the base path check passes and the log folder exists; in
            ' that case no event log entry is made either.
            If tools.clsPath.CheckWELROLORPath Then
                If IO.Directory.Exists(tools.clsPath.WELROLORLog) Then
                    If Not IO.Directory.Exists(tools.clsPath.WELROLORLog & "\Dasi") Then IO.Directory.CreateDirectory(tools.clsPath.WELROLORLog & "\Dasi")

                    If IO.Directory.Exists(tools.clsPath.WELROLORLog & "\Dasi") Then


                        ' Dots, colons and slashes from the current date and time are replaced
                        ' because a colon is not allowed in a file name and a slash separates folders.
                        sw = New IO.StreamWriter(tools.clsPath.WELROLORLog & "\Dasi\DatenruecksicherungLog_" & Date.Now.ToString.Replace(".", "_").Replace(":", "_").Replace("/", "_") & ".txt")
                        ' Each array element becomes one line of the file.
                        For Each strLine In ar
                            sw.WriteLine(strLine)
                        Next
                        sw.Close()


                    Else
                        AddToEventLog("Konnte Logdatei des Datensicherungsassistenten nicht schreiben!" & Environment.NewLine & "Log Ordner konnte nicht erstellt werden", EventLogEntryType.Error)
                    End If


                End If

            End If

        Catch ex As Exception
            AddToEventLog("Konnte Logdatei des Datensicherungsassistenten nicht schreiben!" & Environment.NewLine & ex.Message & Environment.NewLine & "Trace: " & Environment.NewLine & ex.StackTrace, EventLogEntryType.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Errors while writing the entry are ignored, so a missing or unregistered event source never
    ''' stops the program.
    ''' </summary>
    Public Function AddToEventLog(ByVal txt As String, Optional ByVal type As EventLogEntryType = EventLogEntryType.Information)
        On Error Resume Next


        EventLog.WriteEntry(pstrLogSource, txt, type)

    End Function

    Private Function ListEnvironmentVariables()
        On Error Resume Next

        Dim strText As String = ""
        Dim ar As New Collections.ArrayList

        Dim env As Collections.IDictionary = Environment.GetEnvironmentVariables()
        For Each k As Object In env
            ar.Add(k.Key & "  -  " & k.Value)
        Next

        For Each strText In ar

        Next



    End Function
    Private Sub ParseCommands()

        Dim strCommand As String

        ' The matches use Contains, so any argument containing "/reg", such as "/registry", opens
        ' the form; the first matching branch wins for each argument.
        For Each strCommand In Environment.GetCommandLineArgs
            If strCommand.ToLower.Contains("/restore") Then
                mblnRestore = True

            ElseIf strCommand.ToLower.Contains("/reg") Then
                Dim freg As New Form1
                ' The form is shown modally while parsing, so the main dialog appears only after
                ' it is closed.
                freg.ShowDialog()

            ElseIf strCommand.ToLower.Contains("/verbose") Then
                mblnVerbose = True

            ElseIf strCommand.EndsWith("buj") Or strCommand.EndsWith("bjb") Then
                If IO.File.Exists(strCommand) Then
                    mstrJobFile = strCommand
                End If

            End If
        Next


    End Sub


    ''' <summary>
    ''' Returns the text after "=" for "name=value" arguments, True for a bare "/name" switch, and
    ''' otherwise Nothing. Names are compared without slashes and ignoring case. For example,
    ''' "/config=D:\job.buj" with Paramname "config" gives "D:\job.buj".
    ''' </summary>
    Public Function GetCommand(ByVal Paramname As String)
        Dim objReturn As Object = Nothing
        Dim blnFound As Boolean = False
        Try

            Dim strLine As String
            Dim str2Vars As String()

            For Each strLine In Environment.GetCommandLineArgs
                If strLine.Contains("=") Then
                    If strLine.Split("=")(0).Replace("/", "").ToLower = Paramname.ToLower Then
                        ' Only the piece between the first and second "=" is returned, so any
                        ' later "=" cuts off the value.
                        objReturn = strLine.Split("=")(1)
                        blnFound = True
                        Exit For
                    End If
                ElseIf strLine.Contains("/") Then
                    If strLine.Replace("/", "").ToLower = Paramname.ToLower Then
                        objReturn = True
                        blnFound = True
                        Exit For
                    End If
                End If
            Next

            If Not blnFound Then
                ' The comparison is case-sensitive; only the exact name "config" falls back to the
                ' job file path taken from the command line.
                If Paramname = "config" Then

                    objReturn = mstrJobFile
                End If
            End If


        Catch ex As Exception
            ' An exception during the search yields -1, unless a value was already found.
            If objReturn Is Nothing Then objReturn = -1
        End Try

        Return objReturn


    End Function


#Region " Backup Events "
    Private Sub moBackup_EndBackup(ByVal Succefull As Boolean) Handles moBackup.EndBackup
        ' Sets both bars to 10 of 10, so they show full when the backup ends.
        ofrmVerbose.SetStat1(10, 10, "Backup beendet")
        ofrmVerbose.SetStat2(10, 10, "")
        ' Processes pending window messages so the progress window repaints while the backup is
        ' running.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The first bar shows overall progress, using the value and maximum sent by the backup object.
    ''' </summary>
    Private Sub moBackup_Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String) Handles moBackup.Progress
        ofrmVerbose.SetStat1(value, Maximum, statustext)
        Application.DoEvents()
    End Sub

    Private Sub moBackup_StartBackup() Handles moBackup.StartBackup
        ' Both bars start at 0 of a maximum of 10, matching the 10 of 10 set by EndBackup.
        ofrmVerbose.SetStat1(0, 10, "Starte Backup")
        ofrmVerbose.SetStat2(0, 10, "")
        Application.DoEvents()
    End Sub

    Private Sub moBackup_ZipFileProgress(ByVal percent As Double, ByVal speed As Integer) Handles moBackup.ZipFileProgress
        ' The percentage is rounded to an integer on a scale of 100, so 37.6 shows as 38, followed
        ' by the last file name and the speed.
        ofrmVerbose.SetStat2(CInt(percent), 100, mstrLastFileToCompress & " " & speed)
        Application.DoEvents()
    End Sub

    Private Sub moBackup_ZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, ByVal CompressedFileSize As Long, ByVal Method As clsZip.eZipMethod, ByRef Abort As Boolean) Handles moBackup.ZipProgress
        ofrmVerbose.SetStat2(CInt(percent), 100, FileToCompress)
        Application.DoEvents()
        ' Stored after updating the bar, so ZipFileProgress can show this file name with its
        ' speed.
        mstrLastFileToCompress = FileToCompress
    End Sub


#End Region

End Module
