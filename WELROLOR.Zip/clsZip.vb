''' <summary>
''' Compresses a list of file paths into one zip archive and lists or extracts the entries of an
''' archive, using SharpZipLib, and reports its work through events. The caller fills Files
''' (directly, through the constructor or through AddDirectory), sets ZipFile and the options, and
''' then calls Compress. DeCompress reads ZipFile, while DeCompressFiles and Browse take an archive
''' path as an argument. A run raises StartProgress, then Progress and FileProgress while it works,
''' and Message when a file conflict needs an answer, which the handler passes back ByRef. The
''' extraction and browse paths end with EndProgress. Log lines in LogFile, the abort flag and the
''' base path for entry names are instance fields, so they carry over from one call to the next.
''' </summary>
Public Class clsZip
    ''' <summary>
    ''' Answers that a Message handler writes back through its ByRef argument. The extraction
    ''' methods remember the _AllFiles values for later conflicts within the same call. Because Yes
    ''' is 0, a variable of this type that no handler sets reads as Yes.
    ''' </summary>
    Public Enum eZipUserResponse As Integer
        Yes = 0
        No = 1
        Abort = 2
        Retry = 3
        Yes_AllFiles = 4
        No_AllFiles = 5
        Abort_AllFiles = 6
        Retry_AllFiles = 7
    End Enum
    ''' <summary>
    ''' Passed with StartProgress and Progress to tell handlers which phase is reporting. prepare
    ''' covers directory scanning, size counting and the archive checks that come before extraction.
    ''' </summary>
    Public Enum eZipMethod As Integer
        Compress = 0
        Decompress = 1
        prepare = 2
        browse = 3
    End Enum
    Public Enum eZipSucces As Integer
        Succesful = 0
        Abort = 1
        Failure = 2
    End Enum
    ''' <summary>
    ''' Abort is ByRef. Compress, both extraction methods and GetGesamtSize pass the instance abort
    ''' flag, so a handler that sets it to True stops the run at the next check of that flag.
    ''' Compress puts the readable size of the data written so far into CompressedFile, the total
    ''' source size into FileSize and the written byte count into CompressedFileSize.
    ''' </summary>
    Public Event Progress(percent As Double, FileToCompress As String, CompressedFile As String, FileSize As Long, CompressedFileSize As Long, Method As eZipMethod, ByRef Abort As Boolean)
    ''' <summary>
    ''' Raised after each chunk is written while compressing. percent is the bytes of the current
    ''' file written so far against its length, and readspeed is the chunk size in bytes chosen for
    ''' the next read.
    ''' </summary>
    Public Event FileProgress(percent As Double, readspeed As Integer)

    Public Event StartProgress(Method As eZipMethod)
    Public Event EndProgress(Success As eZipSucces)
    ''' <summary>
    ''' Err carries one of the eError codes. The handler answers through UserResponse; if no handler
    ''' changes it, the variable keeps its previous value, which starts as Yes.
    ''' </summary>
    Public Event Message(File As String, Err As Long, ByRef UserResponse As eZipUserResponse)

    ''' <summary>
    ''' Timing state for the adaptive read size in Compress, stored as OLE Automation dates (days as
    ''' a Double). It lives on the instance, so it carries over between files and between calls.
    ''' </summary>
    Private mdblStartZip As Double
    Private mdblEndZip As Double
    Private mdblLastDifference As Double
    ''' <summary>
    ''' Bytes counted since the last read-size adjustment; set back to 0 at each adjustment.
    ''' </summary>
    Private mlngbyteZip As Integer

#Region " --- PROPERTYS --- "
    ''' <summary>
    ''' Passed to ZipOutputStream.SetLevel each time an archive is created. SharpZipLib's deflater
    ''' takes levels 0 (store) to 9.
    ''' </summary>
    Private mintCompressionLevel As Integer = 5
    ''' <summary>
    ''' Builds a new String array from the internal list on each call, so changes to the returned
    ''' array do not reach the list.
    ''' </summary>
    ReadOnly Property Errors As String()
        Get
            If marError Is Nothing Then
                marError = New ArrayList
            End If
            Return marError.ToArray(GetType(String))
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, which is created on first access. Paths added through this property
    ''' are the ones Compress reads.
    ''' </summary>
    ReadOnly Property Files As ArrayList
        Get
            If marFiles Is Nothing Then
                marFiles = New ArrayList
            End If
            Return marFiles
        End Get
    End Property

    Property ZipFile As String
        Get
            Return mstrZipFile
        End Get
        Set(value As String)
            mstrZipFile = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the compress and extract workers rethrow the exceptions they catch instead of
    ''' only logging them, and GetGesamtSize reports missing source files through Message.
    ''' </summary>
    Property AbortOnError As Boolean
        Get
            Return mblnShowFailure
        End Get
        Set(value As Boolean)
            mblnShowFailure = value
        End Set
    End Property
    ''' <summary>
    ''' Set by handlers through the ByRef Abort arguments and by Abort answers. Nothing in this
    ''' class sets it back to False, so once it is True, later Compress and extraction calls on the
    ''' same instance stop until the caller clears it.
    ''' </summary>
    Property Abort As Boolean
        Get
            Return mblnAbort
        End Get
        Set(value As Boolean)
            mblnAbort = value
        End Set
    End Property
    ''' <summary>
    ''' Given to ZipOutputStream when compressing and to FastZip for each extracted entry.
    ''' </summary>
    Property Password As String
        Get
            Return mstrPW
        End Get
        Set(value As String)
            mstrPW = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the lines added by AddLog, each prefixed with the current date and time. The list
    ''' grows across calls and is not cleared here.
    ''' </summary>
    ReadOnly Property LogFile As ArrayList
        Get
            If marLog Is Nothing Then
                marLog = New ArrayList
            End If
            Return marLog
        End Get
    End Property
    Property OverwriteFiles As Boolean
        Get
            Return mblnOverwriteFiles
        End Get
        Set(value As Boolean)
            mblnOverwriteFiles = value
        End Set
    End Property
    ''' <summary>
    ''' When False, Compress stores entry names relative to the base path set by AddDirectory or, if
    ''' none is set, to the first file's folder. When True, it stores each file's full path.
    ''' </summary>
    Property SaveOriginalPath As Boolean
        Get
            Return mblnSaveOriginalPath
        End Get
        Set(value As Boolean)
            mblnSaveOriginalPath = value
        End Set
    End Property
    Property CompressionLevel As Integer
        Set(value As Integer)
            mintCompressionLevel = value
        End Set
        Get
            Return mintCompressionLevel
        End Get
    End Property

#End Region

#Region " --- VARs --- "
    Private marLog As ArrayList
    Private marError As ArrayList
    Private marFiles As ArrayList

    Private mstrZipFile As String
    Private mstrPW As String
    Private mblnShowFailure As Boolean = False
    Private mblnAbort As Boolean = False
    Private mblnOverwriteFiles As Boolean = False
    Private mblnSaveOriginalPath As Boolean = False
    ''' <summary>
    ''' Base path that is cut from entry names when SaveOriginalPath is False. It keeps its value
    ''' between Compress calls, and a later AddDirectory call with SaveRelativPath True replaces it.
    ''' </summary>
    Private mstrOriginalPath As String = ""
#End Region

#Region " --- Konstruktor(en) --- "
    Sub New()
    End Sub
    ''' <summary>
    ''' Keeps a reference to the caller's list, not a copy, so later changes on either side are seen
    ''' by Compress. An empty zip path leaves ZipFile as Nothing.
    ''' </summary>
    Sub New(arFilesToZip As ArrayList, CompressToZip As String)
        If arFilesToZip IsNot Nothing Then
            marFiles = arFilesToZip
        End If
        If CompressToZip.Length <> 0 Then
            mstrZipFile = CompressToZip
        End If
    End Sub
#End Region

#Region " --- FUNKTIONEN --- "
    ''' <summary>
    ''' Adds the files directly inside DirectoryPath to Files and raises one prepare Progress per
    ''' file. Recursive calls pass SaveRelativPath False, so only the top call sets the base path,
    ''' and files from subfolders keep their subfolder part: with base C:\Data, C:\Data\Sub\a.txt
    ''' becomes Sub\a.txt. Paths added earlier stay in the list. File-system exceptions are rethrown
    ''' to the caller.
    ''' </summary>
    Function AddDirectory(DirectoryPath As String, Optional WithUnderDirectorys As Boolean = False, Optional SaveRelativPath As Boolean = True) As Long
        Dim blnAbort As Boolean
        Dim lngreturn As Long = 0
        Try
            For Each iFile As String In IO.Directory.GetFiles(DirectoryPath)
                Files.Add(iFile)
                RaiseEvent Progress(0, "Füge Datei hinzu " & iFile, "", lngreturn, 0, eZipMethod.prepare, blnAbort)
            Next
            ' The base path is set only after the files are listed, so a failing GetFiles leaves
            ' the previous base path in place.
            If SaveRelativPath = True Then
                mstrOriginalPath = DirectoryPath
            End If
            If WithUnderDirectorys = True Then
                For Each iFolder As String In IO.Directory.GetDirectories(DirectoryPath)
                    lngreturn += AddDirectory(iFolder, WithUnderDirectorys, False)
                    RaiseEvent Progress(0, "Füge Ordner hinzu " & iFolder, "", lngreturn, 0, eZipMethod.prepare, blnAbort)
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return lngreturn
    End Function
    ''' <summary>
    ''' Checks that Files is not empty and that ZipFile is set, then runs the private overload with
    ''' them. The validation exceptions are thrown inside the Try, so the Catch below logs each one
    ''' a second time, as a message and a trace, before rethrowing it. When AbortOnError is False,
    ''' failures inside the worker come back as False instead of as an exception.
    ''' </summary>
    Function Compress() As Boolean
        Dim blnreturn As Boolean = False
        Try
            If marFiles IsNot Nothing Then
                If marFiles.Count <> 0 Then
                    If mstrZipFile <> "" Then
                        blnreturn = Compress(marFiles, mstrZipFile)
                    Else
                        AddLog("ERR: " & eError.Missing_ZipFile)
                        ' The inner exception's message is the numeric eError code, so a caller
                        ' can read the code from InnerException.Message.
                        Throw New Exception("Es wurde keine Zieldatei angegeben!", New Exception(eError.Missing_ZipFile))
                    End If
                Else
                    AddLog("ERR: " & eError.Missing_FilesToZip)
                    Throw New Exception("Es wurden keine Dateien zum Komprimieren angegeben!", New Exception(eError.Missing_FilesToZip))
                End If
            Else
                AddLog("ERR: " & eError.Missing_FilesToZip)
                Throw New Exception("Es wurden keine Dateien zum Komprimieren angegeben!", New Exception(eError.Missing_FilesToZip))
            End If
        Catch ex1 As Exception
            AddLog("ERR: " & ex1.Message)
            AddLog("Trace: " & Environment.NewLine)
            AddLog(ex1.StackTrace)
            Throw ex1
        Finally
        End Try
        Return blnreturn
    End Function
    ''' <summary>
    ''' Follows the same pattern as Compress for extraction: it checks ZipFile and the destination,
    ''' calls the private overload, and logs and rethrows any exception that reaches it.
    ''' </summary>
    Function DeCompress(Destinationfolder As String) As Boolean
        Dim blnreturn As Boolean = False
        Try
            If mstrZipFile <> "" Then
                If Destinationfolder.Length <> 0 Then
                    blnreturn = DeCompress(mstrZipFile, Destinationfolder)
                Else
                    AddLog("ERR: " & eError.Missing_DestinationFolder)
                    Throw New Exception("Es wurde keine Zieldatei angegeben!", New Exception(eError.Missing_ZipFile))
                End If
            Else
                AddLog("ERR: " & eError.Missing_ZipFile)
                Throw New Exception("Es wurde keine Zieldatei angegeben!", New Exception(eError.Missing_ZipFile))
            End If
        Catch ex As Exception
            AddLog("ERR: " & ex.Message)
            AddLog("Trace: " & Environment.NewLine)
            AddLog(ex.StackTrace)
            Throw ex
        Finally
        End Try
        Return blnreturn
    End Function
    ''' <summary>
    ''' Writes each path in arFiles as one entry of a new archive at ZipFile. The steps run in this
    ''' order: handle an existing archive, create the stream and set the level, total the source
    ''' sizes (which may raise Message for missing files), set the password, then write each file in
    ''' chunks. A file that cannot be opened or read is logged and skipped, and the loop goes on.
    ''' True is returned only after the loop ends and the stream is finished and closed.
    ''' </summary>
    Private Function Compress(ByRef arFiles As ArrayList, ZipFile As String) As Boolean
        Dim blnOK As Boolean = False
        Dim FileCount As Long = 0
        Dim FilesAllreadyCompressed As Long = 0
        Dim GesamtSize As Long = 0
        Dim CurrentCompressedSize As Long = 0
        Dim FileInfo As IO.FileInfo = Nothing
        Dim FileStream As IO.FileStream
        Dim lcZipFrom As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim FileName As String
        Dim ZipStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream = Nothing
        Dim ueberUser As eZipUserResponse
        Dim Readed As Long = 0
        ' Current chunk size in bytes. It is adjusted after each read and never drops below 1024.
        Dim CurrentReadBytes As Long = 1024

        Try
            AddLog("Compressing: " & ZipFile)
            RaiseEvent StartProgress(eZipMethod.Compress)
            AddLog("  Prüfe ob Datei existiert")
            ' An Abort or No answer stops the run and keeps the old archive. Yes deletes it, and any
            ' other answer continues; IO.File.Create below replaces an existing file either way.
            If IO.File.Exists(ZipFile) = True Then
                AddLog(eError.ZipFile_exists & ": " & ZipFile)
                ' ueberUser starts as Yes, so when no handler answers, the existing archive is
                ' deleted.
                RaiseEvent Message(ZipFile, eError.ZipFile_exists, ueberUser)
                AddLog("    -->User: " & ueberUser)
                If ueberUser = eZipUserResponse.Abort Or ueberUser = eZipUserResponse.No Then
                    mblnAbort = True
                ElseIf ueberUser = eZipUserResponse.Yes Then
                    AddLog("    -->" & eError.ZipFile_exists & " Try to Delete: " & ZipFile)
                    IO.File.Delete(ZipFile)
                End If
            Else
                AddLog("    Datei nicht vorhanden, kann erstellt werden.")
            End If
            If mblnAbort = False Then
                AddLog("  Erstelle Datei " & ZipFile)
                ' The stream wraps the FileStream returned by File.Create, and disposing ZipStream
                ' in Finally closes that file as well.
                ZipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(IO.File.Create(ZipFile))
                ZipStream.SetLevel(mintCompressionLevel)
                AddLog("  Berechne Größe der zu komprimierenden Dateien(" & arFiles.Count & ")")
                GesamtSize = GetGesamtSize(arFiles)
                AddLog("    Gesamtgröße: " & GetReadableFullSize(GesamtSize) & " (" & GesamtSize & "byte)")
                ' GetGesamtSize sets the abort flag on an Abort or No answer for a missing file,
                ' and a Progress handler can set it too. Returning here skips the loop, and
                ' Finally disposes the stream.
                If mblnAbort = True Then
                    AddLog("  ->User: " & eError.Abort_by_User)
                    Return False
                End If
                FileCount = 0
                ' Set before the first PutNextEntry, so every entry in this run is written with
                ' this password.
                ZipStream.Password = mstrPW
                For Each tmp As String In arFiles
                    Try
                        FileInfo = New IO.FileInfo(tmp)
                        FileCount += 1
                        ' The percent counts files started and is raised before the file is read,
                        ' so the 3rd of 4 files reports 75. FilesAllreadyCompressed is the stream
                        ' length taken after the previous file.
                        RaiseEvent Progress(FileCount * 100 / arFiles.Count, "", GetReadableFullSize(FilesAllreadyCompressed), GesamtSize, FilesAllreadyCompressed, eZipMethod.Compress, mblnAbort)
                        If mblnAbort = True Then
                            AddLog("->User: " & eError.Abort_by_User)
                            Exit Function
                        End If
                        FileStream = IO.File.OpenRead(FileInfo.FullName)
                        If mblnSaveOriginalPath = False Then
                            ' The first file's folder becomes the base only when no base is set
                            ' yet. It then stays in place for every later file and call.
                            If mstrOriginalPath.Length = 0 Then mstrOriginalPath = FileInfo.Directory.FullName
                            ' Removes the base path text from the full path, then one leading
                            ' separator: with base C:\Data, C:\Data\Sub\a.txt gives \Sub\a.txt and
                            ' then Sub\a.txt.
                            FileName = FileInfo.FullName.Replace(mstrOriginalPath, "")
                            If FileName.StartsWith("\") Or FileName.StartsWith("/") Then FileName = FileName.Substring(1)
                        Else
                            FileName = FileInfo.FullName
                            AddLog(" Speichern der kompletten Pfadinformationen")
                        End If
                        ' The entry's time is the moment it is written, not the file's
                        ' modification time. Size is taken in advance from the source length.
                        lcZipFrom = New ICSharpCode.SharpZipLib.Zip.ZipEntry(FileName)
                        lcZipFrom.DateTime = DateTime.Now
                        lcZipFrom.Size = FileStream.Length
                        ZipStream.PutNextEntry(lcZipFrom)

                        ' -1 only lets the loop start. Read returns 0 at the end of the file,
                        ' which ends the loop.
                        Readed = -1
                        CurrentCompressedSize = 0
                        mdblStartZip = Date.Now.ToOADate
                        Do Until Readed = 0
                            ' A new buffer of the current chunk size is allocated for each read.
                            Dim data(CurrentReadBytes - 1) As Byte
                            Readed = FileStream.Read(data, 0, data.Length)
                            If Readed > 0 Then
                                ZipStream.Write(data, 0, Readed)
                                CurrentCompressedSize += Readed
                                ' data.Length is at least 1024, so the adjustment below runs after
                                ' every read.
                                mlngbyteZip += data.Length
                                If mlngbyteZip >= 1024 Then
                                    ' The chunk grows by 1024 when this interval took longer than
                                    ' the previous one and shrinks by 1024 otherwise, including
                                    ' when the two are equal. Example: on the first read the
                                    ' previous interval is 0, so any elapsed time grows the chunk
                                    ' from 1024 to 2048; if the next read is faster, it drops back
                                    ' to the floor of 1024.
                                    If mdblLastDifference < Date.Now.ToOADate - mdblStartZip Then
                                        CurrentReadBytes += 1024
                                    Else
                                        CurrentReadBytes -= 1024
                                        If CurrentReadBytes < 1024 Then CurrentReadBytes = 1024
                                    End If
                                    mdblLastDifference = Date.Now.ToOADate - mdblStartZip
                                    mdblStartZip = Date.Now.ToOADate
                                    mlngbyteZip = 0
                                End If
                                ' The percent is this file's bytes written so far: 3072 of 4096
                                ' gives 75. For an empty file, Read returns 0 at once, so this is
                                ' never raised and no division by zero happens.
                                RaiseEvent FileProgress(CurrentCompressedSize * 100 / FileStream.Length, CurrentReadBytes)
                            End If
                        Loop
                        FileStream.Close()
                        ' The Length the zip stream reports after the entry. It feeds the next
                        ' Progress call.
                        FilesAllreadyCompressed = ZipStream.Length
                    Catch ex As Exception
                        AddLog("Fehler bei Datei: " & FileInfo.FullName & " Zugriff auf Pfad oder Datei war nicht möglich. Datei wird übersprungen")
                    End Try
                Next
                ' Finish writes the archive's central directory; without it the archive cannot be
                ' read back as a zip.
                ZipStream.Finish()
                ZipStream.Close()
                blnOK = True
            Else
                AddLog(" Benutzerbedingter Abbruch")
            End If
        Catch ex As Exception
            AddLog("ERR: " & ex.Message)
            AddLog("Trace: " & Environment.NewLine)
            AddLog(ex.StackTrace)
            If mblnShowFailure = True Then
                Throw ex
            End If
        Finally
            If ZipStream IsNot Nothing Then
                ZipStream.Dispose()
                ZipStream = Nothing
            End If
            ' EndProgress Successful is raised on success. On failure, EndProgress is raised only
            ' while the abort flag is False, and Failure is chosen unless the last Message answer
            ' was Abort. When the flag is set, only a log line is written.
            If blnOK = False Then
                If mblnAbort = False Then
                    Select Case ueberUser
                        Case eZipUserResponse.Abort
                            RaiseEvent EndProgress(eZipSucces.Abort)
                        Case Else
                            RaiseEvent EndProgress(eZipSucces.Failure)
                    End Select
                Else
                    AddLog("Benutzerabbruch")
                End If
            Else
                RaiseEvent EndProgress(eZipSucces.Succesful)
            End If
            FileInfo = Nothing
            ZipStream = Nothing
            lcZipFrom = Nothing
            FileStream = Nothing
            GC.Collect()
        End Try

        Return blnOK
    End Function
    ''' <summary>
    ''' Extracts every entry of Zipfile into DestinationFolder in two passes over the same ZipFile
    ''' reader. The first pass totals compressed sizes, checks which targets already exist and
    ''' collects answers through Message. The second pass runs only if nothing set the abort flag
    ''' and extracts one entry at a time through FastZip. An empty DestinationFolder skips creating
    ''' the folder, and target paths then start with "\".
    ''' </summary>
    Private Function DeCompress(Zipfile As String, DestinationFolder As String) As Boolean
        Dim blnOK As Boolean = False
        Dim FilesAllreadyCompressed As Long = 0
        Dim FlObj As IO.FileInfo = Nothing
        Dim zpFl As ICSharpCode.SharpZipLib.Zip.ZipFile
        Dim zpUp As ICSharpCode.SharpZipLib.Zip.FastZip = Nothing
        Dim FileGesamt As Long = 0
        Dim Filecounts As Long = 0
        Dim FilePregress As Long = 0
        Dim arNotPorcessetFiles As ArrayList = Nothing
        Dim UeberUser As eZipUserResponse

        Try
            RaiseEvent StartProgress(eZipMethod.Decompress)
            If Zipfile.Length <> 0 Then
                If IO.File.Exists(Zipfile) = True Then
                    ' Opening the reader reads the archive's central directory. A file that is not
                    ' a zip throws here and ends up in the Catch.
                    zpFl = New ICSharpCode.SharpZipLib.Zip.ZipFile(Zipfile)
                    '---Übersetz alle Header-Objekte in Variable
                    RaiseEvent Progress(0, "Prüfe Archive", "", 0, New IO.FileInfo(Zipfile).Length, eZipMethod.prepare, mblnAbort)
                    If DestinationFolder.Length <> 0 Then
                        If IO.Directory.Exists(DestinationFolder) = False Then
                            AddLog("Create Destinationfolder")
                            IO.Directory.CreateDirectory(DestinationFolder)
                            AddLog("Create Destinationfolder ... complete")
                        Else
                            AddLog("Destinationfolder exist")
                        End If
                    End If
                    AddLog("Decompress Files to " & DestinationFolder)
                    zpFl.Password = mstrPW
                    For Each tmp As ICSharpCode.SharpZipLib.Zip.ZipEntry In zpFl
                        Filecounts += 1
                        ' FileGesamt is the sum of compressed sizes and is the base for the
                        ' extraction percent in the second pass.
                        FileGesamt += tmp.CompressedSize
                        FilePregress += zpFl.Count
                        ' The existence check looks at DestinationFolder plus the entry's name with
                        ' its subfolders, where the entry is extracted to.
                        FlObj = New IO.FileInfo(tmp.Name)
                        AddLog("-" & DestinationFolder & "\" & FlObj.Name)
                        If IO.File.Exists(DestinationFolder & "\" & tmp.Name) = True Then
                            AddLog("-- " & eError.ZipFile_exists & ":" & DestinationFolder & "\" & FlObj.Name)
                            ' An earlier answer ending in _AllFiles suppresses the Message event
                            ' for every later conflict and is reused as it stands.
                            If Not (UeberUser = eZipUserResponse.Abort_AllFiles Or UeberUser = eZipUserResponse.No_AllFiles Or UeberUser = eZipUserResponse.Retry_AllFiles Or UeberUser = eZipUserResponse.Yes_AllFiles) Then RaiseEvent Message(tmp.Name, eError.ZipFile_exists, UeberUser)
                            AddLog("->User: " & UeberUser & "(" & DestinationFolder & "\" & FlObj.Name & ")")
                            ' Yes, Retry, Yes_AllFiles and Retry_AllFiles take no action here, so
                            ' those entries are passed to extraction like any others. An Abort
                            ' answer does not end this pass: the remaining entries are still
                            ' checked, but the second pass is skipped.
                            Select Case UeberUser
                                Case eZipUserResponse.Yes
                                Case eZipUserResponse.Abort
                                    mblnAbort = True
                                Case eZipUserResponse.Abort_AllFiles
                                    mblnAbort = True
                                Case eZipUserResponse.No
                                    If arNotPorcessetFiles Is Nothing Then arNotPorcessetFiles = New ArrayList
                                    arNotPorcessetFiles.Add(tmp.Name)
                                Case eZipUserResponse.No_AllFiles
                                    If arNotPorcessetFiles Is Nothing Then arNotPorcessetFiles = New ArrayList
                                    arNotPorcessetFiles.Add(tmp.Name)
                                Case Else
                            End Select
                        End If
                        ' The percent counts entries checked against all entries, so the 5th of 20
                        ' gives 25.
                        RaiseEvent Progress(Filecounts * 100 / zpFl.Count, FlObj.Name, FlObj.Name, 0, 0, eZipMethod.prepare, mblnAbort)
                    Next
                    '---Decompress
                    If mblnAbort = False Then
                        zpUp = New ICSharpCode.SharpZipLib.Zip.FastZip
                        For Each tmp As ICSharpCode.SharpZipLib.Zip.ZipEntry In zpFl
                            ' The percent is the compressed bytes of earlier entries against
                            ' FileGesamt: 300 of 1200 gives 25. If every entry has a compressed
                            ' size of 0, the result is 0/0, which is NaN as a Double.
                            RaiseEvent Progress(FilesAllreadyCompressed * 100 / FileGesamt, tmp.Name, zpFl.Name, tmp.Size, tmp.CompressedSize, eZipMethod.Decompress, mblnAbort)
                            If mblnAbort = True Then
                                ' Returning here still runs Finally, which raises EndProgress
                                ' Abort because the flag is set.
                                Return False
                            End If
                            FlObj = New IO.FileInfo(tmp.Name)
                            zpUp.Password = mstrPW
                            If tmp.IsDirectory = True Then
                                ' A directory entry is created only when its full path still lies
                                ' under the destination folder. With destination C:\Out, sub/
                                ' resolves to C:\Out\sub\ and is created, while a name such as
                                ' ..\x\ resolves outside and is logged as an unknown object.
                                Dim strDirPath As String = IO.Path.GetFullPath(DestinationFolder & "\" & tmp.Name)
                                If strDirPath.StartsWith(IO.Path.GetFullPath(DestinationFolder & "\"), StringComparison.OrdinalIgnoreCase) Then
                                    IO.Directory.CreateDirectory(strDirPath)
                                Else
                                    AddLog(eError.IsUnkownObject & ":" & tmp.Name)
                                End If
                            ElseIf tmp.IsFile = True Then
                                ' FlObj.Name has no folder part, so the directory passed to
                                ' ExtractZip is DestinationFolder itself, and FastZip builds the
                                ' entry's own folders below it.
                                Try
                                    ' The filter matches this entry alone. Entries answered No are
                                    ' left as they are. Each call opens the archive file again.
                                    If arNotPorcessetFiles Is Nothing OrElse arNotPorcessetFiles.Contains(tmp.Name) = False Then zpUp.ExtractZip(Zipfile, New IO.FileInfo(DestinationFolder & "\" & FlObj.Name).Directory.ToString, EntryFilter(tmp.Name))
                                Catch ex As Exception
                                    ' Rethrowing sends the failure to the outer Catch, so one
                                    ' failing entry ends the whole extraction.
                                    Throw ex
                                End Try
                            Else
                                AddLog(eError.IsUnkownObject & ":" & tmp.Name)
                            End If
                            ' Also added for directory and unknown entries, so the percent
                            ' advances past them as well.
                            FilesAllreadyCompressed += tmp.CompressedSize
                        Next
                        blnOK = True
                    End If
                Else
                    AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                    ' With AbortOnError False, a missing archive is only logged, and Finally
                    ' reports Failure.
                    If mblnShowFailure = True Then Throw New Exception("Datei nicht vorhanden (" & Zipfile & ")", New Exception(eError.File_not_Exist_ZipFile))
                End If
            Else
                AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                If mblnShowFailure = True Then Throw New Exception("Datei nicht vorhanden (" & Zipfile & ")", New Exception(eError.File_not_Exist_ZipFile))
            End If
        Catch ex As Exception
            AddLog("ERR: " & ex.Message)
            AddLog("Trace: " & Environment.NewLine)
            AddLog(ex.StackTrace)
            If mblnShowFailure = True Then Throw ex
        Finally
            ' EndProgress is raised on each path through here: Abort whenever the flag is set,
            ' otherwise Successful or Failure according to blnOK.
            If mblnAbort = False Then
                If blnOK = True Then
                    RaiseEvent EndProgress(eZipSucces.Succesful)
                Else
                    RaiseEvent EndProgress(eZipSucces.Failure)
                End If
            Else
                RaiseEvent EndProgress(eZipSucces.Abort)
            End If
            zpFl = Nothing
            FlObj = Nothing
            arNotPorcessetFiles = Nothing
            zpUp = Nothing
            GC.Collect()
        End Try
        Return blnOK
    End Function
    ''' <summary>
    ''' Works like the private DeCompress but only for entries whose names appear in
    ''' FilelistToDecompress. Names are matched with ArrayList.Contains, which is exact,
    ''' case-sensitive string equality. It takes its own archive path and does not handle directory
    ''' entries separately. Missing input (no list, an empty list, an empty path or a missing
    ''' archive) is only logged, whatever AbortOnError says, and is reported as Failure.
    ''' </summary>
    Function DeCompressFiles(Zipfile As String, Destinationfolder As String, FilelistToDecompress As ArrayList) As Boolean
        Dim blnOK As Boolean = False
        Dim FilesAllreadyCompressed As Long = 0
        Dim FlObj As IO.FileInfo = Nothing
        Dim zpFl As ICSharpCode.SharpZipLib.Zip.ZipFile
        Dim zpUp As ICSharpCode.SharpZipLib.Zip.FastZip = Nothing
        Dim FileGesamt As Long = 0
        Dim Filecounts As Long = 0
        Dim FilePregress As Long = 0
        Dim arNotPorcessetFiles As ArrayList = Nothing
        Dim UeberUser As eZipUserResponse

        Try
            RaiseEvent StartProgress(eZipMethod.Decompress)
            If FilelistToDecompress IsNot Nothing Then
                If FilelistToDecompress.Count <> 0 Then
                    If Zipfile.Length <> 0 Then
                        If IO.File.Exists(Zipfile) = True Then
                            zpFl = New ICSharpCode.SharpZipLib.Zip.ZipFile(Zipfile)
                            '---Übersetz alle Header-Objekte in Variable
                            RaiseEvent Progress(0, "Prüfe Archive", "", 0, New IO.FileInfo(Zipfile).Length, eZipMethod.prepare, mblnAbort)
                            If Destinationfolder.Length <> 0 Then
                                If IO.Directory.Exists(Destinationfolder) = False Then
                                    AddLog("Create Destinationfolder")
                                    IO.Directory.CreateDirectory(Destinationfolder)
                                    AddLog("Create Destinationfolder ... complete")
                                Else
                                    AddLog("Destinationfolder exist")
                                End If
                            End If
                            AddLog("Decompress Files to " & Destinationfolder)
                            ' Only listed entries are counted and checked, but the percent below
                            ' divides by the number of all entries, so 2 listed entries out of 10
                            ' end at 20.
                            For Each tmp As ICSharpCode.SharpZipLib.Zip.ZipEntry In zpFl
                                If FilelistToDecompress.Contains(tmp.Name) Then
                                    Filecounts += 1
                                    FileGesamt += tmp.CompressedSize
                                    FilePregress += zpFl.Count
                                    FlObj = New IO.FileInfo(tmp.Name)
                                    AddLog("-" & Destinationfolder & "\" & FlObj.Name)
                                    If IO.File.Exists(Destinationfolder & "\" & tmp.Name) = True Then
                                        AddLog("-- " & eError.ZipFile_exists & ":" & Destinationfolder & "\" & FlObj.Name)
                                        If Not (UeberUser = eZipUserResponse.Abort_AllFiles Or UeberUser = eZipUserResponse.No_AllFiles Or UeberUser = eZipUserResponse.Retry_AllFiles Or UeberUser = eZipUserResponse.Yes_AllFiles) Then RaiseEvent Message(tmp.Name, eError.ZipFile_exists, UeberUser)
                                        AddLog("->User: " & UeberUser & "(" & Destinationfolder & "\" & FlObj.Name & ")")
                                        Select Case UeberUser
                                            Case eZipUserResponse.Yes
                                            Case eZipUserResponse.Abort
                                                mblnAbort = True
                                            Case eZipUserResponse.Abort_AllFiles
                                                mblnAbort = True
                                            Case eZipUserResponse.No
                                                If arNotPorcessetFiles Is Nothing Then arNotPorcessetFiles = New ArrayList
                                                arNotPorcessetFiles.Add(tmp.Name)
                                            Case eZipUserResponse.No_AllFiles
                                                If arNotPorcessetFiles Is Nothing Then arNotPorcessetFiles = New ArrayList
                                                arNotPorcessetFiles.Add(tmp.Name)
                                            Case Else
                                        End Select
                                    End If
                                    RaiseEvent Progress(Filecounts * 100 / zpFl.Count, FlObj.Name, FlObj.Name, 0, 0, eZipMethod.prepare, mblnAbort)
                                End If
                            Next
                            '---Decompress
                            If mblnAbort = False Then
                                zpUp = New ICSharpCode.SharpZipLib.Zip.FastZip
                                ' Second pass over the same reader. Names in the list that match
                                ' no entry are passed over without a log line.
                                For Each tmp As ICSharpCode.SharpZipLib.Zip.ZipEntry In zpFl
                                    If FilelistToDecompress.Contains(tmp.Name) Then
                                        RaiseEvent Progress(FilesAllreadyCompressed * 100 / FileGesamt, tmp.Name, zpFl.Name, tmp.Size, tmp.CompressedSize, eZipMethod.Decompress, mblnAbort)
                                        If mblnAbort = True Then
                                            Return False
                                        End If
                                        FlObj = New IO.FileInfo(tmp.Name)
                                        zpUp.Password = mstrPW
                                        ' The filter matches this entry alone. Entries answered No
                                        ' are left as they are.
                                        If arNotPorcessetFiles Is Nothing OrElse arNotPorcessetFiles.Contains(tmp.Name) = False Then zpUp.ExtractZip(Zipfile, New IO.FileInfo(Destinationfolder & "\" & FlObj.Name).Directory.ToString, EntryFilter(tmp.Name))
                                        FilesAllreadyCompressed += tmp.CompressedSize
                                    End If
                                Next
                                blnOK = True
                            End If
                        Else
                            AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                        End If
                    Else
                        AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                    End If
                Else
                    AddLog(eError.Missing_FilesToDecompress & ":" & Zipfile)
                End If
            Else
                AddLog(eError.Missing_FilesToDecompress & ":" & Zipfile)
            End If
        Catch ex As Exception
            AddLog("ERR: " & ex.Message)
            AddLog("Trace: " & Environment.NewLine)
            AddLog(ex.StackTrace)
            If mblnShowFailure = True Then Throw ex
        Finally
            If mblnAbort = False Then
                If blnOK = True Then
                    RaiseEvent EndProgress(eZipSucces.Succesful)
                Else
                    RaiseEvent EndProgress(eZipSucces.Failure)
                End If
            Else
                RaiseEvent EndProgress(eZipSucces.Abort)
            End If
            zpFl = Nothing
            FlObj = Nothing
            arNotPorcessetFiles = Nothing
            zpUp = Nothing
            GC.Collect()
        End Try
        Return blnOK
    End Function
    ''' <summary>
    ''' Sums the lengths of the files in Files that exist; the argument is only checked for Nothing.
    ''' Example: files of 100 and 300 bytes plus one missing file give 400. Missing files are
    ''' reported only when AbortOnError is True. An Abort or No answer sets the abort flag that
    ''' Compress checks next, and Yes_AllFiles stops later prompts. Any exception ends the count,
    ''' and the sum so far is returned.
    ''' </summary>
    Private Function GetGesamtSize(arFiles As ArrayList) As Long
        Dim ueberUser As eZipUserResponse
        Dim gSize As Long = 0
        Dim counts As Long = 0
        Dim tmpZI As IO.FileInfo
        Try
            If arFiles IsNot Nothing Then
                RaiseEvent Progress(0, "Vorbereiten der Daten", ZipFile, 0, 0, eZipMethod.prepare, mblnAbort)

                For Each File As String In marFiles
                    counts += 1
                    ' A handler may set the abort flag through this call as well; the loop itself
                    ' keeps going regardless.
                    RaiseEvent Progress(counts * 100 / marFiles.Count, "Prüfen der zu archivirenden Daten", ZipFile, 0, 0, eZipMethod.prepare, mblnAbort)
                    If IO.File.Exists(File) = True Then
                        tmpZI = New IO.FileInfo(File)
                        gSize += tmpZI.Length
                    Else
                        If mblnShowFailure = True Then
                            AddLog(eError.File_not_Exist_ZipFile & ": " & File)
                            If ueberUser <> eZipUserResponse.Yes_AllFiles Then
                                RaiseEvent Message(File, eError.File_not_Exist_ZipFile, ueberUser)
                                If ueberUser = eZipUserResponse.Abort Or ueberUser = eZipUserResponse.No Then mblnAbort = True
                            End If
                            AddLog("->User: " & ueberUser)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return gSize
    End Function
    <System.ComponentModel.Description("Ausgeben einer Liste aller vorhandenen Dateien im Archiv")>
    Function Browse(Zipfile As String) As ArrayList
        Dim arReturn As ArrayList = Nothing
        Dim sucess As eZipSucces = eZipSucces.Failure
        Dim zobject As ICSharpCode.SharpZipLib.Zip.ZipFile = Nothing
        Try
            RaiseEvent StartProgress(eZipMethod.browse)
            If Zipfile.Length <> 0 Then
                If IO.File.Exists(Zipfile) = True Then
                    Try
                        zobject = New ICSharpCode.SharpZipLib.Zip.ZipFile(Zipfile)
                    Catch ex As Exception
                        Dim newEx As Exception = New Exception("Archivedatei konnte nicht geöffnet werden!", ex)
                        sucess = eZipSucces.Failure
                        Throw newEx
                    End Try
                    For Each tmp As ICSharpCode.SharpZipLib.Zip.ZipEntry In zobject
                        ' The list is created on the first entry; for an archive with no entries,
                        ' Finally still supplies an empty list.
                        If arReturn Is Nothing Then arReturn = New ArrayList
                        arReturn.Add(tmp.Name)
                    Next
                    sucess = eZipSucces.Succesful
                Else
                    AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                    sucess = eZipSucces.Failure
                End If
            Else
                AddLog(eError.File_not_Exist_ZipFile & ":" & Zipfile)
                sucess = eZipSucces.Failure
            End If
        Catch ex As Exception
            AddLog("---")
            AddLog("Fehler: ")
            AddLog(ex.Message)
            AddLog(ex.StackTrace)
            AddLog("---")
            sucess = eZipSucces.Failure
            Throw ex
        Finally
            If arReturn Is Nothing Then arReturn = New ArrayList
            RaiseEvent EndProgress(sucess)
        End Try
        Return arReturn
    End Function

    ''' <summary>
    ''' FastZip's name filter for one entry. FastZip reads its filter as regular expressions
    ''' separated by ";", so the entry name is escaped, ";" too, and anchored: "C++ a;b.txt" gives
    ''' "^C\+\+\ a\;b\.txt$".
    ''' </summary>
    Private Shared Function EntryFilter(ByVal sEntry As String) As String
        Return "^" & System.Text.RegularExpressions.Regex.Escape(sEntry).Replace(";", "\;") & "$"
    End Function

    ''' <summary>
    ''' Divides by 1024 until the value drops below 1024, counting the steps to pick the unit, then
    ''' rounds to two decimals. Example: 1536 takes one step to 1.5 and gives "1.5 KB". A size of 0
    ''' skips the loop and gives "0 Byte", and a negative size also stays in bytes. The decimal
    ''' separator follows the current culture.
    ''' </summary>
    Private Function GetReadableFullSize(size As Long) As String
        Dim einheiten As Integer = 0
        Dim returnstring As String = "N.A."
        'Returnvalue
        Dim dblSize As Double = 0
        'Temporäre Variable
        Dim abrechnung As Double = 1024
        'Wieviel Byte haben 1024 G/M/K/B

        einheiten = 0
        dblSize = size
        If dblSize <> 0 Then
            Do Until dblSize <> 0 And dblSize < 1024
                einheiten += 1
                dblSize = dblSize / abrechnung
            Loop
        End If

        Select Case einheiten
            Case 0
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "Byte"
            Case 1
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "KB"
            Case 2
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "MB"
            Case 3
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "GB"
            Case 4
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "TB"
            Case 5
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "PB"
            Case 6
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "EB"
            Case 7
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "ZB"
            Case 8
                returnstring = Math.Round(CDec(dblSize), 2).ToString & " " & "YB"
        End Select
        Return returnstring
    End Function

    ''' <summary>
    ''' Appends one timestamped line to LogFile, with the date text in the current culture's format.
    ''' Any failure here is swallowed, so logging never interrupts a run.
    ''' </summary>
    Private Sub AddLog(txt As String)
        Try
            If marLog Is Nothing Then marLog = New ArrayList
            marLog.Add(Date.Now & " " & txt)
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class


#Region " --- ENUMs --- "
''' <summary>
''' Codes logged by the class and passed as Err to Message. String concatenation and the Exception
''' constructor turn them into their numeric text, so logs and inner exception messages hold the
''' number, not the name.
''' </summary>
Enum eError As Long
    Missing_ZipFile = 101400000004
    Missing_DestinationFolder = 101400000005
    Missing_FilesToZip = 101400000003
    Missing_FilesToDecompress = 101400000007
    ZipFile_exists = 101400000001
    Abort_by_User = 101400000006
    File_not_Exist_ZipFile = 101400000002
    IsUnkownObject = 101410000008
End Enum
#End Region
