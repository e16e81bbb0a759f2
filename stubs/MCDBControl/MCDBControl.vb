' STAND-IN for Binary Magic's CD/DVD burning control BinaryMagic.MCDBControl (a third-party SDK that
' drives real recorders; it can't be had here). Only the members WELROLOR.Tools.Burner.clsBurner calls.
' Recorders and discs are folders: the environment variable MCDB_RECORDERS names a folder holding one
' folder per recorder (its name is the device name, sorted by name). A disc is in a recorder while the
' recorder's folder holds a folder "disc"; a burn copies the queued files into it (BurnISOImage writes a
' real ISO 9660/Joliet image instead). An optional file "capacity" in the recorder's folder gives the
' size of its blank discs in bytes (default 737280000, an 80 min CD-R; above 900 MB it is a DVD), an
' optional file "speed" the recorder's highest write speed as a factor (default 48 for a CD, 16 for a DVD).
' EjectMedium moves "disc" to "disc.ejected" (replacing an older one), LoadMedium moves it back; a
' finalized disc is marked by "disc.closed" and has no free blocks left.
' The write runs in steps on a Windows Forms timer, so OnWriteDone comes on the UI thread after Burn
' has returned, as with the real control.
Public Class MCDBControl
    Public Const DISC_NONE As Integer = 0
    Public Const DISC_CDR As Integer = 1
    Public Const DISC_DVDR As Integer = 4
    Public Const ERR_NO_DEVICE As Long = 1
    Public Const ERR_NO_DISC As Long = 2
    Public Const ERR_NO_SPACE As Long = 3
    Public Const ERR_ABORTED As Long = 4
    Public Const ERR_WRITE As Long = 5
    Private Const BLOCK As Long = 2048
    Private Const CD_CAPACITY As Long = 737280000
    Private Const CD_LIMIT As Long = 900L * 1024 * 1024
    Private Const CD_1X As Double = 176.4
    Private Const DVD_1X As Double = 1385

    Public Event OnWriteDone(ByVal DeviceId As Integer, ByVal Failed As Boolean)

    Public Property AuthorizationName As String = ""
    Public Property AuthorizationKey As String = ""
    Public Property UDFBridge As Boolean
    Public Property TestWrite As Boolean
    Public Property FinalizeDisc As Boolean

    Private Class Job
        Public Source As String
        Public SourceStream As Stream
        Public Target As String
    End Class

    Private mintDevice As Integer = 0
    Private ReadOnly moFiles As New List(Of KeyValuePair(Of String, String)) ' path on the disc ("/"), source file
    Private ReadOnly moJobs As New Queue(Of Job)
    Private mblnIso As Boolean
    Private moIn As Stream, moOut As Stream
    Private mlngInFile As Long, mlngDoneBlocks As Long
    Private mlngImageSize As Long, mlngBlocksWritten As Long
    Private mintState As Integer
    Private mstrError As String = ""
    Private mlngError As Long
    Private mintWriteSpeed As Integer
    Private ReadOnly mabBuffer(256 * 1024 - 1) As Byte
    Private WithEvents moTimer As New System.Windows.Forms.Timer With {.Interval = 10}

    ' ---------------- devices and discs
    Private Function Devices() As String()
        Dim root As String = Environment.GetEnvironmentVariable("MCDB_RECORDERS")
        If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then Return New String() {}
        Dim dirs As String() = Directory.GetDirectories(root)
        Array.Sort(dirs, StringComparer.Ordinal)
        Return dirs
    End Function

    Private Function DeviceFolder() As String
        Dim dirs As String() = Devices()
        If mintDevice < 0 OrElse mintDevice >= dirs.Length Then Return Nothing
        Return dirs(mintDevice)
    End Function

    Private Function DiscFolder() As String
        Dim dev As String = DeviceFolder()
        If dev Is Nothing OrElse Not Directory.Exists(Path.Combine(dev, "disc")) Then Return Nothing
        Return Path.Combine(dev, "disc")
    End Function

    Private Function Capacity() As Long
        Dim f As String = Path.Combine(DeviceFolder(), "capacity")
        If File.Exists(f) Then Return Long.Parse(File.ReadAllText(f).Trim())
        Return CD_CAPACITY
    End Function

    Public ReadOnly Property DeviceCount As Integer
        Get
            Return Devices().Length
        End Get
    End Property

    Public ReadOnly Property DeviceName(ByVal index As Integer) As String
        Get
            Return Path.GetFileName(Devices()(index))
        End Get
    End Property

    Public Function SelectDevice(ByVal index As Integer) As Boolean
        If index < 0 OrElse index >= DeviceCount Then Return False
        mintDevice = index
        Return True
    End Function

    ''' <summary>Kind of the disc in the selected recorder: 0 none, 1 CD-R, 4 DVD-R.</summary>
    Public ReadOnly Property DiscIs As Integer
        Get
            If DiscFolder() Is Nothing Then Return DISC_NONE
            Return If(Capacity() > CD_LIMIT, DISC_DVDR, DISC_CDR)
        End Get
    End Property

    Public ReadOnly Property FreeBlocksOnDisc As Long
        Get
            Dim disc As String = DiscFolder()
            If disc Is Nothing OrElse File.Exists(disc & ".closed") Then Return 0
            Dim used As Long = 0
            For Each f As String In Directory.GetFiles(disc, "*", SearchOption.AllDirectories)
                used += Blocks(New FileInfo(f).Length)
            Next
            Return Math.Max(0, Capacity() \ BLOCK - used)
        End Get
    End Property

    Private Shared Function Blocks(ByVal bytes As Long) As Long
        Return (bytes + BLOCK - 1) \ BLOCK
    End Function

    Public Function EjectMedium() As Boolean
        Dim dev As String = DeviceFolder()
        If dev Is Nothing Then Return False
        Dim disc As String = Path.Combine(dev, "disc"), outside As String = Path.Combine(dev, "disc.ejected")
        If Directory.Exists(disc) Then
            If Directory.Exists(outside) Then Directory.Delete(outside, True)
            If File.Exists(outside & ".closed") Then File.Delete(outside & ".closed")
            Directory.Move(disc, outside)
            If File.Exists(disc & ".closed") Then File.Move(disc & ".closed", outside & ".closed")
        End If
        Return True
    End Function

    Public Function LoadMedium() As Boolean
        Dim dev As String = DeviceFolder()
        If dev Is Nothing Then Return False
        Dim disc As String = Path.Combine(dev, "disc"), outside As String = Path.Combine(dev, "disc.ejected")
        If Not Directory.Exists(disc) AndAlso Directory.Exists(outside) Then
            Directory.Move(outside, disc)
            If File.Exists(outside & ".closed") Then File.Move(outside & ".closed", disc & ".closed")
        End If
        Return True
    End Function

    ' ---------------- speeds (KB/s)
    Public ReadOnly Property MaxWriteSpeed As Integer
        Get
            Dim dev As String = DeviceFolder()
            Dim factor As Integer = If(DiscIs >= DISC_DVDR, 16, 48)
            If dev IsNot Nothing AndAlso File.Exists(Path.Combine(dev, "speed")) Then factor = Integer.Parse(File.ReadAllText(Path.Combine(dev, "speed")).Trim())
            Return If(DiscIs >= DISC_DVDR, CInt(factor * DVD_1X), CInt(factor * CD_1X))
        End Get
    End Property

    Public ReadOnly Property WriteSpeed As Integer
        Get
            Return If(mintWriteSpeed = 0, MaxWriteSpeed, mintWriteSpeed)
        End Get
    End Property

    Public Sub DeviceSpeed(ByVal nReadSpeed As Integer, ByVal nWriteSpeed As Integer)
        mintWriteSpeed = Math.Min(nWriteSpeed, MaxWriteSpeed)
    End Sub

    ' ---------------- the file list
    Public Sub ClearAll()
        moFiles.Clear()
        mlngImageSize = 0
        mlngBlocksWritten = 0
    End Sub

    Private Shared Function Parts(ByVal p As String) As String()
        Return p.Split(New Char() {"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Public Sub InsertFile(ByVal Destination As String, ByVal FileName As String)
        Dim name As String() = Parts(FileName)
        moFiles.Add(New KeyValuePair(Of String, String)(String.Join("/", Parts(Destination).Concat({name(name.Length - 1)})), FileName))
    End Sub

    Public Sub InsertDir(ByVal Destination As String, ByVal DirName As String, ByVal FileSpec As String, ByVal Recursive As Boolean, ByVal BurnFullPath As Boolean)
        Dim dest As New List(Of String)(Parts(Destination))
        If BurnFullPath Then dest.AddRange(Parts(DirName).Where(Function(s) Not s.EndsWith(":")))
        Dim root As String = DirName.TrimEnd("\"c, "/"c)
        For Each f As String In Directory.GetFiles(root, FileSpec, If(Recursive, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            moFiles.Add(New KeyValuePair(Of String, String)(String.Join("/", dest.Concat(Parts(f.Substring(root.Length)))), f))
        Next
    End Sub

    ''' <summary>Lays out the image: ImageSize is the number of blocks the queued files take.</summary>
    Public Sub Prepare()
        mlngImageSize = 0
        For Each f As KeyValuePair(Of String, String) In moFiles
            mlngImageSize += Blocks(New FileInfo(f.Value).Length)
        Next
        mlngBlocksWritten = 0
    End Sub

    ' ---------------- writing
    Public Sub Burn()
        mlngError = 0 : mstrError = ""
        Dim disc As String = DiscFolder()
        If DeviceFolder() Is Nothing Then
            Fail(ERR_NO_DEVICE, "Kein Rekorder ausgewählt")
        ElseIf disc Is Nothing Then
            Fail(ERR_NO_DISC, "Keine Disc im Laufwerk")
        ElseIf mlngImageSize > FreeBlocksOnDisc Then
            Fail(ERR_NO_SPACE, "Nicht genügend freier Speicher auf der Disc")
        Else
            For Each f As KeyValuePair(Of String, String) In moFiles
                moJobs.Enqueue(New Job With {.Source = f.Value, .Target = Path.Combine(disc, f.Key.Replace("/"c, Path.DirectorySeparatorChar))})
            Next
            StartWrite(False)
        End If
    End Sub

    Public Sub BurnISOImage(ByVal FileName As String)
        mlngError = 0 : mstrError = ""
        Dim builder As New DiscUtils.Iso9660.CDBuilder With {.UseJoliet = True, .VolumeIdentifier = "BACKUP"}
        For Each f As KeyValuePair(Of String, String) In moFiles
            builder.AddFile(f.Key.Replace("/"c, "\"c), f.Value)
        Next
        Dim image As Stream = builder.Build()
        mlngImageSize = Blocks(image.Length)
        moJobs.Enqueue(New Job With {.SourceStream = image, .Target = FileName})
        StartWrite(True)
    End Sub

    Private Sub StartWrite(ByVal iso As Boolean)
        mblnIso = iso
        mlngBlocksWritten = 0 : mlngDoneBlocks = 0
        mintState = 1
        moTimer.Start()
    End Sub

    Private Sub Fail(ByVal nr As Long, ByVal text As String)
        mlngError = nr
        mstrError = text
        moTimer.Start() ' reported from the next tick, after the call has returned
    End Sub

    Public Sub AbortOperation()
        If moTimer.Enabled AndAlso mlngError = 0 Then
            mintState = 6
            Fail(ERR_ABORTED, "Abbruch")
        End If
    End Sub

    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        If mlngError <> 0 Then Finish(True) : Return
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Try
            Do While sw.ElapsedMilliseconds < 50
                If moIn Is Nothing Then
                    If moJobs.Count = 0 Then Finish(False) : Return
                    Dim j As Job = moJobs.Dequeue()
                    moIn = If(j.SourceStream, File.OpenRead(j.Source))
                    mlngInFile = 0
                    If Not TestWrite Then
                        Directory.CreateDirectory(Path.GetDirectoryName(j.Target))
                        moOut = File.Create(j.Target)
                    End If
                End If
                Dim n As Integer = moIn.Read(mabBuffer, 0, mabBuffer.Length)
                If n = 0 Then
                    CloseStreams()
                    mlngDoneBlocks += Blocks(mlngInFile)
                    mlngBlocksWritten = mlngDoneBlocks
                Else
                    If moOut IsNot Nothing Then moOut.Write(mabBuffer, 0, n)
                    mlngInFile += n
                    mlngBlocksWritten = mlngDoneBlocks + mlngInFile \ BLOCK
                End If
            Loop
        Catch ex As Exception
            mlngError = ERR_WRITE
            mstrError = ex.Message
            Finish(True)
        End Try
    End Sub

    Private Sub CloseStreams()
        If moIn IsNot Nothing Then moIn.Dispose()
        If moOut IsNot Nothing Then moOut.Dispose()
        moIn = Nothing
        moOut = Nothing
    End Sub

    Private Sub Finish(ByVal failed As Boolean)
        moTimer.Stop()
        CloseStreams()
        While moJobs.Count > 0
            Dim j As Job = moJobs.Dequeue()
            If j.SourceStream IsNot Nothing Then j.SourceStream.Dispose()
        End While
        mintState = 0
        If Not failed AndAlso Not mblnIso AndAlso Not TestWrite AndAlso FinalizeDisc Then File.WriteAllText(DiscFolder() & ".closed", "")
        RaiseEvent OnWriteDone(mintDevice, failed)
    End Sub

    ' ---------------- state and progress (states as clsBurner's CS_ constants: 0 idle, 1 writing, 6 aborting)
    Public ReadOnly Property State As Integer
        Get
            Return mintState
        End Get
    End Property

    Public ReadOnly Property ImageSize As Long
        Get
            Return mlngImageSize
        End Get
    End Property

    Public ReadOnly Property BlocksWritten As Long
        Get
            Return mlngBlocksWritten
        End Get
    End Property

    ' The stand-in writes straight through its buffer and neither verifies nor builds smart references,
    ' so these stay 0 (clsBurner reads them only in the states closing track, verifying and references).
    Public ReadOnly Property DeviceBufferSize As Long
        Get
            Return mabBuffer.Length
        End Get
    End Property

    Public ReadOnly Property DeviceBufferPosition As Long
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property SmartReferencesProgress As Long
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property SmartReferencesSize As Long
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property VerifyProgress As Long
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property VerifyDataSize As Long
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property ErrorString As String
        Get
            Return mstrError
        End Get
    End Property

    Public ReadOnly Property ErrorNumber As Long
        Get
            Return mlngError
        End Get
    End Property
End Class
