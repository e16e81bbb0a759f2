' Queues FTP jobs (download, upload, file delete, folder remove, folder create) as rows of a
' DataTable and runs them in insertion order against one server through FtpWebRequest; it also
' offers a directory listing and a permission self-test. The Add methods build the full remote and
' local paths from per-call or class-wide folders and tag each row with its FTP command.
' DoFileEvents walks the rows, hands each one to the matching private transfer method, and removes
' the rows that finished without an exception. The transfer methods share the host, credentials
' and mode settings, report through the progress and ErrorMsg events, log texts into an error
' list, and check the shared abort flag between blocks. Listing replies are parsed into name, size
' and type for both Unix-style and Windows-style server formats.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.ComponentModel
Imports WELROLOR.Tools
Namespace FTP
    Public Class clsFTP
        ''' <summary>
        ''' Raised during transfers and before each single-command job. Abort is passed by
        ''' reference, so a handler that sets it to True sets the class-wide abort flag, and the
        ''' running loop or command stops.
        ''' </summary>
        Public Event progress(ByVal value As Integer, ByVal maximum As Integer, ByVal Percent As Double, ByVal text As String, ByRef Abort As Boolean)
        ''' <summary>
        ''' Starting and Ending bracket each List and DoFileEvents call; Ending is raised from a
        ''' Finally block, so it follows Starting even when the run fails.
        ''' </summary>
        Public Event Starting()
        Public Event Ending()
        ''' <summary>
        ''' Raised by AddError for each logged text and by DoFileEvents for a row that threw.
        ''' Setting Abort in the handler stops a queue run; moreMessages is the class field when
        ''' AddError raises the event, but a plain False from DoFileEvents.
        ''' </summary>
        Public Event ErrorMsg(ByVal ex As Exception, ByRef Abort As Boolean, ByRef moreMessages As Boolean)

        Private oFTP As FtpWebRequest
        Private mstrHost As String = ""
        Private mstrUser As String = ""
        Private mstrPW As String = ""
        ''' <summary>
        ''' Default remote folder that the Add methods use when their own path argument is an empty
        ''' string.
        ''' </summary>
        Private mstrRemoteFolder As String = "/"
        ''' <summary>
        ''' Default local folder; when this and the per-call path are both empty, the local file
        ''' name is stored exactly as given.
        ''' </summary>
        Private mstrLocalFolder As String = ""
        Private mintPort As Integer = 21
        ''' <summary>
        ''' Job queue created by Initial with the columns RemoteFile, localfile, Methode and
        ''' Filesize; DoFileEvents removes the rows it processed.
        ''' </summary>
        Private mdtFiles As DataTable
        Private mblnKeepAlive As Boolean = True
        Private mblnUseBinary As Boolean = True
        Private mblnUsePassiv As Boolean = True
        ''' <summary>
        ''' Reported as ByteBlock and used by BerechnerUebertragungsZeit as the bytes per block; the
        ''' download and upload loops overwrite it with their current block size after each
        ''' adjustment.
        ''' </summary>
        Private mintByteBlock As Integer = 50
        ''' <summary>
        ''' Holds the newest three byte counts, newest first, as kept by AddReadedBytes.
        ''' </summary>
        Private marBytesReaded As ArrayList
        ''' <summary>
        ''' Remaining-time estimate in days, as OA date units, averaged over recent samples;
        ''' TimeRemain treats exactly 0 as no estimate yet.
        ''' </summary>
        Private mdblTimeRemain As Double = 0
        Private mdblFileStart As Double = 0
        ''' <summary>
        ''' Rolling list of up to 50 raw time estimates that feeds the average.
        ''' </summary>
        Private marTimeRemain As ArrayList
        ''' <summary>
        ''' Error log texts; created on demand and set back to Nothing at the start of
        ''' CheckConnection.
        ''' </summary>
        Private marErrors As ArrayList
        ''' <summary>
        ''' User cancel flag; set through Abort or by event handlers by reference, and cleared at
        ''' the start of each DoFileEvents run.
        ''' </summary>
        Private mblnAbort As Boolean = False
        Private mblnMoreMessages As Boolean = True
        ''' <summary>
        ''' Set by DoFileEvents once a row does not return Erfolgreich, which ends the loop at the
        ''' next row.
        ''' </summary>
        Private mblnAbortAfterError As Boolean = False
        ''' <summary>
        ''' Taken from DoFileEvents' NoProgressCheck; when True, DownloadFile skips the extra size
        ''' lookup.
        ''' </summary>
        Private mblnDoNotShowProgress As Boolean = False

        ''' <summary>
        ''' Erfolgreich = True and AbgebrochenAutomatisch = False become -1 and 0, because VB
        ''' converts True to -1. A CType from Boolean therefore yields Erfolgreich for True and
        ''' AbgebrochenAutomatisch for False, which DeleteFile and RemoveDirectory rely on.
        ''' AbgebrochenUser is the only value that no Boolean can produce.
        ''' </summary>
        Public Enum FTPResults
            Erfolgreich = True
            AbgebrochenAutomatisch = False
            AbgebrochenUser = 2
        End Enum
        ''' <summary>
        ''' Leaves host and user empty; both must be set through Host and User before a job runs,
        ''' because each transfer checks them and fails with AbgebrochenAutomatisch otherwise.
        ''' </summary>
        <Description("Initialisieren der Klasse"), Category("FTP")>
        Public Sub New()
            Try
                Initial()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        <Description("Initialisieren der Klasse"), Category("FTP")>
        Public Sub New(ByVal sServer As String)
            Try
                mstrHost = sServer
                If Not mstrHost.ToLower.StartsWith("ftp://") Then
                    mstrHost = "FTP://" & mstrHost
                End If
                Initial()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Formats mdblTimeRemain, a span in days, as the rounded whole-day count (when positive)
        ''' followed by the time of day of the value through FromOADate. For example, 0.25 rounds to
        ''' 0 days and shows 06:00:00 in the long time format; CLng rounds, so 1.6 shows 2 Tage plus
        ''' 14:24:00. Exactly 0 yields the 'Berechne' text.
        ''' </summary>
        ReadOnly Property TimeRemain As String
            Get
                Dim strtext As String = ""
                If CLng(mdblTimeRemain) > 0 Then strtext &= CLng(mdblTimeRemain) & " Tage "
                If mdblTimeRemain <> 0 Then
                    Try
                        ' FromOADate throws for values outside its range; that is caught and
                        ' replaced by the 'Keine Zeitangabe' text.
                        strtext &= Date.FromOADate(mdblTimeRemain).ToLongTimeString
                    Catch ex As Exception
                        strtext &= "Keine Zeitangabe"
                    End Try

                Else
                    strtext = "Berechne Voraussichtliche dauer"
                End If

                Return strtext
            End Get
        End Property
        <Description("Initialisieren der Klasse"), Category("FTP")>
        Public Sub New(ByVal sServer As String, ByVal sUser As String, ByVal sPW As String, Optional ByVal iPort As Integer = 21, Optional ByVal sInitialRemoteFolder As String = "/")
            Try
                mstrHost = sServer
                mstrPW = sPW
                mstrUser = sUser
                mstrRemoteFolder = sInitialRemoteFolder
                mintPort = iPort
                If Not mstrHost.ToLower.StartsWith("ftp://") Then
                    mstrHost = "FTP://" & mstrHost
                End If
                Initial()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        <Description("Name oder IP des FTP Server's"), Category("FTP Server Einstellung")>
        Public Property Host() As String
            Get
                Return mstrHost
            End Get
            Set(ByVal Value As String)
                mstrHost = Value
                If Not mstrHost.ToLower.StartsWith("ftp://") Then
                    mstrHost = "FTP://" & mstrHost
                End If

            End Set
        End Property
        <Description("Name des Benutzers für den FTP Server"), Category("FTP Server Einstellung")>
        Public Property User() As String
            Get
                Return mstrUser
            End Get
            Set(ByVal Value As String)
                mstrUser = Value
            End Set
        End Property

        <Description("Passwort des Benutzers für den FTP Server"), Category("FTP Server Einstellung")>
        Public Property Password() As String
            Get
                Return mstrPW
            End Get
            Set(ByVal Value As String)
                mstrPW = Value
            End Set
        End Property

        ''' <summary>
        ''' Used by all Add methods when their remote path argument is an empty string.
        ''' </summary>
        <Description("Pfad auf den FTP Server"), Category("FTP Server Einstellung")>
        Public Property RemotePath() As String
            Get
                Return mstrRemoteFolder
            End Get
            Set(ByVal Value As String)
                mstrRemoteFolder = Value
            End Set
        End Property

        ''' <summary>
        ''' Used by AddFileToDownload and AddFileToUpload when their LocalPath argument is empty.
        ''' </summary>
        <Description("Lokaler DownloadPfad für Dateien"), Category("FTP Server Einstellung")>
        Public Property LocalPath() As String
            Get
                Return mstrLocalFolder
            End Get
            Set(ByVal Value As String)
                mstrLocalFolder = Value
            End Set
        End Property
        ''' <summary>
        ''' Copied onto every request except the MKD request in CreateDirectory.
        ''' </summary>
        <Description("Passiver Modus aktivieren / deaktivieren"), Category("FTP Konfiguration")>
        Public Property UsePassive() As Boolean
            Get
                Return mblnUsePassiv
            End Get
            Set(ByVal Value As Boolean)
                mblnUsePassiv = Value
            End Set
        End Property
        <Description("Port des FTP Servers(standard: 21)"), Category("FTP Server Einstellung")>
        Public Property HostPort() As Integer
            Get
                Return mintPort
            End Get
            Set(ByVal Value As Integer)
                mintPort = Value
            End Set
        End Property
        ''' <summary>
        ''' Copied onto each request that this class builds.
        ''' </summary>
        <Description("Hält die Verbidnung offen"), Category("FTP Konfiguration")>
        Public Property KeepAlive() As Boolean
            Get
                Return mblnKeepAlive
            End Get
            Set(ByVal Value As Boolean)
                mblnKeepAlive = Value
            End Set
        End Property
        ''' <summary>
        ''' Read only by UploadFile, GetFolder and RemoveDirectory; DownloadFile, DeleteFile and
        ''' CreateDirectory always set binary mode.
        ''' </summary>
        <Description("Nutzen von Binärer Datenübertragung"), Category("FTP Konfiguration")>
        Public Property UseBinary() As Boolean
            Get
                Return mblnUseBinary
            End Get
            Set(ByVal Value As Boolean)
                mblnUseBinary = Value
            End Set
        End Property
        ''' <summary>
        ''' Checked once per block in the transfer loops and before each DELE, RMD and MKD command.
        ''' DoFileEvents clears it at the start of every run, so setting it before calling
        ''' DoFileEvents has no effect.
        ''' </summary>
        <Description("Auf true setzten um den aktuellen vorgang abzubrechen, bzw ist true wenn Vorgang abgebrochen wurde(Benutzer)"), Category("FTP")>
        Public Property [Abort]() As Boolean
            Get
                Return mblnAbort
            End Get
            Set(ByVal Value As Boolean)
                mblnAbort = Value
            End Set
        End Property
        ''' <summary>
        ''' Set by DoFileEvents after the first row whose result is not Erfolgreich; the next row
        ''' then stops the run. It is cleared at the start of each run.
        ''' </summary>
        <Description("Ist true wenn der gesamtvorgang nach einem Fehler sofort abgebrochen werden soll. Ansonsten werden alle anderen Dateien weiter bearbeitet."), Category("FTP")>
        ReadOnly Property AbortAfterError() As Boolean
            Get
                Return mblnAbortAfterError
            End Get
        End Property
        ''' <summary>
        ''' Returns a copy of the log as a String array; the list is created on first read, so the
        ''' result is never Nothing.
        ''' </summary>
        <Description("Log aller Fehlermeldungen"), Category("FTP")>
        ReadOnly Property Errors() As String()
            Get
                If marErrors Is Nothing Then
                    marErrors = New ArrayList
                End If
                Return CType(marErrors.ToArray(GetType(String)), String())
            End Get
        End Property
        ''' <summary>
        ''' Overwritten during transfers by the adaptive block size, so a value set here is replaced
        ''' once a transfer adjusts its block.
        ''' </summary>
        <Description("Gleichzeitig zu Übertragende bytes"), Category("FTP Konfiguration")>
        Public Property ByteBlock() As Integer
            Get
                Return mintByteBlock
            End Get
            Set(ByVal Value As Integer)
                mintByteBlock = Value
            End Set
        End Property

        ''' <summary>
        ''' Queues a RETR row. The remote path is Remotepath, or RemotePath when Remotepath is
        ''' empty, joined to RemoteFile with '/' unless the folder already ends in '/'. For example,
        ''' 'in' and 'a.txt' give 'in/a.txt', to which DownloadFile later adds the leading '/'. The
        ''' local path is built from LocalPath, then the class-wide LocalPath, then the bare file
        ''' name, joined with '\'.
        ''' </summary>
        <Description("Hinzufügen von Dateien zum runterladen"), Category("FTP")>
        Public Sub AddFileToDownload(ByVal RemoteFile As String, ByVal LocalFile As String, Optional ByVal Remotepath As String = "", Optional ByVal LocalPath As String = "")

            ' Re-creates the job table if it does not exist yet; the check after it throws if
            ' Initial still left it missing.
            If mdtFiles Is Nothing Then
                Try
                    Initial()
                Catch ex As Exception
                    Throw ex
                End Try
            End If
            If Not mdtFiles Is Nothing Then
                Dim drFileinfo As DataRow = mdtFiles.NewRow
                'Setzen des Remote Pfades
                If Remotepath.Length = 0 Then
                    If Not mstrRemoteFolder.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & "/" & RemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & RemoteFile
                    End If
                Else
                    If Not Remotepath.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = Remotepath & "/" & RemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = Remotepath & RemoteFile
                    End If
                End If
                'Setzen des lokalen Pfades
                If LocalPath.Length <> 0 Then
                    If Not LocalPath.EndsWith("\") Then
                        drFileinfo.Item("localfile") = LocalPath & "\" & LocalFile
                    Else
                        drFileinfo.Item("localfile") = LocalPath & LocalFile
                    End If
                ElseIf mstrLocalFolder.Length <> 0 Then
                    If Not mstrLocalFolder.EndsWith("\") Then
                        drFileinfo.Item("localfile") = mstrLocalFolder & "\" & LocalFile
                    Else
                        drFileinfo.Item("localfile") = mstrLocalFolder & LocalFile
                    End If
                Else
                    drFileinfo.Item("localfile") = LocalFile
                End If

                ' The lowercase 'methode' still reaches the 'Methode' column, because DataTable
                ' falls back to a case-insensitive match when looking up a column by name.
                drFileinfo.Item("methode") = "RETR"

                Try
                    ' A failed Add here is logged through AddError rather than thrown, unlike in
                    ' the other Add methods.
                    mdtFiles.Rows.Add(drFileinfo)
                Catch ex As Exception
                    AddError("", "", ex)
                End Try

            Else
                ' Carries a numeric code as the message of the inner exception.
                Throw New Exception("Beim Initialisieren ist ein unbekannter Fehler aufgetreten. Prüfen Sie Ihre .NET Installation", New Exception("100670000001"))
            End If
        End Sub
        ''' <summary>
        ''' Builds the paths exactly like AddFileToDownload and queues a STOR row. The local file is
        ''' opened only when DoFileEvents runs, so a missing file is not detected here.
        ''' </summary>
        <Description("Hinzufügen von Dateien zum Hochladen"), Category("FTP")>
        Public Sub AddFileToUpload(ByVal RemoteFile As String, ByVal LocalFile As String, Optional ByVal Remotepath As String = "", Optional ByVal LocalPath As String = "")
            If mdtFiles Is Nothing Then
                Try
                    Initial()
                Catch ex As Exception

                    Throw ex
                End Try
            End If
            If Not mdtFiles Is Nothing Then
                Dim drFileinfo As DataRow = mdtFiles.NewRow
                'Setzen des Remote Pfades
                If Remotepath.Length = 0 Then
                    If Not mstrRemoteFolder.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & "/" & RemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & RemoteFile
                    End If
                Else
                    If Not Remotepath.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = Remotepath & "/" & RemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = Remotepath & RemoteFile
                    End If
                End If
                'Setzen des lokalen Pfades
                If LocalPath.Length <> 0 Then
                    If Not LocalPath.EndsWith("\") Then
                        drFileinfo.Item("localfile") = LocalPath & "\" & LocalFile
                    Else
                        drFileinfo.Item("localfile") = LocalPath & LocalFile
                    End If
                ElseIf mstrLocalFolder.Length <> 0 Then
                    If Not mstrLocalFolder.EndsWith("\") Then
                        drFileinfo.Item("localfile") = mstrLocalFolder & "\" & LocalFile
                    Else
                        drFileinfo.Item("localfile") = mstrLocalFolder & LocalFile
                    End If
                Else
                    drFileinfo.Item("localfile") = LocalFile
                End If

                drFileinfo.Item("methode") = "STOR"
                'Hinzufügen der neuen Datei
                mdtFiles.Rows.Add(drFileinfo)
            Else
                Throw New Exception("Beim Initialisieren ist ein unbekannter Fehler aufgetreten. Prüfen Sie Ihre .NET Installation", New Exception("100670000001"))
            End If
        End Sub

        ''' <summary>
        ''' Queues a DELE row. sRemotePath defaults to '/', so the class-wide RemotePath is used
        ''' only when an empty string is passed explicitly; for example, 'a.txt' with the default
        ''' gives '/a.txt'.
        ''' </summary>
        <Description("Hinzufügen von Dateien zum Löschen vom Server"), Category("FTP")>
        Public Sub AddFileToDelete(ByVal sRemoteFile As String, Optional ByVal sRemotePath As String = "/")
            If mdtFiles Is Nothing Then
                Try
                    Initial()
                Catch ex As Exception
                    Throw ex
                End Try
            End If
            If Not mdtFiles Is Nothing Then
                Dim drFileinfo As DataRow = mdtFiles.NewRow
                'Setzen des Remote Pfades
                If sRemotePath.Length = 0 Then
                    If Not mstrRemoteFolder.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & "/" & sRemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & sRemoteFile
                    End If
                Else
                    If Not sRemotePath.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = sRemotePath & "/" & sRemoteFile
                    Else
                        drFileinfo.Item("RemoteFile") = sRemotePath & sRemoteFile
                    End If
                End If
                ' Collapses doubled slashes, for example '/x/' plus '/a.txt' giving '/x//a.txt'
                ' becomes '/x/a.txt'. Each non-overlapping pair is replaced once, so three slashes
                ' in a row leave two.
                drFileinfo.Item("RemoteFile") = drFileinfo.Item("RemoteFile").ToString.Replace("//", "/")
                drFileinfo.Item("methode") = "DELE"
                'Hinzufügen der neuen Datei
                mdtFiles.Rows.Add(drFileinfo)
            Else
                Throw New Exception("Beim Initialisieren ist ein unbekannter Fehler aufgetreten. Prüfen Sie Ihre .NET Installation", New Exception("100670000001"))
            End If
        End Sub
        ''' <summary>
        ''' Queues an RMD row using the same path rule as AddFileToDelete, but without collapsing
        ''' doubled slashes.
        ''' </summary>
        <Description("Hinzufügen von Ordner zum Löschen vom Server"), Category("FTP")>
        Public Sub AddFolderToDelete(ByVal sRemoteFolder As String, Optional ByVal sRemotePath As String = "/")
            If mdtFiles Is Nothing Then
                Try
                    Initial()
                Catch ex As Exception
                    Throw ex
                End Try
            End If
            If Not mdtFiles Is Nothing Then
                Dim drFileinfo As DataRow = mdtFiles.NewRow
                'Setzen des Remote Pfades
                If sRemotePath.Length = 0 Then
                    If Not mstrRemoteFolder.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & "/" & sRemoteFolder
                    Else
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & sRemoteFolder
                    End If
                Else
                    If Not sRemotePath.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = sRemotePath & "/" & sRemoteFolder
                    Else
                        drFileinfo.Item("RemoteFile") = sRemotePath & sRemoteFolder
                    End If
                End If
                drFileinfo.Item("methode") = "RMD"
                'Hinzufügen der neuen Datei
                mdtFiles.Rows.Add(drFileinfo)
            Else
                Throw New Exception("Beim Initialisieren ist ein unbekannter Fehler aufgetreten. Prüfen Sie Ihre .NET Installation", New Exception("100670000001"))
            End If
        End Sub


        ''' <summary>
        ''' Queues an MKD row. Rows run in insertion order, so a folder queued here exists before
        ''' later upload rows into it are run.
        ''' </summary>
        <Description("Hinzufügen von Ordner zum erstellen vom Server"), Category("FTP")>
        Public Sub AddFolderToCreate(ByVal sRemoteFolder As String, Optional ByVal sRemotePath As String = "/")
            If mdtFiles Is Nothing Then
                Try
                    Initial()
                Catch ex As Exception
                    Throw ex
                End Try
            End If
            If Not mdtFiles Is Nothing Then
                Dim drFileinfo As DataRow = mdtFiles.NewRow
                'Setzen des Remote Pfades
                If sRemotePath.Length = 0 Then
                    If Not mstrRemoteFolder.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & "/" & sRemoteFolder
                    Else
                        drFileinfo.Item("RemoteFile") = mstrRemoteFolder & sRemoteFolder
                    End If
                Else
                    If Not sRemotePath.EndsWith("/") Then
                        drFileinfo.Item("RemoteFile") = sRemotePath & "/" & sRemoteFolder
                    Else
                        drFileinfo.Item("RemoteFile") = sRemotePath & sRemoteFolder
                    End If
                End If
                drFileinfo.Item("methode") = "MKD"
                'Hinzufügen der neuen Datei
                mdtFiles.Rows.Add(drFileinfo)
            Else
                Throw New Exception("Beim Initialisieren ist ein unbekannter Fehler aufgetreten. Prüfen Sie Ihre .NET Installation", New Exception("100670000001"))
            End If
        End Sub

        ''' <summary>
        ''' Raises Starting and Ending around one LIST of the folder and returns the parsed table. A
        ''' failure is logged and rethrown after GetFTPError has mapped a '550' message to a German
        ''' text; code 0 falls to its Case Else.
        ''' </summary>
        <Description("Auflisten von Dateien und Ordnern des Host"), Category("FTP")>
        Public Function List(ByVal folder As String) As DataTable
            RaiseEvent Starting()

            Try
                Return GetFolder(folder)


            Catch ex As Exception
                AddError(ex)
                Throw GetFTPError(ex, 0)
            Finally
                RaiseEvent Ending()
            End Try

        End Function
        ''' <summary>
        ''' Runs the queued rows in table order and returns the combined result. An empty queue
        ''' returns AbgebrochenAutomatisch because the loop never assigns a result. Otherwise the
        ''' result is that of the last row run, or the stop reason when a flag ends the loop early.
        ''' NoProgressCheck skips the extra size lookup for each download, which leaves the download
        ''' percent at 0.
        ''' </summary>
        Public Function DoFileEvents(Optional ByVal NoProgressCheck As Boolean = False) As FTPResults
            'Füllunng der Prozessarray
            Dim rowFile As DataRow
            Dim rows As ArrayList
            Dim lngFileSize As Long = 0
            Dim blnError As Boolean = False
            DoFileEvents = FTPResults.AbgebrochenAutomatisch
            rows = Nothing
            ' Clearing both flags lets a queue that stopped on an error or a user abort be resumed
            ' by calling again, since the unfinished rows are still in the table.
            mblnAbort = False
            mblnAbortAfterError = False
            mblnDoNotShowProgress = NoProgressCheck

            RaiseEvent Starting()
            Try
                If Not mdtFiles Is Nothing Then
                    ' Announces the run as a fixed 0 of 100 before any network work starts.
                    sendProgress(0, 100, "Vorbereiten der Übertragung")
                    ' Totals the sizes of the local files queued for upload; GetLocalFileSize
                    ' gives 0 for a missing file, and download rows add nothing.
                    For Each rowsub As DataRow In mdtFiles.Rows
                        If rowsub.Item("methode") = "RETR" Then
                        Else
                            If rowsub.Item("methode") = "STOR" Then
                                lngFileSize += GetLocalFileSize(rowsub.Item("localfile"))
                            End If
                        End If

                    Next
                    For Each rowFile In mdtFiles.Rows
                        ' Each row first checks the stop flags left by the previous row or set by
                        ' a handler; once a flag is set, the Else branch below ends the loop.
                        If Not mblnAbort And Not mblnAbortAfterError Then
                            Try
                                If rowFile.Item("methode") = "RETR" Then
                                    DoFileEvents = DownloadFile(rowFile.Item("remotefile"), rowFile.Item("localfile"))
                                Else
                                    If rowFile.Item("methode") = "STOR" Then
                                        ' A STOR that returns AbgebrochenAutomatisch without
                                        ' throwing is tried once more; a thrown exception skips
                                        ' the retry and goes to the Catch below.
                                        DoFileEvents = UploadFile(rowFile.Item("remotefile"), rowFile.Item("localfile"))
                                        If DoFileEvents = FTPResults.AbgebrochenAutomatisch Then
                                            DoFileEvents = UploadFile(rowFile.Item("remotefile"), rowFile.Item("localfile"))
                                        End If
                                    Else
                                        If rowFile.Item("methode") = "RMD" Then
                                            DoFileEvents = RemoveDirectory(rowFile.Item("remotefile"))
                                        Else
                                            If rowFile.Item("methode") = "DELE" Then
                                                DoFileEvents = DeleteFile(rowFile.Item("remotefile"))
                                            Else
                                                If rowFile.Item("methode") = "MKD" Then
                                                    ' CreateDirectory returns a Boolean, which converts
                                                    ' to -1 (Erfolgreich) for True and to 0
                                                    ' (AbgebrochenAutomatisch) for False.
                                                    DoFileEvents = CreateDirectory(rowFile.Item("remotefile"))
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                                ' Any result other than Erfolgreich, including AbgebrochenUser,
                                ' stops the run at the next row.
                                If DoFileEvents <> FTPResults.Erfolgreich Then
                                    mblnAbortAfterError = True
                                End If


                                'Marked für löschen
                                If rows Is Nothing Then rows = New ArrayList
                                ' Rows that completed, successful or not, are collected here and
                                ' removed after the loop, because removing them inside the For
                                ' Each would change the collection being enumerated.
                                rows.Add(rowFile)
                            Catch ex As Exception
                                AddError(ex)
                                ' The handler may set mblnAbort by reference. If it does not, the
                                ' failed row stays queued and the run goes on with the next row.
                                RaiseEvent ErrorMsg(ex, mblnAbort, False)
                                DoFileEvents = FTPResults.AbgebrochenAutomatisch
                                blnError = True
                                If mblnAbort Then

                                    ' The outer Catch swallows this rethrow. The row removal after
                                    ' the loop is skipped, so every row stays queued, and the
                                    ' result is AbgebrochenAutomatisch.
                                    Throw ex
                                Else
                                    Continue For

                                End If
                            End Try
                        Else
                            'Abgebrochen?
                            If mblnAbort And mblnAbortAfterError Then
                                ' A user abort combined with the error flag reports
                                ' AbgebrochenAutomatisch; only a pure user abort reports
                                ' AbgebrochenUser. For example, a handler that sets Abort during
                                ' row 2 of 3 makes row 2 return AbgebrochenUser, which also sets
                                ' the error flag, so the check for row 3 returns
                                ' AbgebrochenAutomatisch.
                                DoFileEvents = FTPResults.AbgebrochenAutomatisch
                                Exit For
                            ElseIf mblnAbortAfterError Then
                                DoFileEvents = FTPResults.AbgebrochenAutomatisch
                                Exit For
                            Else
                                If mblnAbort Then
                                    DoFileEvents = FTPResults.AbgebrochenUser
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' A row that threw leaves the run failed, even when later rows succeeded.
                    If blnError Then DoFileEvents = FTPResults.AbgebrochenAutomatisch
                    'Jetzt Löschen der Dateien
                    If Not rows Is Nothing Then
                        ' Only the rows collected above are removed; rows that threw stay in the
                        ' table for a later run.
                        For Each rowFile In rows
                            mdtFiles.Rows.Remove(rowFile)

                        Next
                    End If

                Else
                    ' Reached only when the job table was never created; an existing but empty
                    ' table takes the path above.
                    Dim ex As Exception = New Exception("Es wurden keine Dateien zum bearbeiten angegeben", New Exception("100670000002"))
                    AddError(ex)
                    DoFileEvents = FTPResults.AbgebrochenAutomatisch
                End If
            Catch ex As Exception

            Finally

                'Destroy the array
                If Not rows Is Nothing Then
                    ' Empties the local list of processed rows; the rows themselves were already
                    ' removed from the table or, after an exception, stay queued.
                    For li As Long = rows.Count - 1 To 0 Step -1
                        rows.RemoveAt(li)
                    Next
                End If
                RaiseEvent Ending()
            End Try
        End Function

        ''' <summary>
        ''' Checks the rights to list, upload, download and delete by sending a new temporary file
        ''' with a GUID name through RemotePath and back. Each step first discards the job queue
        ''' with Initial, except the delete step. The error log is reset at the start, so Errors
        ''' afterwards holds only this check's texts. Returns True whenever listing the root worked;
        ''' otherwise it returns the outcome of the last DoFileEvents run that completed.
        ''' </summary>
        Function CheckConnection() As Boolean


            Dim blnSuccess As Boolean = False
            Dim strMessage As String = ""
            Dim blnList As Boolean = False
            Dim blnUpload As Boolean = False
            Dim blnDownload As Boolean = False
            Dim blnDelete As Boolean = False

            Dim strFile As String = Guid.NewGuid.ToString
            Dim TempFileInfo As FileInfo = Nothing
            Dim twTempFile As TextWriter
            Try
                marErrors = Nothing
                ' The GUID name gives the test file a name that is unique both in the temp folder
                ' and on the server.
                TempFileInfo = New FileInfo(Path.GetTempPath & "\" & strFile)
                twTempFile = File.CreateText(TempFileInfo.FullName)
                twTempFile.Write("Folge den weißen Hasen!")
                twTempFile.Close()


                'Test Auflisten
                Try

                    Initial()
                    ' Lists the server root '/', not RemotePath, so this step checks rights on the
                    ' root only.
                    List("/")
                    blnList = True
                Catch ex As Exception
                    ' GetFTPError either passes the server text through or replaces it with a
                    ' German text that still contains '550', so this match covers both cases.
                    If ex.Message.Contains("550") Then
                        strMessage = "Keine Rechte zum Lesen des '/' Ordners" & Environment.NewLine
                    End If
                End Try
                'Test Upload
                Try
                    Initial()

                    ' Uploads the temp file under its own name into RemotePath, reading it from
                    ' the temp folder.
                    AddFileToUpload(TempFileInfo.Name, TempFileInfo.Name, RemotePath, TempFileInfo.Directory.FullName)
                    blnSuccess = (DoFileEvents() = FTPResults.Erfolgreich)
                    If blnSuccess Then
                        strMessage &= "Rechte zum hochladen von Dateien vorhanden" & Environment.NewLine
                    End If

                    blnUpload = True
                Catch ex As Exception
                    If ex.Message.Contains("550") Then
                        strMessage = "Keine Rechte zum Hochladen von Dateien" & Environment.NewLine
                    End If
                End Try
                'Test Download
                Try
                    Initial()
                    ' Downloads the same remote file back onto the local temp file, overwriting
                    ' the copy written above.
                    AddFileToDownload(TempFileInfo.Name, TempFileInfo.Name, RemotePath, TempFileInfo.Directory.FullName)
                    blnSuccess = (DoFileEvents() = FTPResults.Erfolgreich)
                    strMessage &= "Rechte zum herunterladen von Dateien vorhanden" & Environment.NewLine
                    blnDownload = True
                Catch ex As Exception
                    If ex.Message.Contains("550") Then
                        strMessage &= "Keine Rechte zum Herunterladen von Dateien" & Environment.NewLine
                    End If
                End Try
                'Test Löschen
                Try

                    ' No Initial here: DoFileEvents already removed the download row when it
                    ' finished without an exception, so in that case the queue holds only this
                    ' DELE row.
                    AddFileToDelete(TempFileInfo.Name, RemotePath)
                    blnSuccess = (DoFileEvents() = FTPResults.Erfolgreich)
                    strMessage &= "Rechte zum entfernen von Dateien vorhanden" & Environment.NewLine
                    blnDelete = True
                Catch ex As Exception
                    If ex.Message.Contains("550") Then
                        strMessage &= "Keine Rechte zum Entfernen von Dateien" & Environment.NewLine
                    End If
                End Try

                ' A successful listing alone counts as a working connection. The summary error is
                ' logged only when none of the upload, download and delete steps ran without an
                ' exception.
                If blnList Then
                    blnSuccess = True
                    If Not (blnDelete Or blnDownload Or blnUpload) Then
                        AddError(New Exception("Bei den Verbindungstests sind einige Fehler aufgetreten:" & Environment.NewLine & strMessage))
                    End If
                End If

            Catch ex As Exception
                Throw ex
            Finally
                TempFileInfo = Nothing
                twTempFile = Nothing
                GC.Collect()
            End Try
            Return blnSuccess
        End Function
        ''' <summary>
        ''' Replaces the job table with a new empty one, so any queued rows are discarded;
        ''' CheckConnection relies on this to clear the queue between its tests. Filesize is an
        ''' expression column whose value is always 0.
        ''' </summary>
        <Description("Initialisieren der FTP Klasse"), Category("FTP")>
        Private Sub Initial()
            Try
                mdtFiles = New DataTable("Download")

                With mdtFiles
                    .Columns.Add("RemoteFile", GetType(String))
                    .Columns.Add("localfile", GetType(String))
                    .Columns.Add("Methode", GetType(String))
                    .Columns.Add("Filesize", GetType(Long), "0")


                End With


            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Retrieves one remote file with RETR and writes it to localfile, replacing any existing
        ''' file. Input errors and transfer exceptions are logged and returned as
        ''' AbgebrochenAutomatisch rather than thrown, so DoFileEvents sees a failed download
        ''' through the result, not through its Catch. A user abort keeps the partly written file
        ''' and returns AbgebrochenUser.
        ''' </summary>
        <Description("Download der angegebenen Datei"), Category("FTP")>
        Private Function DownloadFile(ByVal remoteFile As String, ByVal localfile As String) As FTPResults
            Dim lngAll As Long
            'Downloadfile's.
            'Returns true on success, false on failure.
            ' FTP used to download the file.
            '*FtpWebRequest* & *FtpWebResponse* Most of tasks relating to download are done by these two classes.

            Dim bytBuffer As Byte()
            DownloadFile = FTPResults.Erfolgreich
            Dim dblLastInterval As Double
            Dim dblLastAdjust As Double
            Dim curReadedBytes As Long = 0
            Dim lngAllreadedBytes As Long = 0
            Dim lngCurread As Long = -1
            Dim lngMaxByteBlock As Long = 1024
            Dim lngReadedtimes As Long = 0
            Dim ftp As FtpWebRequest = Nothing
            Dim Ftps As FtpWebResponse = Nothing
            Dim ReadStream As IO.Stream = Nothing
            Dim fileStream As FileStream = Nothing

            Try
                If mstrHost.Length = 0 Then
                    AddError(New Exception("Es wurde kein FTP Server angegeben!", New Exception("100670000005")))
                    DownloadFile = FTPResults.AbgebrochenAutomatisch
                    Exit Try
                Else
                    If remoteFile.Length = 0 Then
                        AddError(New Exception("Es wurde keine Remote Datei angegeben!", New Exception("100670000006")))
                        DownloadFile = FTPResults.AbgebrochenAutomatisch
                        Exit Try
                    Else
                        If remoteFile.Substring(0, 1) <> "/" Then
                            remoteFile = "/" & remoteFile
                        End If
                        If Not mstrHost.ToLower.StartsWith("ftp://") Then
                            mstrHost = "FTP://" & mstrHost
                        End If
                        ftp = CType(WebRequest.Create(mstrHost & remoteFile), FtpWebRequest)
                        ' An empty user is logged after the request object was already created;
                        ' the check below then skips connecting.
                        If mstrUser.Length = 0 Then

                            AddError(New Exception("Es wurde kein gültiger Benutzername angegeben!", New Exception("100670000004")))
                            DownloadFile = FTPResults.AbgebrochenAutomatisch
                        End If
                        If DownloadFile <> FTPResults.AbgebrochenAutomatisch Then

                            'Mit Server verbinden
                            ftp.KeepAlive = mblnKeepAlive
                            ftp.UseBinary = True
                            ftp.Method = "RETR"
                            ftp.UsePassive = mblnUsePassiv

                            ftp.Credentials = New NetworkCredential(mstrUser, mstrPW)
                            ' GetResponse sends the RETR. A missing file or denied access shows up
                            ' here as a WebException, which the Catch logs.
                            Ftps = ftp.GetResponse()

                            ' ---------Download---------
                            ReadStream = Ftps.GetResponseStream()
                            'Get all File Size To Download            
                            Try
                                ' The size comes from a separate LIST of the same path through
                                ' GetFileSizeFromServer. A failure there is only logged and leaves
                                ' lngAll at 0, so the download still runs.
                                If Not mblnDoNotShowProgress Then
                                    lngAll = GetFileSizeFromServer(remoteFile)
                                Else
                                    lngAll = 0
                                End If


                            Catch ex As Exception
                                AddError(remoteFile, localfile, ex, "Beim ermitteln der Dateilänge")
                            End Try

                            'Write bytes into network-stream, starting read.
                            fileStream = New FileStream(localfile, FileMode.Create)
                            'Starting Transfering
                            mdblFileStart = Date.Now.ToOADate
                            'Run til Transfer is completed
                            Do While Not lngCurread = 0 Or mblnAbort
                                'Writes !ByteBlock! bytes into ByteArray
                                ReDim bytBuffer(lngMaxByteBlock - 1)
                                ' lngCurread starts at -1, so the loop always makes its first
                                ' pass, and it ends once Read returns 0 at the end of the stream.
                                ' Read can return fewer bytes than the buffer holds, so only
                                ' lngCurread bytes are written.
                                lngCurread = ReadStream.Read(bytBuffer, 0, bytBuffer.Length)
                                If lngCurread >= 0 Then
                                    fileStream.Write(bytBuffer, 0, lngCurread)
                                    lngAllreadedBytes += lngCurread

                                    ' Shows the bytes still to come in MiB; for example, lngAll
                                    ' 3,145,728 with 1,048,576 bytes read gives 2 MiB remaining.
                                    sendProgress(lngAllreadedBytes, lngAll, "Download Datei " & remoteFile & " (" & String.Format("{0:00.00,}", (lngAll - lngAllreadedBytes) / 1024 / 1024) & "MB)")

                                    lngReadedtimes += lngCurread
                                    'Berechnung der dauer
                                    BerechnerUebertragungsZeit(lngAllreadedBytes, fileStream.Length)
                                    ' Adapts the block size once at least 1024 bytes have passed
                                    ' since the last adjustment. If this interval took longer than
                                    ' the previous one, the block grows by 512 bytes; if shorter,
                                    ' it shrinks by 512. dblLastAdjust starts at 0, so the first
                                    ' interval spans the whole OA date: the block goes 1024 →
                                    ' 1536, then back to 1024 on the next adjustment.
                                    If lngReadedtimes >= 1024 Then
                                        'Anpassen der Datenmenge 
                                        If dblLastInterval < Date.Now.ToOADate - dblLastAdjust Then
                                            lngMaxByteBlock += 512
                                        ElseIf dblLastInterval > Date.Now.ToOADate - dblLastAdjust Then
                                            lngMaxByteBlock -= 512
                                        End If
                                        ' Sets a lower bound: once the 512-byte steps bring the
                                        ' block to 50 or below, it restarts at 1024; for example,
                                        ' 512 - 512 = 0 resets to 1024.
                                        If lngMaxByteBlock <= 50 Then lngMaxByteBlock = 1024

                                        dblLastInterval = Date.Now.ToOADate - dblLastAdjust
                                        dblLastAdjust = Date.Now.ToOADate
                                        lngReadedtimes = 0
                                        ' Publishes the new block size to ByteBlock and to the
                                        ' time estimate.
                                        mintByteBlock = lngMaxByteBlock
                                    End If
                                End If
                                If mblnAbort Then Exit Do

                            Loop

                            fileStream.Close()
                            DownloadFile = FTPResults.Erfolgreich
                            ' Abort is checked after the loop, so a file whose last block was
                            ' followed by a handler setting Abort still reports AbgebrochenUser.
                            If mblnAbort Then DownloadFile = FTPResults.AbgebrochenUser
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim exf As Exception
                exf = GetFTPError(ex, 2)
                AddError(ex)

                DownloadFile = FTPResults.AbgebrochenAutomatisch
                Exit Try
            Finally
                ' Closing again here covers the exception path; closing a FileStream that is
                ' already closed is allowed.
                If Not fileStream Is Nothing Then
                    Try
                        fileStream.Close()
                    Catch ex As Exception

                    End Try
                End If
                mdblFileStart = 0
                If Not ReadStream Is Nothing Then
                    ReadStream.Flush()
                    ReadStream.Close()
                    Ftps = Nothing


                End If
                If Not Ftps Is Nothing Then
                    Ftps.Close()
                    Ftps = Nothing
                End If
                ' Wrapped in Try because ftp is still Nothing when the host or remote-path check
                ' failed before the request was created.
                Try
                    ftp.KeepAlive = False
                    ftp = Nothing
                    ReadStream = Nothing
                    fileStream = Nothing
                Catch ex As Exception

                End Try
                GC.Collect()
            End Try
        End Function
        ''' <summary>
        ''' Sends one DELE for RemoteFile and maps the reply: FileActionOK (250) becomes Erfolgreich
        ''' through the Boolean-to-enum cast. Exceptions are logged and rethrown through GetFTPError
        ''' with code 7, so DoFileEvents handles them in its Catch.
        ''' </summary>
        <Description("Entfernen einer Datei vom Server")>
        Private Function DeleteFile(ByVal RemoteFile As String) As FTPResults
            'Löscht eine Datei vom Server
            'Return True bei erfolgreichem abschluss, Rückgabewert Falsch bei nicht erfolgreicher ausführung
            'Der FTP Request errichtet eine Verbindung zu einer URL von eines Ftp schema
            Dim blnSucess As FTPResults = FTPResults.Erfolgreich
            Dim ftpPos As Integer
            Dim iPos As Integer = 0
            Dim ftpNeg As Integer = 0
            Dim TimeRead As Long = -1
            Dim lngMaxByteBlock As Long = 1024
            Dim state As Long = 0
            Dim ftp As FtpWebRequest
            Dim Ftps As FtpWebResponse
            Try
                Try
                    ' The progress event is raised before the command, with Abort passed by
                    ' reference, so a handler can still cancel; the mblnAbort check below then
                    ' returns AbgebrochenUser without contacting the server.
                    RaiseEvent progress(0, 100, 0, "Entferne Datei " & RemoteFile, mblnAbort)
                    'Checking if Ftp host is given, Valid host required for Download
                    If mstrHost.Length = 0 Then
                        AddError(New Exception("Es wurde kein FTP Server angegeben!", New Exception("100670000005")))
                        blnSucess = FTPResults.AbgebrochenAutomatisch
                        ' Exit Try leaves the inner block and falls through Finally to the return
                        ' of AbgebrochenAutomatisch.
                        Exit Try
                    Else
                        'Ftp Pfad
                        If RemoteFile.Length = 0 Then
                            AddError(New Exception("Es wurde keine Remote Datei angegeben!", New Exception("100670000006")))
                            blnSucess = FTPResults.AbgebrochenAutomatisch
                        Else
                            If RemoteFile.Substring(0, 1) <> "/" Then
                                RemoteFile = "/" & RemoteFile
                            End If

                            ftp = CType(WebRequest.Create(mstrHost & RemoteFile), FtpWebRequest)
                            If mstrUser.Length = 0 Then
                                AddError(New Exception("Es wurde kein gültiger Benutzername angegeben!", New Exception("100670000004")))
                                blnSucess = FTPResults.AbgebrochenAutomatisch
                            End If
                            If blnSucess <> FTPResults.AbgebrochenAutomatisch Then

                                'Mit Server verbinden
                                ftp.KeepAlive = mblnKeepAlive
                                ftp.UsePassive = mblnUsePassiv
                                ftp.UseBinary = True

                                ftp.Credentials = New NetworkCredential(mstrUser, mstrPW)
                                ftp.Method = "DELE"

                                If Not mblnAbort Then
                                    'Verbindung starten
                                    Ftps = ftp.GetResponse()
                                    ' Error replies are raised as a WebException by GetResponse
                                    ' and handled in the Catch; a reply that gets this far counts
                                    ' as Erfolgreich only when it is 250.
                                    blnSucess = CType(Ftps.StatusCode = FtpStatusCode.FileActionOK, FTPResults)
                                Else
                                    blnSucess = FTPResults.AbgebrochenUser
                                End If
                            End If

                        End If
                    End If

                Catch ex As Exception
                    AddError(ex)
                    blnSucess = FTPResults.AbgebrochenAutomatisch
                    Throw GetFTPError(ex, 7)
                End Try
            Finally

                ftp = Nothing
                Ftps = Nothing

                GC.Collect()
            End Try
            Return blnSucess
        End Function
        ''' <summary>
        ''' Same flow as DeleteFile, using RMD and honouring UseBinary. It rethrows with GetFTPError
        ''' code 6, whose '550' text speaks of a folder.
        ''' </summary>
        <Description("Entfernen eines Ordners")>
        Private Function RemoveDirectory(ByVal RemoteFile As String) As FTPResults
            'Entfernt einen Ordner
            'Return True bei erfolgreichem abschluss, Rückgabewert Falsch bei nicht erfolgreicher ausführung
            'Der FTP Request errichtet eine Verbindung zu einer URL von eines Ftp schema
            Dim blnSuccess As FTPResults = FTPResults.Erfolgreich
            Dim ftpPos As Integer
            Dim iPos As Integer = 0
            Dim ftpNeg As Integer = 0
            Dim TimeRead As Long = -1
            Dim lngMaxByteBlock As Long = 1024
            Dim state As Long = 0
            Dim ftp As FtpWebRequest
            Dim Ftps As FtpWebResponse
            Try
                Try
                    RaiseEvent progress(0, 100, 0, "Entferne Ordner: " & RemoteFile, mblnAbort)
                    'Überprüfen ob Host korrekt angegeben wurde
                    If mstrHost.Length = 0 Then
                        AddError(New Exception("Es wurde kein FTP Server angegeben!", New Exception("100670000005")))
                        blnSuccess = FTPResults.AbgebrochenAutomatisch
                        Exit Try
                    Else
                        'Ftp Pfad
                        If RemoteFile.Length = 0 Then
                            AddError(New Exception("Es wurde keine Remote Datei angegeben!", New Exception("100670000006")))
                            blnSuccess = FTPResults.AbgebrochenAutomatisch
                        Else
                            If RemoteFile.Substring(0, 1) <> "/" Then
                                RemoteFile = "/" & RemoteFile
                            End If

                            ftp = CType(WebRequest.Create(mstrHost & RemoteFile), FtpWebRequest)
                            If mstrUser.Length = 0 Then
                                AddError(New Exception("Es wurde kein gültiger Benutzername angegeben!", New Exception("100670000004")))
                                blnSuccess = FTPResults.AbgebrochenAutomatisch
                            End If
                            If blnSuccess <> FTPResults.AbgebrochenAutomatisch Then

                                'Mit Server verbinden
                                ftp.KeepAlive = mblnKeepAlive
                                ftp.UseBinary = mblnUseBinary
                                ftp.UsePassive = mblnUsePassiv
                                ftp.Credentials = New NetworkCredential(mstrUser, mstrPW)
                                ftp.Method = "RMD"

                                If Not mblnAbort Then
                                    'Verbindung starten
                                    Ftps = ftp.GetResponse()
                                    blnSuccess = CType(Ftps.StatusCode = FtpStatusCode.FileActionOK, FTPResults)
                                Else
                                    blnSuccess = FTPResults.AbgebrochenUser
                                End If
                            End If

                        End If
                    End If

                Catch ex As Exception
                    AddError(ex)

                    blnSuccess = FTPResults.AbgebrochenAutomatisch

                    Throw GetFTPError(ex, 6)
                End Try
            Finally

                ftp = Nothing
                Ftps = Nothing

                GC.Collect()
            End Try
            Return blnSuccess
        End Function
        ''' <summary>
        ''' Same flow as DeleteFile using MKD, and it succeeds only on a PathnameCreated (257)
        ''' reply. UsePassive is not set, so the request keeps the FtpWebRequest default. Returns a
        ''' Boolean: True for Erfolgreich or AbgebrochenUser, False for AbgebrochenAutomatisch.
        ''' </summary>
        <Description("erstellen eines Ordners")>
        Private Function CreateDirectory(ByVal RemoteFile As String) As Boolean
            'Fügt einen Ordner hinzu
            'Return True bei erfolgreichem abschluss, Rückgabewert Falsch bei nicht erfolgreicher ausführung
            'Der FTP Request errichtet eine Verbindung zu einer URL von eines Ftp schema
            Dim blnSuccess As FTPResults = FTPResults.Erfolgreich
            Dim ftpPos As Integer
            Dim iPos As Integer = 0
            Dim ftpNeg As Integer = 0
            Dim TimeRead As Long = -1
            Dim lngMaxByteBlock As Long = 1024
            Dim state As Long = 0
            Dim ftp As FtpWebRequest
            Dim Ftps As FtpWebResponse
            Try
                Try
                    RaiseEvent progress(0, 100, 0, "Erstelle Ordner: " & RemoteFile, mblnAbort)
                    'Überprüfen ob Host korrekt angegeben wurde
                    If mstrHost.Length = 0 Then
                        AddError(New Exception("Es wurde kein FTP Server angegeben!", New Exception("100670000005")))
                        blnSuccess = FTPResults.AbgebrochenAutomatisch
                        Exit Try
                    Else
                        'Ftp Pfad
                        If RemoteFile.Length = 0 Then
                            AddError(New Exception("Es wurde keine Remote Datei angegeben!", New Exception("100670000006")))
                            blnSuccess = FTPResults.AbgebrochenAutomatisch
                        Else
                            If RemoteFile.Substring(0, 1) <> "/" Then
                                RemoteFile = "/" & RemoteFile
                            End If

                            ftp = CType(WebRequest.Create(mstrHost & RemoteFile), FtpWebRequest)
                            If mstrUser.Length = 0 Then
                                AddError(New Exception("Es wurde kein gültiger Benutzername angegeben!", New Exception("100670000004")))
                                blnSuccess = FTPResults.AbgebrochenAutomatisch
                            End If
                            If blnSuccess <> FTPResults.AbgebrochenAutomatisch Then

                                'Mit Server verbinden
                                ftp.Credentials = New NetworkCredential(mstrUser, mstrPW)
                                ftp.KeepAlive = mblnKeepAlive

                                ftp.UseBinary = True
                                ftp.Method = "MKD"

                                If Not mblnAbort Then
                                    'Verbindung starten
                                    Ftps = ftp.GetResponse()
                                    blnSuccess = CType(Ftps.StatusCode = FtpStatusCode.PathnameCreated, FTPResults)
                                Else
                                    blnSuccess = FTPResults.AbgebrochenUser
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    AddError(ex)

                    blnSuccess = FTPResults.AbgebrochenAutomatisch

                    Throw GetFTPError(ex, 6)
                End Try
            Finally

                ftp = Nothing
                Ftps = Nothing

                GC.Collect()
            End Try
            Return blnSuccess <> FTPResults.AbgebrochenAutomatisch
        End Function
        ''' <summary>
        ''' Sends localfile to remoteFile with STOR in adaptive blocks. Unlike DownloadFile, it
        ''' rethrows exceptions through GetFTPError code 1. An empty host, path or user returns
        ''' AbgebrochenAutomatisch without throwing, which is the case that DoFileEvents retries.
        ''' </summary>
        <Description("Hochladen der angegebenen Datei"), Category("FTP")>
        Private Function UploadFile(ByVal remoteFile As String, ByVal localfile As String) As FTPResults
            Dim bytBuffer As Byte()

            'Upload prepare
            Dim dblLastInterval As Double
            Dim dblLastAdjust As Double
            ' Set users Credentials through network credential to Upload content to ftp server.

            Dim fileStream As FileStream
            Dim curReadedBytes As Long = 0
            Dim lngAllreadedBytes As Long = 0
            Dim lngCurread As Long = -1
            Dim lngMaxByteBlock As Long = 1024
            Dim lngReadedtimes As Long = 0

            UploadFile = FTPResults.Erfolgreich
            Dim ftp As FtpWebRequest
            Dim ftpStream As Stream = Nothing
            fileStream = Nothing
            Try
                If mstrHost.Length = 0 Then
                    AddError(New Exception("Es wurde kein FTP Server angegeben!", New Exception("100670000005")))
                    Return FTPResults.AbgebrochenAutomatisch
                Else
                    If remoteFile.Length = 0 Then
                        AddError(New Exception("Es wurde keine Remote Datei angegeben!", New Exception("100670000006")))
                        Return FTPResults.AbgebrochenAutomatisch
                    Else
                        ' Backslashes are dropped from the remote path rather than converted; for
                        ' example, '/in\a.txt' becomes '/ina.txt', so remote folders must be given
                        ' with '/'.
                        remoteFile = remoteFile.Replace("\", "")
                        If remoteFile.Substring(0, 1) <> "/" Then
                            remoteFile = "/" & remoteFile
                        End If

                        If Not mstrHost.ToLower.StartsWith("ftp://") Then
                            mstrHost = "FTP://" & mstrHost
                        End If

                        ftp = CType(WebRequest.Create(mstrHost & remoteFile), FtpWebRequest)
                        If mstrUser.Length = 0 Then
                            AddError(New Exception("Es wurde kein gültiger Benutzername angegeben!", New Exception("100670000004")))
                            UploadFile = FTPResults.AbgebrochenAutomatisch
                        End If
                        If UploadFile <> FTPResults.AbgebrochenAutomatisch Then
                            'Mit Server verbinden
                            ftp.KeepAlive = mblnKeepAlive
                            ftp.UseBinary = mblnUseBinary
                            ftp.Method = "STOR"
                            ftp.UsePassive = mblnUsePassiv
                            ftp.Credentials = New NetworkCredential(mstrUser, mstrPW)

                            ' Opened read-only. A missing local file throws here and goes to the
                            ' Catch before any STOR is sent.
                            fileStream = New FileStream(localfile, FileMode.Open, FileAccess.Read)
                            ftpStream = Nothing
                            'Starting Transfering
                            mdblFileStart = Date.Now.ToOADate
                            'Run til Transfer is completed
                            Do While Not lngCurread = 0 Or mblnAbort
                                'Writes !ByteBlock! bytes into ByteArray
                                ReDim bytBuffer(lngMaxByteBlock - 1)
                                lngCurread = fileStream.Read(bytBuffer, 0, bytBuffer.Length)
                                If lngCurread > 0 Then
                                    ' The request stream, and with it the STOR transfer, is opened
                                    ' on the first non-empty block; for an empty local file it is
                                    ' never opened, nothing is sent, and the result is still
                                    ' Erfolgreich.
                                    If ftpStream Is Nothing Then ftpStream = ftp.GetRequestStream()
                                    ftpStream.Write(bytBuffer, 0, CInt(lngCurread))

                                    ' Reported before lngAllreadedBytes grows, so the progress
                                    ' lags one block behind: the first call shows 0 of the file
                                    ' length.
                                    sendProgress(lngAllreadedBytes, fileStream.Length, "Upload Datei " & remoteFile & "(" & String.Format("{0:00.00,}", (fileStream.Length - lngAllreadedBytes) / 1024 / 1024) & "MB)")

                                    lngAllreadedBytes += lngCurread
                                    'Berechnung der dauer
                                    BerechnerUebertragungsZeit(lngAllreadedBytes, fileStream.Length)

                                    lngReadedtimes += lngCurread

                                    Try
                                        ' Logging of each block is switched on only by the
                                        ' existence of terraftplog.log in the WELROLOR log folder.
                                        ' The file is appended to, never created here, and any
                                        ' logging error is ignored.
                                        If File.Exists(clsPath.WELROLORLog & "\terraftplog.log") Then

                                            Dim swLog As StreamWriter = New StreamWriter(clsPath.WELROLORLog & "\terraftplog.log", True)

                                            swLog.WriteLine(DateTime.Now & " " & fileStream.Length & "/ " & lngAllreadedBytes & "(" & clsMath.GetReadableSize(lngAllreadedBytes, 1024, clsMath.eUmwandlungspraefix.Automatisch) & ")  Block:" & lngCurread & "Bytes | dauer ca. " & TimeRemain & " LastData (" & bytBuffer.Length & ")")
                                            swLog.Close()
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    If lngReadedtimes >= 1024 Then
                                        'Anpassen der Datenmenge 
                                        If dblLastInterval < Date.Now.ToOADate - dblLastAdjust Then
                                            lngMaxByteBlock += 512
                                        ElseIf dblLastInterval > Date.Now.ToOADate - dblLastAdjust Then
                                            lngMaxByteBlock -= 512
                                        End If
                                        If lngMaxByteBlock <= 50 Then lngMaxByteBlock = 1024
                                        ' Upload also caps the block size: above 512 KiB (524,288
                                        ' bytes) it restarts at 1024, for example 524,288 + 512
                                        ' resets to 1024.
                                        If lngMaxByteBlock > 512 * 1024 Then lngMaxByteBlock = 1024
                                        dblLastInterval = Date.Now.ToOADate - dblLastAdjust
                                        dblLastAdjust = Date.Now.ToOADate
                                        mintByteBlock = lngMaxByteBlock
                                        lngReadedtimes = 0

                                    End If
                                End If
                                If mblnAbort Then Exit Do

                            Loop

                            ' Closing ftpStream ends the data transfer of the STOR; when Close
                            ' fails, Dispose still releases the stream.
                            If Not fileStream Is Nothing Then fileStream.Flush()

                            If Not fileStream Is Nothing Then fileStream.Close()
                            If Not ftpStream Is Nothing Then

                                Try
                                    ftpStream.Close()

                                Catch ex As Exception
                                    ftpStream.Dispose()
                                    ftpStream = Nothing
                                End Try

                            End If


                            If Not mblnAbort Then
                                UploadFile = FTPResults.Erfolgreich
                            Else
                                UploadFile = FTPResults.AbgebrochenUser
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception
                AddError(ex)

                UploadFile = FTPResults.AbgebrochenAutomatisch
                Throw GetFTPError(ex, 1)
            Finally
                mdblFileStart = 0
                If Not fileStream Is Nothing Then
                    Try
                        fileStream.Close()
                    Catch ex As Exception
                    End Try
                    fileStream = Nothing
                End If
                If Not ftpStream Is Nothing Then

                    Try
                        ftpStream.Close()

                    Catch ex As Exception

                    End Try
                    ftpStream.Close()
                End If
                ftp = Nothing
                ftpStream = Nothing
                fileStream = Nothing
                GC.Collect()
            End Try
        End Function

        ''' <summary>
        ''' Issues LIST for folder and turns each non-empty reply line into a row with the name,
        ''' length and type from ParseFileList; the other columns stay empty. The table is named
        ''' after the folder and is created on the first line. Errors are logged and rethrown with
        ''' GetFTPError code 5.
        ''' </summary>
        <Description("erhalten der Ordner und Dateien vom Host"), Category("FTP")>
        Private Function GetFolder(ByVal folder As String) As DataTable
            Dim request As FtpWebRequest = Nothing
            Dim sourceStream As IO.StreamReader
            Dim ftpPos As Integer
            Dim response As FtpWebResponse = Nothing
            Dim stream As Stream = Nothing
            sourceStream = Nothing

            GetFolder = Nothing
            ftpPos = 0
            Try
                Dim line As String
                Dim drFolderinfo As DataRow
                ' folder must not be empty: Substring(0, 1) of an empty string throws, and the
                ' Catch logs and rethrows that.
                If Not folder.Substring(0, 1) = "/" Then
                    folder = "/" & folder
                End If

                ftpPos = 100
                request = CType(WebRequest.Create(mstrHost & folder), FtpWebRequest)

                ftpPos = 110
                request.Method = "LIST"

                request.UseBinary = mblnUseBinary

                request.KeepAlive = mblnKeepAlive
                request.UsePassive = mblnUsePassiv
                '' pass (given) user name and password
                request.Credentials = New NetworkCredential(mstrUser, mstrPW)

                ftpPos = 120
                response = CType(request.GetResponse(), FtpWebResponse)
                ftpPos = 130

                stream = response.GetResponseStream()
                ftpPos = 140
                ' Reads the listing as UTF-8 without detecting a byte order mark.
                sourceStream = New StreamReader(stream, Encoding.UTF8, False)

                line = ""


                ftpPos = 150
                Do Until sourceStream.EndOfStream
                    ftpPos = 160
                    line = sourceStream.ReadLine

                    If line Is Nothing Then
                        line = ""
                        Exit Do
                    Else
                        If GetFolder Is Nothing Then
                            GetFolder = New DataTable(folder)
                            With GetFolder
                                .Columns.Add("length", GetType(Long))
                                .Columns.Add("name", GetType(String))
                                .Columns.Add("type", GetType(String))
                                .Columns.Add("rights", GetType(String))
                                .Columns.Add("owner", GetType(String))
                                .Columns.Add("owner group", GetType(String))
                                .Columns.Add("changed", GetType(String))
                            End With
                        End If
                        drFolderinfo = GetFolder.NewRow
                        ' ParseFileList runs twice on the same line, once for the check and once
                        ' for the values, and gives the same list both times. Lines that yield an
                        ' empty list, such as blank lines, are skipped.
                        If ParseFileList(line).Count > 0 Then
                            With ParseFileList(line)

                                ' ParseFileList returns the name, length and type in this order.
                                drFolderinfo("name") = .Item(0)
                                drFolderinfo("length") = .Item(1)
                                drFolderinfo("type") = .Item(2)
                            End With
                            GetFolder.Rows.Add(drFolderinfo)

                        End If


                    End If

                Loop
                ftpPos = 170
                Return GetFolder

            Catch ex As Exception
                AddError(ex)

                Throw GetFTPError(ex, 5)
            Finally
                If GetFolder Is Nothing Then
                    GetFolder = New DataTable
                End If
                If Not sourceStream Is Nothing Then
                    sourceStream.Close()
                    sourceStream = Nothing
                End If
                If Not stream Is Nothing Then
                    stream.Dispose()
                    stream = Nothing
                End If

                If Not response Is Nothing Then
                    response.Close()
                    response = Nothing
                End If

                If Not request Is Nothing Then
                    request = Nothing
                End If
                GC.Collect()
            End Try

        End Function
        ''' <summary>
        ''' Lists the file's own path and returns the length from the last row, or -1 when the
        ''' listing has no rows; a directory entry gives 0.
        ''' </summary>
        <Description("Erhalten der Dateigröße einer Datei die auf dem Server liegt")> _
        Public Function GetFileSizeFromServer(ByVal sFile As String) As Long

            Dim lRet As Long = -1
            Try
                For Each rowsub As DataRow In GetFolder(sFile).Rows
                    lRet = rowsub.Item("length")

                Next

            Catch ex As Exception
                Throw GetFTPError(ex, 4)
            End Try
            Return lRet

        End Function

        ''' <summary>
        ''' Splits one LIST line into name, length and type. A first space-separated token of
        ''' exactly ten characters selects the Unix-style layout; anything else uses the
        ''' Windows-style layout. An empty line gives an empty list. The length is '0' when no size
        ''' was found, and the type is either 'directory' or 'file'.
        ''' </summary>
        <Description("Parsen von Linux und Windows rückgaben"), Category("FTP")>
        Private Function ParseFileList(ByVal s As String) As ArrayList
            Dim blnDate As Boolean
            Dim blnLinux As Boolean
            Dim lngPos As Integer
            Dim blnName As Boolean
            Dim iColumn As Integer = 0
            Dim arValues As ArrayList = Nothing
            Dim arList As ArrayList = Nothing
            Dim strStufen As String = ""
            ParseFileList = New ArrayList()

            Dim CurrentFiletypeField As String = ""
            Dim CurrentDateField As String = ""
            Dim CurrentLengthField As String = ""
            Dim strCurrentName As String = ""
            Dim strcurrentFiletype As String = ""


            Try
                Dim CurrentTimeField As String
                'Prüfen ob ein Dateiname übergeben wurde und ob es eine Linux Datei Liste ist
                If s.Length Then
                    arValues = New ArrayList
                    'Wir greifen hier einmal das Linux Muster auf
                    If s.Split(" "c)(0).Length = 10 Then
                        CurrentFiletypeField = s.Split(" "c)(0)
                        strCurrentName = ""
                        For Each c As Char In s
                            If Not c = " " Then
                                strCurrentName &= c
                            ElseIf strCurrentName <> "" Then
                                lngPos += 1
                                ' Tokens are counted only when they are non-empty, so runs of
                                ' spaces between columns do not shift the count; in this layout
                                ' the fifth token is the size.
                                If lngPos = 5 Then
                                    If clsVB6.IsNumeric(strCurrentName) Then
                                        CurrentLengthField = strCurrentName
                                    End If
                                End If


                                If strCurrentName.Contains("-") Then
                                    If strCurrentName.Replace("-", "").Replace("r", "").Replace("w", "").Replace("x", "").Replace("s", "").Replace("l", "").Replace("c", "").Replace("b", "").Replace("s", "").Replace("p", "").Length = 0 Then
                                        CurrentFiletypeField = strCurrentName
                                    End If
                                End If



                                ' blnName stays False in this branch, so tokens are dropped and
                                ' strStufen is filled only by the second pass.
                                If Not blnName Then
                                    strCurrentName = ""
                                ElseIf strCurrentName.Length Then
                                    strStufen &= strCurrentName & " "
                                End If
                            End If
                        Next
                        ' The name is everything after the first token that is a time such as
                        ' "12:34", or after the year that entries older than six months show in
                        ' the eighth column instead. For "... Jan 01 12:34 my file.txt" this
                        ' yields " my file.txt", and the leading space is cut further down.
                        For Each s1 As String In s.Split(" "c)
                            If Not blnDate Then
                                ' Empty pieces from repeated spaces are not counted as columns.
                                ' After the time or year they are kept, each adding one space, so
                                ' a name like 'a  b' keeps both of its spaces.
                                If s1.Length <> 0 Then iColumn += 1
                                If s1.Contains(":") Then
                                    If clsVB6.IsNumeric(s1.Replace(":", "")) Then
                                        blnDate = True
                                    End If
                                ElseIf iColumn = 8 And s1.Length = 4 And clsVB6.IsNumeric(s1) Then
                                    blnDate = True
                                End If
                            ElseIf s1 <> " " Then
                                strStufen &= " " & s1
                            End If
                        Next
                        blnLinux = True
                    Else
                        ' Example line: a date token with dashes, an AM/PM time such as 10:30AM,
                        ' then 2048 and 'my file.txt'. The third token 2048 becomes the length and
                        ' switches blnName on, and the later tokens build 'my file.txt'. '<DIR>'
                        ' in place of the size leaves the length empty, which makes the type
                        ' 'directory'.
                        strCurrentName = ""

                        'Wir greifen hier das Windows Muster auf
                        For Each ch As Char In s
                            If Not ch = " " Then
                                strCurrentName &= ch
                            ElseIf strCurrentName <> "" Then
                                lngPos += 1

                                If strCurrentName.Contains("-") Then
                                    If clsVB6.IsNumeric(strCurrentName.Replace("-", "")) Then
                                        CurrentDateField = strCurrentName
                                    End If
                                ElseIf strCurrentName.Contains("AM") Or strCurrentName.Contains("PM") Then
                                    If strCurrentName.Contains(":") Then
                                        If clsVB6.IsNumeric(strCurrentName.Replace("AM", "").Replace("PM", "").Replace(":", "")) Then
                                            CurrentTimeField = strCurrentName

                                        End If
                                    End If
                                Else
                                    If clsVB6.IsNumeric(strCurrentName) Then
                                        ' Only a number in the third token counts as a size;
                                        ' numeric tokens elsewhere, including words of the name,
                                        ' do not.
                                        If lngPos = 3 Then
                                            CurrentLengthField = strCurrentName
                                            blnName = True

                                            strCurrentName = ""

                                        End If
                                    ElseIf strCurrentName.ToLower.Contains("<dir>") Then
                                        CurrentLengthField = ""
                                        blnName = True

                                        strCurrentName = ""
                                    End If
                                End If
                                If Not blnName Then
                                    strCurrentName = ""
                                ElseIf strCurrentName.Length Then
                                    strStufen &= strCurrentName & " "
                                End If
                            End If
                        Next

                        ' The last token has no trailing space to trigger the flush in the loop,
                        ' so it is appended here even when no size or '<DIR>' was found; an
                        ' unrecognised line then yields its last token as the name.
                        If strCurrentName.Length Then
                            strStufen = strStufen & strCurrentName
                        End If
                    End If
                    ParseFileList = New ArrayList
                    If strStufen.StartsWith(" ") Then strStufen = strStufen.Substring(1, strStufen.Length - 1)

                    ParseFileList.Add(strStufen)
                    ' A missing size, as for directories, is reported as '0' so that the Long
                    ' column in GetFolder accepts it.
                    If CurrentLengthField = "" Then
                        ParseFileList.Add("0")
                    Else
                        ParseFileList.Add(CurrentLengthField)
                    End If
                    ' Windows lines decide the type from the size column, Unix lines from the
                    ' first character of the permissions.
                    If Not blnLinux Then
                        If CurrentLengthField.Length = 0 Then

                            ParseFileList.Add("directory")
                        Else
                            ParseFileList.Add("file")
                        End If
                    Else
                        If CurrentFiletypeField.StartsWith("d") Then
                            ParseFileList.Add("directory")
                        Else
                            ParseFileList.Add("file")
                        End If
                    End If

                End If
            Catch ex As Exception
                Throw ex
            Finally
                If ParseFileList Is Nothing Then ParseFileList = New ArrayList
                arList = Nothing
                GC.Collect()
            End Try
        End Function

        ''' <summary>
        ''' Appends one text to the error log and raises ErrorMsg. The text is txt when given,
        ''' otherwise the exception message, followed by both paths when either one is non-empty;
        ''' for example, remoteFile '/a.txt' with an empty localfile adds 'Remotfile: /a.txt' and an
        ''' empty 'localfile:' line. On Error Resume Next keeps a failure while logging from
        ''' reaching the caller.
        ''' </summary>
        Private Sub AddError(ByVal remoteFile As String, ByVal localfile As String, ByVal ex As Exception, Optional ByVal txt As String = "")
            On Error Resume Next
            Dim strErrorText As String
            If txt <> "" Then
                strErrorText = txt
            Else
                strErrorText = ex.Message
            End If

            If Not (remoteFile = "" And localfile = "") Then
                strErrorText &= Environment.NewLine &
                                "Remotfile: " & remoteFile & Environment.NewLine
                strErrorText &= "localfile: " & localfile & Environment.NewLine
            End If
            If marErrors Is Nothing Then marErrors = New ArrayList
            marErrors.Add(strErrorText)
            ' Handlers receive mblnAbort by reference, so a handler can stop a running
            ' DoFileEvents from any logged error.
            RaiseEvent ErrorMsg(ex, mblnAbort, mblnMoreMessages)
        End Sub
        Private Sub AddError(ByVal ex As Exception)
            AddError("", "", ex)
        End Sub

        ''' <summary>
        ''' Raises progress with a percentage and keeps large byte counts within 65535: above that
        ''' maximum, value and maximum are replaced by the percent and 100. For example, 1,048,576
        ''' of 4,194,304 bytes gives 25% and is raised as 25 of 100. A maximum of 0 leaves the
        ''' percent at 0.
        ''' </summary>
        <Description("Wirft ein Event an der Parentklasse/Form um den Benutzer zu Informieren"), Category("FTP")>
        Private Sub sendProgress(ByVal value As Long, ByVal maximum As Long, ByVal text As String)
            On Error Resume Next
            Dim dblPercent As Double
            Dim strTempend As String = ""
            Static strTemp As String
            Static lngCount As Integer
            If strTemp Is Nothing Then strTemp = ""
            Dim lngInter As Integer
            Dim lngend As Integer
            If strTemp = text Then
                If lngCount <= 3 Then
                    lngCount += 1
                Else
                    lngCount = 0
                End If
                For lngInter = 1 To lngCount
                    strTempend &= "."

                Next

            Else
                strTemp = text
                strTempend = ""
                lngCount = 0
            End If
            If maximum <> 0 Then
                dblPercent = ((value * 100) / maximum)
            End If

            If maximum > 65535 Then
                maximum = 100
                value = CInt(dblPercent)
            End If
            strTempend = ""
            RaiseEvent progress(value, maximum, dblPercent, text & strTempend, mblnAbort)
        End Sub

        ''' <summary>
        ''' Returns the length of the local file, or 0 for a missing file; an access error is logged
        ''' and also gives 0.
        ''' </summary>
        Private Function GetLocalFileSize(ByVal sfile As String) As Long
            Dim lngret As Long = 0
            Try
                If File.Exists(sfile) Then

                    Dim f As FileInfo = New FileInfo(sfile)
                    lngret = f.Length
                End If
            Catch ex As Exception
                AddError("", "", New Exception("ermitteln der Größe der Datei '" & sfile & "' fehlgeschlagen", New Exception("100670000003")))
            End Try

            Return lngret
        End Function

        ''' <summary>
        ''' Turns an exception into the one to rethrow. When the message contains '550', it is
        ''' replaced by a German text chosen by the function code: 1 upload, 2 download, 4 size, 5
        ''' listing, 6 folder remove or create, 7 delete, any other code a generic text. Otherwise
        ''' the original exception comes back unchanged, and code 3 always returns the original. A
        ''' Nothing argument gives a new exception instead.
        ''' </summary>
        Private Function GetFTPError(ByVal ex As Exception, Optional ByVal ifunction As Integer = 0) As Exception
            Dim exRet As Exception = New Exception("Unbekannter FTP Fehler in Funktion " & ifunction)
            Try
                If Not ex Is Nothing Then
                    exRet = ex
                    Select Case ifunction
                        Case 1
                            'UploadFile
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen nicht die erforderlichen Rechte um auf diesen Ordner zu schreiben!", New Exception("100670000006"))
                            End If
                        Case 2
                            'DownloadFile
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um auf diesen Ordner zuzugreifen oder die Datei ist nicht vorhanden!", New Exception("100670000007"))
                            End If
                        Case 3
                        Case 4
                            'GetFileSizeFromServer
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um auf diesen Ordner zuzugreifen oder die Datei ist nicht vorhanden!", New Exception("100670000007"))
                            End If
                        Case 5
                            'GetFolder
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um auf diesen Ordner zuzugreifen oder die Datei ist nicht vorhanden!", New Exception("100670000007"))
                            End If
                        Case 6
                            'RemoveDirectory
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um diesen Ordner zu entfernen oder der Ordner ist nicht vorhanden!", New Exception("100670000008"))
                            End If
                        Case 7
                            'DeleteFile
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um diese Datei zu entfernen oder die Datei ist nicht vorhanden!", New Exception("100670000009"))
                            End If
                        Case Else
                            If ex.Message.Contains("550") Then
                                exRet = New Exception("Der Server hat den Fehler '550' zurückgegeben, Sie besitzen entweder nicht die erforderlichen Rechte um auf diesen Ordner zuzugreifen oder die Datei ist nicht vorhanden!")

                            Else
                                exRet = ex

                            End If
                    End Select
                    If ex Is exRet Then
                        If TypeOf ex Is WebException Then
                            Dim myWebResponse As WebResponse = DirectCast(ex, WebException).Response
                        End If
                    End If
                Else
                    exRet = New Exception("Übergebener Fehler ist nothing")
                End If
            Catch ex2 As Exception
                exRet = ex
            Finally
                If exRet Is Nothing Then exRet = New Exception("Unbekannter Fehler in Funktion" & ifunction)
            End Try
            Return exRet
        End Function
        ''' <summary>
        ''' Keeps the three newest counts, newest first: with 5, 4, 3 stored, adding 6 gives 6, 5,
        ''' 4.
        ''' </summary>
        Private Sub AddReadedBytes(ByVal readedBytes As Long)


            Dim marHelper As ArrayList = New ArrayList
            Try
                If marBytesReaded Is Nothing Then marBytesReaded = New ArrayList
                marHelper.Add(readedBytes)
                If (marBytesReaded.Count - 1) >= 0 Then
                    For ipos As Integer = 0 To marBytesReaded.Count - 1
                        If marHelper.Count = 3 Then Exit For
                        marHelper.Add(marBytesReaded.Item(ipos))
                    Next
                End If
                marBytesReaded = marHelper
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Estimates the remaining time in days: the time since its previous call, taken as the
        ''' duration of one block, times the number of ByteBlock-sized blocks left. The result is
        ''' then averaged with the earlier samples. For example, 1 s (about 0.0000116 days) per call
        ''' with 10,240 bytes left and a ByteBlock of 1024 gives 10 blocks, about 0.000116 days or
        ''' 10 s.
        ''' </summary>
        Private Sub BerechnerUebertragungsZeit(ByVal readedbytes As Long, ByVal FileLenght As Long)

            Dim uberBerechnetzeitraum As Double
            Dim lngCounted As Long = 0
            Dim readedInBytesSum As Long
            Dim timeRemainS As Double
            ' Static: initialised once, at the first call on this instance, and updated at the end
            ' of each call, so the first sample is about 0 and the first sample of a later
            ' transfer includes the pause since the previous one.
            Static time1 As Double = Date.Now.ToOADate
            Try
                readedInBytesSum = 0
                timeRemainS = Date.Now.ToOADate - time1
                timeRemainS *= (FileLenght - readedbytes) / mintByteBlock
                mdblTimeRemain = timeRemainS
                If marTimeRemain Is Nothing Then marTimeRemain = New ArrayList
                ' The sample list is cleared rather than trimmed when it reaches 50 entries, so
                ' the average restarts from a single sample every 50 calls.
                If marTimeRemain.Count >= 50 Then
                    marTimeRemain = New ArrayList
                End If
                marTimeRemain.Add(mdblTimeRemain)
                For Each dbl As Double In marTimeRemain
                    lngCounted += 1
                    uberBerechnetzeitraum += dbl
                Next
                uberBerechnetzeitraum = uberBerechnetzeitraum / lngCounted
                mdblTimeRemain = uberBerechnetzeitraum
                time1 = Date.Now.ToOADate

            Catch ex As Exception

            End Try


        End Sub
    End Class

End Namespace
