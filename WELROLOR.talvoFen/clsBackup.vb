Imports WELROLOR.Zip
Imports System.ComponentModel
Imports WELROLOR.Tools
Imports WELROLOR.Network
Imports WELROLOR.Network.FTP
''' <summary>
''' Backs up and restores X5 client databases, client document folders and optional extra folders
''' through zip archives, reporting through events and a shared timestamped log. BackItUp calls
''' BackupX5 to build one DB and one PS archive per client plus .conf records in the temp Dasi
''' folder, merges them into dasi.zip, then hands that file to exactly one target: CD burner, FTP,
''' local copy or the Tresor upload. RestoreIt walks RestoreConfig.FilesToRestore, extracts each
''' client's archives from Config.BackupPath, restores database and documents, then sets up shares
''' and, optionally, a client configuration stick. Config, RestoreConfig and the log are shared
''' state that every public method reads or appends to.
''' </summary>
Public Class clsBackup
    ''' <summary>
    ''' Chooses which server check SearchForRestoreServer runs; X5ProPlus is the only member and the
    ''' only value that method tests for.
    ''' </summary>
    Public Enum eProgramm
        X5ProPlus = 0
    End Enum
    ''' <summary>
    ''' Raised with very different scales depending on the phase (0..100, 1..4, entries*3, file
    ''' counts), so a handler should treat value and Maximum as a pair and not assume a fixed range.
    ''' </summary>
    Public Event Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String)
    ''' <summary>
    ''' The handler must write its choice into Answer: BackItUp compares it with MsgBoxResult.Retry
    ''' and RestoreDB with Yes and No, so leaving it unset ends the CD retry loop and, in RestoreDB,
    ''' matches neither branch.
    ''' </summary>
    Public Event Message(ByVal txt As String, ByRef Answer As Object)
    Public Event ZipFileProgress(ByVal percent As Double, ByVal speed As Integer)
    ''' <summary>
    ''' Forwarded from each clsZip and reused by moBurner_Progressing with fixed labels; Abort is
    ''' passed by reference so a handler's value goes back to the zip component.
    ''' </summary>
    Public Event ZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, ByVal CompressedFileSize As Long, ByVal Method As clsZip.eZipMethod, ByRef Abort As Boolean)
    Public Event StartBackup()
    ''' <summary>
    ''' BackItUp raises this itself except while a burn is running, in which case
    ''' moBurner_EndProgress raises it when the burner finishes; RestoreIt raises it from its
    ''' Finally block with SuccesDB.
    ''' </summary>
    Public Event EndBackup(ByVal Succefull As Boolean)

    ''' <summary>
    ''' All backup settings live here: target flags, paths, FTP credentials, Encrypt and the catalog
    ''' and printserver lists that BackupX5 iterates.
    ''' </summary>
    Private moConfig As New clsOption
    ''' <summary>
    ''' Log lines are added only through AddLog and nothing in the class clears them, so lines from
    ''' successive backups, restores and checks accumulate in one list.
    ''' </summary>
    Private marError As ArrayList
    ''' <summary>
    ''' Consumed by RestoreIt: the database server credentials and the FilesToRestore entries, each
    ''' describing one client's DB and document archives.
    ''' </summary>
    Private moRestorConfig As New clsRestoreConfig
    ''' <summary>
    ''' Declared WithEvents so the moBurner_* handlers attach automatically whenever a new clsBurner
    ''' is assigned; moBurner_EndProgress sets it back to Nothing.
    ''' </summary>
    Private WithEvents moBurner As Burner.clsBurner
    ''' <summary>
    ''' True from Burn() until the burner's EndProgress; while True, BackItUp leaves the temp folder
    ''' in place and does not raise EndBackup.
    ''' </summary>
    Private mblnIsBurning As Boolean = False
    ''' <summary>
    ''' Folder whose files RestoreIt copies onto the client configuration stick when
    ''' AutoClientKonfiguration is on.
    ''' </summary>
    Private mstrApplicationPath As String = ""

    ''' <summary>
    ''' Set as the clsZip password on every archive written or read whenever Encrypt is on, so an
    ''' archive created with Encrypt on can only be read back with Encrypt on during restore as
    ''' well.
    ''' </summary>
    Private Const CRYPPWD As String = "ARCHIVE_PASSWORD_PLACEHOLDER"
#Region "Constructors"
    ''' <summary>
    ''' The options are loaded immediately with empty arguments, so Config already holds whatever
    ''' LoadOptions fills in before any other method runs.
    ''' </summary>
    Public Sub New(ByVal strApplicationFolder As String)
        mstrApplicationPath = strApplicationFolder
        moConfig.LoadOptions("", "")

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the same instance the backup and restore methods read, so settings changed by a
    ''' caller take effect on the next BackItUp or RestoreIt; the Nothing check only matters if the
    ''' field was cleared.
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
    ''' Returns a snapshot array of the log; each line carries the timestamp prefix added by AddLog.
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
    ''' Creates a burner on demand; BackItUp later builds a fresh clsBurner and indexes its
    ''' Recorders with moConfig.CDRecorder, so that stored value refers to a position in a list
    ''' built this same way.
    ''' </summary>
    Public ReadOnly Property CDREcorders() As ArrayList
        Get
            If moBurner Is Nothing Then moBurner = New Burner.clsBurner
            Return moBurner.Recorders
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns the client list from clsX5MandantenInfo; on any exception the message and that
    ''' class's Errors are logged, followed by a "---" separator, and an empty DataTable is returned
    ''' instead of Nothing.
    ''' </summary>
    Public Function GetX5Mandanten() As DataTable
        Dim odt As DataTable = Nothing
        Try

            ' Progress from the shared client-info class is routed through Underprogress into this
            ' class's Progress event with an empty status text.
            AddHandler WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Progress, AddressOf Underprogress

            odt = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetX5Mandanten()

        Catch ex As Exception
            AddLog(ex.Message)
            For Each Errorstring As String In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors
                AddLog(Errorstring)
            Next
            AddLog("---")
        Finally
            ' Runs on both paths, so callers always receive a table, possibly with no columns.
            If odt Is Nothing Then
                odt = New DataTable
            End If
        End Try

        Return odt
    End Function

    ''' <summary>
    ''' Returns an ArrayList of the immediate subdirectory paths of sDirectory (the declared return
    ''' type is Object); exceptions propagate, and a folder without subfolders yields an empty list.
    ''' </summary>
    Public Function BrowseFolders(ByVal sDirectory As String)
        Dim oarReturn As ArrayList = Nothing
        Try
            Dim sDir As String
            For Each sDir In System.IO.Directory.GetDirectories(sDirectory)
                If oarReturn Is Nothing Then
                    oarReturn = New ArrayList
                End If
                oarReturn.Add(sDir)
            Next
        Catch ex As Exception

            Throw ex
        Finally
            If oarReturn Is Nothing Then oarReturn = New ArrayList
        End Try

        Return oarReturn
    End Function

    ''' <summary>
    ''' Lists root names such as "C:\" of fixed and network drives only; removable and optical
    ''' drives are skipped, and with no drives the Finally block still supplies an empty list.
    ''' </summary>
    Public Function BrowseDrive() As ArrayList
        Dim oarReturn As ArrayList = Nothing
        Try

            For Each odi As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives
                If oarReturn Is Nothing Then
                    oarReturn = New ArrayList
                End If
                ' Both conditions are evaluated because Or does not short-circuit, which is
                ' harmless here as each is a plain property comparison.
                If odi.DriveType = System.IO.DriveType.Fixed Or odi.DriveType = System.IO.DriveType.Network Then
                    oarReturn.Add(odi.Name)
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            If oarReturn Is Nothing Then oarReturn = New ArrayList
        End Try
        Return oarReturn
    End Function

    ''' <summary>
    ''' Runs a full backup: validate options, build dasi.zip through BackupX5, deliver it to the
    ''' first enabled target, then clean up. Returns True only if building and delivery both
    ''' succeeded; for CD the result means the burn was started, and the outcome arrives later
    ''' through EndBackup.
    ''' </summary>
    Public Function BackItUp() As Boolean
        Dim blnSuccefull As Boolean = False
        ' ofi supplies the destination for two targets: FullName is the copy target for OnDisk and
        ' Name is the remote file name for the FTP uploads.
        Dim ofi As New System.IO.FileInfo(moConfig.BackupPath)
        Try
            RaiseEvent StartBackup()
            'Prüfe Einstellungen
            SendProgress(0, 100, "Prüfe Einstellungen")
            ' Validation happens before any temp work, so a missing path or missing target fails
            ' fast with a logged message.
            If moConfig.BackupPath.Length = 0 Then
                ' The numeric error code is carried as the message of the inner exception and
                ' repeated in the log line.
                Dim ex As New Exception("Es wurde kein Speicherpfad angegeben!", New Exception(101600002001))
                AddLog("Es wurde kein Speicherpfad angegeben! ERRCode: " & CStr(101600002001))
                Throw ex
            End If

            ' Targets form an if/else chain checked in the order CD, FTP, OnDisk, Tresor, so only
            ' the first enabled one is used; with CD and FTP both on, the file is only burned.
            If moConfig.CD = False And moConfig.FTP = False And moConfig.OnDisk = False And moConfig.WELROLORTresor = False Then
                Dim ex As New Exception("Es wurde keine Art der Sicherung ausgewählt!", New Exception(101600002002))
                AddLog("Es wurde keine Art der Sicherung ausgewählt! ERRCode:" & CStr(101600002002))
                Throw ex
            End If

            ' BackupX5 returns the result of SaveOtherFiles, which either returns True or throws,
            ' so past this call blnSuccefull is True and build failures arrive as exceptions
            ' rather than as False.
            blnSuccefull = BackupX5(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
            If blnSuccefull Then
                If moConfig.CD Then
                    'CD Recorder nutzen
                    moBurner = New Burner.clsBurner
                    AddLog("Wähle CD Recorder")
                    ' moConfig.CDRecorder selects the drive by its position in Recorders; an index
                    ' outside the list raises inside the outer Try and propagates to the caller.
                    moBurner.Recorder = moBurner.Recorders.Item(moConfig.CDRecorder)
                    AddLog("Sicherung wird auf CD gebrannt")
                    ' dasi.zip is placed at the root of the disc.
                    moBurner.AddFile(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip", "\")
                    Dim intUserClick As Integer = 0
                    Try
                        moBurner.ShowError = True
                        ' Loops until a disc is present or the user gives up: with a disc, Burn()
                        ' starts and Exit Try leaves the inner block, skipping the answer log
                        ' line; without one, the Message event asks, and only an Answer of Retry
                        ' tries again.
                        Do
                            If moBurner.DiscInserted Then
                                moBurner.Burn()
                                ' Set right after Burn() so the cleanup and EndBackup checks below
                                ' see a burn in progress even before the burner raises
                                ' StartProgress.
                                mblnIsBurning = True
                                Exit Try
                            End If
                            intUserClick = 0

                            AddLog("Kein Medium im CD Recorder ERRCode: " & CStr(101600002003))

                            RaiseEvent Message("Bitte legen Sie in Beschreibbares Medium ins Laufwerk(" & moBurner.Recorders.Item(moConfig.CDRecorder) & ") ", intUserClick)

                            ' Any other answer, including 0 when no handler set it, marks the
                            ' backup failed and ends the loop.
                            If intUserClick <> MsgBoxResult.Retry Then
                                blnSuccefull = False
                                Exit Do
                            Else
                                AddLog(" USER: wiederholt den Vorgang")
                            End If
                        Loop
                        ' Reached only when the loop ended without burning, so this logs the
                        ' refusing answer as its numeric value.
                        AddLog(" USER: " & CStr(intUserClick))

                    Catch ex As Exception
                        ' The new exception keeps only the original message text, without the
                        ' original as inner exception.
                        Throw New Exception("Unbekannter Fehler beim starten den Brennvorganges: " & ex.Message)
                    End Try

                Else
                    ' Plain FTP target: connects with the configured server and credentials on
                    ' port 21 starting at "/".
                    If moConfig.FTP Then
                        'FTP server nutzen
                        Dim FTPServer As New WELROLOR.Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                        ' Upload progress reaches the Progress event through FTPAction, which
                        ' drops the percent and abort arguments.
                        AddHandler FTPServer.progress, AddressOf FTPAction
                        AddLog("Lade Backup per FTP hoch")
                        ' When BackupPath has no file part, the remote name is built from today's
                        ' date: a date string of the form "dd.MM.yyyy 00:00:00" becomes
                        ' "dd_MM_yyyy" after the replacements; the result depends on the current
                        ' culture's date format, and no extension is added in this branch.
                        If ofi.Name.Length = 0 Then
                            FTPServer.AddFileToUpload("Datensicherung_von_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", ""), "dasi.zip", "\", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        Else
                            FTPServer.AddFileToUpload(ofi.Name, "dasi.zip", "\", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                        End If
                        ' The Errors list of the FTP component is logged whether or not
                        ' DoFileEvents reported success.
                        blnSuccefull = FTPServer.DoFileEvents
                        For Each Errorstring As String In FTPServer.Errors
                            AddLog("  " & Errorstring)
                        Next
                        If blnSuccefull Then
                            AddLog("Hochladen erfolgreich beendet")
                        Else
                            AddLog("Hochladen fehlgeschlagen")
                        End If

                    Else
                        ' Local target: CopyFile returns False only when dasi.zip is missing, and
                        ' an existing destination file is deleted first.
                        If moConfig.OnDisk Then
                            'Auf Festplatte sichern
                            blnSuccefull = CopyFile(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\dasi.zip", ofi.FullName)

                        ElseIf moConfig.WELROLORTresor Then
                            'Welrolor Tresor
                            Dim FTPServer As New WELROLOR.Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                            ' Tresor target uses the same FTP fields as the FTP branch;
                            ' CheckWELROLORTresor is the method that writes the matching server
                            ' into moConfig.FTPServer.
                            AddHandler FTPServer.progress, AddressOf FTPAction
                            AddLog("Lade Backup per FTP hoch")
                            If ofi.Name.Length = 0 Then
                                ' Unlike the FTP branch, the date-based name here gets a ".zip"
                                ' extension.
                                FTPServer.AddFileToUpload("Datensicherung_von_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip", "dasi.zip", "\", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                            Else
                                FTPServer.AddFileToUpload(ofi.Name, "dasi.zip", "\", WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\")
                            End If
                            blnSuccefull = FTPServer.DoFileEvents
                            For Each Errorstring As String In FTPServer.Errors
                                AddLog("  " & Errorstring)
                            Next
                            If blnSuccefull Then
                                AddLog("Hochladen erfolgreich beendet")
                            Else
                                AddLog("Hochladen fehlgeschlagen")
                            End If
                        End If
                    End If
                End If

                'Temporäre Sachen löschen
                If mblnIsBurning = False Then
                    ' Temp files are removed only when no burn is running, since dasi.zip in this
                    ' folder was handed to the burner; files go first because Directory.Delete
                    ' without the recursive flag needs an empty folder.
                    For Each strDatei As String In System.IO.Directory.GetFiles(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
                        If System.IO.File.Exists(strDatei) Then System.IO.File.Delete(strDatei)
                    Next
                    System.IO.Directory.Delete(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
                End If
            End If
        Catch ex As Exception
            ' On an exception EndBackup is not raised, so a handler sees StartBackup without a
            ' matching end.
            Throw ex
        End Try

        ' While burning, EndBackup comes later from moBurner_EndProgress with the burn result
        ' instead.
        If mblnIsBurning = False Then
            RaiseEvent EndBackup(blnSuccefull)
        End If
        Return blnSuccefull

    End Function

    ''' <summary>
    ''' Restores every entry of RestoreConfig.FilesToRestore from the archive at Config.BackupPath:
    ''' database via RestoreDB, documents via RestoreX5PrintServer, network setup via SetNetzwerk,
    ''' then optional extra files and the client stick. The result is computed in Finally as
    ''' SuccesDB And Not blnAnyError; SuccesDB is reset for every entry, so it reflects the last
    ''' entry's decompression together with any database restore failure on any entry.
    ''' </summary>
    Public Function RestoreIt() As Boolean
        RestoreIt = Nothing
        Dim ozip As clsZip = Nothing
        Dim SuccesDB As Boolean = False
        Dim SuccesPS As Boolean = False
        Dim blnRestorePossible As Boolean = False
        Dim blnOtherFilesRestored As Boolean
        Dim intContFilestoRestore As Integer = 0
        Dim intFilesRestored As Integer = 10
        Dim strDBname As String = ""
        Dim strNewPrintserverPath As String = ""
        Dim oarClientConfig As ArrayList = Nothing
        Dim cfgRestoreCfg As clsSicherungsSatzConfig = Nothing
        Dim oDSclientConfig As DataSet = Nothing
        Dim odtClientConfig As DataTable = Nothing
        Dim ofiClientDelete As System.IO.FileInfo = Nothing
        Dim blnAnyError As Boolean = False
        ' The log gets a start marker before anything can fail, so a failed precondition is still
        ' bracketed by it.
        Me.AddLog("Start der Rücksicherung")
        Try
            '###############################################
            'Vorbereitung der Rücksicherung
            '###############################################
            RaiseEvent StartBackup()

            RaiseEvent Progress(1, 2, "Prüfen der Wiederherstellungseinstellungen")
            Me.AddLog("  Prüfen der Wiederherstellungseinstellungen")
            ' Precondition: BackupPath must name an existing archive file, otherwise the restore
            ' stops here.
            If System.IO.File.Exists(Me.Config.BackupPath) = False Then
                Me.AddLog("    Datei zur Wiederherstellung ist nicht vorhanden")
                Throw New Exception("Datei zur Wiederherstellung ist nicht vorhanden!")
            Else
                Me.AddLog("    Datei zur wiederherstellung gefunden")
            End If
            Me.AddLog("")
            Me.AddLog("  Prüfe wiederherzustellende Dateien")
            ' Starts at -1 so that the first increment inside the restore loop reports step 0.
            Dim intCountProgress As Integer = -1
            ' First pass only counts and logs the entries; an entry makes restore possible if it
            ' names a database backup or a printserver archive, with the Integer lengths converted
            ' to Boolean, so any non-zero length counts.
            For Each sicherungssatz As clsSicherungsSatzConfig In moRestorConfig.FilesToRestore
                intContFilestoRestore += 1
                If sicherungssatz.Backupname.Length Then blnRestorePossible = True
                If sicherungssatz.Printserver.Length Then blnRestorePossible = True
                Me.AddLog("    Datenblock " & CStr(intContFilestoRestore) & ": ")
                Me.AddLog("      Mandantname: " & sicherungssatz.Mandantenname)
                Me.AddLog("      DB Backup:" & sicherungssatz.Backupname)
                Me.AddLog("      Dokumente Backup" & sicherungssatz.Printserver)
                Me.AddLog("    -------------")
            Next
            RaiseEvent Progress(2, 2, "Prüfen der Wiederherstellungseinstellungen")
            ''Prüfe die Verbindung zum Datenbankserver :-)
            If blnRestorePossible Then blnRestorePossible = WELROLOR.Backup.X5Backup.clsServerInfo.CheckServer(moRestorConfig.DBServer, moRestorConfig.DBUser, moRestorConfig.DBPasswort)
            If blnRestorePossible Then


                Me.AddLog("")
                Me.AddLog("")

                'sammeln was alles zurückgesichert werden soll
                intContFilestoRestore = 0

                If moConfig.AutoClientKonfiguration Then oarClientConfig = New ArrayList
                ' Each entry reports up to three steps against a maximum of Count*3; with two
                ' entries the maximum is 6, and the first entry reports 0, 1 and 2 when its
                ' decompression succeeds, since the third step is only reached then.
                For Each sicherungssatz As clsSicherungsSatzConfig In moRestorConfig.FilesToRestore
                    Me.AddLog("Wiederherstellungsvorgang Mandant: " & sicherungssatz.Mandantenname)
                    intCountProgress += 1
                    RaiseEvent Progress(intCountProgress, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & sicherungssatz.Mandantenname)
                    ''Das Archive öffnen
                    ozip = New clsZip
                    AddHandler ozip.StartProgress, AddressOf ZipStart
                    AddHandler ozip.EndProgress, AddressOf ZipEnd
                    AddHandler ozip.Progress, AddressOf sendZipProgress
                    AddHandler ozip.FileProgress, AddressOf sendZipFileProgress

                    Dim Backupfiles As New ArrayList

                    ' The member to extract follows BackupX5's naming, DB<client>.zip, while
                    ' entries from old archives refer to X5_Backup.zip instead.
                    If sicherungssatz.OldArchive = True Then
                        Backupfiles.Add("X5_Backup.zip")
                    Else
                        Backupfiles.Add("DB" & sicherungssatz.Mandantenname & ".zip")
                    End If

                    Me.AddLog("  Dekomprimierung Datenbank (DB" & sicherungssatz.Mandantenname & ")")
                    intCountProgress += 1
                    RaiseEvent Progress(intCountProgress, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & sicherungssatz.Mandantenname & "(Datenbank)")
                    SuccesDB = False
                    ' The password is set only with Encrypt on, so the setting must match the one
                    ' used when the archive was created.
                    If Me.moConfig.Encrypt = True Then
                        ozip.Password = CRYPPWD
                    End If
                    ' Extracts just the one member into the temp Dasi folder, where RestoreDB
                    ' expects to find it.
                    If ozip.DeCompressFiles(Me.moConfig.BackupPath, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", Backupfiles) = True Then
                        Me.AddLog("    Erfolgreich Dekomprimierung Datenbank (DB" & sicherungssatz.Mandantenname & ".zip)")
                        SuccesDB = True
                    Else
                        Me.AddLog("    Fehlgeschlagen Dekomprimierung Datenbank (DB" & sicherungssatz.Mandantenname & ".zip)")
                        Me.AddLog("        Log:")
                        For Each Errstring As String In ozip.LogFile
                            Me.AddLog("          " & Errstring)
                        Next
                        Me.AddLog("        Log Ende---")
                        SuccesDB = False
                    End If

                    ' Both are reset per entry so the results of the previous client do not carry
                    ' over.
                    SuccesPS = False
                    strDBname = ""
                    '###############################################
                    'Zurücksichern der Datensicherung
                    '###############################################
                    If SuccesDB Then
                        'Datenbank wurde Dekomprimiert

                        'Prüfe ob es sich um ein Altes Archive handelt...
                        If sicherungssatz.OldArchive Then
                            'Hier muss eine MDF Datei draus gemacht werden
                            Me.AddLog("    Es handelt sich um eine alte Datensicherung, ein zwischenschritt ist erforderlich")
                            ' For old archives the extracted X5_Backup.zip must exist; otherwise
                            ' the exception ends the whole restore, not just this entry.
                            If System.IO.File.Exists(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\X5_Backup.zip") = False Then
                                Me.AddLog("    Fehler: die Daten aus dem Alten Archive konnten nicht dekomprimiert werden.")
                                Throw New Exception("    Fehler: die Daten aus dem Alten Archive konnten nicht dekomprimiert werden.", New Exception(101600005001))
                            End If
                            Backupfiles(0) = "X5_Backup.zip"
                        End If

                        '-----------------------------------------------------------
                        strDBname = RestoreDB(Backupfiles(0), sicherungssatz.Mandantenname)
                        ' RestoreDB signals failure with an empty name; the error is remembered
                        ' for the final result and the loop continues with the next entry.
                        If strDBname.Length = 0 Then
                            blnAnyError = True
                            Me.AddLog("    Die Datenbank konnte nicht zurückgesichert werden, prüfen Sie das Log!")
                        End If
                        intCountProgress += 1
                        ' Documents are restored only when the entry names a printserver archive;
                        ' otherwise the entry counts as document-successful.
                        If sicherungssatz.Printserver.Length > 0 Then
                            RaiseEvent Progress(intCountProgress, moRestorConfig.FilesToRestore.Count * 3, "Wiederherstellungsvorgang Mandant: " & sicherungssatz.Mandantenname & "(X5 Dokumente)")
                            '###############################################
                            'Restore Prientserver
                            '###############################################
                            If sicherungssatz.OldArchive = False Then
                                ' New archives hold the documents as PS<client>.zip, which
                                ' RestoreX5PrintServer derives from the client name.
                                strNewPrintserverPath = RestoreX5PrintServer(sicherungssatz.Printserver, sicherungssatz.Mandantenname)
                            Else
                                ' For old archives the Printserver field itself is the member name
                                ' (GetConfigFromFile stores "X5_Formulare.zip" there), so it is
                                ' passed as the forced archive name.
                                strNewPrintserverPath = RestoreX5PrintServer(sicherungssatz.Printserver, sicherungssatz.Mandantenname, sicherungssatz.Printserver)
                                'ggf den Ordner sowie die Datei verschieben(altes Archive)
                                Dim oDI As System.IO.DirectoryInfo
                                Dim strPrintserverRootrestore As String = ""
                                ' The extracted tree may be nested; the folder holding the .lst
                                ' files is located, its file names repaired, and its subfolders
                                ' and files are then moved up into the client's printserver
                                ' folder.
                                strPrintserverRootrestore = GetPrintserverRoot(strNewPrintserverPath)
                                RepairNames(strPrintserverRootrestore)
                                'Jetzt prüfen ob weitere Ordner vorhanden sind..
                                Dim lngContFolder As Integer = 0
                                ' The count only scales the Progress event during the moves.
                                Dim lngMaxFolder As Integer = System.IO.Directory.GetDirectories(strPrintserverRootrestore).Length
                                For Each dirname As String In System.IO.Directory.GetDirectories(strPrintserverRootrestore)
                                    oDI = New System.IO.DirectoryInfo(dirname)
                                    Me.AddLog("   Verschiebe Ordner von " & oDI.FullName & " nach " & strNewPrintserverPath & "\" & oDI.Name)
                                    System.IO.Directory.Move(oDI.FullName, strNewPrintserverPath & "\" & oDI.Name)
                                    RaiseEvent Progress(lngContFolder, lngMaxFolder, "Wiederherstellungsvorgang Printserver: " & oDI.Name)
                                    lngContFolder += 1
                                Next
                                lngContFolder = 0
                                lngMaxFolder = System.IO.Directory.GetFiles(strPrintserverRootrestore).Length
                                For Each dirname As String In System.IO.Directory.GetFiles(strPrintserverRootrestore)
                                    Dim oFi As New System.IO.FileInfo(dirname)
                                    Me.AddLog("   Verschiebe Datei von " & oFi.FullName & " nach " & strNewPrintserverPath & "\" & oFi.Name)
                                    ' ToString of this FileInfo returns the full path it was built
                                    ' from, here the path returned by GetFiles.
                                    System.IO.File.Move(oFi.ToString, strNewPrintserverPath & "\" & oFi.Name)
                                    RaiseEvent Progress(lngContFolder, lngMaxFolder, "Wiederherstellungsvorgang Printserver: " & oFi.Name)
                                    lngContFolder += 1
                                Next

                                'Jetzt noch den leeren standardordner löschen...
                                Dim strTemp As String = ""

                                ' Removes the now-empty wrapper folder: with new path P and
                                ' located root P\A\B, strTemp becomes "A\B", its first segment A
                                ' is taken, and P\A is deleted recursively; if the root equals P,
                                ' strTemp is empty and nothing is deleted.
                                strTemp = strPrintserverRootrestore.Replace(strNewPrintserverPath, "")
                                If strTemp.Length Then
                                    If strTemp.StartsWith("\") Then strTemp = strTemp.Substring(1)
                                    If strTemp.Split("\"c).Length > 1 Then
                                        System.IO.Directory.Delete(strNewPrintserverPath & "\" & strTemp.Split("\"c)(0), True)
                                    ElseIf strTemp.Split("\"c).Length = 1 Then
                                        System.IO.Directory.Delete(strNewPrintserverPath & "\" & strTemp, True)
                                    End If
                                End If

                            End If
                            ' The document restore counts as successful when RestoreX5PrintServer
                            ' returned a path, which it also does after a failed inner extraction.
                            SuccesPS = Not (strNewPrintserverPath = "")
                            ' Shares and drive mapping are configured only when both the database
                            ' and the documents were restored.
                            If SuccesPS And strDBname.Length <> 0 Then
                                If sicherungssatz.Printserver.Length Then
                                    Me.SetNetzwerk(strNewPrintserverPath, sicherungssatz.Mandantenname)
                                End If
                            End If
                        Else
                            SuccesPS = True
                        End If
                    End If

                    '###############################################
                    'Vorbereitung der Automatischen Client Konfiguration
                    '###############################################
                    If moConfig.AutoClientKonfiguration Then
                        'Client konfigurations DataTable erstellen
                        If odtClientConfig Is Nothing Then
                            ' The table is created on the first entry and receives one row per
                            ' entry, including entries whose database restore returned an empty
                            ' name.
                            odtClientConfig = New DataTable("ClientConfig")
                            odtClientConfig.Columns.Add("Mandantname", GetType(String))
                            odtClientConfig.Columns.Add("SQLServer", GetType(String))
                            odtClientConfig.Columns.Add("SQLUser", GetType(String))
                            odtClientConfig.Columns.Add("SQLPW", GetType(String))
                            odtClientConfig.Columns.Add("DBName", GetType(String))
                            odtClientConfig.Columns.Add("Laufwerk", GetType(String))
                            odtClientConfig.Columns.Add("UNCPath", GetType(String))
                        End If
                        Dim oNewdr As DataRow = odtClientConfig.NewRow
                        oNewdr.Item("Mandantname") = sicherungssatz.Mandantenname
                        ' Replaces "localhost" with this machine's host name, so "localhost\INST"
                        ' is stored as "HOST\INST" in the generated configuration.
                        oNewdr.Item("SQLServer") = moRestorConfig.DBServer.Replace("localhost", clsNetwork.GetHostName)
                        oNewdr.Item("DBName") = strDBname
                        oNewdr.Item("SQLUser") = moRestorConfig.DBUser
                        ' DataRow lookups by column name fall back to a case-insensitive match, so
                        ' "sqlPW" finds the SQLPW column.
                        oNewdr.Item("sqlPW") = moRestorConfig.DBPasswort
                        oNewdr.Item("Laufwerk") = moConfig.NetzlaufwerkBuchstabe
                        ' The share name matches the one SetNetzwerk creates for the documents.
                        oNewdr.Item("UNCPath") = clsNetwork.GetHostName & "\X5Database"
                        odtClientConfig.Rows.Add(oNewdr)
                    End If
                Next

                ''Sonstige Dateien Rücksichern
                If SuccesDB AndAlso moConfig.SaveOtherFiles Then
                    ' Extra files are restored only if the last entry decompressed and
                    ' SaveOtherFiles is on; the nested OF.zip is first extracted from the outer
                    ' archive, then unpacked.
                    ozip = New clsZip
                    AddHandler ozip.StartProgress, AddressOf ZipStart
                    AddHandler ozip.EndProgress, AddressOf ZipEnd
                    AddHandler ozip.Progress, AddressOf sendZipProgress
                    AddHandler ozip.FileProgress, AddressOf sendZipFileProgress

                    ozip.ZipFile = moConfig.BackupPath

                    Dim FileArray As New ArrayList
                    ' Browse lists the member names; only an exact "OF.zip" match is taken.
                    For Each sFile As String In ozip.Browse(ozip.ZipFile)
                        If sFile = "OF.zip" Then
                            FileArray.Add(sFile)
                            Exit For
                        End If
                    Next

                    If FileArray.Count Then
                        If Me.moConfig.Encrypt = True Then
                            ozip.Password = CRYPPWD
                        End If

                        If ozip.DeCompressFiles(ozip.ZipFile, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", FileArray) = False Then
                            AddLog("Konnte die weiteren Dateien nicht Dekomprimieren.")
                        End If


                        ' Existence is checked on disk, so a file left over in the temp folder
                        ' from an earlier run would also be used here.
                        If System.IO.File.Exists(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\OF.zip") Then
                            ozip.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\OF.zip"

                            RaiseEvent Progress(20, 100, "Wiederherstellungsvorgang 'weitere Dateien'")
                            AddLog(" Wiederherstellungsvorgang 'weitere Dateien'")

                            If moConfig.OtherFolders.Count Then
                                If Me.moConfig.Encrypt = True Then
                                    ozip.Password = CRYPPWD
                                End If
                                ' Everything in OF.zip is unpacked into the first configured
                                ' folder only, however many folders were saved.
                                blnOtherFilesRestored = ozip.DeCompress(CStr(moConfig.OtherFolders(0)))

                                If blnOtherFilesRestored Then
                                    AddLog(" Wiederherstellungsvorgang 'weitere Dateien' Erfolgreich abgeschlossen")
                                Else
                                    AddLog(" Fehler bei: Wiederherstellungsvorgang 'weitere Dateien'")
                                End If
                                AddLog(" Log des Wiederherstellungsvorganges für 'weitere Dateien'")
                                For Each strText As String In ozip.LogFile
                                    AddLog("    " & strText)
                                Next
                            End If
                        End If
                    End If


                End If


                '###############################################
                'Fertigstellung der Automatischen Client Konfiguration
                '###############################################
                If moConfig.AutoClientKonfiguration = False Then Exit Function

                ' Client stick: writes the client table as XML into AutoConfigPath, copies every
                ' application file there and adds an autorun file that opens the client
                ' executable.
                AddLog("USB Client Konfiguration wurde gewählt.")
                ' AutoConfigPath must exist and end with a separator, since file names are
                ' appended to it directly.
                If System.IO.Directory.Exists(moConfig.AutoConfigPath) = True Then
                    If oDSclientConfig Is Nothing Then
                        oDSclientConfig = New DataSet("Client Configuration")
                        oDSclientConfig.Tables.Add(odtClientConfig)
                        oDSclientConfig.WriteXml(moConfig.AutoConfigPath & "welrolorX5Config.xml")
                        'Die Dateien ins Konfigurationsverzeichniss kopieren
                        intCountProgress = 0
                        ' File.Copy without the overwrite flag throws when a file already exists
                        ' on the target, which ends the restore in the outer Catch.
                        For Each sFile As String In System.IO.Directory.GetFiles(mstrApplicationPath)
                            ofiClientDelete = New System.IO.FileInfo(sFile)
                            If ofiClientDelete.Exists Then
                                System.IO.File.Copy(sFile, moConfig.AutoConfigPath & New System.IO.FileInfo(sFile).Name)
                            End If
                            intCountProgress += 1
                            ' The maximum is the file count plus one, and the final step after the
                            ' loop brings the value up to that maximum.
                            RaiseEvent Progress(intCountProgress, System.IO.Directory.GetFiles(mstrApplicationPath).Length + 1, "Erstelle WELROLOR X5 Client Konfigurationsstick")
                        Next
                        intCountProgress += 1
                        RaiseEvent Progress(intCountProgress, System.IO.Directory.GetFiles(mstrApplicationPath).Length + 1, "Erstelle WELROLOR X5 Client Konfigurationsstick")
                        ' The autorun file makes the stick open "WELROLOR X5 Client.exe", which
                        ' must be among the copied application files.
                        Dim oSW As New System.IO.StreamWriter(moConfig.AutoConfigPath & "Autorun.inf")
                        oSW.WriteLine("[autorun]")
                        oSW.WriteLine("open=""WELROLOR X5 Client.exe""")
                        oSW.Close()
                    End If
                End If

            Else
                ' Reached when no entry named anything to restore or the database server check
                ' failed.
                Throw New Exception("Es wurden keine Datein zur wiederherstellung angegeben.")
            End If


        Catch ex As Exception
            ' The message and stack trace are logged before rethrowing; Finally still computes the
            ' result and raises EndBackup, unlike BackItUp's failure path.
            AddLog("Fehler: ")
            AddLog(ex.Message)
            AddLog("Trace: " & ex.StackTrace)
            AddLog("---")
            Throw ex
        Finally
            If ozip IsNot Nothing Then ozip = Nothing
            If oarClientConfig IsNot Nothing Then oarClientConfig = Nothing
            If cfgRestoreCfg IsNot Nothing Then cfgRestoreCfg = Nothing
            If odtClientConfig IsNot Nothing Then odtClientConfig = Nothing
            If oDSclientConfig IsNot Nothing Then oDSclientConfig = Nothing
            If ofiClientDelete IsNot Nothing Then ofiClientDelete = Nothing
            ' Because this assignment sits in Finally, it sets the result for the normal end, for
            ' the early exit when auto client configuration is off, and for the exception path.
            RestoreIt = SuccesDB And Not blnAnyError
            RaiseEvent EndBackup(SuccesDB)
        End Try
    End Function


    ''' <summary>
    ''' Depth-first search for the first folder holding at least five .lst files, starting at
    ''' sPrintserverpath itself; returns "" if none is found. Example: the start folder has 2 .lst
    ''' files, its first subfolder A has 0 and is searched recursively without result, and subfolder
    ''' B has 7, so B is returned.
    ''' </summary>
    Private Function GetPrintserverRoot(ByVal sPrintserverpath As String) As String
        GetPrintserverRoot = ""
        Try
            ' A subfolder with five or more .lst files is returned without looking deeper; one
            ' with fewer is searched recursively, and the first non-empty result ends the loop.
            If System.IO.Directory.GetFiles(sPrintserverpath, "*.lst").Length < 5 Then
                Dim strDir As String
                For Each strDir In System.IO.Directory.GetDirectories(sPrintserverpath)
                    If System.IO.Directory.GetFiles(strDir, "*.lst").Length < 5 Then
                        GetPrintserverRoot = GetPrintserverRoot(strDir)
                    Else
                        GetPrintserverRoot = strDir
                    End If
                    If GetPrintserverRoot.Length <> 0 Then Exit For
                Next
            Else
                GetPrintserverRoot = sPrintserverpath
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Recursively renames files whose path contains õ, ▄ or ³ to use ä, Ü and ü, so "Br³cke.lst"
    ''' becomes "Brücke.lst"; each file is copied to the new name and the original then deleted.
    ''' Folder names themselves are not renamed, and the return value is always Nothing.
    ''' </summary>
    Private Function RepairNames(ByVal sprintserverpath As String) As String
        RepairNames = Nothing

        RaiseEvent Progress(0, 100, "Reparatur der Dateinamen...bitte haben Sie ein Moment gedult")

        ' Subfolders are processed before the files of the current folder.
        For Each sDir As String In System.IO.Directory.GetDirectories(sprintserverpath)
            RepairNames(sDir)
        Next

        For Each sFile As String In System.IO.Directory.GetFiles(sprintserverpath)
            ' The replacements are applied to the full path string returned by GetFiles.
            If sFile.Contains("õ") Or sFile.Contains("▄") Or sFile.Contains("³") Then
                AddLog("Reparatur Datei von " & sFile & " nach " & sFile.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                RaiseEvent Progress(0, 100, "Reparatur Datei von " & sFile & " nach " & sFile.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                System.IO.File.Copy(sFile, sFile.Replace("õ", "ä").Replace("▄", "Ü").Replace("³", "ü"))
                System.IO.File.Delete(sFile)
            End If
        Next

    End Function

    ''' <summary>
    ''' Makes a restored document folder reachable over the network: shares its parent as
    ''' X5Database, maps the configured drive letter to that share, then stores the drive-based path
    ''' in the client record. Example: with a document folder ...\Welrolor\X5PrintServer-M1 and
    ''' drive letter X, the share points at ...\Welrolor and the stored path is
    ''' "X:\X5PrintServer-M1".
    ''' </summary>
    Private Sub SetNetzwerk(ByVal sPrintserverPath As String, ByVal Mandantname As String)
        Try
            If Not sPrintserverPath.Length = 0 Then
                RaiseEvent Progress(5, 10, "Freigaben erstellung")
                ' The parent of this folder is what gets shared, so the client folder appears
                ' directly under the share root.
                Dim oOdnerInfo As New System.IO.DirectoryInfo(sPrintserverPath)
                Dim blnFreigabeVorhanden As Boolean = False
                Dim blnLaufwerkVorhanden As Boolean = False

                AddLog("Versuche Mandantenpfad für das Netzwerk vorzubereiten")
                AddLog("Physikalischer Mandantenpfad: " & sPrintserverPath)

                ''Prüfe ob es schon eine Freigabe gibt und 

                ''FREIGABE, die freigabe war ursprünglich genau 1Ordner höher als die Mandantenfreigabe... 
                If Not oOdnerInfo.Parent Is Nothing Then
                    AddLog("  Prüfe ob Freigabe X5Database vorhanden ist")
                    ' A LIKE filter without wildcards acts as a name match, case-insensitive under
                    ' the DataTable default.
                    For Each oDR As DataRow In clsNetwork.GetShared(clsNetwork.GetHostName).Select("Name LIKE 'X5database'")
                        'Gibt es eine Freigabe mit dem gewünschten Pfad ?
                        AddLog("    Freigabe vorhanden: " & oDR.Item("Path"))
                        ' An existing X5Database share pointing elsewhere is removed; ShareFolder
                        ' is then called in every case, including when the share already points at
                        ' the right folder.
                        If (Not oDR.Item("Path") = oOdnerInfo.Parent.FullName) Then
                            ''Wenn eine Freigabe vorhanden ist aber der Pfad nichtübereinstimmt, die Freigabe enfernen.
                            AddLog("  Freigabe ist nicht die Anzulegende Freigabe, vorhandene Freigabe wird entfernt!")
                            clsNetwork.DeleteShare("X5Database")
                        Else
                            AddLog("  Freigabe ist schon vorhanden..")
                        End If
                    Next

                    'Dort eine Freigabe anlegen
                    clsNetwork.ShareFolder(oOdnerInfo.Parent.FullName, "X5Database")
                End If

                AddLog("Prüfe ob Laufwerk " & moConfig.NetzlaufwerkBuchstabe & ":\ schon vorhanden ist.")
                ' Only the drive root name is compared, for example "X:\" for letter X.
                For Each oDI As System.IO.DriveInfo In WELROLOR.Tools.clsPath.GetNetworkHDD
                    '' Hier nur die Laufwerksleiste verknüpfen, nicht den Ordner!
                    If oDI.Name = moConfig.NetzlaufwerkBuchstabe & ":\" Then
                        blnLaufwerkVorhanden = True
                    End If
                Next

                ' An existing drive with the same letter is kept as it is, and the mapping is
                ' skipped with a log line.
                If blnLaufwerkVorhanden = False Then
                    AddLog("Netzlaufwerk wird angelegt:")
                    AddLog("  Laufwerksbuchstabe " & moConfig.NetzlaufwerkBuchstabe)
                    AddLog("  Freigabe " & "\\" & WELROLOR.Network.clsNetwork.GetHostName & "\X5database")
                    WELROLOR.Network.clsNetwork.MapNetworkDevice(moConfig.NetzlaufwerkBuchstabe, "\\" & WELROLOR.Network.clsNetwork.GetHostName & "\X5database")
                Else
                    AddLog("Laufwerk " & moConfig.NetzlaufwerkBuchstabe & ":\ Existiert schon, die Laufwerksverknüpfung kann nicht angelegt werden!")
                End If


                'Zuletzt den Mandanten einstellen

                AddLog("")
                AddLog("Laufwerk wird nun fest in der Datenbank geschrieben")
                AddLog("  Suche den angelegten Mandanten")
                ' The first client whose name matches exactly gets the drive-based document path;
                ' later records with the same name are left unchanged.
                For Each odr As DataRow In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetX5Mandanten.Rows

                    If odr.Item("Mandantenname") = Mandantname Then
                        AddLog("  Mandant '" & odr.Item("mandantenname") & "' gefunden, ID: " & odr.Item("ID"))
                        WELROLOR.Backup.X5Backup.clsX5MandantenInfo.SetPrintserverPathFromMandant(odr.Item("ID"), moConfig.NetzlaufwerkBuchstabe & ":\X5PrintServer-" & Mandantname)
                        For Each Errorstring As String In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors
                            AddLog("    " & Errorstring)
                        Next
                        Exit For
                    End If
                Next
            Else
                ''Einen Printserverpfad konnte keine Bestimmung erfolgen, vermutlich keine Dokumente gesichert 
                AddLog("Anscheinend wurde der Printserver nicht korrekt zurückgesichert für Mandant " & Mandantname)
            End If

        Catch ex As Exception
            ' Exceptions are shown in a message box and not rethrown, so RestoreIt carries on with
            ' the next steps.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Unpacks a client's inner database archive from the temp folder, restores each .bak it
    ''' contains and returns a catalog name, or "" on failure. When a client with the same name
    ''' exists, the Message event decides: No overwrites it, Yes appends the number of existing
    ''' matches to the name.
    ''' </summary>
    Private Function RestoreDB(ByVal BackupFile As String, ByVal Mandantenname As String) As String
        RestoreDB = ""
        Dim oZip As New clsZip
        ' Starts as True, so the existing client is overwritten when there is no name clash and
        ' also when Answer matches neither Yes nor No.
        Dim blnOverwrite As Boolean = True
        Dim blnDBBackup As Boolean = False
        Dim strCatalogname As String = ""
        Dim Answer As Object
        AddHandler oZip.StartProgress, AddressOf ZipStart
        AddHandler oZip.EndProgress, AddressOf ZipEnd
        AddHandler oZip.Progress, AddressOf sendZipProgress
        AddHandler oZip.FileProgress, AddressOf sendZipFileProgress
        Try
            ' BackupFile is relative to the temp Dasi folder, where RestoreIt extracted it from
            ' the outer archive.
            oZip.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\" & BackupFile
            Me.AddLog("    Dekomprimierung Datenbank (" & BackupFile & ")")
            If Me.moConfig.Encrypt = True Then
                oZip.Password = CRYPPWD
            End If
            If oZip.DeCompress(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi") = False Then
                AddLog("      Dekomprimierung Datenbank (" & BackupFile & ") ist Fehlgeschlagen!")
                AddLog("      Weiterführende Meldungen:")
                For Each sErrorText As String In oZip.LogFile
                    AddLog(sErrorText)
                Next
                AddLog("----")
            Else
                'Prüfe ob es eine Datenbank oder 2 gibt... wobei die 2te mit 1 anfängt...
                For Each sFilename As String In System.IO.Directory.GetFiles((WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\").Replace("\\", "\"), "*.bak")
                    'Prüfen ob diese Datenbank schon existiert..
                    For Each oDr As DataRow In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetX5Mandanten.Select("Mandantenname LIKE '" & Replace(Mandantenname, "'", "''") & "'")
                        ' Quotes are doubled to keep the filter valid; the exact comparison
                        ' repeats the check because characters such as * or % in a name act as
                        ' wildcards in a LIKE filter.
                        If oDr.Item("Mandantenname") = Mandantenname Then
                            'Diesen Mandanten gibt es schon Frage den User was er machen will :-)
                            Me.AddLog("     Benutzerfrage: Ein Mandant mit dem Namen: " & Mandantenname & " existiert schon, soll ein 2ter angelegt werden 'Ja' oder soll dieser Mandant überschrieben werden 'Nein'" & Environment.NewLine & "Sollten Sie sich nicht sicher sein, empfehlen wir 'Ja' zu wählen um ein 2ten Mandanten anzulegen")
                            RaiseEvent Message("Ein Mandant mit dem Namen: " & Mandantenname & " existiert schon, soll ein 2ter angelegt werden 'Ja' oder soll dieser Mandant überschrieben werden 'Nein'" & Environment.NewLine & "Sollten Sie sich nicht sicher sein, empfehlen wir 'Ja' zu wählen um ein 2ten Mandanten anzulegen", Answer)

                            ' Answer comes back through the ByRef argument of the Message event.
                            If Answer = MsgBoxResult.No Then
                                'FRage abarbeiten der user will den Mandanten überschreiben 
                                Me.AddLog("       ->User: Mandant soll überschrieben werden")
                                blnOverwrite = True
                                Exit For
                            ElseIf Answer = MsgBoxResult.Yes Then
                                'FRage abarbeiten der user will einen zweiten Mandanten anlegen...
                                Me.AddLog("       ->User: Es soll ein 2ter Mandant angelegt werden")
                                blnOverwrite = False
                                ' The new name is the old one plus the number of existing matches:
                                ' with one client named "M1", the restore is made as "M11".
                                Mandantenname &= CStr(WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetX5Mandanten.Select("Mandantenname LIKE '" & Replace(Mandantenname, "'", "''") & "'").Length)
                                Me.AddLog("      Restore Logging:")
                                For Each Errorstring As String In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors
                                    Me.AddLog("        " & Errorstring)
                                Next
                                Me.AddLog("      Restore Logging End")
                                Exit For
                            End If
                        End If
                    Next

                    If blnDBBackup = False Then
                        'Prüfe ob ne datenbank da ist...
                        'Keine Datenbank
                        Me.AddLog("      Konnte keine entpackten Datenbanksicherungen finden(in " & WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\).")
                        Me.AddLog("      ->Prüfen Sie ihre Datensicherung!")
                    End If

                    ' RestoreX5DB receives the possibly suffixed name and the overwrite choice,
                    ' and returns a catalog name or "" on failure.
                    strCatalogname = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.RestoreX5DB(sFilename, Mandantenname, moRestorConfig.DBServer, moRestorConfig.DBUser, moRestorConfig.DBPasswort, blnOverwrite)
                    If strCatalogname.Length <> 0 Then
                        For Each odr As DataRow In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetX5Mandanten.Select("Mandantenname LIKE '" & Replace(Mandantenname, "'", "''") & "'")
                            RestoreDB = CStr(odr.Item("catalog"))
                            Exit For
                        Next

                        Me.AddLog("Datenrücksicherung Mandant " & Mandantenname & " erfolgreich")
                    Else
                        Me.AddLog("Datenrücksicherung Mandant " & Mandantenname & " nicht erfolgreich")
                    End If

                    For Each Errorstring As String In WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors
                        Me.AddLog("  " & Errorstring)
                    Next

                    'Errors Löschen
                    For i As Integer = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors.Count - 1 To 0 Step -1
                        WELROLOR.Backup.X5Backup.clsX5MandantenInfo.Errors.RemoveAt(i)
                    Next

                    'Entpackte Datenbank löschen...
                    System.IO.File.Delete(sFilename)
                Next

                ' The returned value is the name from the last RestoreX5DB call, replacing the
                ' catalog read from the client list; without any .bak file it remains "".
                RestoreDB = strCatalogname
            End If
        Catch ex As Exception
            ' Exceptions are only logged; the caller receives whatever value was assigned so far,
            ' "" unless a name had already been set.
            AddLog(ex.Message)
        Finally
            If Not oZip Is Nothing Then oZip = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Restores one client's documents into the shared documents folder under
    ''' Welrolor\X5PrintServer-&lt;client&gt;: the PS archive, or ForceArchiveName, is extracted
    ''' from the backup into temp, then unpacked into that folder. Returns that folder path, or ""
    ''' when Printserver is empty, the shared documents folder is missing, the outer extraction
    ''' fails or an exception occurs.
    ''' </summary>
    Private Function RestoreX5PrintServer(ByVal Printserver As String, ByVal MandantenName As String, Optional ByVal ForceArchiveName As String = "") As String
        Dim oZIP As New clsZip
        Dim strNeuerPrintserverPfad As String = ""

        '###########################################
        'Restorevorgang der Printserver
        '###########################################
        AddHandler oZIP.StartProgress, AddressOf ZipStart
        AddHandler oZIP.EndProgress, AddressOf ZipEnd
        AddHandler oZIP.Progress, AddressOf sendZipProgress
        AddHandler oZIP.FileProgress, AddressOf sendZipFileProgress
        Try
            ' A non-zero length converts to True; an empty Printserver skips everything and
            ' returns "".
            If Printserver.Length Then
                AddLog("Stelle Dokumentenordner wieder her (Mandant: " & MandantenName & ")")
                Dim FileArray As New ArrayList
                ' The archive name follows BackupX5's naming "PS" + client name + ".zip" unless
                ' the caller forces a name.
                If ForceArchiveName.Length = 0 Then
                    FileArray.Add("PS" & MandantenName & ".zip")
                Else
                    FileArray.Add(ForceArchiveName)
                End If

                AddLog("  Prüfe nach erforderlichen Ordnern")
                ' Missing Welrolor and client folders are created, but only if the shared
                ' documents folder itself exists.
                If System.IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente) Then
                    AddLog("    Gemeinsame Dokumenteordner vorhanden.")
                    AddLog("    Prüfe auf WELROLOR Printserverordner.")
                    If Not System.IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor") Then
                        AddLog("      Nicht vorhanden, versuche Ordner zu erstellen.")
                        System.IO.Directory.CreateDirectory(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor")
                        AddLog("        Erstellen erfolgreich.")
                    End If
                    AddLog("    Prüfe nach Printserverordner für Mandant (" & WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName & ").")
                    If Not System.IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName) Then
                        AddLog("      Nicht vorhanden, versuche Ordner zu erstellen.")
                        System.IO.Directory.CreateDirectory(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName)
                        AddLog("        Erstellen erfolgreich.")
                    End If

                    'Jetzt die Dokumente rücksichern
                    If System.IO.Directory.Exists(WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName) Then
                        AddLog("    Zurücksichern von X5 Dokumenten.")
                        If Me.moConfig.Encrypt = True Then
                            oZIP.Password = CRYPPWD
                        End If
                        ' Outer step: the client archive is copied out of the backup into the temp
                        ' Dasi folder.
                        If oZIP.DeCompressFiles(Me.moConfig.BackupPath, WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi", FileArray) = True Then
                            ' A fresh clsZip for the inner archive, so nothing from the outer
                            ' extraction carries over, and the handlers are attached again.
                            oZIP = New clsZip()
                            AddHandler oZIP.StartProgress, AddressOf ZipStart
                            AddHandler oZIP.EndProgress, AddressOf ZipEnd
                            AddHandler oZIP.Progress, AddressOf sendZipProgress
                            AddHandler oZIP.FileProgress, AddressOf sendZipFileProgress
                            AddLog("      Zwischendatei erfolgreich zurückgesichert.")
                            oZIP.ZipFile = WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi\" & FileArray(0)
                            strNeuerPrintserverPfad = WELROLOR.Tools.clsPath.GemeinsameDokumente & "\Welrolor\X5PrintServer-" & MandantenName
                            If Me.moConfig.Encrypt = True Then
                                oZIP.Password = CRYPPWD
                            End If
                            ' The return path is set before this call, so a failed inner
                            ' extraction still returns the folder path and only logs the failure.
                            If oZIP.DeCompress(strNeuerPrintserverPfad) Then
                                AddLog("      X5 Dokumenteordner für Mandant '' erfolgreich zurückgesichert.")
                                AddLog("        Log:")
                                For Each Logstring As String In oZIP.LogFile
                                    AddLog("          " & Logstring)
                                Next
                                AddLog("        Log Ende---")
                            Else
                                AddLog("      X5 Dokumenteordner für Mandant '' konnte nicht zurückgesichert werden.")
                                AddLog("        Log:")
                                For Each Errstring As String In oZIP.LogFile
                                    AddLog("          " & Errstring)
                                Next
                                AddLog("        Log Ende---")
                            End If

                        Else
                            AddLog("      Zwischendatei konnte nicht zurückgesichert werden.")
                            AddLog("        Log:")
                            For Each Errstring As String In oZIP.LogFile
                                AddLog("          " & Errstring)
                            Next
                            AddLog("        Log Ende---")
                        End If
                    End If
                Else
                    AddLog("    Gemeinsame Dokumenteordner nicht vorhanden. Vorgang kann nicht abgeschlossen werden.")
                End If

            End If
        Catch ex As Exception
            AddLog("Fehler:")
            AddLog(ex.Message)
            AddLog("Trace:")
            AddLog(ex.StackTrace)
        End Try

        Return strNeuerPrintserverPfad
    End Function

    ''' <summary>
    ''' Returns True if the database server in oRestorConf accepts its credentials; for any other
    ''' program value the result stays False.
    ''' </summary>
    Public Function SearchForRestoreServer(ByVal oRestorConf As clsRestoreConfig, Optional ByVal WELROLORProgramm As eProgramm = eProgramm.X5ProPlus) As Boolean
        SearchForRestoreServer = False
        Try
            If WELROLORProgramm = eProgramm.X5ProPlus Then
                SearchForRestoreServer = WELROLOR.Backup.X5Backup.clsServerInfo.CheckServer(oRestorConf.DBServer, oRestorConf.DBUser, oRestorConf.DBPasswort)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Packs every existing folder from OtherFolders into OF.zip in the given folder, keeping
    ''' original paths, and writes of.conf listing the folders that were included. Missing folders
    ''' are only logged; the function returns True or throws, and with no folders configured it does
    ''' nothing and returns True.
    ''' </summary>
    <Description("Speichern von Sonstigen Dateien")> Private Function SaveOtherFiles(ByVal TemporaererPfad As String) As Boolean
        Dim dsOtherFiles As New DataSet("OtherFiles")
        Dim odt As DataTable = Nothing
        Dim odr As DataRow
        Dim ofiTempDI As System.IO.DirectoryInfo
        Dim ofiDI As System.IO.DirectoryInfo
        Dim ozip As clsZip
        Try
            ' Count is converted to Boolean, so any non-zero count enables the extra-files step.
            If moConfig.OtherFolders.Count Then
                ofiTempDI = New System.IO.DirectoryInfo(TemporaererPfad)
                If ofiTempDI.Exists = False Then
                    ofiTempDI.Create()
                End If
                If odt Is Nothing Then
                    odt = New DataTable("OtherFiles")
                    odt.Columns.Add("Directory", GetType(String))
                End If

                ozip = New clsZip
                AddHandler ozip.StartProgress, AddressOf ZipStart
                AddHandler ozip.EndProgress, AddressOf ZipEnd
                AddHandler ozip.Progress, AddressOf sendZipProgress
                AddHandler ozip.FileProgress, AddressOf sendZipFileProgress

                ' Only folders that exist are added to the archive and to the of.conf table, so
                ' both list the same set.
                For Each FileObject As Object In moConfig.OtherFolders
                    ofiDI = New System.IO.DirectoryInfo(CStr(FileObject))
                    If ofiDI.Exists Then
                        ozip.AddDirectory(CStr(FileObject), True, False)
                        odr = odt.NewRow
                        odr.Item("Directory") = ofiDI.FullName
                        odt.Rows.Add(odr)
                    Else
                        AddLog(" Pfad " & ofiDI.FullName & " konnte nicht gefunden werden.")
                    End If
                Next
                AddLog("Komprimiere sonstige Dateien")
                If Me.moConfig.Encrypt = True Then
                    ozip.Password = CRYPPWD
                End If
                ' Original paths are kept in the archive, which RestoreIt later unpacks into the
                ' first configured folder.
                ozip.SaveOriginalPath = True
                ozip.ZipFile = ofiTempDI.FullName & "\OF.zip"
                If Me.moConfig.Encrypt = True Then
                    ozip.Password = CRYPPWD
                End If
                ozip.Compress()
                If odt IsNot Nothing Then
                    dsOtherFiles = New DataSet("OtherFiles")
                    dsOtherFiles.Tables.Add(odt)
                    ' of.conf is placed next to the archives so BackupX5's *.conf sweep packs it
                    ' into dasi.zip, where GetConfigOFFromFile finds it and GetConfigFromFile
                    ' skips it by name.
                    dsOtherFiles.WriteXml(TemporaererPfad & "\of.conf")
                End If
            End If
            Return True

        Catch ex As Exception
            Throw ex
        Finally
            ozip = Nothing
            ofiTempDI = Nothing
        End Try
    End Function



    ''' <summary>
    ''' Prüft ob die Angegebene Datei eine Backupdatei von WELROLOR Data ist
    ''' </summary>
    <System.ComponentModel.Description("Prüft ob die Angegebene Datei eine Backupdatei von WELROLOR Data ist")> _
    Public Function CheckBackupFile(ByVal sFilename As String) As Boolean
        ' Returns True as soon as any member name contains ".conf" or ".job"; an archive without
        ' such members falls through and returns the default False.
        Dim ozip As New clsZip()
        Try
            For Each dateiname As String In ozip.Browse(sFilename)
                ' Plain substring checks, so a member such as "x.config" also matches.
                If dateiname.Contains(".conf") Or dateiname.Contains(".conf") Or dateiname.Contains(".job") Then
                    Return True
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ozip = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Erhalten der Konfiguration aus der Backupdatei
    ''' </summary>
    <System.ComponentModel.Description("Erhalten der Konfiguration aus der Backupdatei")> _
    Public Function GetConfigFromFile(ByVal TemporaererPfad As String) As clsSicherungsSatzConfig()
        ' Reads the restore entries stored in the backup at Config.BackupPath: all .conf and .job
        ' members are extracted into TemporaererPfad, each .conf except of.conf becomes a
        ' clsSicherungsSatzConfig, and each .job is converted into an entry flagged as an old
        ' archive. Throws if the archive has no such members or extraction fails, and otherwise
        ' returns a possibly empty array.
        Dim oarRet As ArrayList = Nothing
        Dim oDumpdata As ArrayList = Nothing
        Dim blnIsNewSavedVersion As Boolean = False
        Try
            Dim oZip As New clsZip
            AddLog("Suche Konfigurationsdateien")
            ' The archive read is always Config.BackupPath; TemporaererPfad only receives the
            ' extracted files.
            For Each zipFile As String In oZip.Browse(moConfig.BackupPath)

                If zipFile.Contains(".conf") Or zipFile.Contains(".conf") Or zipFile.Contains(".job") Then
                    AddLog("Konfiguration gefunden für Mandant: " & zipFile.Replace(".conf", ""))
                    If oDumpdata Is Nothing Then oDumpdata = New ArrayList
                    oDumpdata.Add(zipFile)

                    If zipFile.Contains(".job") Then
                        'Konfiguration der Aktuellen Version von Welrolor (starke Abteilung)
                        blnIsNewSavedVersion = True
                    End If
                End If
            Next
            If Not oDumpdata Is Nothing Then
                If oDumpdata.Count <> 0 Then

                    Dim cfgSicherungsSatzConfig As clsSicherungsSatzConfig
                    Dim ofiTempDI As New System.IO.DirectoryInfo(TemporaererPfad)
                    Dim ofiFileinfoTemp As System.IO.FileInfo

                    ' An existing temp folder is emptied of files first, so leftover .conf or .job
                    ' files from earlier runs are not read as part of this archive.
                    If ofiTempDI.Exists = False Then
                        AddLog("Erstelle Temporären Ordner")
                        ofiTempDI.Create()
                        AddLog("Temporärer Ordner erstellt")
                    Else
                        AddLog("Temporärer Ordner vorhanden")
                        For Each ofiTempDatei As System.IO.FileInfo In ofiTempDI.GetFiles
                            If ofiTempDatei.Exists Then
                                AddLog("  Entferne Datei: " & ofiTempDatei.Name)
                                ofiTempDatei.Delete()
                            End If
                        Next
                        AddLog("Temporärer Ordner ist leer")
                    End If

                    ' A new DirectoryInfo is created because the earlier instance keeps the Exists
                    ' value it read before Create.
                    ofiTempDI = New System.IO.DirectoryInfo(TemporaererPfad)
                    If ofiTempDI.Exists = True Then
                        If moConfig.Encrypt = True Then
                            oZip.Password = CRYPPWD
                        End If
                        ' All config members found are extracted in one call into the temp folder.
                        If oZip.DeCompressFiles(moConfig.BackupPath, TemporaererPfad, oDumpdata) Then
                            For Each ofiTempDatei As System.IO.FileInfo In ofiTempDI.GetFiles("*.conf")
                                ' of.conf describes the extra folders, not a client, so it is
                                ' excluded here and read by GetConfigOFFromFile instead.
                                If ofiTempDatei.Name <> "of.conf" Then
                                    cfgSicherungsSatzConfig = New clsSicherungsSatzConfig

                                    ''Prüfen ob die Konfiguration in das Systel gepasst hat
                                    If cfgSicherungsSatzConfig.Load(ofiTempDatei.FullName) Then
                                        If oarRet Is Nothing Then oarRet = New ArrayList
                                        oarRet.Add(cfgSicherungsSatzConfig)
                                    End If
                                End If
                            Next


                            ' A .job file holds an option set; its first catalog, when catalogs
                            ' are saved, becomes the entry's backup name.
                            For Each ofiTempDatei As System.IO.FileInfo In ofiTempDI.GetFiles("*.job")
                                Dim bo As New clsOption
                                If bo.LoadOptions(ofiTempDatei.FullName) Then
                                    cfgSicherungsSatzConfig = New clsSicherungsSatzConfig

                                    If bo.SaveX5Catalog AndAlso bo.X5Catalogs.Count Then
                                        cfgSicherungsSatzConfig.Backupname = bo.X5Catalogs(0)
                                    End If
                                    ' The client name is the backup name without its first three
                                    ' characters, so a value "ABCxyz" yields "xyz"; names of three
                                    ' characters or fewer leave Mandantenname unset.
                                    If cfgSicherungsSatzConfig.Backupname.Length > 3 Then
                                        cfgSicherungsSatzConfig.Mandantenname = cfgSicherungsSatzConfig.Backupname.Substring(3)
                                    End If

                                    ' If the archive holds X5_Formulare.zip, that member name
                                    ' becomes the printserver archive, which RestoreIt passes as
                                    ' the forced archive name.
                                    For Each Filename As String In oZip.Browse(moConfig.BackupPath)
                                        If Filename.Contains("X5_Formulare.zip") Then
                                            cfgSicherungsSatzConfig.Printserver = "X5_Formulare.zip"
                                            Exit For
                                        End If
                                    Next
                                    ' Backup name is replaced by the archive path, and OldArchive
                                    ' makes RestoreIt extract X5_Backup.zip for this entry.
                                    cfgSicherungsSatzConfig.Backupname = moConfig.BackupPath
                                    cfgSicherungsSatzConfig.OldArchive = True
                                    If oarRet Is Nothing Then oarRet = New ArrayList
                                    oarRet.Add(cfgSicherungsSatzConfig)

                                End If
                            Next

                        Else
                            Throw New Exception("Die Backupdatei konnte nicht entpackt werden, anscheinend ist das Archiv defekt.", New Exception(101600003001))
                        End If
                    Else
                        Throw New Exception("Es bestehen keine Schreibrechte auf den Temporären Ordner, bitte korrigieren Sie dieses!", New Exception(101600003002))
                    End If
                End If
            Else
                Throw New Exception("Das ausgewählte Archiv ist kein WELROLOR Datensicherungsarchive!", New Exception(101600003003))
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If oarRet Is Nothing Then oarRet = New ArrayList
        End Try
        ' The typed array lets callers work with clsSicherungsSatzConfig directly; the Finally
        ' block ensures an empty array rather than Nothing.
        Return oarRet.ToArray(GetType(clsSicherungsSatzConfig))
    End Function

    ''' <summary>
    ''' Extracts of.conf from the backup and returns its single table of saved folders; returns an
    ''' empty table when the member is missing, extraction fails or the XML holds zero or several
    ''' tables. The temp folder is not emptied beforehand.
    ''' </summary>
    Public Function GetConfigOFFromFile(ByVal TemporaererPfad As String) As DataTable
        Dim oDumpdata As ArrayList
        Dim strFilename As String = ""
        Dim oDSOFConfig As New DataSet
        Dim oDTOFConig As New DataTable
        Try
            Dim oZip As New clsZip
            AddLog("Suche Konfigurationsdateien")
            For Each zipFile As String In oZip.Browse(moConfig.BackupPath)

                ' Substring match, so with several matching members the last one listed wins.
                If zipFile.Contains("of.conf") Then
                    AddLog("Konfiguration für weitere Dateien gefunden")
                    strFilename = zipFile
                End If
            Next

            If strFilename <> "" Then
                Dim ofiTempDI As New System.IO.DirectoryInfo(TemporaererPfad)
                Dim ofiFileinfoTemp As System.IO.FileInfo

                If ofiTempDI.Exists = False Then
                    AddLog("Erstelle Temporären Ordner")
                    ofiTempDI.Create()
                    AddLog("Temporärer Ordner erstellt")
                End If

                ofiTempDI = New System.IO.DirectoryInfo(TemporaererPfad)
                If ofiTempDI.Exists = True Then
                    oDumpdata = New ArrayList
                    oDumpdata.Add(strFilename)
                    If moConfig.Encrypt = True Then
                        oZip.Password = CRYPPWD
                    End If
                    ' Only the of.conf member is extracted, and it is read only if it lands in the
                    ' temp folder under exactly that name.
                    If oZip.DeCompressFiles(moConfig.BackupPath, TemporaererPfad, oDumpdata) Then
                        For Each ofiTempDatei As System.IO.FileInfo In ofiTempDI.GetFiles("*.conf")
                            If ofiTempDatei.Name = "of.conf" Then
                                oDSOFConfig.ReadXml(TemporaererPfad & "\of.conf")
                            End If
                        Next
                        ' Exactly one table is accepted; zero or several tables are only logged
                        ' and the empty default table is returned.
                        If oDSOFConfig.Tables.Count = 0 Then
                            AddLog("Konfigurationsdatei konnte nicht gelesen werden")
                        ElseIf oDSOFConfig.Tables.Count > 1 Then
                            AddLog("Die Konfigurationsdatei scheint defekt zu sein")
                        ElseIf oDSOFConfig.Tables.Count = 1 Then
                            oDTOFConig = oDSOFConfig.Tables(0)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            Throw ex
        Finally
            If oDTOFConig Is Nothing Then oDTOFConig = New DataTable
        End Try
        Return oDTOFConig
    End Function

    ''' <summary>
    ''' Sichern von X5 Datenbanken und Printservern
    ''' </summary>
    <System.ComponentModel.Description("Sichern von X5 Datenbanken und Printservern")> _
    Private Function BackupX5(ByVal TemporaererPfad As String)
        ' Builds the backup in the Dasi temp folder: each selected catalog becomes DB<client>.zip,
        ' each printserver row PS<client>.zip, each client a <client>.conf record, plus OF.zip and
        ' of.conf from SaveOtherFiles; everything is then merged into dasi.zip. Returns
        ' SaveOtherFiles' result, and any failure is rethrown with the zip component's messages
        ' appended.
        Dim oarBackuppedDBs As New ArrayList
        Dim blnCompressDB As Boolean
        Dim intCountProgress As Integer = 0
        Dim blnOtherFilesSaved As Boolean = False

        Dim BackupDI As System.IO.DirectoryInfo
        Dim odifBackupFile As System.IO.FileInfo
        Dim oClsRVwerte As clsSicherungsSatzConfig = Nothing
        Dim ozip As New clsZip
        Try
            AddLog("Starte Backup von X5 Daten")
            'Temporären Pfad vorbereiten
            BackupDI = New System.IO.DirectoryInfo(TemporaererPfad)
            ' Existing files in the folder are deleted; subfolders are left as they are.
            If BackupDI.Exists = False Then
                AddLog("Erstelle temporären Pfad")
                BackupDI.Create()
            Else
                AddLog("Temporärer Pfad ist vorhanden")
                For Each strFile As String In System.IO.Directory.GetFiles(BackupDI.FullName)
                    If System.IO.File.Exists(strFile) Then
                        AddLog(" Entferne vorhandene Datei" & strFile)
                        System.IO.File.Delete(strFile)
                    End If
                Next
            End If
            AddLog("")


            ' From here on the fixed Temp\WELROLOR\Dasi folder is used instead of the parameter;
            ' BackItUp passes that same path, so both name one folder.
            BackupDI = New System.IO.DirectoryInfo(WELROLOR.Tools.clsPath.Temp & "\WELROLOR\Dasi")
            If BackupDI.Exists Then
                intCountProgress = 0
                AddLog("Sicher ausgewählte Datenbanken")
                RaiseEvent Progress(1, 4, "Sichern der Datenbanken (je nach Datenbank, kann dieser Vorgang einige Minuten dauern)")
                ' Each configured catalog ID is saved as .bak files, zipped into one archive per
                ' client and recorded; the progress value stays at 1 of 4 while the text counts
                ' the databases.
                For Each lngdatenbank As Integer In moConfig.X5Catalogs
                    RaiseEvent Progress(1, 4, "Sichern der Datenbanken " & CStr(intCountProgress + 1) & " von " & moConfig.X5Catalogs.Count & " (je nach Datenbank, kann dieser vorgang einige Minuten dauern)")
                    AddLog("  Erstelle Backup von Datenbank " & WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetMandantenName(lngdatenbank))
                    ' SaveX5DB writes the .bak files into the folder; on failure only a log line
                    ' is written and no record is kept, so that client gets no .conf.
                    If WELROLOR.Backup.X5Backup.clsX5MandantenInfo.SaveX5DB(lngdatenbank, BackupDI.FullName) Then
                        AddLog("    Sicherung Mandant " & WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetMandantenName(lngdatenbank) & " erfolgreich")
                        ozip = New clsZip
                        oClsRVwerte = New clsSicherungsSatzConfig
                        oClsRVwerte.MandantID = lngdatenbank
                        oClsRVwerte.Mandantenname = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetMandantenName(lngdatenbank)
                        ' A backslash in a client name becomes "_", so "A\B" yields the archive
                        ' "DBA_B.zip" and the record "A_B.conf".
                        oClsRVwerte.Mandantenname = oClsRVwerte.Mandantenname.Replace("\", "_")
                        ' All .bak files starting with the database name go into this client's
                        ' archive; Backupname ends up as the last one's name with .zip instead of
                        ' .bak.
                        For Each odb As System.IO.FileInfo In BackupDI.GetFiles(WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetDBName(lngdatenbank) & "*.bak")

                            oClsRVwerte.Backupname = odb.Name.Replace(".bak", ".zip")
                            ozip.Files.Add(odb.FullName)
                        Next

                        oarBackuppedDBs.Add(oClsRVwerte)

                        AddHandler ozip.StartProgress, AddressOf ZipStart
                        AddHandler ozip.EndProgress, AddressOf ZipEnd
                        AddHandler ozip.Progress, AddressOf sendZipProgress
                        AddHandler ozip.FileProgress, AddressOf sendZipFileProgress
                        AddLog("    Komprimiere Datenbanken (" & BackupDI.FullName & "\DB" & oClsRVwerte.Mandantenname & ".zip)")

                        ozip.ZipFile = BackupDI.FullName & "\DB" & oClsRVwerte.Mandantenname & ".zip"

                        blnCompressDB = False
                        If Me.moConfig.Encrypt = True Then
                            ozip.Password = CRYPPWD
                        End If
                        blnCompressDB = ozip.Compress()
                        AddLog("      Compress DB = " & blnCompressDB)
                        If blnCompressDB = False Then
                            AddLog("    Fehlerlog Komprimierung:")
                            For Each ErrorMSG As String In ozip.LogFile
                                AddLog("      " & ErrorMSG)
                            Next
                            AddLog("    ------")
                        End If


                        If System.IO.File.Exists(BackupDI.FullName & "\DB" & oClsRVwerte.Mandantenname & ".zip") Then
                            AddLog("    Datenbank erfolgreich komprimiert")

                        Else
                            Dim strError As String = ""
                            For Each ErrorMSG As String In ozip.LogFile
                                strError &= Environment.NewLine & ErrorMSG
                            Next
                            AddLog("    Beim Komprimieren der Datenbank ist ein Fehler aufgetreten.")
                            AddLog("      " & strError)
                            AddLog("----------")
                        End If

                        For Each ErrotText As String In ozip.LogFile
                            AddLog("      " & ErrotText)
                        Next
                        ' Every .bak in the folder is deleted after compression, so the next
                        ' client's pattern only sees its own fresh files.
                        For Each odb As System.IO.FileInfo In BackupDI.GetFiles("*.bak")
                            If odb.Exists Then
                                AddLog("      Entferne Temporäre Datei: " & odb.Name)
                                odb.Delete()
                            End If
                        Next

                        AddLog("    Komprimieren der Datenbanken beendet")
                    Else
                        oClsRVwerte = New clsSicherungsSatzConfig
                        oClsRVwerte.MandantID = lngdatenbank
                        oClsRVwerte.Mandantenname = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetMandantenName(lngdatenbank)
                        oClsRVwerte.Mandantenname = oClsRVwerte.Mandantenname.Replace("\", "_")

                        AddLog("  Mandant " & CStr(lngdatenbank) & "(" & oClsRVwerte.Mandantenname & ") konnte nicht gesichert werden.. es ist möglich, dass sich der Mandant nicht auf diesem Rechner befindet!")
                    End If

                    intCountProgress += 1

                Next
            End If
            AddLog("")
            AddLog("Komprimiere Formularpfade")
            RaiseEvent Progress(2, 4, "Archiviere Formularpfade")
            ' Every printserver row is archived; a missing folder throws and aborts the whole
            ' backup, not just this row.
            For Each FormPfad As Data.DataRow In moConfig.Printserver.Rows

                ozip = New clsZip
                AddHandler ozip.StartProgress, AddressOf ZipStart
                AddHandler ozip.EndProgress, AddressOf ZipEnd
                AddHandler ozip.Progress, AddressOf sendZipProgress
                AddHandler ozip.FileProgress, AddressOf sendZipFileProgress

                If System.IO.Directory.Exists(FormPfad.Item("FormularPfad")) Then
                    ozip.AddDirectory(CStr(FormPfad.Item("FormularPfad")), True, True)
                    AddLog("  Printserverordner: " & FormPfad.Item("FormularPfad"))

                    ' The PS archive name uses the row's MandantName as it stands, without the
                    ' backslash replacement applied to database records.
                    ozip.ZipFile = BackupDI.FullName & "\PS" & FormPfad.Item("MandantName") & ".zip"
                    If Me.moConfig.Encrypt = True Then
                        ozip.Password = CRYPPWD
                    End If
                    ozip.Compress()
                    For Each Errorstring As String In ozip.LogFile
                        AddLog("    " & Errorstring)
                    Next
                    AddLog("  Komprimiere Formularpfad beendet")

                    Dim intCount As Integer
                    Dim blnFirstExist As Boolean = False
                    ' The archive is attached to the record with the same MandantID; items are
                    ' read late-bound from the untyped ArrayList.
                    For intCount = 0 To oarBackuppedDBs.Count - 1
                        If oarBackuppedDBs(intCount).MandantID = FormPfad.Item("MandantID") Then
                            oarBackuppedDBs(intCount).printserver = New System.IO.FileInfo(ozip.ZipFile).Name
                            blnFirstExist = True
                            Exit For
                        End If
                    Next
                    ' Without a matching database record, a documents-only record is created so
                    ' the folder can still be restored.
                    If blnFirstExist = False Then
                        ''Wenn kein Sicherungssatz für diesn Printserver vorhanden ist dann extra einen Sicherungssatz erstellen um den Printserver rücksichern zu können
                        Dim o As New clsSicherungsSatzConfig
                        ' This record stores the full archive path, whereas a matched record
                        ' stores only the file name.
                        o.Printserver = ozip.ZipFile
                        o.Mandantenname = FormPfad.Item("MandantName").ToString()
                        If oarBackuppedDBs Is Nothing Then oarBackuppedDBs = New ArrayList
                        oarBackuppedDBs.Add(o)
                    End If
                Else
                    AddLog("Mandantenpfad " & FormPfad.Item("FormularPfad") & " konnte nicht gefunden werden!" & Environment.NewLine & "Stellen Sie sicher, dass dieser Pfad vorhanden ist!")
                    Throw New Exception("Mandantenpfad " & FormPfad.Item("FormularPfad") & " konnte nicht gefunden werden!" & Environment.NewLine & "Stellen Sie sicher, dass dieser Pfad vorhanden ist!")
                End If

            Next

            ozip = New clsZip
            AddHandler ozip.StartProgress, AddressOf ZipStart
            AddHandler ozip.EndProgress, AddressOf ZipEnd
            AddHandler ozip.Progress, AddressOf sendZipProgress
            AddHandler ozip.FileProgress, AddressOf sendZipFileProgress
            AddLog("Zusammenfassen aller Daten")
            ' Each record is written as <client>.conf; these are the files GetConfigFromFile reads
            ' back at restore time.
            For Each oWert As clsSicherungsSatzConfig In oarBackuppedDBs
                oWert.save(BackupDI.FullName & "\" & oWert.Mandantenname & ".conf")
            Next
            ' Must run before the sweep below, because it adds OF.zip and of.conf to the folder.
            blnOtherFilesSaved = SaveOtherFiles(BackupDI.FullName)
            RaiseEvent Progress(3, 4, "Zusammenfassen aller Daten")


            AddLog("  Folgende Dateien werden nun zusammengefasst:")
            ' The outer archive takes every .zip and then every .conf in the folder; dasi.zip does
            ' not exist yet during the sweep, since the folder was emptied at the start.
            For Each odbf As System.IO.FileInfo In BackupDI.GetFiles("*.zip")
                ozip.Files.Add(odbf.FullName)
                AddLog("   - " & odbf.FullName)
            Next
            For Each odbf As System.IO.FileInfo In BackupDI.GetFiles("*.conf")
                ozip.Files.Add(odbf.FullName)
                AddLog("   - " & odbf.FullName)
            Next
            AddLog("  Starte zusammenfassung")
            ' The outer archive is written into the same folder, where BackItUp picks it up for
            ' delivery.
            ozip.ZipFile = BackupDI.FullName & "\dasi.zip"
            If Me.moConfig.Encrypt = True Then
                ozip.Password = CRYPPWD
            End If
            ozip.Compress()
            For Each ErrorString As String In ozip.LogFile
                AddLog("    " & ErrorString)
            Next
            AddLog("  Zusammenfassung beendet")


        Catch ex As Exception
            ' The rethrown message appends the Errors and LogFile of whichever clsZip was used
            ' last, with the original exception kept as inner exception.
            Dim strError As String = ""
            AddLog("----")
            AddLog(" Fehler:")
            AddLog("  " & ex.Message)
            AddLog("   " & ex.StackTrace)
            If ozip IsNot Nothing Then
                For Each ErrorMessage As String In ozip.Errors
                    strError &= Environment.NewLine & ErrorMessage
                Next

                For Each ErrorText As String In ozip.LogFile
                    strError &= Environment.NewLine & ErrorText
                Next
            End If

            AddLog("----")
            Throw New Exception(ex.Message & Environment.NewLine & "Weiterführende Meldung: " & Environment.NewLine & strError, ex)
        Finally
            If BackupDI IsNot Nothing Then BackupDI = Nothing
            If odifBackupFile IsNot Nothing Then odifBackupFile = Nothing
            If oarBackuppedDBs IsNot Nothing Then oarBackuppedDBs = Nothing
            If oClsRVwerte IsNot Nothing Then oClsRVwerte = Nothing
            If ozip IsNot Nothing Then ozip = Nothing
        End Try
        ' Reached only without an exception, in which case SaveOtherFiles returned True.
        Return blnOtherFilesSaved
    End Function

    ''' <summary>
    ''' Copies SourceFile to Destination in chunks, replacing an existing destination and reporting
    ''' percent progress through Underprogress. Returns False only when the source is missing; I/O
    ''' errors are rethrown, and both streams are closed in Finally.
    ''' </summary>
    <Description("Kopieren von dateien")> Private Function CopyFile(ByVal SourceFile As String, ByVal Destination As String) As Boolean
        Dim dbTransferRate As Double
        Dim lngStartTime As Double
        Dim udtBytes() As Byte
        Dim lngBytesRead As Long = -1
        Dim lngPufferSize As Long
        Dim lngFileSizeRead As Long
        Dim ofsSource As System.IO.FileStream = Nothing
        Dim ofsDestination As System.IO.FileStream = Nothing
        lngBytesRead = -1
        lngPufferSize = 1024
        lngFileSizeRead = 0
        CopyFile = False
        Dim lngPercent As Double = 0

        Try
            ' A missing source leaves the result False without touching the destination.
            If System.IO.File.Exists(SourceFile) Then
                If System.IO.File.Exists(Destination) Then
                    System.IO.File.Delete(Destination)
                End If
                ofsSource = New System.IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read)
                ofsDestination = New System.IO.FileStream(Destination, IO.FileMode.Create)

                ' lngBytesRead starts at -1 so the loop runs at least once; an empty source reads
                ' 0 bytes at once and ends it before the percent division is reached.
                While lngBytesRead <> 0
                    ReDim udtBytes(0 To lngPufferSize - 1)
                    lngBytesRead = ofsSource.Read(udtBytes, 0, udtBytes.Length)
                    If lngBytesRead > 0 Then
                        ofsDestination.Write(udtBytes, 0, lngBytesRead)
                        ' Percent is the destination length relative to the source length; after
                        ' 512 of 2048 bytes it is 25.
                        lngPercent = ((CDbl(ofsDestination.Length) * 100) / CDbl(ofsSource.Length))
                        Underprogress(CInt(lngPercent), 100)
                        lngFileSizeRead += lngBytesRead
                        ' Buffer size adapts once more than 1024 bytes have been copied since the
                        ' last check: a longer interval than the previous one grows the buffer by
                        ' 1024, a shorter one shrinks it by 512 while it exceeds 512. The first
                        ' check compares against a start time of 0, so the buffer grows from 1024
                        ' to 2048 there.
                        If lngFileSizeRead > 1024 Then
                            If dbTransferRate < DateTime.Now.ToOADate - lngStartTime Then
                                lngPufferSize += 1024
                            ElseIf dbTransferRate > DateTime.Now.ToOADate - lngStartTime And lngPufferSize > 512 Then
                                lngPufferSize -= 512
                            End If
                            dbTransferRate = DateTime.Now.ToOADate - lngStartTime
                            lngStartTime = DateTime.Now.ToOADate
                            lngFileSizeRead = 0
                        End If
                    End If
                End While
                CopyFile = True

            End If
        Catch ex As Exception
            Throw ex
        Finally
            If ofsSource IsNot Nothing Then
                ofsSource.Close()
                ofsSource = Nothing
            End If
            If ofsDestination IsNot Nothing Then
                ofsDestination.Close()
                ofsDestination = Nothing
            End If


        End Try
    End Function
    ''' <summary>
    ''' Adapts two-argument progress sources to the Progress event with an empty status text.
    ''' </summary>
    Private Sub Underprogress(ByVal value As Integer, ByVal Maximum As Integer)
        SendProgress(value, Maximum, "")
    End Sub
    ''' <summary>
    ''' Abort is passed by reference, so a host handler setting it reaches the zip component.
    ''' </summary>
    Private Sub sendZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, ByVal CompressedFileSize As Long, ByVal Method As clsZip.eZipMethod, ByRef Abort As Boolean)
        RaiseEvent ZipProgress(percent, FileToCompress, CompressedFile, FileSize, CompressedFileSize, Method, Abort)
    End Sub
    Private Sub sendZipFileProgress(ByVal percent As Double, ByVal speed As Integer)
        RaiseEvent ZipFileProgress(percent, speed)
    End Sub
    Private Sub SendProgress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String)
        RaiseEvent Progress(value, Maximum, statustext)
    End Sub
    ''' <summary>
    ''' Each line gets the current time, formatted with the current culture, as a prefix; failures
    ''' while logging are ignored.
    ''' </summary>
    Private Sub AddLog(ByVal txt As String)
        Try
            If marError Is Nothing Then marError = New ArrayList
            marError.Add(Date.Now & ": " & txt)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attached to every clsZip; start and end of zip runs are not passed on.
    ''' </summary>
    Private Sub ZipEnd(ByVal Success As clsZip.eZipSucces)

    End Sub

    Private Sub ZipStart(ByVal Method As clsZip.eZipMethod)

    End Sub

    ''' <summary>
    ''' Completes a CD backup that BackItUp left open: clears the burning flag, logs the burner's
    ''' messages, raises EndBackup with the burn result and releases the burner.
    ''' </summary>
    Private Sub moBurner_EndProgress(ByVal succeeded As Boolean, ByVal ErrMsg As String, ByVal ErrNr As Long) Handles moBurner.EndProgress
        Dim failed As Boolean = Not succeeded ' clsBurner raises EndProgress with the success flag first
        Me.mblnIsBurning = False
        If failed = False Then
            Dim strErrorLogString As String

            AddLog("Bericht Brennvorgang:")
            For Each strErrorLogString In moBurner.Errors
                AddLog("  " & strErrorLogString)
            Next
            AddLog("Brennvorgang erfolgreich beendet")
        Else
            AddLog("Brennvorgang mit Fehlern Beendet")
            For Each strErrorLogString As String In moBurner.Errors
                AddLog("  " & strErrorLogString)
            Next
        End If
        ' This is the EndBackup that BackItUp skipped while the burn was running.
        RaiseEvent EndBackup(Not failed)
        moBurner = Nothing
    End Sub

    ''' <summary>
    ''' Burner progress appears as ZipProgress with fixed labels and zero sizes, and only when the
    ''' burner supplies a text.
    ''' </summary>
    Private Sub moBurner_Progressing(ByVal Percent As Double, ByVal State As Integer, ByVal txt As String, ByRef abort As Boolean) Handles moBurner.Progressing
        If txt <> "" Then

            ' A literal False is passed for Abort, so a handler's value does not reach the
            ' burner's abort argument.
            RaiseEvent ZipProgress(Percent, "Backup CD wird erstellt", "Backup CD wird erstellt", 0, 0, 0, False)
        End If
    End Sub

    ''' <summary>
    ''' Marks the burn as running when the burner itself reports the start.
    ''' </summary>
    Private Sub moBurner_StartProgress() Handles moBurner.StartProgress
        Me.mblnIsBurning = True
    End Sub

    ''' <summary>
    ''' Tests the configured FTP server with the stored credentials; returns False and logs the
    ''' component's errors when the test fails. Missing user or server throws before any connection
    ''' attempt.
    ''' </summary>
    Public Function CheckFTP() As Boolean
        Dim strError As String = ""
        CheckFTP = False
        ' Or evaluates both lengths, so a Nothing value in either field raises here rather than
        ' producing the message.
        If moConfig.FTPUser.Length = 0 Or moConfig.FTPServer.Length = 0 Then
            Throw New Exception("Es wurden keine FTP Daten angegeben, bitte prüfen Sie Ihre eingaben")
        End If
        Try
            SendProgress(10, 100, "Prüfe Server verbindung, bitte warten")
            AddLog("Prüfe FTP Verbindung")
            Dim FTPServer As New WELROLOR.Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")

            SendProgress(20, 100, "Prüfe Server verbindung, bitte warten")

            ' On failure strError collects the messages but is not returned; the details are only
            ' in the log.
            If FTPServer.CheckConnection = False Then
                strError = "Server Verbindungstest ist Fehlgeschlagen"
                AddLog("  Server Verbindungstest ist Fehlgeschlagen:")

                For Each strFTPError As String In FTPServer.Errors
                    strError &= Environment.NewLine & strFTPError

                    AddLog("    " & strFTPError)
                Next
            Else
                CheckFTP = True
                AddLog("FTP Verbindung besteht")

            End If


            SendProgress(100, 100, "Prüfe Server verbindung, bitte warten")


        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists FTPFolder on the configured server; an empty table replaces a Nothing result, while
    ''' exceptions still propagate.
    ''' </summary>
    Public Function getFTPDirectorys(Optional ByVal FTPFolder As String = "/") As DataTable
        getFTPDirectorys = Nothing


        Try


            Dim FTPServer As New WELROLOR.Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
            AddHandler FTPServer.progress, AddressOf FTPAction
            getFTPDirectorys = FTPServer.List(FTPFolder)


        Catch ex As Exception
            Throw ex
        Finally
            If getFTPDirectorys Is Nothing Then
                getFTPDirectorys = New DataTable
            End If
        End Try
    End Function

    ''' <summary>
    ''' Finds which of two fixed Tresor hosts accepts the stored user and password and leaves that
    ''' host in moConfig.FTPServer, where BackItUp's Tresor upload uses it. Returns True when one
    ''' host answers; any exception, including the ones thrown here, is swallowed and the function
    ''' returns False.
    ''' </summary>
    Public Function CheckWELROLORTresor() As Boolean
        Try
            AddLog("Suche WELROLOR Data Onlinetresor Account ")
            If moConfig.FTPPasswort <> "" Then
                If moConfig.FTPUser <> "" Then
                    ' The server setting is overwritten before testing, so after a failed run it
                    ' holds the second host.
                    moConfig.FTPServer = "ftp://vault1.example"
                    AddLog("  Prüfe WELROLOR Data Onlinetresor Account Server I")
                    If CheckFTP() = False Then
                        moConfig.FTPServer = "ftp://vault2.example"
                        AddLog("  Prüfe WELROLOR Data Onlinetresor Account Server II")
                        If CheckFTP() = False Then
                            AddLog("    Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                            Throw New Exception("Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!" & Environment.NewLine & "Bitte Prüfen Sie Ihre Eingaben!")
                        Else
                            AddLog("    Account auf Server II gefunden!")
                        End If
                    Else
                        AddLog("    Account auf Server I gefunden!")
                    End If
                    Return True

                Else
                    AddLog("Kein WELROLOR Tresor Account angegeben!")
                    Throw New Exception("Kein WELROLOR Tresor Account angegeben!")
                End If
            Else
                AddLog("Kein Passwort zum WELROLOR Tresor Account angegeben!")
                Throw New Exception("Kein Passwort zum WELROLOR Tresor Account angegeben!")
            End If


        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Deletes one file on the configured FTP server; requires password, user and server, otherwise
    ''' it logs and returns False, because the thrown exceptions are caught and discarded.
    ''' </summary>
    Public Function FTPDeleteFile(ByVal filename As String) As Boolean
        Try
            AddLog("Entferne Datei vom FTP Server")
            If moConfig.FTPPasswort <> "" Then
                If moConfig.FTPUser <> "" Then
                    If moConfig.FTPServer <> "" Then
                        Dim FTPServer As New WELROLOR.Network.FTP.clsFTP(moConfig.FTPServer, moConfig.FTPUser, moConfig.FTPPasswort, 21, "/")
                        AddHandler FTPServer.progress, AddressOf FTPAction
                        FTPServer.AddFileToDelete(filename, "/")
                        ' VB converts True to -1, so the comparison holds when DoFileEvents
                        ' reports True.
                        Return (FTPServer.DoFileEvents = -1)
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
    End Function
    ''' <summary>
    ''' FTP progress is forwarded with value, maximum and text; Percent and Abort are not used.
    ''' </summary>
    Private Sub FTPAction(ByVal value As Integer, ByVal maximum As Integer, ByVal Percent As Double, ByVal text As String, ByRef Abort As Boolean)
        RaiseEvent Progress(value, maximum, text)
    End Sub
End Class
