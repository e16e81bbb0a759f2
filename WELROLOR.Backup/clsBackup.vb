Imports WELROLOR.Tools.Burner

''' <summary>
''' Drives backup and restore for the configured clients. It reads the clsOption held in moConfig
''' and the restore settings held in moRestorConfig. All work is staged in the Dasi folder under
''' clsPath.Temp. The host receives progress, questions and the start and end of each run through
''' the events declared below, and reads the full log through Log.
''' </summary>
Public Class clsBackup

    ''' <summary>
    ''' Declared WithEvents so the moBurner_* handlers below receive its events. It is created on
    ''' demand by CDREcorders and again by the CD branch of BackItUp. moBurner_EndProgress sets it
    ''' back to Nothing.
    ''' </summary>
    Private WithEvents moBurner As clsBurner
    ''' <summary>
    ''' Drives one progress display for the whole class. Value and Maximum are reused with different
    ''' scales by each step: 0..100 during settings checks and copying, 1..4 inside BackupX5, and
    ''' Count*3 per client during restore.
    ''' </summary>
    Public Event Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String)
    ''' <summary>
    ''' Used as a question to the host. The handler writes its choice into Answer. The callers
    ''' compare that value with MsgBoxResult.Retry, Yes or No, and treat any other value as cancel
    ''' or as the default branch.
    ''' </summary>
    Public Event Message(ByVal txt As String, ByRef Answer As Object)
    Public Event ZipFileProgress(ByVal percent As Double, ByVal speed As Integer)
    ''' <summary>
    ''' Forwards each zip progress report unchanged. Because Abort is ByRef, a host that sets it to
    ''' True passes that value straight back to the clsZip that raised sendZipProgress.
    ''' </summary>
    Public Event ZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, _
                        ByVal CompressedFileSize As Long, ByVal Method As Zip.clsZip.eZipMethod, ByRef Abort As Boolean)
            
    ''' <summary>
    ''' StartBackup is raised at the start of both BackItUp and RestoreIt. EndBackup carries the
    ''' overall success flag. When a CD burn is running, EndBackup comes from moBurner_EndProgress
    ''' instead of from BackItUp.
    ''' </summary>
    Public Event StartBackup()
    Public Event EndBackup(ByVal Succefull As Boolean)


    ''' <summary>
    ''' Created in the constructor and filled there, so BackItUp and RestoreIt can read it directly.
    ''' Config re-creates it only if it has been set to Nothing.
    ''' </summary>
    Private moConfig As clsOption
    ''' <summary>
    ''' Log buffer filled by AddLog. It is created lazily by both AddLog and Log, so neither of them
    ''' ever meets Nothing.
    ''' </summary>
    Private marError As ArrayList
    Private moRestorConfig As clsRestoreConfig
    ''' <summary>
    ''' Set to True when a burn starts, either by moBurner_StartProgress or right after Burn
    ''' returns. While it is True, BackItUp leaves the temp folder in place and does not raise
    ''' EndBackup itself; moBurner_EndProgress does both once the burn finishes.
    ''' </summary>
    Private mblnIsBurning As Boolean
    ''' <summary>
    ''' The folder whose files RestoreIt copies to the USB target when AutoClientKonfiguration is
    ''' on.
    ''' </summary>
    Private mstrApplicationPath As String = ""


    ''' <summary>
    ''' The archive password assigned to every clsZip whenever moConfig.Encrypt is True. Archives
    ''' written with it can only be opened when the same value is set again, which is why every read
    ''' path repeats the assignment.
    ''' </summary>
    Const CRYPPWD As String = "<BACKUP_ARCHIVE_PASSWORD>"

    ''' <summary>
    ''' The result type of CheckBackupAssistLizenz. BackupX5 goes ahead only on Vollversion.
    ''' </summary>
    Public Enum eLizenz
        NichtErmittelbar = 0
        Demo = 1
        Vollversion = 2
    End Enum
    Public Enum eProgramm
        X5ProPlus = 0
    End Enum

    ''' <summary>
    ''' Loads the options at construction, so Config, BackItUp and RestoreIt always find filled
    ''' settings. strApplicationFolder is kept for the USB client copy in RestoreIt.
    ''' </summary>
    Public Sub New(ByVal strApplicationFolder As String)
        moConfig = New clsOption
        moRestorConfig = New clsRestoreConfig
        mstrApplicationPath = strApplicationFolder
        'Config laden
        moConfig.LoadOptions("", "")
    End Sub

    ''' <summary>
    ''' Lazy fallback that matches the constructor: a new clsOption is created and loaded the same
    ''' way when the field is Nothing.
    ''' </summary>
    Public ReadOnly Property Config() As clsOption
        Get
            If moConfig Is Nothing Then
                moConfig = New clsOption
                moConfig.LoadOptions("", "")
            End If
            Return moConfig
        End Get
    End Property

    ''' <summary>
    ''' Returns a snapshot array. Entries added later do not appear in an array that was fetched
    ''' earlier, and changing the array does not touch the buffer.
    ''' </summary>
    Public ReadOnly Property Log() As String()
        Get
            If marError Is Nothing Then marError = New ArrayList
            Return marError.ToArray(GetType(String))
        End Get
    End Property

    Public ReadOnly Property RestoreConfig() As clsRestoreConfig
        Get
            Return moRestorConfig
        End Get
    End Property

    ''' <summary>
    ''' Creates a burner on first access, only to list the recorders. BackItUp later indexes the
    ''' same list with moConfig.CDRecorder.
    ''' </summary>
    Public ReadOnly Property CDREcorders() As ArrayList
        Get
            If moBurner Is Nothing Then moBurner = New clsBurner
            Return moBurner.Recorders
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the shared clsX5MandantenInfo. A failure does not reach the caller: the message
    ''' and the shared Errors list go into the log, and an empty DataTable is returned in place of
    ''' Nothing.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten der installierten X5 Mandanten, Funktion prüft direkt auf Existent des Printserver Lokalität des SQL Servers")> _
    Public Function GetX5Mandanten(Optional ByVal arMandant As ArrayList = Nothing) As DataTable
        Dim table As DataTable = Nothing
        Try
            ' The handler is added to a Shared event of clsX5MandantenInfo, so its progress
            ' reaches this instance's Progress event through Underprogress.
            AddHandler X5Backup.clsX5MandantenInfo.Progress, AddressOf Underprogress
            table = X5Backup.clsX5MandantenInfo.GetX5Mandanten(arMandant)

        Catch ex As Exception
            ' The exception message is logged first, then every entry of the shared Errors list,
            ' then a "---" separator.
            AddLog(ex.Message)
            For Each sErrMsg As String In X5Backup.clsX5MandantenInfo.Errors
                AddLog(sErrMsg)
            Next
            AddLog("---")

        Finally
            ' Runs on success and on failure, so callers always receive a table.
            If table Is Nothing Then
                table = New DataTable
            End If
            GC.Collect()
        End Try
        Return table
    End Function

    ''' <summary>
    ''' Creates a fresh X5PosInfo for each call and copies its Messages into the log on both the
    ''' success path and the error path. An empty DataTable comes back when GetInstalledPos throws.
    ''' </summary>
    Public Function GetPosSystems(Optional ByVal arPosSystem As ArrayList = Nothing) As DataTable
        Dim table As DataTable = Nothing
        Dim oPosInfo As New X5POSBackup.X5PosInfo
        AddHandler oPosInfo.Progress, AddressOf Underprogress
        Try
            ' GetInstalledPos sets its config path itself, so Init is not needed before this call.
            table = oPosInfo.GetInstalledPos(Nothing)
            For Each sError As String In oPosInfo.Messages
                AddLog(sError)
            Next
        Catch ex As Exception
            AddLog(ex.Message)
            For Each sErrMsg As String In oPosInfo.Messages
                AddLog(sErrMsg)
            Next
            AddLog("---")
        Finally
            If table Is Nothing Then
                table = New DataTable
            End If
            oPosInfo = Nothing
            GC.Collect()
        End Try
        Return table
    End Function

    ''' <summary>
    ''' Returns an ArrayList of the full paths of the direct subfolders of sDirectory. When there
    ''' are none, the list is empty rather than Nothing. Errors from GetDirectories are rethrown.
    ''' </summary>
    Public Function BrowseFolders(ByVal sDirectory As String)
        Dim sOrdner As String
        Dim arOrdner As ArrayList = Nothing
        Try
            For Each sOrdner In IO.Directory.GetDirectories(sDirectory)
                If arOrdner Is Nothing Then arOrdner = New ArrayList
                arOrdner.Add(sOrdner)
            Next

        Catch ex As Exception
            Throw ex
        Finally
            If arOrdner Is Nothing Then arOrdner = New ArrayList
        End Try
        Return arOrdner
    End Function

    ''' <summary>
    ''' Lists the root names, such as "C:\", of fixed and network drives only. Removable and optical
    ''' drives are left out.
    ''' </summary>
    Public Function BrowseDrive() As ArrayList
        Dim arLaufwerke As ArrayList = Nothing
        Try
            For Each d As System.IO.DriveInfo In IO.DriveInfo.GetDrives
                If arLaufwerke Is Nothing Then arLaufwerke = New ArrayList
                ' Or is evaluated without short-circuiting here; both tests only read DriveType,
                ' so the result is the same as with OrElse.
                If d.DriveType = IO.DriveType.Fixed Or d.DriveType = IO.DriveType.Network Then
                    arLaufwerke.Add(d.Name)
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            If arLaufwerke Is Nothing Then arLaufwerke = New ArrayList
        End Try
        Return arLaufwerke
    End Function

    ''' <summary>
    ''' Runs one backup. The order is fixed: validate settings, choose a free file name for a disk
    ''' target, build dasi.zip in the temp Dasi folder through BackupX5, send it to the first
    ''' enabled target, then clean up. The chain tries CD first, then FTP, then disk, then the
    ''' online vault, and only one target runs per call.
    ''' </summary>
    Public Function BackItUp() As Boolean
        Dim bRet As Boolean = False
        Dim liAns As Integer = 0
        Dim fiBackupZIP As IO.FileInfo
        Dim sBackupCDName As String
        Dim sTempOrigPath As String = ""
        Try

            ' Raised before any validation, so a host sees StartBackup even for a run that fails
            ' on its settings.
            RaiseEvent StartBackup()

            ' ==================================================================      
            ' Fortschrittsanbeige
            ' ==================================================================
            SendProgress(0, 100, "Prüfe Einstellungen")
            ' An empty BackupPath stops the run. The inner exception carries the error code as its
            ' message, which is the same pattern used for the codes checked in the CD branch.
            If moConfig.BackupPath.Length = 0 Then
                Dim e As Exception = New Exception("Es wurde kein Speicherpfad angegeben!", New Exception("101610000001"))
                AddLog("Es wurde kein Speicherpfad angegeben! ERRCode: " & "101610000001")
                Throw e
            End If

            ' At least one of the four target flags must be set. Each flag is compared separately
            ' with And, so all four must be False for this throw.
            If moConfig.CD = False And moConfig.FTP = False And moConfig.OnDisk = False And moConfig.WELROLORTresor = False Then
                Dim e As New Exception("Es wurde keine Art der Sicherung ausgewählt!", New Exception("101610000002"))
                AddLog("Es wurde keine Art der Sicherung ausgewählt! ERRCode:" & "101610000002")
                Throw e
            End If

            'Falls es sich um ein Backup handelt welches auf Festplatte gesichert wird
            If moConfig.OnDisk = True Then
                ' The original path is kept so it can be restored after the copy; that way the
                ' numbered name is not written back into the settings.
                sTempOrigPath = moConfig.BackupPath
                Dim fi As New IO.FileInfo(moConfig.BackupPath)
                Dim i As Integer = 0
                ' Counts the existing archives with the same stem. For example, BackupPath
                ' "D:\Sich\dasi.zip" with dasi.zip and dasi_1.zip already present gives the
                ' pattern "dasi*.zip", a count of 2, and the new name "D:\Sich\dasi_2.zip".
                i = fi.Directory.GetFiles(fi.Name.Replace(".zip", "*.zip")).Length
                If i > 0 Then
                    moConfig.BackupPath = moConfig.BackupPath.Replace(".zip", "") & "_" & i & ".zip"
                    End If
            End If

            ' Captured after the possible renaming, so CopyFile writes to the numbered name.
            fiBackupZIP = New IO.FileInfo(moConfig.BackupPath)

            'Für die Sicherung in Dateien den Temporären Pfad angeben
            bRet = BackupX5(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
            ' Used as the label inside FTP upload names. Several catalogs give a count-based
            ' label; with exactly one catalog, its client name is used. With no catalogs the
            ' variable stays unassigned.
            If moConfig.X5Catalogs.Count > 1 Then
                sBackupCDName = "X5_Sicherungen_von_" & moConfig.X5Catalogs.Count & "_Mandanten"
            Else
                For Each Catalog As Integer In moConfig.X5Catalogs
                    sBackupCDName = X5Backup.clsX5MandantenInfo.GetMandantenName(Catalog)
                Next
            End If

            ' bRet here is the return value of BackupX5, which is False when the licence check
            ' fails. In that case no target is served and no cleanup runs.
            If bRet = True Then
                'Keine fehlermeldung aufgetreten, Sicherungsvorgang wahr erfolgreich, jetzt kann die Datei nach Auswahl 'gebrannt' werden
                If moConfig.CD = True Then
                    ' A new burner is created each time, so the recorder is chosen again from the
                    ' current device list on every run.
                    moBurner = New clsBurner
                    ' Setzt das Backup-Medium
                    AddLog("Wähle CD Recorder")
                    Try
                        ' An index that no longer exists throws, and the throw is turned into the
                        ' "recorder not connected" exception carrying its own code.
                        moBurner.Recorder = moBurner.Recorders(moConfig.CDRecorder)
                        moBurner.setRecorder(moConfig.CDRecorder)
                    Catch ex_Recorder As Exception
                        Dim ex As New Exception("In der Konfiguration wurde ein Rekorder angegeben der z.Zt. nicht mehr mit dem PC verbunden ist." & Environment.NewLine _
                                                & "Wenn es sich um einen externen Rekorder handelt, prüfen Sie bitte ob dieser mit dem PC verbunden ist, bzw. eingeschaltet ist!", _
                                                New Exception("101500000013"))
                        bRet = False
                        Throw ex
                    End Try

                    ' Sichern der DB auf ein weiteres Medium(CD)
                    AddLog("Sicherung wird auf CD gebrannt")
                    ' Copies dasi.zip to a name that carries year, month and day, e.g.
                    ' "X5_Datensicherung_" followed by the date and ".zip". The copy stays in the
                    ' temp folder; only dasi.zip is handed to AddFile below.
                    If System.IO.File.Exists(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip") = True Then
                        Dim sNewZip As String = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip"
                        System.IO.File.Copy(sNewZip, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\X5_Datensicherung_" & Now.Year _
                                        & "-" & Now.Month & "-" & Now.Day & ".zip")
                    End If
                    ' The archive is placed in the disc root under its temp name.
                    moBurner.AddFile(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip", "\")
                    Try
                        moBurner.ShowError = True
                        ' Retry loop for the burn. Each Continue Do goes back to the disc check
                        ' after the host answered Retry. The Exit Do at the end leaves the loop
                        ' after one burn attempt, or after any answer other than Retry.
                        Do
                            ' With no disc inserted, the tray is opened and the host is asked; any
                            ' answer other than Retry ends the loop with bRet False, without an
                            ' exception.
                            If moBurner.DiscInserted = True Then
                                'Bisher war die CD-Sicherung OK und die Datei im temporären Verzeichnis wurde schon erstellt.
                                'Jetzt wird die Zusammmengefasste Datei auf die CD gebrannt
                                Try
                                    ' The disc is written without being finalized.
                                    moBurner.FinalizeDisc = False
                                    moBurner.Burn()
                                Catch ex_User As Exception
                                    bRet = False
                                    If Not ex_User.InnerException Is Nothing Then
                                        ' The inner exception message carries a burner error code.
                                        ' Only the three codes listed here lead to a Retry
                                        ' question; any other code, or no inner exception, is
                                        ' rethrown and ends up in the outer handler below.
                                        If ex_User.InnerException.Message = "101500000011" Then
                                            'Fehler: Der Bediener hat die falsche Art von Medium eingelegt.
                                            RaiseEvent Message(ex_User.Message & Environment.NewLine & _
                                                               "Bitte legen Sie ein beschreibbares Medium in das Laufwerk(" & moBurner.Recorders(moConfig.CDRecorder) & ") ", liAns)
                                            If liAns = MsgBoxResult.Retry Then
                                                AddLog(" USER: wiederholt den Vorgang")
                                                Continue Do
                                            Else
                                                AddLog(" USER: " & liAns)
                                                Throw New Exception("Vorgang vom Benutzer abgebrochen!")
                                            End If

                                        ElseIf ex_User.InnerException.Message = "101500000012" Then
                                            'Fehler: Es liegt gar kein Medium im laufwerk
                                            RaiseEvent Message(ex_User.Message & Environment.NewLine & _
                                                               "Bitte legen Sie in beschreibbares Medium in das Laufwerk(" & moBurner.Recorders(moConfig.CDRecorder) & ") ", liAns)
                                            If liAns = MsgBoxResult.Retry Then
                                                AddLog(" USER: wiederholt den Vorgang")
                                                Continue Do
                                            Else
                                                AddLog(" USER: " & liAns)
                                                Throw New Exception("Vorgang vom Benutzer abgebrochen!")
                                            End If

                                        ElseIf ex_User.InnerException.Message = "101560000011" Then
                                            'Die DLL meldet einen Fehler:
                                            'Meist ist bei diesem Fehler ein Medium eingelegt, welches anscheinend nicht Beschreibbar ist
                                            RaiseEvent Message(ex_User.Message & Environment.NewLine & _
                                                   "Das Medium welches eingelegt ist, ist nicht beschreibbar (" & moBurner.Recorders(moConfig.CDRecorder) & "), welchseln Sie dieses bitte und klicken auf 'Wiederholen'." _
                                                   & Environment.NewLine, liAns)

                                            If liAns = MsgBoxResult.Retry Then
                                                AddLog(" USER: wiederholt den Vorgang")
                                                Continue Do
                                            Else
                                                AddLog(" USER: " & liAns)
                                                Throw New Exception("Vorgang vom Benutzer abgebrochen!")
                                            End If

                                        Else
                                            'Den Fehler zur hohen Ebene weitergeben
                                            Throw ex_User
                                        End If

                                    Else
                                        Throw ex_User
                                    End If
                                End Try
                                ' Set after Burn returns, so the temp cleanup is skipped even if
                                ' StartProgress was never raised.
                                mblnIsBurning = True

                            Else
                                AddLog("Kein Medium im CD Recorder ERRCode: " & "101610000003")

                                ' Opens the tray so the user can insert a disc before answering
                                ' the question that follows.
                                moBurner.OpenRecorder()

                                RaiseEvent Message("Bitte legen Sie ein beschreibbares Medium in das Laufwerk(" & moBurner.Recorders(moConfig.CDRecorder) & ") ", liAns)
                                If liAns = MsgBoxResult.Retry Then
                                    AddLog(" USER: wiederholt den Vorgang")
                                    Continue Do
                                Else
                                    AddLog(" USER: " & liAns)
                                    bRet = False
                                End If
                            End If
                            ' Reached after a burn attempt or after a non-Retry answer, so the
                            ' loop ends when nothing asked to repeat.
                            Exit Do
                        Loop
                    Catch exBP As Exception
                        bRet = False
                        Throw New Exception("Unbekannter Fehler beim Starten des Brennvorganges: " & exBP.Message)
                    End Try

                ElseIf moConfig.FTP = True Then
                    ' Connects on port 21 with "/" as the start folder. KeepAlive is turned off
                    ' before any transfer, as the comment above it notes.
                    Dim ofc As New Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                    'Die KeepAlive stellung auf False setzen siehe #1555
                    ofc.KeepAlive = False
                    AddHandler ofc.progress, AddressOf FTPAction
                    'Soll auf einem FTP Account gesichert werden
                    AddLog("Lade Backup per FTP hoch")
                    ' Chooses the remote folder: "\" for an empty BackupPath, otherwise BackupPath
                    ' itself. The upload name is built from the date. Under a culture whose date
                    ' looks like dd.MM.yyyy 00:00:00, the name part becomes dd_MM_yyyy, because
                    ' the dots become underscores and the time and spaces are removed.
                    If moConfig.BackupPath.Length = 0 Then
                        ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", "\", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                    Else
                        ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", moConfig.BackupPath, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                    End If
                    ' Any non-zero result from DoFileEvents counts as success; the errors clsFTP
                    ' collected are logged either way.
                    bRet = ofc.DoFileEvents(False) <> 0
                    For Each s As String In ofc.Errors
                        AddLog("  " & s)
                    Next
                    If bRet = True Then
                        AddLog("Hochladen erfolgreich beendet")
                    Else
                        bRet = False
                        AddLog("Hochladen fehlgeschlagen")
                    End If

                ElseIf moConfig.OnDisk = True Then
                    'wenn es sich um ein Lokales Backup handelt
                    bRet = CopyFile(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip", fiBackupZIP.FullName)
                    ' Puts the un-numbered path back into the settings once the copy is done.
                    If sTempOrigPath.Length <> 0 Then
                        moConfig.BackupPath = sTempOrigPath
                    End If
                ElseIf moConfig.WELROLORTresor = True Then
                    ' Fehlstarts vermeiden
                    Dim ErrorCounter As Integer = 0
                    ' Built the same way as the plain FTP branch, but without setting KeepAlive,
                    ' because the retry loop below toggles it.
                    Dim ofc As New Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                    AddHandler ofc.progress, AddressOf FTPAction
                    'Soll auf einem FTP Account gesichert werden
                    AddLog("Lade Backup per FTP hoch")
                    ' WELROLORTresorIntern selects the remote folder. When it is set, the local
                    ' archive file name is passed as the remote path; otherwise the upload goes
                    ' under "/users/" followed by the FTP user name.
                    If moConfig.WELROLORTresorIntern Then
                        If fiBackupZIP.Name.Length = 0 Then
                            ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", fiBackupZIP.Name, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        Else
                            ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", fiBackupZIP.Name, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        End If
                    Else
                        If fiBackupZIP.Name.Length = 0 Then
                            ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", "/users/" & ofc.User & "/", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        Else
                            ofc.AddFileToUpload("Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", "/users/" & ofc.User & "/", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        End If
                    End If
                    ' At most four attempts in all. Only an exception whose message contains "503"
                    ' is retried: ErrorCounter goes 1, 2, 3 with a retry each time, and the fourth
                    ' such failure leaves the loop. Any other exception leaves at once.
                    Do
                        Try
                            bRet = ofc.DoFileEvents(False) <> 0
                            Exit Do
                        Catch ex As Exception
                            If ex.Message.Contains("503") Then
                                ' Fehler 503 kommt unter X5 aktuell häuffig vor, daher gleich noch 3 Versuche starten.
                                ErrorCounter += 1
                                If ErrorCounter < 4 Then
                                    ' Ist die Keepalive-Einstellung aktiv, diese deaktivieren, ist sie deaktiviert, diese aktivieren
                                    ofc.KeepAlive = Not ofc.KeepAlive
                                    Continue Do
                                End If
                            End If
                            Exit Do
                        End Try
                    Loop
                    For Each s As String In ofc.Errors
                        AddLog("  " & s)
                    Next
                    If bRet = True Then
                        AddLog("Hochladen erfolgreich beendet")
                    Else
                        bRet = False
                        AddLog("Hochladen fehlgeschlagen")
                    End If

                End If

                ' ==================================================================
                ' Aufraeumen
                ' ==================================================================
                If mblnIsBurning = False Then
                    'Temporäre Dateien löschen
                    For Each s As String In IO.Directory.GetFiles(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
                        ' Cleanup of the staging folder. Every file is removed first, because
                        ' Directory.Delete without the recursive flag only works on an empty
                        ' folder.
                        If IO.File.Exists(s) Then
                            IO.File.Delete(s)
                        End If
                    Next
                    IO.Directory.Delete(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
                End If
            End If

        Catch ex As Exception
            ' Rethrows, so the EndBackup below is skipped on failure and the host only sees the
            ' exception.
            Throw ex
        End Try

        ' During a burn, EndBackup is left to moBurner_EndProgress so that it fires after the disc
        ' is written.
        If mblnIsBurning = False Then
            RaiseEvent EndBackup(bRet)
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Restores the sets listed in RestoreConfig.FilesToRestore from the archive at
    ''' Config.BackupPath. For each client, the database archive and the documents archive are
    ''' extracted to Dasi; RestoreDB and RestoreX5PrintServer then do the work. After all clients,
    ''' the optional other files and USB client data are written. The outcome reaches the host
    ''' through EndBackup and the log.
    ''' </summary>
    Public Function RestoreIt() As Boolean
        Dim ArchivFiles As ArrayList = Nothing
        Dim RestoreSucceded, bIstX5Mandant, bForceOverWrite As Boolean
        Dim liCount As Integer = 0
        Dim liTemp As Integer = 10
        Dim sNewDBName As String = ""
        Dim sNewPsPath As String = ""
        Dim oZip As Zip.clsZip = Nothing
        Dim oSD As clsSicherungsSatzConfig = Nothing
        Dim oClientData As DataSet = Nothing
        Dim tblClient As DataTable = Nothing
        Dim fiAutorun As IO.FileInfo = Nothing

        RestoreSucceded = False
        bIstX5Mandant = False
        bForceOverWrite = False

        ' The log is started before StartBackup, so this is its first entry for the run.
        AddLog("Start der Rücksicherung")
        Try
            RaiseEvent StartBackup()
            RaiseEvent Progress(1, 2, "Prüfen der Wiederherstellungseinstellungen")
            ' ==================================================================
            ' Wiederherstellungsvorgang starten
            ' ==================================================================
            AddLog("  Prüfen der Wiederherstellungseinstellungen")
            ' Config is used here and moConfig elsewhere; both refer to the same object once the
            ' constructor has run.
            If IO.File.Exists(Config.BackupPath) <> True Then
                AddLog("    Datei zur Wiederherstellung ist nicht vorhanden")
                Throw New Exception("Datei zur Wiederherstellung ist nicht vorhanden!")
            Else
                AddLog("    Datei zur Wiederherstellung gefunden")
            End If
            AddLog("")
            AddLog("  Prüfe wiederherzustellende Dateien")
            'Eine Liste der zu bearbeitenden Sicherungssätze soll abgearbeitet werden

            Dim iFilesDone As Integer = -1
            ' First pass, for logging only. bIstX5Mandant becomes True as soon as any set names a
            ' database backup or a documents archive.
            For Each oSD In moRestorConfig.FilesToRestore
                liCount += 1 'Zähler für meldungen
                If oSD.Backupname.Length <> 0 Then
                    bIstX5Mandant = True
                End If
                If oSD.Printserver.Length <> 0 Then
                    bIstX5Mandant = True
                End If
                AddLog("    Datenblock " & liCount & ": ")
                AddLog("      Mandantname: " & oSD.Mandantenname)
                AddLog("      DB Backup:" & oSD.Backupname)
                AddLog("      Dokumente Backup" & oSD.Printserver)
                AddLog("    -------------")
            Next

            ' The flag is then replaced by the server check, so a server that cannot be reached
            ' ends the run through the Else branch below, which throws.
            RaiseEvent Progress(2, 2, "Prüfen der Wiederherstellungseinstellungen")
            ' Prüfen ob die angegebenen Daten korrekt sind
            If bIstX5Mandant = True Then
                'prüfen ob der DB Server der X5 Datenbank korrekt angegeben ist
                bIstX5Mandant = X5Backup.clsServerInfo.CheckServer(moRestorConfig.DBServer, moRestorConfig.DBUser, moRestorConfig.DBPasswort)
            End If

            'Die Werte sind ok, die Wiederherstellung kann beginnen
            If bIstX5Mandant = True Then
                AddLog("")
                AddLog("")
                liCount = 0
                ' ArchivFiles is created here and then again at the start of each pass of the loop
                ' below.
                If moConfig.AutoClientKonfiguration Then
                    ArchivFiles = New ArrayList
                End If
                'Sichern und Wiederherstellen der X5 Installation
                For Each oSD In moRestorConfig.FilesToRestore
                    AddLog("Wiederherstellungsvorgang Mandant: " & oSD.Mandantenname)
                    iFilesDone += 1
                    ' Progress uses three steps per client: a start step, a step after extraction
                    ' and a step after the database. iFilesDone starts at -1, so with two clients
                    ' the maximum is 6 and the first client reports 0, 1 and 2.
                    RaiseEvent Progress(iFilesDone, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & oSD.Mandantenname)
                    oZip = New Zip.clsZip
                    AddHandler oZip.StartProgress, AddressOf ZipStart
                    AddHandler oZip.EndProgress, AddressOf ZipEnd
                    AddHandler oZip.Progress, AddressOf sendZipProgress
                    AddHandler oZip.FileProgress, AddressOf sendZipFileProgress

                    ' A fresh list for each client, so the extraction below asks for just this
                    ' client's entry.
                    ArchivFiles = New ArrayList()

                    ' An old archive holds one X5_Backup.zip for everything. A newer one holds DB
                    ' followed by the client name and .zip, matching the names BackupX5 writes.
                    If oSD.OldArchive Then
                        ArchivFiles.Add("X5_Backup.zip")
                    Else
                        ArchivFiles.Add("DB" & oSD.Mandantenname & ".zip")
                    End If

                    AddLog("  Dekomprimierung Datenbank (DB" & oSD.Mandantenname & ")")

                    iFilesDone += 1
                    RaiseEvent Progress(iFilesDone, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & oSD.Mandantenname & "(Datenbank)")
                    RestoreSucceded = False
                    ' The password is set before extraction, because the outer archive was
                    ' compressed with it when Encrypt was on.
                    If moConfig.Encrypt Then oZip.Password = CRYPPWD
                    ' RestoreSucceded is reset for each client, so after the loop it reflects only
                    ' the last client's extraction. The other-files step further down depends on
                    ' that value.
                    If oZip.DeCompressFiles(moConfig.BackupPath, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", ArchivFiles) Then
                        'Archiv konnte dekomprimiert werden
                        'Jetzt kann die Datenbank wieder hergestellt werden
                        AddLog("    Erfolgreiche Dekomprimierung der Datenbank (DB" & oSD.Mandantenname & ".zip)")
                        RestoreSucceded = True
                    Else
                        'Fehler beim Dekomprimieren aufgetreten
                        AddLog("    Fehlgeschlagene Dekomprimierung der Datenbank (DB" & oSD.Mandantenname & ".zip)")
                        AddLog("        Log:")
                        For Each strLog As String In oZip.LogFile
                            AddLog("          " & strLog)
                        Next
                        AddLog("        Log Ende---")

                        RestoreSucceded = False
                    End If

                    ' bRestorePrinterServer and sNewDBName are reset per client, so values from
                    ' the previous client do not carry over.
                    Dim bRestorePrinterServer As Boolean = False
                    sNewDBName = ""
                    If RestoreSucceded Then
                        ' For an old archive, the extracted X5_Backup.zip must exist in Dasi. If
                        ' it is missing, the whole restore is aborted with an error code.
                        If oSD.OldArchive Then
                            AddLog("    Es handelt sich um eine alte Datensicherung, ein Zwischenschritt ist erforderlich.")
                            If IO.File.Exists(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\X5_Backup.zip") <> True Then
                                'Fehler, dekomprimierung der Daten gescheitert
                                AddLog("    Fehler: die Daten aus dem alten Archiv konnten nicht dekomprimiert werden.")
                                Throw New Exception("    Fehler: die Daten aus dem alten Archiv konnten nicht dekomprimiert werden.", New Exception("101610000006"))
                            Else
                                'Zwischendatei ist erstellt
                                ArchivFiles(0) = "X5_Backup.zip"
                            End If
                        End If
                        'Datenbank wurde Dekomprimiert -> Restore kann starten
                        sNewDBName = RestoreDB(ArchivFiles(0), oSD.Mandantenname)
                        ' An empty name means RestoreDB did not restore a database. The documents
                        ' are still restored, but SetNetzwerk is only called when a database name
                        ' came back.
                        If sNewDBName.Length = 0 Then
                            'Restore fehlgeschlagen
                            bForceOverWrite = True
                            AddLog("    Die Datenbank konnte nicht wieder hergestellt werden, prüfen Sie das Protokoll!")
                        End If
                        iFilesDone += 1

                        ' Only sets that name a documents archive are restored here. A set without
                        ' one counts as done for bRestorePrinterServer.
                        If oSD.Printserver.Length > 0 Then
                            RaiseEvent Progress(iFilesDone, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & oSD.Mandantenname & "(X5 Dokumente)")
                            ' A new archive is found by its PS name. An old archive passes its own
                            ' Printserver entry as the archive name, and its folder layout is then
                            ' flattened below.
                            If oSD.OldArchive = False Then
                                sNewPsPath = RestoreX5PrintServer(oSD.Printserver, oSD.Mandantenname, "")
                            Else
                                ' Schreibt selbst den Archivnamen?
                                sNewPsPath = RestoreX5PrintServer(oSD.Printserver, oSD.Mandantenname, oSD.Printserver)
                                ' Ist der Printserver Ordner noch korrekt
                                Dim strPrintserverRoot As String = ""
                                ' The old archive's content may sit several folders deep.
                                ' GetPrintserverRoot finds the first folder holding at least five
                                ' .lst files, and everything under it is moved up into sNewPsPath.
                                strPrintserverRoot = GetPrintserverRoot(sNewPsPath)
                                ' Fehlerhafte Umlaute in Dateinamen reparieren
                                RepairNames(strPrintserverRoot)
                                ' Dateien und Ordner verschieben
                                Dim i, iAll As Integer
                                i = 0
                                ' Folders are moved before files. iAll is counted once so the
                                ' progress maximum stays fixed while the folder empties.
                                iAll = IO.Directory.GetDirectories(strPrintserverRoot).Length
                                For Each strFolder As String In IO.Directory.GetDirectories(strPrintserverRoot)
                                    Dim fii As New IO.DirectoryInfo(strFolder)
                                    AddLog("   Verschiebe Ordner von " & fii.FullName & " nach " & sNewPsPath & "\" & fii.Name)
                                    IO.Directory.Move(fii.FullName, sNewPsPath & "\" & fii.Name)
                                    RaiseEvent Progress(i, iAll, "Wiederherstellungsvorgang Printserver: " & fii.Name)
                                    i += 1
                                Next

                                ' The files loop counts and moves the loose files of the root
                                ' folder the same way.
                                i = 0
                                iAll = IO.Directory.GetFiles(strPrintserverRoot).Length
                                For Each strFile As String In IO.Directory.GetFiles(strPrintserverRoot)
                                    Dim fii As New IO.FileInfo(strFile)
                                    AddLog("   Verschiebe Datei von " & fii.FullName & " nach " & sNewPsPath & "\" & fii.Name)
                                    IO.File.Move(fii.ToString, sNewPsPath & "\" & fii.Name)
                                    RaiseEvent Progress(i, iAll, "Wiederherstellungsvorgang Printserver: " & fii.Name)
                                    i += 1
                                Next
                                ' Prüfen, ob noch ein Unterordner in diesem Pfad steht, wenn ja -> Löschen
                                Dim diff As String = ""
                                ' Removes the leftover chain of folders. For example, sNewPsPath
                                ' "...\X5PrintServer-A" with root "...\X5PrintServer-A\Daten\PS"
                                ' gives diff "\Daten\PS", then "Daten\PS", and
                                ' "...\X5PrintServer-A\Daten" is deleted recursively. An empty
                                ' diff means the root was the target itself and nothing is
                                ' deleted.
                                diff = strPrintserverRoot.Replace(sNewPsPath, "")
                                If diff.Length <> 0 Then
                                    If diff.StartsWith("\") Then diff = diff.Substring(1)
                                    If diff.Split("\").Length > 1 Then
                                        IO.Directory.Delete(sNewPsPath & "\" & diff.Split("\")(0), True)
                                    Else
                                        If diff.Split("\").Length = 1 Then
                                            IO.Directory.Delete(sNewPsPath & "\" & diff, True)
                                        End If
                                    End If
                                End If
                            End If

                            ' RestoreX5PrintServer returns the target folder path, or an empty
                            ' string when nothing was extracted, so a non-empty path counts as
                            ' restored.
                            bRestorePrinterServer = sNewPsPath <> ""
                            If bRestorePrinterServer = True And sNewDBName.Length <> 0 Then
                                ' Der X5 Mandant wurde gefunden, prüfen ob der Printserver auch gefunden wurde.
                                If oSD.Printserver.Length <> 0 Then
                                    SetNetzwerk(sNewPsPath, oSD.Mandantenname)
                                End If
                            End If
                        Else
                            bRestorePrinterServer = True
                        End If

                    End If
                    ' Collects one row per client for the USB client configuration, including
                    ' clients whose restore failed; for those, DBName stays empty.
                    If moConfig.AutoClientKonfiguration Then
                        If tblClient Is Nothing Then
                            tblClient = New DataTable("ClientConfig")
                            tblClient.Columns.Add("Mandantname", GetType(String))
                            tblClient.Columns.Add("SQLServer", GetType(String))
                            tblClient.Columns.Add("SQLUser", GetType(String))
                            tblClient.Columns.Add("SQLPW", GetType(String))
                            tblClient.Columns.Add("DBName", GetType(String))
                            tblClient.Columns.Add("Laufwerk", GetType(String))
                            tblClient.Columns.Add("UNCPath", GetType(String))
                        End If
                        Dim dr As DataRow = tblClient.NewRow
                        dr("Mandantname") = oSD.Mandantenname
                        ' Replaces only the literal "localhost", so "localhost\SQLEXPRESS" becomes
                        ' the host name followed by "\SQLEXPRESS". Any other server name is kept
                        ' as it is.
                        dr("SQLServer") = moRestorConfig.DBServer.Replace("localhost", Network.clsNetwork.GetHostName)
                        dr("DBName") = sNewDBName
                        dr("SQLUser") = moRestorConfig.DBUser
                        ' DataRow lookup by column name ignores case when no other column differs
                        ' only by case, so "sqlPW" fills the SQLPW column.
                        dr("sqlPW") = moRestorConfig.DBPasswort
                        dr("Laufwerk") = moConfig.NetzlaufwerkBuchstabe
                        dr("UNCPath") = Network.clsNetwork.GetHostName & "\X5Database"
                        tblClient.Rows.Add(dr)
                    End If

                Next

                ' ==================================================================
                ' Wiederherstellen der weiteren Dateien
                ' ==================================================================
                If RestoreSucceded = True Then
                    ' Other files are restored only when the last client's extraction succeeded
                    ' and SaveOtherFiles is on in the options.
                    If moConfig.SaveOtherFiles Then
                        oZip = New Zip.clsZip
                        AddHandler oZip.StartProgress, AddressOf ZipStart
                        AddHandler oZip.EndProgress, AddressOf ZipEnd
                        AddHandler oZip.Progress, AddressOf sendZipProgress
                        AddHandler oZip.FileProgress, AddressOf sendZipFileProgress
                        Dim bRestoreOtherFiles As Boolean
                        oZip.ZipFile = moConfig.BackupPath

                        ' Prüfen ob in diesem ZIP File eine OF.zip existiert
                        Dim listfiles As ArrayList = New ArrayList
                        Dim sFile As String
                        ' Looks for the exact entry name OF.zip among the outer archive's entries
                        ' and stops at the first match.
                        For Each sFile In oZip.Browse(oZip.ZipFile)
                            If sFile = "OF.zip" Then listfiles.Add(sFile) : Exit For
                        Next

                        'Wenn weitere Dateien existieren so diese wiederherstellen
                        If listfiles.Count <> 0 Then
                            If moConfig.Encrypt Then oZip.Password = CRYPPWD

                            ' A failed extraction is only logged; the existence check below
                            ' decides whether the restore goes on.
                            If oZip.DeCompressFiles(oZip.ZipFile, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", listfiles) = False Then
                                AddLog("Konnte die zusätzlichen (weiteren) Dateien nicht dekomprimieren.")
                            End If

                            ' The inner OF.zip is extracted into the first folder of OtherFolders
                            ' only. That archive was written with SaveOriginalPath, so the stored
                            ' paths are kept inside it.
                            If IO.File.Exists(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\OF.zip") Then
                                oZip.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\OF.zip"
                                RaiseEvent Progress(20, 100, "Wiederherstellungsvorgang 'weitere Dateien'")
                                AddLog(" Wiederherstellungsvorgang 'weitere Dateien'")
                                If moConfig.OtherFolders.Count <> 0 Then
                                    If moConfig.Encrypt Then oZip.Password = CRYPPWD
                                    bRestoreOtherFiles = oZip.DeCompress(moConfig.OtherFolders(0))
                                    If bRestoreOtherFiles Then
                                        ' ==================================================================
                                        ' Wiederherstellung der zusätzlichen Verzeichnisse war erfolgreich
                                        ' ==================================================================
                                        AddLog(" Wiederherstellungsvorgang 'weitere Dateien' erfolgreich abgeschlossen")
                                    Else
                                        ' =================================================================
                                        ' Fehler bei der Wiederherstellung der zusätzlichen Verzeichnisse
                                        ' =================================================================
                                        AddLog(" Fehler bei: Wiederherstellungsvorgang 'weitere Dateien'")

                                    End If
                                    AddLog(" Protokoll des Wiederherstellungsvorganges für 'weitere Dateien'")
                                    For Each strLog As String In oZip.LogFile
                                        AddLog("    " & strLog)
                                    Next
                                End If
                            End If
                        End If ' zip datei existenz
                    End If
                End If

                If moConfig.AutoClientKonfiguration Then
                    AddLog("USB Client Konfiguration wurde gewählt.")
                    ' The USB data is written only when AutoConfigPath already exists. The path is
                    ' joined to file names without a separator, so it must end with a backslash.
                    If IO.Directory.Exists(moConfig.AutoConfigPath) AndAlso oClientData Is Nothing Then
                        'oClientData hat nur 1 table 'ClientConfig' diesen an das DS annhängen, und schreiben.
                        oClientData = New DataSet("Client Configuration")
                        oClientData.Tables.Add(tblClient)
                        oClientData.WriteXml(moConfig.AutoConfigPath & "welrolorX5Config.xml")

                        'Client Programm kopieren
                        Dim i As Integer = 0
                        ' Every file in the application folder is copied, and an existing file of
                        ' the same name at the target is deleted first, because File.Copy without
                        ' overwrite throws. The progress maximum is the file count plus one for
                        ' the autorun step.
                        For Each sFile As String In IO.Directory.GetFiles(mstrApplicationPath)
                            fiAutorun = New IO.FileInfo(sFile)
                            If fiAutorun.Exists Then
                                If IO.File.Exists(moConfig.AutoConfigPath & New IO.FileInfo(sFile).Name) Then
                                    IO.File.Delete(moConfig.AutoConfigPath & New IO.FileInfo(sFile).Name)
                                End If
                                IO.File.Copy(sFile, moConfig.AutoConfigPath & New IO.FileInfo(sFile).Name)
                            End If
                            i += 1
                            RaiseEvent Progress(i, IO.Directory.GetFiles(mstrApplicationPath).Length + 1, "Erstelle WELROLOR X5 Client Konfiguration auf einem USB-Stick")
                        Next

                        i += 1
                        RaiseEvent Progress(i, IO.Directory.GetFiles(mstrApplicationPath).Length + 1, "Erstelle WELROLOR X5 Client Konfiguration auf einem USB-Stick")
                        'Autorun.inf erstellen
                        Dim sw As IO.StreamWriter = New IO.StreamWriter(moConfig.AutoConfigPath & "Autorun.inf")
                        ' Writes an autorun file whose open entry names the client program copied
                        ' in the loop above.
                        sw.WriteLine("[autorun]")
                        sw.WriteLine("open=""WELROLOR X5 Client.exe""")
                        sw.Close()
                    End If
                End If
            Else
                'Fehler aufgetreten, Abbruch
                Throw New Exception("Es wurden keine Dateien zur Wiederherstellung angegeben.")
            End If

        Catch ex As Exception
            ' Logs the message and the stack trace, then rethrows. The Finally block below still
            ' raises EndBackup with the current RestoreSucceded.
            AddLog("Fehler: ")
            AddLog(ex.Message)
            AddLog("Trace: " & ex.StackTrace)
            AddLog("---")
            Throw ex
        Finally
            ' Each local is only set back to Nothing; no object is closed or disposed here.
            If oZip Is Nothing = False Then
                oZip = Nothing
            End If
            If ArchivFiles Is Nothing = False Then
                ArchivFiles = Nothing
            End If
            If oSD Is Nothing = False Then
                oSD = Nothing
            End If
            If tblClient Is Nothing = False Then
                tblClient = Nothing
            End If
            If oClientData Is Nothing = False Then
                oClientData = Nothing
            End If
            If fiAutorun Is Nothing = False Then
                fiAutorun = Nothing
            End If

            ' Raised on every exit, including after an exception, so the host always gets a
            ' matching end for StartBackup.
            RaiseEvent EndBackup(RestoreSucceded)
        End Try
        ' Nothing becomes False for a Boolean, so the caller learns the real outcome from
        ' EndBackup and Log, not from the return value.
        Return Nothing
    End Function


    ''' <summary>
    ''' Depth-first search for the documents root. A folder with at least five .lst files is taken
    ''' as the root. For example, "A" with two .lst files and a subfolder "A\B" with six gives
    ''' "A\B". An empty result means no folder down the tree qualifies.
    ''' </summary>
    Private Function GetPrintserverRoot(ByVal sPrintserverpath As String) As String
        Dim sRet As String = ""
        Try
            ' The folder passed in is checked first, so it wins over any of its subfolders.
            If IO.Directory.GetFiles(sPrintserverpath, "*.lst").Length < 5 Then
                'Roots suchen in dem es Mehr Listen geben könnte, diesen aber dann als Root anerkennen wenn die directory dort aufhört
                For Each sDir As String In IO.Directory.GetDirectories(sPrintserverpath)
                    If IO.Directory.GetFiles(sDir, "*.lst").Length < 5 Then
                        sRet = GetPrintserverRoot(sDir)
                    Else
                        sRet = sDir.ToString
                    End If
                    ' The first subfolder that yields a root ends the search; later siblings are
                    ' not visited.
                    If sRet.Length <> 0 Then Exit For
                Next
            Else
                sRet = sPrintserverpath
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' Renames files whose names contain the three replacement characters listed here, turning them
    ''' into ä, Ü and ü. Subfolders are processed first, through recursion. Each rename is a copy to
    ''' the new name followed by a delete of the old file.
    ''' </summary>
    Private Sub RepairNames(ByVal sprintserverpath As String)
        RaiseEvent Progress(0, 100, "Reparatur der Dateinamen...bitte haben Sie ein Moment Geduld")
        For Each s As String In IO.Directory.GetDirectories(sprintserverpath)
            RepairNames(s)
        Next
        For Each f As String In IO.Directory.GetFiles(sprintserverpath)
            ' Or tests all three characters; a file is handled when its full path contains any of
            ' them.
            If f.Contains("õ") Or f.Contains("▄") Or f.Contains("³") Then
                AddLog("Reparatur Datei von " & f & " nach " & f.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                RaiseEvent Progress(0, 100, "Reparatur Datei von " & f & " nach " & f.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                ' File.Copy without overwrite throws when the repaired name already exists; that
                ' exception leaves this method and reaches RestoreIt.
                IO.File.Copy(f, f.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                IO.File.Delete(f)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares network access to a restored documents folder. The parent folder is shared as
    ''' X5Database, and a drive letter is mapped to that share when the letter is free. The
    ''' resulting path is stored for the client with this name. Every exception ends in a message
    ''' box here, so RestoreIt goes on with the next client.
    ''' </summary>
    Private Sub SetNetzwerk(ByVal sPrintserverPath As String, ByVal Mandantname As String)
        Dim sPsTemp As String = ""
        Dim bDriveExist As Boolean = False
        Try
            ' Einrichten der Freigebenen Ordner für Welrolor X5 Printserver
            If sPrintserverPath.Length <> 0 Then
                RaiseEvent Progress(5, 10, "Erstelle Freigaben")

                Dim diNewPrintServerPath As IO.DirectoryInfo = New IO.DirectoryInfo(sPrintserverPath)

                Dim bExist As Boolean = False
                'Shares löschen, die schon existent sind
                AddLog("Versuche Mandantenpfad für das Netzwerk vorzubereiten")
                AddLog("Physikalischer Mandantenpfad: " & sPrintserverPath)
                ' The share points at the parent folder, so all documents folders named
                ' X5PrintServer-<name> sit under one share.
                If diNewPrintServerPath.Parent Is Nothing = False Then

                    AddLog("  Prüfe ob die Freigabe für den Ordner X5Database vorhanden ist")
                    ' An existing X5Database share with another path is removed before ShareFolder
                    ' creates it for this parent. When the path already matches, the share is
                    ' kept.
                    For Each dr As DataRow In Network.clsNetwork.GetShared(Network.clsNetwork.GetHostName).Select("Name LIKE 'X5database'")
                        AddLog("    Freigabe vorhanden: " & dr("Path"))
                        If Not dr("Path") = diNewPrintServerPath.Parent.FullName Then
                            AddLog("  Freigabe ist nicht die anzulegende Freigabe, vorhandene Freigabe wird entfernt!")
                            Network.clsNetwork.DeleteShare("X5Database")
                        Else
                            AddLog("  Freigabe ist schon vorhanden..")
                        End If
                    Next

                    Network.clsNetwork.ShareFolder(diNewPrintServerPath.Parent.FullName, "X5Database", "")
                End If

                ' Darf das Laufwerk gesetzt werden
                AddLog("Prüfe ob Laufwerk " & moConfig.NetzlaufwerkBuchstabe & ":\ schon vorhanden ist.")
                ' Looks for the drive letter from the settings among the network drives. A match
                ' means the letter is already in use, and no new mapping is made.
                For Each di As IO.DriveInfo In WELROLOR.Tools.clsPath.GetNetworkHDD()
                    If di.Name = moConfig.NetzlaufwerkBuchstabe & ":\" Then
                        bDriveExist = True
                    End If
                Next

                ' With a new mapping, the stored path goes through the drive letter, for example
                ' "Z:\X5PrintServer-Filiale". Otherwise the local path is stored.
                If bDriveExist = False Then
                    AddLog("Netzlaufwerk wird angelegt:")
                    AddLog("  Laufwerksbuchstabe " & moConfig.NetzlaufwerkBuchstabe)
                    AddLog("  Freigabe \\" & Network.clsNetwork.GetHostName & "\X5database")
                    Network.clsNetwork.MapNetworkDevice(moConfig.NetzlaufwerkBuchstabe, "\\" & Network.clsNetwork.GetHostName & "\X5database")
                    ' Der PrintserverPfad muss schon angepasst werden
                    sPsTemp = moConfig.NetzlaufwerkBuchstabe & ":\X5PrintServer-" & Mandantname
                Else
                    sPsTemp = sPrintserverPath
                    AddLog("Laufwerk " & moConfig.NetzlaufwerkBuchstabe & ":\ existiert schon, die Laufwerksverknüpfung kann nicht angelegt werden!")
                End If


                ' ==================================================================
                ' Den Mandant X5Dokumentenpfad Einstellen!
                ' ==================================================================
                AddLog("")
                AddLog("Laufwerk wird nun fest in die Datenbank geschrieben")
                AddLog("  Suche den angelegten Mandanten")
                ' Only the first client whose name matches exactly is updated; Exit Sub skips any
                ' later rows.
                For Each dr As DataRow In X5Backup.clsX5MandantenInfo.GetX5Mandanten(Nothing).Rows
                    If dr("Mandantenname") = Mandantname Then
                        'Hier kann die X5 Funktion zum eingeben der PSP-Daten gestartet werden
                        AddLog("  Mandant '" & dr("mandantenname") & "' gefunden, ID: " & dr("ID"))
                        ' The client's ID comes from the table's ID column, converted with CInt.
                        X5Backup.clsX5MandantenInfo.SetPrintserverPathFromMandant(CInt(dr("ID")), sPsTemp)
                        For Each sErr As String In X5Backup.clsX5MandantenInfo.Errors
                            AddLog("    " & sErr)
                        Next
                        Exit Sub
                    End If
                Next

            Else
                AddLog("Anscheinend wurde der Printserver nicht korrekt wieder hergestellt. Mandant = " & Mandantname)
            End If

        Catch ex As Exception
            ' Shown to the user instead of being rethrown, so SetNetzwerk never passes an
            ' exception on to its caller.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Decompresses the per-client archive that RestoreIt extracted into Dasi, then restores each
    ''' .bak file found there through RestoreX5DB. It asks the host whether an existing client with
    ''' the same name is overwritten or added as a second one. It returns the database name from the
    ''' last restore, or "" when decompression fails.
    ''' </summary>
    Private Function RestoreDB(ByVal BackupFile As String, ByVal Mandantenname As String) As String
        Dim strRet As String = ""
        Dim bOverWriteMandant As Boolean
        Dim oZip As Object

        oZip = New Zip.clsZip
        bOverWriteMandant = True
        Dim anwo As Object
        Dim DBErfolg As Boolean = False
        Dim sDBName As String = ""
        Try
            ' oZip is declared As Object, so the members used on it are bound at run time.
            oZip.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\" & BackupFile
            AddLog("    Dekomprimierung Datenbank (" & BackupFile & ")")

            If moConfig.Encrypt Then oZip.Password = CRYPPWD
            ' Extracts into the same Dasi folder, so the .bak files end up next to the archives.
            If Not oZip.DeCompress(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi") Then
                AddLog("      Dekomprimierung Datenbank (" & BackupFile & ") ist Fehlgeschlagen!")
                AddLog("      Weiterführende Meldungen:")
                For Each meldung As String In oZip.LogFile
                    AddLog(meldung)
                Next
                AddLog("----")
                ' Leaves the Try early; the Finally still runs and the empty strRet is returned.
                Exit Try

            Else
                'Zurücksichern der Datenbank
                ' ==================================================================
                ' Wiederherstellung der Datenbank
                ' ==================================================================

                For Each sFile As String In IO.Directory.GetFiles((WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\").Replace("\\", "\"), "*.bak")
                    ' Set inside the loop, so the no-backup message below can only show up for a
                    ' file that was found.
                    DBErfolg = True
                        ' Prüfen nach Dateien um zum Mandanten zu gelangen
                        For Each oRowX5 As DataRow In X5Backup.clsX5MandantenInfo.GetX5Mandanten(Nothing).Select("Mandantenname LIKE '" & Mandantenname.Replace("'", "''") & "'")
                            ' The Select uses LIKE with doubled single quotes, so a name such as
                            ' O'Neil becomes O''Neil in the filter. The exact comparison then
                            ' keeps only rows whose name is identical.
                            If oRowX5("Mandantenname") = Mandantenname Then
                                ' ==================================================================
                                ' Mandant erstellen
                                ' ==================================================================
                                anwo = Nothing
                            AddLog("     Benutzerfrage: Ein Mandant mit dem Namen: " & Mandantenname & " existiert schon, soll ein 2. angelegt werden 'Ja' oder soll dieser Mandant überschrieben werden 'Nein'" & Environment.NewLine & "Sollten Sie sich nicht sicher sein, empfehlen wir 'Ja' zu wählen, um ein 2. Mandanten anzulegen.")
                            RaiseEvent Message("Ein Mandant mit dem Namen: " & Mandantenname & " existiert schon, soll ein 2. angelegt werden 'Ja' oder soll dieser Mandant überschrieben werden 'Nein'" & Environment.NewLine & "Sollten Sie sich nicht sicher sein, empfehlen wir 'Ja' zu wählen, um ein 2. Mandanten anzulegen.", anwo)
                                ' No overwrites the existing client. Yes gives a new name. Any
                                ' other answer leaves bOverWriteMandant at its starting value
                                ' True.
                                If anwo = MsgBoxResult.No Then
                                AddLog("       ->User: Mandant soll überschrieben werden")
                                bOverWriteMandant = True
                                'Mandant überschreiben
                                Exit For
                                ElseIf anwo = MsgBoxResult.Yes Then
                                AddLog("       ->User: Es soll ein 2. Mandant angelegt werden")
                                bOverWriteMandant = False
                                ' The new name gets the count of matching clients appended. For
                                ' example, "Filiale" with one existing match becomes "Filiale1".
                                Mandantenname = Mandantenname & X5Backup.clsX5MandantenInfo.GetX5Mandanten(Nothing).Select("Mandantenname LIKE '" & Mandantenname.Replace("'", "''") & "'").Length
                                'Mandanten duplizieren
                                AddLog("      Restore Logging:")
                                For Each ErrMeld As String In X5Backup.clsX5MandantenInfo.Errors
                                    AddLog("        " & ErrMeld)
                                Next
                                AddLog("      Restore Logging End")
                                    Exit For
                                End If
                            End If
                        Next
                    ' DBErfolg was set True at the top of this same loop, so within it this test
                    ' is False for every file.
                    If DBErfolg = False Then
                        'Keine zu restoreringende Dateien gefunden
                        AddLog("      Konnte keine entpackten Datenbanksicherungen finden( in " & WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\).")
                        AddLog("      ->Prüfen Sie ihre Datensicherung!")
                    End If
                    AddLog("      Starte Rücksicherung für Mandant:")
                    AddLog("       Pfad der Backupdatei: " & sFile)
                    AddLog("       Name des zu erstellenden Mandanten: " & Mandantenname)
                    AddLog("       Server: " & moRestorConfig.DBServer)

                    ' The restore gets the possibly renamed client name and the overwrite choice
                    ' made above.
                    sDBName = X5Backup.clsX5MandantenInfo.RestoreX5DB(sFile, Mandantenname, moRestorConfig.DBServer, moRestorConfig.DBUser, moRestorConfig.DBPasswort, bOverWriteMandant)

                    ' A non-zero Length counts as True. strRet is then set from the catalog column
                    ' of the first matching client, but it is replaced by sDBName once the loop
                    ' ends.
                    If sDBName.Length Then
                        For Each oRowX5 As DataRow In X5Backup.clsX5MandantenInfo.GetX5Mandanten(Nothing).Select("Mandantenname LIKE '" & Mandantenname.Replace("'", "''") & "'")
                            strRet = oRowX5("catalog")
                            Exit For
                        Next
                        AddLog("Datenrücksicherung Mandant " & Mandantenname & " erfolgreich")
                    Else
                        AddLog("Datenrücksicherung Mandant " & Mandantenname & " nicht erfolgreich")
                    End If

                    For Each sErrMsg As String In X5Backup.clsX5MandantenInfo.Errors
                        AddLog("  " & sErrMsg)
                    Next

                    ' The shared Errors list is emptied after logging, so entries from this file
                    ' are not logged again for the next file.
                    For i As Integer = X5Backup.clsX5MandantenInfo.Errors.Count - 1 To 0 Step -1
                        X5Backup.clsX5MandantenInfo.Errors.RemoveAt(i)
                    Next
                    ' Each .bak file is deleted once restored, so it is not picked up by a later
                    ' call.
                    IO.File.Delete(sFile)
                Next
                ' ==================================================================
                strRet = sDBName
            End If

        Catch ex As Exception
            AddLog(ex.Message)
        Finally
            oZip = Nothing
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Restores one documents archive in two stages. First the named entry, PS followed by the
    ''' client name and .zip, or ForceArchiveName, is extracted from the backup into Dasi. Then that
    ''' inner archive is decompressed into the client's X5PrintServer folder under
    ''' GemeinsameDokumente. Errors are logged and not thrown.
    ''' </summary>
    Private Function RestoreX5PrintServer(ByVal Printserver As String, ByVal MandantenName As String, Optional ByVal ForceArchiveName As String = "") As String
        Dim Files As ArrayList
        Dim oZip As Zip.clsZip = New Zip.clsZip
        Dim sZipFile As String = ""
        Try
            If Printserver.Length <> 0 Then ' Textdateien und Verzeichnisse
                AddLog("Stelle Dokumentenordner wieder her (Mandant: " & MandantenName & ")")

                Files = New ArrayList
                ' An old archive passes its own entry name here; a new one uses the PS naming that
                ' BackupX5 writes.
                If ForceArchiveName.Length = 0 Then
                    Files.Add("PS" & MandantenName & ".zip")
                Else
                    Files.Add(ForceArchiveName)
                End If

                AddLog("  Prüfe nach erforderlichen Ordnern")
                If IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente) = True Then
                    AddLog("    Gemeinsame Dokumenteordner vorhanden.")
                    AddLog("    Prüfe auf WELROLOR Printserverordner.")
                    ' Creates the folder chain one level at a time: Welrolor first, then
                    ' X5PrintServer-<name>.
                    If IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor") = False Then
                        AddLog("      Nicht vorhanden, versuche Ordner zu erstellen.")
                        IO.Directory.CreateDirectory(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor")
                        AddLog("        Erstellen erfolgreich.")
                    End If
                    AddLog("    Prüfe nach Printserverordner für Mandant (" & WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName & ").")
                    If IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName) = False Then
                        AddLog("      Nicht vorhanden, versuche Ordner zu erstellen.")
                        IO.Directory.CreateDirectory(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName)
                        AddLog("        Erstellen erfolgreich.")

                    End If
                    If IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName) = True Then
                        AddLog("    Zurücksichern von X5 Dokumenten.")
                        If moConfig.Encrypt Then oZip.Password = CRYPPWD
                        ' The first clsZip has no progress handlers; only the second one, which
                        ' decompresses the inner archive, reports progress.
                        If oZip.DeCompressFiles(moConfig.BackupPath, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", Files) = True Then
                            'Zippen war Erfolgreich
                            oZip = New Zip.clsZip

                            AddHandler oZip.StartProgress, AddressOf ZipStart
                            AddHandler oZip.EndProgress, AddressOf ZipEnd
                            AddHandler oZip.Progress, AddressOf sendZipProgress
                            AddHandler oZip.FileProgress, AddressOf sendZipFileProgress

                            AddLog("      Zwischendatei erfolgreich wieder hergestellt.")
                            ' Points at the inner archive that was just extracted to Dasi.
                            oZip.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\" & Files(0)

                            sZipFile = WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName
                            If moConfig.Encrypt Then oZip.Password = CRYPPWD

                            ' sZipFile is set before this call, so the target folder path is
                            ' returned even when the inner decompression fails.
                            If oZip.DeCompress(sZipFile) Then
                                AddLog("      X5 Dokumenteordner für Mandant '' erfolgreich wieder hergestellt.")
                                AddLog("        Log:")
                                For Each sLogline As String In oZip.LogFile
                                    AddLog("          " & sLogline)
                                Next
                                AddLog("        Log Ende---")
                            Else
                                AddLog("      X5 Dokumenteordner für Mandant '' konnte nicht wieder hergestellt werden.")
                                AddLog("        Log:")
                                For Each sLogline As String In oZip.LogFile
                                    AddLog("          " & sLogline)
                                Next
                                AddLog("        Log Ende---")
                            End If

                        Else
                            AddLog("      Zwischendatei konnte nicht wieder hergestellt werden.")
                            AddLog("        Log:")
                            For Each sLogline As String In oZip.LogFile
                                AddLog("          " & sLogline)
                            Next
                            AddLog("        Log Ende---")
                        End If
                    End If
                Else
                    AddLog("    Gemeinsame Dokumentenordner nicht vorhanden. Vorgang kann nicht abgeschlossen werden.")
                End If
            End If

        Catch ex As Exception
            AddLog("Fehler:")
            AddLog(ex.Message)
            AddLog("Trace:")
            AddLog(ex.StackTrace)
        End Try
        ' The result is empty when Printserver is empty, when GemeinsameDokumente is missing, when
        ' the outer extraction fails, or when an exception is caught.
        Return sZipFile
    End Function

    ''' <summary>
    ''' Only X5ProPlus is checked; for any other value the result stays False.
    ''' </summary>
    Public Function SearchForRestoreServer(ByVal oRestorConf As clsRestoreConfig, Optional ByVal WELROLORProgramm As eProgramm = eProgramm.X5ProPlus) As Boolean
        Dim bRet As Boolean = False
        Try

            If WELROLORProgramm = eProgramm.X5ProPlus Then
                bRet = X5Backup.clsServerInfo.CheckServer(oRestorConf.DBServer, oRestorConf.DBUser, oRestorConf.DBPasswort)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Packs every existing folder from OtherFolders into OF.zip in TemporaererPfad, keeping the
    ''' original paths. It also writes of.conf, which lists the folders that were included; missing
    ''' folders are only logged. It returns True when no folders are configured as well; failures
    ''' are thrown.
    ''' </summary>
    <System.ComponentModel.Description("Speichern von sonstigen Dateien")> _
    Private Function SaveOtherFiles(ByVal TemporaererPfad As String) As Boolean
        Dim dtOF As New DataSet("OtherFiles")
        Dim dtOtherFiles As DataTable = Nothing
        Dim fiOF As IO.DirectoryInfo
        Dim oZip As Zip.clsZip
        Try
            'Prüfen ob sonstige Dateien angegeben wurden,
            If moConfig.OtherFolders.Count <> 0 Then
                'Falls ja, dann prüfen ob diese vorhanden sind

                fiOF = New IO.DirectoryInfo(TemporaererPfad)
                If fiOF.Exists = False Then fiOF.Create()

                If dtOtherFiles Is Nothing Then
                    dtOtherFiles = New DataTable("OtherFiles")
                    dtOtherFiles.Columns.Add("Directory", GetType(String))
                End If
                oZip = New Zip.clsZip()
                AddHandler oZip.StartProgress, AddressOf ZipStart
                AddHandler oZip.EndProgress, AddressOf ZipEnd
                AddHandler oZip.Progress, AddressOf sendZipProgress
                AddHandler oZip.FileProgress, AddressOf sendZipFileProgress

                For Each strFolder As String In moConfig.OtherFolders
                    Dim fiOfCheck As New IO.DirectoryInfo(strFolder)
                    ' Only folders that exist are added to the archive and to of.conf, so the list
                    ' matches what was packed.
                    If fiOfCheck.Exists Then
                        oZip.AddDirectory(strFolder, True, False)
                        Dim dr As DataRow = dtOtherFiles.NewRow
                        dr("Directory") = fiOfCheck.FullName
                        dtOtherFiles.Rows.Add(dr)
                    Else
                        AddLog(" Pfad " & fiOfCheck.FullName & " konnte nicht gefunden werden.")
                    End If
                Next
                'In das Temporäre Verzeichnis speichern
                AddLog("Komprimiere sonstige Dateien")
                If moConfig.Encrypt Then oZip.Password = CRYPPWD
                ' SaveOriginalPath is needed on restore, where OF.zip is decompressed with its
                ' stored paths.
                oZip.SaveOriginalPath = True
                oZip.ZipFile = fiOF.FullName & "\OF.zip"
                ' Das Kennwort ebenso setzen
                If moConfig.Encrypt Then oZip.Password = CRYPPWD
                ' The first error stops the compression; together with Compress this makes a
                ' failure end the backup through the rethrow below.
                oZip.AbortOnError = True
                oZip.Compress()

                If dtOtherFiles Is Nothing = False Then
                    dtOF = New DataSet("OtherFiles")
                    dtOF.Tables.Add(dtOtherFiles)
                    dtOF.WriteXml(TemporaererPfad & "\of.conf")
                End If

            End If
            ' Assigning to the function name sets the return value; reaching this line means no
            ' exception was thrown.
            SaveOtherFiles = True
        Catch ex As Exception
            Throw ex
        Finally
            oZip = Nothing
            fiOF = Nothing
        End Try
    End Function

    ''' <summary>
    ''' An archive counts as a backup file as soon as any entry name contains ".conf" or ".job". If
    ''' no entry matches, the function returns its default, False.
    ''' </summary>
    <System.ComponentModel.Description("Prüft ob die angegebene Datei eine Backupdatei von WELROLOR Data ist")> _
    Public Function CheckBackupFile(ByVal sFilename As String) As Boolean
        Dim bRet As Boolean

        Dim oZip As Zip.clsZip
        Try
            'Prüfe Datei, diese muss nur existieren -> damit ist es eine WELROLOR Backatool Datei
            oZip = New Zip.clsZip
            AddLog("Prüfe Archive:" & sFilename)

            For Each File As String In oZip.Browse(sFilename)
                ' The same ".conf" test appears twice in the condition; the result depends only on
                ' the ".conf" and ".job" tests.
                If File.Contains(".conf") Or File.Contains(".conf") Or File.Contains(".job") Then
                    Return True
                End If
            Next

        Catch ex As Exception
            AddLog("Beim Prüfen des Archives(" & sFilename & ") ist ein Fehler aufgetreten: " & ex.Message)
            Throw ex
        Finally
            oZip = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the restore sets stored in the archive at BackupPath. The .conf and .job entries are
    ''' extracted into TemporaererPfad after that folder has been cleared. Each .conf except of.conf
    ''' becomes one clsSicherungsSatzConfig, and each .job becomes an old-format set. It returns an
    ''' empty array when nothing loads, and throws when the archive has no such entries.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten der Konfiguration aus der Backupdatei")> _
    Public Function GetConfigFromFile(ByVal TemporaererPfad As String) As clsSicherungsSatzConfig()
        Dim oZip As Zip.clsZip
        Dim al As ArrayList = Nothing
        Dim list As ArrayList = Nothing
        Dim cfg As clsSicherungsSatzConfig = Nothing
        Dim dtConf As IO.DirectoryInfo
        Dim bNewFormat As Boolean = False
        Try
            oZip = New Zip.clsZip
            'Suchen der Konfiguriations Daten
            AddLog("Suche Konfigurationsdateien")
            For Each sFile As String In oZip.Browse(moConfig.BackupPath)

                ' Entry names are compared by substring, so any entry containing ".conf", of.conf
                ' included, is listed for extraction.
                If sFile.Contains(".conf") Or sFile.Contains(".conf") Or sFile.Contains(".job") Then
                    AddLog("Konfiguration gefunden für Mandant: " & sFile.Replace(".conf", ""))
                    If list Is Nothing Then
                        list = New ArrayList
                    End If
                    list.Add(sFile)
                    If sFile.Contains(".job") Then bNewFormat = True
                End If
            Next
            ' An archive with no config entries is rejected with an error code.
            If list Is Nothing Then Throw New Exception("Das ausgewählte Archiv ist kein WELROLOR Datensicherungsarchiv!", New Exception("101600003003"))
            If list.Count = 0 Then Exit Try

            'Temporären Zielordner anlegen
            dtConf = New IO.DirectoryInfo(TemporaererPfad)
            If dtConf.Exists = False Then
                AddLog("Erstelle Temporären Ordner")
                dtConf.Create()
                AddLog("Temporärer Ordner erstellt")
            Else
                AddLog("Temporärer Ordner vorhanden")
                ' Earlier files in the temp folder are removed, so the .conf scan below only sees
                ' this archive's files.
                For Each fi As IO.FileInfo In dtConf.GetFiles
                    If fi.Exists Then
                        AddLog("  Entferne Datei: " & fi.Name)
                        fi.Delete()
                    End If
                Next
                AddLog("Temporärer Ordner ist leer")
            End If

            dtConf = New IO.DirectoryInfo(TemporaererPfad)
            If dtConf.Exists = True Then

                'Dekomprimieren der gefundenen Konfigurationsdateien
                If moConfig.Encrypt Then oZip.Password = CRYPPWD
                ' A failed extraction throws the "archive damaged" exception with its own code.
                If oZip.DeCompressFiles(moConfig.BackupPath, TemporaererPfad, list) = True Then
                    For Each fi As IO.FileInfo In dtConf.GetFiles("*.conf")
                        ' of.conf lists the other-files folders, not a client, so it is skipped
                        ' here; GetConfigOFFromFile reads it.
                        If fi.Name <> "of.conf" Then
                            cfg = New clsSicherungsSatzConfig
                            If cfg.Load(fi.FullName) Then
                                'Erfolgreich geladen
                                If al Is Nothing Then al = New ArrayList
                                al.Add(cfg)
                            Else
                                'fehler beim laden der Datei
                            End If
                        End If
                    Next

                    'Auslesen der neuen .job Dateien
                    Dim tConfig As clsOption
                    ' Each .job file is read through clsOption and turned into a set flagged
                    ' OldArchive, which RestoreIt handles with X5_Backup.zip.
                    For Each fi As IO.FileInfo In dtConf.GetFiles("*.job")
                        tConfig = New clsOption
                        If tConfig.LoadOptions(fi.FullName) Then
                            'Erfolgreich geladen
                            cfg = New clsSicherungsSatzConfig
                            If tConfig.SaveX5Catalog AndAlso tConfig.X5Catalogs.Count <> 0 Then
                                cfg.Backupname = tConfig.X5Catalogs(0)
                            End If
                            ' Drops the first three characters to get the client name. A name of
                            ' three characters or fewer leaves Mandantenname at its default.
                            If cfg.Backupname.Length > 3 Then
                                cfg.Mandantenname = cfg.Backupname.Substring(3)
                            End If


                            ' The old format keeps the documents in one entry, so the set points
                            ' at X5_Formulare.zip when the archive contains it.
                            For Each File As String In oZip.Browse(moConfig.BackupPath)
                                If File.Contains("X5_Formulare.zip") Then
                                    cfg.Printserver = "X5_Formulare.zip"
                                    Exit For
                                End If
                            Next

                            ' Replaced by the archive path after the name has been taken from it.
                            cfg.Backupname = moConfig.BackupPath
                            cfg.OldArchive = True
                            If al Is Nothing Then al = New ArrayList
                            al.Add(cfg)
                        Else
                            'fehler beim laden der Datei
                        End If
                    Next
                    'Nun auslesen der verfügbaren Dateien zum Wiederherstellen
                Else
                    Throw New Exception("Die Backupdatei konnte nicht entpackt werden, anscheinend ist das Archiv defekt.", New Exception("101610000004"))
                End If
            Else
                Throw New Exception("Es bestehen keine Schreibrechte auf den temporären Ordner, bitte zuerst korrigieren!", New Exception("101610000005"))
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If al Is Nothing Then al = New ArrayList
        End Try
        ' al is never Nothing here, because the Finally block creates it, so an empty array is the
        ' smallest result.
        Return al.ToArray(GetType(clsSicherungsSatzConfig))
    End Function

    ''' <summary>
    ''' Returns the folder list that SaveOtherFiles stored in of.conf inside the backup. The result
    ''' is an empty DataTable when the entry is missing, cannot be read or holds more than one
    ''' table.
    ''' </summary>
    Public Function GetConfigOFFromFile(ByVal TemporaererPfad As String) As DataTable
        Dim oZip As Zip.clsZip
        Dim sOFConf As String = ""
        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim dtConf As IO.DirectoryInfo
        Try
            oZip = New Zip.clsZip
            'Suchen der Konfiguriations Daten
            AddLog("Suche Konfigurationsdateien")
            ' The last entry whose name contains "of.conf" is the one used.
            For Each sFile As String In oZip.Browse(moConfig.BackupPath)
                If sFile.Contains("of.conf") Then
                    AddLog("Konfiguration für weitere Dateien gefunden")
                    sOFConf = sFile
                End If
            Next
            If sOFConf <> "" Then
                'Temporären Zielordner anlegen
                dtConf = New IO.DirectoryInfo(TemporaererPfad)
                If dtConf.Exists = False Then
                    AddLog("Erstelle temporären Ordner")
                    dtConf.Create()
                    AddLog("Temporärer Ordner erstellt")
                End If

                dtConf = New IO.DirectoryInfo(TemporaererPfad)
                If dtConf.Exists = True Then
                    Dim al As ArrayList
                    'Dekomprimieren der gefundenen Konfigurationsdateien
                    al = New ArrayList()
                    al.Add(sOFConf)

                    If moConfig.Encrypt Then oZip.Password = CRYPPWD

                    ' ReadXml fills ds only when of.conf was actually extracted into
                    ' TemporaererPfad.
                    If oZip.DeCompressFiles(moConfig.BackupPath, TemporaererPfad, al) = True Then
                        For Each fi As IO.FileInfo In dtConf.GetFiles("*.conf")
                            If fi.Name = "of.conf" Then
                                ds.ReadXml(TemporaererPfad & "\of.conf")
                            End If
                        Next
                        ' One table is expected, because SaveOtherFiles writes a DataSet with
                        ' exactly one table.
                        If ds.Tables.Count = 0 Then
                            AddLog("Konfigurationsdatei konnte nicht gelesen werden")
                        ElseIf ds.Tables.Count > 1 Then
                            AddLog("Die Konfigurationsdatei scheint defekt zu sein")
                        ElseIf ds.Tables.Count = 1 Then
                            dt = ds.Tables(0)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If dt Is Nothing Then dt = New DataTable
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Builds dasi.zip in the Dasi temp folder. For each selected catalog, the database is saved
    ''' and compressed into DB followed by the client name and .zip. Each documents folder is
    ''' compressed into PS followed by the client name and .zip. A .conf file is written per set,
    ''' the other files are added, and all .zip and .conf files are merged. The result is the
    ''' SaveOtherFiles result, which is False on the licence path.
    ''' </summary>
    <System.ComponentModel.Description("Sichern von X5 Datenbanken und Printservern")> _
    Private Function BackupX5(ByVal TemporaererPfad As String)
        Dim oZip As Zip.clsZip = New Zip.clsZip
        Dim oConfigList As ArrayList = New ArrayList
        Dim dtConf As IO.DirectoryInfo
        Dim fiConf As IO.FileInfo
        Dim bZipCreated As Boolean = False
        Dim oCFG As clsSicherungsSatzConfig = Nothing
        Dim OtherFilesLoaded As Boolean = False
        Dim Retvalue As Boolean = False
        Dim j As Integer = 0
        Dim fnpPs As clsSicherungsSatzConfig
        Dim liCounter As Integer = 0
        Dim FormularPath As Boolean
        Dim sLogInfo As String = ""

        Try
            AddLog("Starte Backup von X5")
            ' Without a full licence, no data is touched: the host gets a message and
            ' EndBackup(True), and False comes back.
            If CheckBackupAssistLizenz("WELROLOR X5", "") = eLizenz.Vollversion Then
                dtConf = New IO.DirectoryInfo(TemporaererPfad)
                If dtConf.Exists = False Then
                    AddLog("Erstelle temporären Pfad")
                    dtConf.Create()
                Else
                    AddLog("Temporärer Pfad ist vorhanden")
                    ' Files left from an earlier run are deleted, so the final merge only picks up
                    ' this run's archives.
                    For Each s As String In IO.Directory.GetFiles(dtConf.FullName)
                        If IO.File.Exists(s) Then
                            AddLog(" Entferne vorhandene Datei" & s)
                            IO.File.Delete(s)
                        End If
                    Next
                End If
                AddLog("")
                'Das .NET Temporäre Verzeichnis nutzen
                dtConf = New IO.DirectoryInfo(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
                If dtConf.Exists Then
                    liCounter = 0
                    AddLog("Sichere ausgewählte Datenbanken")
                    RaiseEvent Progress(1, 4, "Sichern der Datenbanken (je nach Datenbank, kann dieser Vorgang einige Minuten dauern)")
                    For Each DBNr As Integer In moConfig.X5Catalogs
                        RaiseEvent Progress(1, 4, "Sichern der Datenbanken " & liCounter + 1 & " von " & moConfig.X5Catalogs.Count & " (je nach Datenbank, kann dieser Vorgang einige Minuten dauern)")
                        AddLog("  Erstelle Backup von Datenbank " & X5Backup.clsX5MandantenInfo.GetMandantenName(DBNr))
                        ' A failed save is logged with a hint that the client may live on another
                        ' machine, and no set is added for it; the loop goes on with the next
                        ' catalog.
                        If X5Backup.clsX5MandantenInfo.SaveX5DB(DBNr, dtConf.FullName) Then
                            AddLog("    Sicherung Mandant " & X5Backup.clsX5MandantenInfo.GetMandantenName(DBNr) & " erfolgreich")
                            oZip = New Zip.clsZip

                            'und einen Sicherungssatz anlegen der später zu der Sicherung hinzugefügt wird.
                            oCFG = New clsSicherungsSatzConfig
                            oCFG.MandantID = DBNr
                            oCFG.Mandantenname = X5Backup.clsX5MandantenInfo.GetMandantenName(DBNr)
                            ' Backslashes in the client name become underscores because the name
                            ' is used in file names, for example "Nord\Lager" becomes
                            ' "Nord_Lager".
                            oCFG.Mandantenname = oCFG.Mandantenname.Replace("\", "_")
                            'Dateien hinzufügen, es könnten ggf. mehrere Dateien sein
                            For Each fi As IO.FileInfo In dtConf.GetFiles(X5Backup.clsX5MandantenInfo.GetDBName(DBNr) & "*.bak")
                                ' If several .bak files match, the last one decides Backupname,
                                ' and all of them go into the same zip.
                                oCFG.Backupname = fi.Name.Replace(".bak", ".zip")
                                oZip.Files.Add(fi.FullName)
                            Next
                            oConfigList.Add(oCFG)

                            AddHandler oZip.StartProgress, AddressOf ZipStart
                            AddHandler oZip.EndProgress, AddressOf ZipEnd
                            AddHandler oZip.Progress, AddressOf sendZipProgress
                            AddHandler oZip.FileProgress, AddressOf sendZipFileProgress

                            AddLog("    Komprimiere Datenbanken (" & dtConf.FullName & "\DB" & oCFG.Mandantenname & ".zip)")
                            ' The name DB followed by the client name and .zip must match what
                            ' RestoreIt asks for when extracting.
                            oZip.ZipFile = dtConf.FullName & "\DB" & oCFG.Mandantenname & ".zip"
                            bZipCreated = False
                            If moConfig.Encrypt Then oZip.Password = CRYPPWD
                            bZipCreated = oZip.Compress
                            AddLog("      Compress DB = " & bZipCreated)
                            If bZipCreated = False Then
                                AddLog("    Fehlerlog Komprimierung:")
                                For Each sMsg As String In oZip.LogFile
                                    AddLog("      " & sMsg)
                                Next
                                AddLog("    ------")
                            End If
                            ' Success is judged by the file existing, not by the Compress result,
                            ' which is only logged.
                            If IO.File.Exists(dtConf.FullName & "\DB" & oCFG.Mandantenname & ".zip") = True Then
                                AddLog("    Datenbank erfolgreich komprimiert")
                            Else
                                ' Daten in einer Variable zusammenfassen
                                sLogInfo = ""
                                For Each sMsg As String In oZip.LogFile
                                    ' Fehlermeldung zusammenfassen
                                    sLogInfo = sLogInfo & Environment.NewLine & sMsg
                                Next
                                AddLog("    Beim Komprimieren der Datenbank ist ein Fehler aufgetreten.")
                                AddLog("      " & sLogInfo)
                                AddLog("----------")
                            End If
                            For Each sMsg As String In oZip.LogFile
                                AddLog("      " & sMsg)
                            Next
                            'Datei im temporären Verzeichnis wieder löschen
                            For Each fi As IO.FileInfo In dtConf.GetFiles("*.bak")
                                If fi.Exists Then
                                    AddLog("      Entferne Temporäre Datei: " & fi.Name)
                                    fi.Delete()
                                End If
                            Next
                            AddLog("    Komprimieren der Datenbanken beendet")
                        Else
                            'Fehler beim Sichern der Datenbank
                            oCFG = New clsSicherungsSatzConfig
                            oCFG.MandantID = DBNr
                            oCFG.Mandantenname = X5Backup.clsX5MandantenInfo.GetMandantenName(DBNr)
                            oCFG.Mandantenname = oCFG.Mandantenname.Replace("\", "_")
                            AddLog("  Mandant " & DBNr & "(" & oCFG.Mandantenname & ") konnte nicht gesichert werden.. es ist möglich, dass sich der Mandant nicht auf diesem Rechner befindet!")
                        End If
                        liCounter += 1
                    Next

                End If
                AddLog("")
                'Printserverpath sichern
                'Jede Printserverspath checken ob schon in dem fnp enthalten, wenn nicht, neuen erstellen
                AddLog("Komprimiere Formularpfade")
                RaiseEvent Progress(2, 4, "Archiviere Formularpfade")
                If moConfig.Printserver.Rows.Count = 0 Then
                    AddLog("   Keine Formulare zum Komprimieren angegeben!")
                End If
                ' Each documents row is compressed separately. A folder that is missing throws and
                ' aborts the whole backup.
                For Each PsPath As DataRow In moConfig.Printserver.Rows
                    oZip = New Zip.clsZip

                    AddHandler oZip.StartProgress, AddressOf ZipStart
                    AddHandler oZip.EndProgress, AddressOf ZipEnd
                    AddHandler oZip.Progress, AddressOf sendZipProgress
                    AddHandler oZip.FileProgress, AddressOf sendZipFileProgress
                    If IO.Directory.Exists(PsPath("FormularPfad")) Then
                        oZip.AddDirectory(PsPath("FormularPfad"), True, True)
                        AddLog("  Printserverordner: " & PsPath("FormularPfad"))

                        oZip.ZipFile = dtConf.FullName & "\PS" & PsPath("MandantName") & ".zip"
                        If moConfig.Encrypt Then oZip.Password = CRYPPWD
                        ' Documents use level 3; the final merge below uses level 1.
                        oZip.CompressionLevel = 3
                        oZip.Compress()
                        For Each sLogMeldung As String In oZip.LogFile
                            AddLog("    " & sLogMeldung)
                        Next
                        If IO.File.Exists(dtConf.FullName & "\PS" & PsPath("MandantName") & ".zip") Then
                            AddLog("  Mandantenformulare erfolgreich gesichert")
                        Else
                            AddLog("  FEHLER: Mandantenformulare konnten nicht gesichert werden!")
                        End If
                        AddLog("  Komprimiere Formularpfad beendet")
                        FormularPath = False
                        ' The zip name is attached to the set that has the same MandantID. The
                        ' match uses late binding, since oConfigList holds Object.
                        For j = 0 To oConfigList.Count - 1
                            If oConfigList(j).MandantID = PsPath("MandantID") Then
                                oConfigList(j).printserver = New IO.FileInfo(oZip.ZipFile).Name
                                FormularPath = True
                                Exit For
                            End If
                        Next
                        ' A documents folder without a saved database gets its own set with the
                        ' full zip path in Printserver.
                        If FormularPath = False Then
                            'Alleinstehender Pfad, die zip datei registrieren
                            fnpPs = New clsSicherungsSatzConfig
                            fnpPs.Printserver = oZip.ZipFile
                            fnpPs.Mandantenname = PsPath("MandantName").ToString
                            If oConfigList Is Nothing Then
                                oConfigList = New ArrayList
                            End If
                            oConfigList.Add(fnpPs)
                        End If
                    Else
                        AddLog("Mandantenpfad " & PsPath("FormularPfad") & " konnte nicht gefunden werden!" & Environment.NewLine _
                               & "Stellen Sie sicher, dass dieser Pfad vorhanden ist!")
                        Throw New Exception("Mandantenpfad " & PsPath("FormularPfad") & " konnte nicht gefunden werden!" & Environment.NewLine _
                               & "Stellen Sie sicher, dass dieser Pfad vorhanden ist!")
                    End If
                Next

                oZip = New Zip.clsZip

                AddHandler oZip.StartProgress, AddressOf ZipStart
                AddHandler oZip.EndProgress, AddressOf ZipEnd
                AddHandler oZip.Progress, AddressOf sendZipProgress
                AddHandler oZip.FileProgress, AddressOf sendZipFileProgress
                AddLog("Zusammenfassen aller Daten")

                'Die Sicherungssätze in eine Datei speichern
                For Each Config As clsSicherungsSatzConfig In oConfigList
                    ' Each set is written as <client>.conf; these are the files GetConfigFromFile
                    ' reads back.
                    Config.save(dtConf.FullName & "\" & Config.Mandantenname & ".conf")
                Next

                ' Called after the .conf files are written and before the file lists are taken, so
                ' OF.zip and of.conf are included in the merge.
                OtherFilesLoaded = SaveOtherFiles(dtConf.FullName)

                RaiseEvent Progress(3, 4, "Zusammenfassen aller Daten")
                AddLog("  Folgende Dateien werden nun zusammengefasst:")
                ' The lists are taken before dasi.zip exists, so the merged archive does not
                ' include itself.
                For Each fi As IO.FileInfo In dtConf.GetFiles("*.zip")
                    oZip.Files.Add(fi.FullName)
                    AddLog("   - " & fi.FullName)
                Next
                For Each fi As IO.FileInfo In dtConf.GetFiles("*.conf")
                    oZip.Files.Add(fi.FullName)
                    AddLog("   - " & fi.FullName)
                Next

                AddLog("  Starte Zusammenfassung")

                oZip.ZipFile = dtConf.FullName & "\dasi.zip"

                If moConfig.Encrypt Then oZip.Password = CRYPPWD

                ' Level 1 for the merge, whose inputs are already compressed zips.
                oZip.CompressionLevel = 1

                Try
                    oZip.Compress()
                Catch ex As Exception
                    ' The code travels as the inner exception of the wrapper, the same pattern
                    ' used for the other error codes.
                    Dim exCode As New Exception("102100004", ex)
                    Dim exCompress As New Exception(ex.Message, exCode)
                    Throw exCompress
                End Try

                For Each sLogLine As String In oZip.LogFile
                    AddLog("    " & sLogLine)
                Next

                AddLog("  Ende der Zusammenfassung")
            Else
                ' Falls keine Vollversion vorliegt, so ist auch ein Backup nicht möglich
                AddLog("Sie können diese Funktion oder Funktionen in diesem Fenster nicht oder nur eingeschränkt ausführen, da Sie nicht über die erforderliche Lizenz verfügen. Wenn Sie der Meinung sind, die Lizenz bereits erworben zu haben, informieren Sie die WELROLOR Data in Musterstadt, Sie erhalten dann nach Prüfung umgehend eine neue Lizenzdatei. Möchten Sie diese Lizenz erwerben, wenden Sie sich an Ihren WELROLOR Data Systembetreuer oder direkt an WELROLOR Data Musterstadt.")
                Dim anwo As Object = Nothing
                RaiseEvent Message("Sie können diese Funktion oder Funktionen in diesem Fenster nicht oder nur eingeschränkt ausführen, da Sie nicht über die erforderliche Lizenz verfügen. Wenn Sie der Meinung sind, die Lizenz bereits erworben zu haben, informieren Sie die WELROLOR Data in Musterstadt, Sie erhalten dann nach Prüfung umgehend eine neue Lizenzdatei. Möchten Sie diese Lizenz erwerben, wenden Sie sich an Ihren WELROLOR Data Systembetreuer oder direkt an WELROLOR Data Musterstadt.", anwo)
                ' EndBackup(True) is raised here while BackupX5 returns False, so BackItUp serves
                ' no target.
                RaiseEvent EndBackup(True)
            End If
        Catch ex As Exception
            Dim sMoreErrors As String = ""
            AddLog("----")
            AddLog(" Fehler:")
            AddLog("  " & ex.Message)
            AddLog("   " & ex.StackTrace)
            ' The zip's Errors and LogFile and the shared clsX5MandantenInfo.Errors are gathered
            ' into one log entry.
            If oZip Is Nothing = False Then
                For Each sErrMsg As String In oZip.Errors
                    sMoreErrors = sMoreErrors & Environment.NewLine & sErrMsg
                Next
                For Each sMsg As String In oZip.LogFile
                    sMoreErrors = sMoreErrors & Environment.NewLine & sMsg
                Next
            End If

            For Each sMsg As String In X5Backup.clsX5MandantenInfo.Errors
                sMoreErrors = sMoreErrors & Environment.NewLine & sMsg
            Next

            AddLog("----")
            AddLog(sMoreErrors)
            ' nex is built with the extra messages; the original exception is what gets rethrown.
            Dim nex As New Exception(ex.Message & Environment.NewLine & "Weiterführende Meldung: " & Environment.NewLine & sMoreErrors, ex)
            Throw ex
        Finally
            dtConf = Nothing
            fiConf = Nothing
            oConfigList = Nothing
            oCFG = Nothing
            oZip = Nothing
        End Try
        Return OtherFilesLoaded
    End Function

    ''' <summary>
    ''' Copies SourceFile to Destination in blocks and reports each block as a percentage through
    ''' Underprogress. An existing target is deleted first. It returns False without copying when
    ''' the source is missing.
    ''' </summary>
    <System.ComponentModel.Description("Kopieren von Dateien")> _
    Private Function CopyFile(ByVal SourceFile As String, ByVal Destination As String) As Boolean
        Dim quelle As System.IO.FileStream = Nothing
        Dim ziel As System.IO.FileStream = Nothing
        Dim blocklaenge As Long = -1
        Dim max_blocklaenge As Long = 1024
        Dim kopierte_bytes As Long = 0
        CopyFile = False
        Dim Seconds As Double = 0
        Dim LETime As Double = 0
        Dim prozent As Double = 0
        Try
            If (System.IO.File.Exists(SourceFile)) Then
                If (System.IO.File.Exists(Destination)) Then
                    System.IO.File.Delete(Destination)
                End If
                ' The source is opened read-only; FileMode.Create truncates any target that still
                ' exists.
                quelle = New System.IO.FileStream(SourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ziel = New System.IO.FileStream(Destination, System.IO.FileMode.Create)
                ' blocklaenge starts at -1, so the loop runs at least once; a read returning 0
                ' makes the condition False and ends it.
                While blocklaenge
                    Dim mydata(max_blocklaenge - 1) As Byte
                    blocklaenge = quelle.Read(mydata, 0, mydata.Length)
                    If (blocklaenge > 0) Then
                        ziel.Write(mydata, 0, blocklaenge)
                        ' The percentage compares written bytes with the source length, for
                        ' example 512 of 2048 bytes gives 25.
                        prozent = (CDbl(ziel.Length) * 100 / CDbl(quelle.Length))

                        Underprogress(CInt(prozent), 100)


                        kopierte_bytes = kopierte_bytes + blocklaenge
                        ' The block size is adjusted once more than 1024 bytes have been copied
                        ' since the last adjustment. Seconds holds the previous interval in OLE
                        ' Automation days. A longer interval adds 1024 bytes; a shorter one
                        ' removes 512 while the size stays above 512.
                        If (kopierte_bytes > 1024) Then
                            If Seconds < Now.ToOADate - LETime Then
                                max_blocklaenge = max_blocklaenge + 1024
                            ElseIf Seconds > Now.ToOADate() - LETime AndAlso max_blocklaenge > 512 Then
                                max_blocklaenge = max_blocklaenge - 512
                            End If
                            Seconds = Now.ToOADate - LETime
                            LETime = Now.ToOADate
                            kopierte_bytes = 0
                        End If
                    End If
                End While
                CopyFile = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If (Not quelle Is Nothing) Then
                quelle.Close()
                quelle = Nothing
            End If
            If (Not ziel Is Nothing) Then
                ziel.Close()
                ziel = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adapts two-argument progress events to Progress with an empty status text.
    ''' </summary>
    Private Sub Underprogress(ByVal value As Integer, ByVal Maximum As Integer)
        SendProgress(value, Maximum, "")
    End Sub

    ''' <summary>
    ''' Passes Abort on ByRef, so the host's answer reaches clsZip.
    ''' </summary>
    Private Sub sendZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, _
                        ByVal CompressedFileSize As Long, ByVal Method As Zip.clsZip.eZipMethod, ByRef Abort As Boolean)
        RaiseEvent ZipProgress(percent, FileToCompress, CompressedFile, FileSize, CompressedFileSize, Method, Abort)
    End Sub

    Private Sub sendZipFileProgress(ByVal percent As Double, ByVal speed As Integer)
        RaiseEvent ZipFileProgress(percent, speed)
    End Sub

    ''' <summary>
    ''' All progress reports of the class go through this method or raise Progress directly.
    ''' </summary>
    Private Sub SendProgress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String)
        RaiseEvent Progress(value, Maximum, statustext)
    End Sub

    ''' <summary>
    ''' Each entry is prefixed with Now in the current culture's date and time format. Any exception
    ''' while logging is swallowed, so logging never interrupts a backup or restore.
    ''' </summary>
    Private Sub AddLog(ByVal txt As String)
        Try
            If marError Is Nothing Then marError = New ArrayList
            marError.Add(Now & ": " & txt)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub ZipEnd(ByVal Success As Zip.clsZip.eZipSucces)
    End Sub

    Private Sub ZipStart(ByVal Method As Zip.clsZip.eZipMethod)
    End Sub

    ''' <summary>
    ''' Runs when the burn ends. It logs the burner's messages, then empties and deletes the Dasi
    ''' folder that BackItUp left in place, raises EndBackup with the burn result, and drops the
    ''' burner.
    ''' </summary>
    Private Sub moBurner_EndProgress(ByVal succeeded As Boolean, ByVal errMsg As String, ByVal ErrNr As Long) Handles moBurner.EndProgress
        Dim sMeld As String
        AddLog("Bericht Brennvorgang:")
        For Each sMeld In moBurner.Errors
            AddLog("  " & sMeld)
        Next
        AddLog("Brennvorgang beendet")
        ' Every file is deleted first, because Directory.Delete without the recursive flag
        ' requires an empty folder.
        For Each s As String In IO.Directory.GetFiles(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
            If IO.File.Exists(s) Then
                IO.File.Delete(s)
            End If
        Next
        IO.Directory.Delete(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")

        ' This is the only EndBackup for a run with a CD target, since BackItUp skips its own
        ' while burning.
        RaiseEvent EndBackup(succeeded)
        moBurner = Nothing
    End Sub

    ''' <summary>
    ''' Burn progress is reported through ZipProgress with fixed texts and zero sizes, and only when
    ''' the burner sends a text.
    ''' </summary>
    Private Sub moBurner_Progressing(ByVal Percent As Double, ByVal State As Integer, ByVal txt As String, ByRef abort As Boolean) Handles moBurner.Progressing
        If txt <> "" Then
            RaiseEvent ZipProgress(Percent, "Backup CD wird erstellt", "Backup CD wird erstellt", 0, 0, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Marks the burn as started, so BackItUp does not clean up or raise EndBackup itself.
    ''' </summary>
    Private Sub moBurner_StartProgress() Handles moBurner.StartProgress
        mblnIsBurning = True
    End Sub

#Region "FTP"
    ''' <summary>
    ''' Tests the FTP login from the settings. Missing user or server throws before any connection
    ''' attempt. A failed test returns False with the errors from clsFTP in the log.
    ''' </summary>
    Public Function CheckFTP() As Boolean
        Dim sErr As String = ""
        Dim bRet As Boolean = False
        Dim fc As Network.FTP.clsFTP
        Dim sError As String
        ' Or is used, so either value being empty is enough for the throw.
        If moConfig.FTPUser.Length = 0 Or moConfig.FTPServer.Length = 0 Then Throw New Exception("Es wurden keine FTP Daten angegeben, bitte prüfen Sie Ihre Eingaben.")

        Try
            SendProgress(10, 100, "Prüfe Server Verbindung, bitte warten...")
            AddLog("Prüfe FTP Verbindung")
            fc = New Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
            SendProgress(20, 100, "Prüfe Server verbindung, bitte warten...")
            'zeit bis zu 19 sekunden
            If fc.CheckConnection() = False Then
                sErr = "Server Verbindungstest ist fehlgeschlagen"
                AddLog("  Server Verbindungstest ist fehlgeschlagen:")
                For Each sError In fc.Errors
                    sErr &= Environment.NewLine & sError
                    AddLog("    " & sError)
                Next
            Else
                ' bRet is True only when CheckConnection succeeds.
                bRet = True
                AddLog("FTP Verbindung besteht")
            End If

            SendProgress(100, 100, "Prüfe Server Verbindung, bitte warten...")
        Catch ex As Exception
            Throw ex
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Lists FTPFolder on the configured server. The result is an empty table, never Nothing, when
    ''' List returns Nothing.
    ''' </summary>
    Public Function getFTPDirectorys(Optional ByVal FTPFolder As String = "/") As DataTable
        Dim dt As DataTable = Nothing
        Dim ofc As Network.FTP.clsFTP
        Try
            ofc = New Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
            AddHandler ofc.progress, AddressOf FTPAction
            dt = ofc.List(FTPFolder)

        Catch ex As Exception
            Throw ex
        Finally
            If dt Is Nothing Then dt = New DataTable
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Checks the vault account from the FTP settings. A user name of five digits followed by a dot
    ''' takes the second path; any other name takes the first. Both paths set FTPServer to the same
    ''' vault host and run CheckFTP. Success returns True; a failed check or a missing user or
    ''' password throws.
    ''' </summary>
    Public Function CheckWELROLORTresor() As Boolean
        Dim bRet As Boolean = False
        Dim bIsTresor As Boolean = False
        Dim Username As String = ""
        Try
            AddLog("Suche WELROLOR Datentresor Account ")
            ' Passwort Angegeben
            If moConfig.FTPPasswort <> "" Then
                ' Username angegeben
                If moConfig.FTPUser <> "" Then
                    Username = moConfig.FTPUser
                    ' Names of six characters or fewer go straight to the first path.
                    If Username.Length > 6 Then
                        'prüfen ob die ersten 5 Zeichen nummerisch sind und das 6. Zeichen "."
                        If WELROLOR.Tools.clsVB6.IsNumeric(Username.Substring(0, 5)) = True Then
                            'Bei Server II die Username wird mit einer 5 Stelligen Zahl, gefolgt von einem . eingeleitet
                            If Username.Substring(5, 1) <> "." Then
                                ' For example, "12345.abc" has five leading digits and a dot in
                                ' the sixth position, so bIsTresor stays False; "12345abcd" sets
                                ' it True.
                                bIsTresor = True
                            End If
                        Else
                            bIsTresor = True
                        End If
                    Else
                        bIsTresor = True
                    End If
                    ' On the first path, WELROLORTresorIntern is cleared only after a successful
                    ' check; on the second path it is cleared before the check.
                    If bIsTresor = True Then
                        'Der Benutzername deutet auf einen Server III Account hin.
                        moConfig.FTPServer = "ftp://backup3.datentresor.example"
                        'Prüfen ob der Username und Passwort verweigert werden, wenn ja, dann Fehler, 
                        'wenn nicht -> ja dann diese Einstellung auf False, da Server III
                        If CheckFTP() <> True Then
                            AddLog("   Verbindung mit Server III fehlgeschlagen!")
                            AddLog("    Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" _
                                   & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                            Throw New Exception("Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" _
                                                & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                        Else
                            AddLog("   Account auf Server III gefunden!")
                            moConfig.WELROLORTresorIntern = False
                            Return True
                        End If
                    Else
                        'Der Prüfung muss nun durchgeführt werden, ob es sich um einen Server III handelt
                        moConfig.FTPServer = "ftp://backup3.datentresor.example"
                        ' Cleared first, so the value stays False even when the check below
                        ' throws.
                        moConfig.WELROLORTresorIntern = False
                        AddLog("   Prüfe WELROLOR Datentresor Account Server III")
                        If CheckFTP() <> True Then
                            AddLog("    Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" _
                                   & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                            Throw New Exception("Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" _
                                                & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                        Else
                            AddLog("    Account auf Server III gefunden!")
                            Return True
                        End If
                    End If
                Else
                    AddLog("Kein WELROLOR Datentresor Account angegeben!")
                    Throw New Exception("Kein WELROLOR Datentresor Account angegeben!")
                End If
            Else
                AddLog("Kein Passwort zum WELROLOR Datentresor Account angegeben!")
                Throw New Exception("Kein Passwort zum WELROLOR Datentresor Account angegeben!")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Deletes one file in the FTP root. Missing settings throw inside the Try, and every exception
    ''' there is swallowed, so any failure returns False with the reason only in the log.
    ''' </summary>
    Public Function FTPDeleteFile(ByVal filename As String) As Boolean
        Dim bRet As Boolean
        Dim ofc As Network.FTP.clsFTP
        bRet = False
        Try
            AddLog("Entferne Datei vom FTP Server")
            If moConfig.FTPPasswort <> "" Then
                If moConfig.FTPUser <> "" Then
                    If moConfig.FTPServer <> "" Then
                        ofc = New Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                        AddHandler ofc.progress, AddressOf FTPAction
                        ofc.AddFileToDelete(filename, "/")
                        ' Only a result of -1 counts as success here, unlike the upload calls,
                        ' which accept any non-zero result.
                        bRet = ofc.DoFileEvents(False) = -1
                    Else
                        AddLog("Es wurde kein FTP Host angegeben!")
                        Throw New Exception("Es wurde kein FTP Host angegeben!")
                    End If
                Else
                    AddLog("Kein FTP Account angegeben!")
                    Throw New Exception("Kein FTP Account angegeben!")
                End If
            Else
                AddLog("Kein Passwort zum FTP Account angegeben!")
                Throw New Exception("Kein Passwort zum FTP Account angegeben!")
            End If
        Catch ex As Exception

        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Maps FTP progress onto Progress using the text as status; Percent is not passed on and Abort
    ''' is not changed.
    ''' </summary>
    Private Sub FTPAction(ByVal value As Integer, ByVal maximum As Integer, ByVal Percent As Double, ByVal text As String, ByRef Abort As Boolean)
        RaiseEvent Progress(value, maximum, text)
    End Sub
#End Region

    ''' <summary>
    ''' Reads the licence either from sLicFile or, when that is empty, by the program name. It
    ''' returns Vollversion only when the entry at the index used here equals "J"; otherwise it
    ''' returns Demo.
    ''' </summary>
    Public Function CheckBackupAssistLizenz(ByVal sProgrammname As String, Optional ByVal sLicFile As String = "") As eLizenz
        Dim ol As WELROLOR.Lizenz.Lizenz = Nothing
        Dim LizenzRetValue As eLizenz = eLizenz.Demo

        Try

            ' Length acts as a Boolean here, so any non-empty file path takes this branch.
            If sLicFile.Length Then
                ol = New WELROLOR.Lizenz.Lizenz(sLicFile, sProgrammname)
                If ol.GetLizenzStringByIndex(5650) = "J" Then
                    LizenzRetValue = eLizenz.Vollversion
                Else
                    LizenzRetValue = eLizenz.Demo
                End If
            ElseIf sProgrammname.Length Then
                ' A failed licence lookup by program name is logged and leaves the result at Demo,
                ' so BackupX5 then refuses the backup.
                Try
                    ol = New WELROLOR.Lizenz.Lizenz(sProgrammname)
                    If ol.GetLizenzStringByIndex(5650) = "J" Then
                        LizenzRetValue = eLizenz.Vollversion
                    Else
                        LizenzRetValue = eLizenz.Demo
                    End If
                Catch ex_pl As Exception
                    AddLog("Lizenz ist nicht ermittelbar")
                End Try
            Else
                Throw New Exception("Es wurde kein Programm zum Sichern ausgewählt!")
            End If

        Catch ex As Exception
            AddLog("Unbekannter Fehler: " & ex.Message)
            Throw ex
        End Try
        ' The result is always Demo or Vollversion; NichtErmittelbar is not returned.
        Return LizenzRetValue
    End Function

End Class
