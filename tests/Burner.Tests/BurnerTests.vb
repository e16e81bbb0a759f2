Imports WELROLOR.Tools.Burner

' clsBurner driven as WELROLOR.Backup.clsBackup drives it, over the MCDBControl stand-in (recorders are folders
' under MCDB_RECORDERS, a disc is the folder "disc" in a recorder's folder).
Public Class BurnerTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own root folder with two
    ''' recorders and no disc.
    ''' </summary>
    Private ReadOnly mstrRoot As String = Path.Combine(Path.GetTempPath(), "BurnerTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder A"))
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder B"))
        ' The variable is process-wide, so each constructor points it at that test's root.
        Environment.SetEnvironmentVariable("MCDB_RECORDERS", mstrRoot)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes everything a test made: recorders, discs, the archive and the ISO image.
        Directory.Delete(mstrRoot, True)
    End Sub

    Private Function Archive(ByVal size As Integer) As String
        ' The name is always dasi.zip, which is the name the tests look for in the ejected disc
        ' folder.
        Dim f As String = Path.Combine(mstrRoot, "dasi.zip")
        ' The upper bound size - 1 gives exactly size bytes; seed 1 makes the content repeatable.
        Dim data(size - 1) As Byte
        Call New Random(1).NextBytes(data)
        File.WriteAllBytes(f, data)
        Return f
    End Function

    <Fact>
    Public Sub ListsTheRecorders()
        ' The recorder names are the folder names, with A before B.
        Assert.Equal(New Object() {"Recorder A", "Recorder B"}, New clsBurner().Recorders.ToArray())
    End Sub

    <Fact>
    Public Sub NoDiscIsNotInserted()
        Dim b As New clsBurner
        ' Recorder B is chosen both through Recorders(1) and through setRecorder(1); its folder
        ' has no disc, so DiscInserted is False.
        b.Recorder = b.Recorders(1)
        b.setRecorder(1)
        Assert.False(b.DiscInserted)
    End Sub

    <Fact>
    Public Sub BurnsTheArchiveOntoTheDisc()
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder B", "disc"))
        Dim source As String = Archive(3000000)
        Dim b As New clsBurner
        Dim started, progressed, ended As Boolean, ok As Boolean = False
        AddHandler b.StartProgress, Sub() started = True
        ' progressed turns True once a Progressing call passes s = 1, and OrElse keeps it True
        ' after that.
        AddHandler b.Progressing, Sub(p As Double, s As Integer, t As String, ByRef a As Boolean) progressed = progressed OrElse s = 1
        AddHandler b.EndProgress, Sub(success As Boolean, m As String, n As Long)
                                      ended = True
                                      ok = success
                                  End Sub
        b.Recorder = b.Recorders(1)
        b.setRecorder(1)
        b.AddFile(source, "\")
        b.ShowError = True
        Assert.True(b.DiscInserted)
        b.FinalizeDisc = False
        b.Burn()
        ' Burn returns before the write ends; pumping messages for up to 30 seconds lets the
        ' events arrive until EndProgress sets ended.
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not ended AndAlso sw.Elapsed.TotalSeconds < 30
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Assert.True(started And progressed And ended And ok)
        ' clsBurner ejects the disc after the write
        Assert.Equal(File.ReadAllBytes(source), File.ReadAllBytes(Path.Combine(mstrRoot, "Recorder B", "disc.ejected", "dasi.zip")))
    End Sub

    <Fact>
    Public Sub TooLittleSpaceFails()
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder A", "disc"))
        ' A capacity of 4096 bytes is below the 10000-byte archive, so Burn throws with code
        ' 101560000011 as the message of the inner exception.
        File.WriteAllText(Path.Combine(mstrRoot, "Recorder A", "capacity"), "4096")
        Dim b As New clsBurner
        b.AddFile(Archive(10000), "\")
        b.ShowError = True
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() b.Burn())
        Assert.Equal("101560000011", ex.InnerException.Message)
    End Sub

    <Fact>
    Public Sub BurnWithoutFilesFails()
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder A", "disc"))
        Dim b As New clsBurner
        b.ShowError = True
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() b.Burn())
        ' With no file added, Burn throws with code 101560000001.
        Assert.Equal("101560000001", ex.InnerException.Message)
    End Sub

    ''' <summary>
    ''' Polls done while pumping messages and gives up silently after 30 seconds, which leaves the
    ''' asserts that follow to fail.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso sw.Elapsed.TotalSeconds < 30
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    <Fact>
    Public Sub WritesAnIsoImageWithoutDisc()
        Dim source As String = Archive(100000)
        Dim b As New clsBurner
        Dim ended As Boolean, ok As Boolean = False
        AddHandler b.EndProgress, Sub(success As Boolean, m As String, n As Long)
                                      ended = True
                                      ok = success
                                  End Sub
        b.AddFile(source, "\")
        b.ShowError = True
        b.Burn2Iso = True
        ' The folder fehlt does not exist, so Burn throws at once with 101560000016; a path in the
        ' root then works without any disc.
        b.ISOFileName = Path.Combine(mstrRoot, "fehlt", "dasi.iso")
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() b.Burn())
        Assert.Equal("101560000016", ex.InnerException.Message)
        b.ISOFileName = Path.Combine(mstrRoot, "dasi.iso")
        b.Burn()
        WaitFor(Function() ended)
        Assert.True(ok)
        ' The image holds the 100000-byte archive, so it must be larger than that.
        Assert.True(New FileInfo(b.ISOFileName).Length > 100000)
    End Sub

    <Fact>
    Public Sub AbortStopsThatBurnOnly()
        Dim disc As String = Path.Combine(mstrRoot, "Recorder B", "disc")
        Directory.CreateDirectory(disc)
        Dim source As String = Archive(10000000)
        Dim b As New clsBurner
        ' ok starts True and is ANDed with each success, and nr keeps only the code of the first
        ' EndProgress.
        Dim abortNow As Boolean = True, ended As Boolean, ok As Boolean = True, nr As Long
        ' A handler cancels through the abort argument while the disc is written.
        AddHandler b.Progressing, Sub(p As Double, s As Integer, t As String, ByRef a As Boolean)
                                      If s = 1 AndAlso abortNow Then a = True
                                  End Sub
        AddHandler b.EndProgress, Sub(success As Boolean, m As String, n As Long)
                                      If Not ended Then nr = n
                                      ended = True
                                      ok = ok And success
                                  End Sub
        b.Recorder = b.Recorders(1)
        b.setRecorder(1)
        b.AddFile(source, "\")
        b.ShowError = True
        b.FinalizeDisc = False
        b.Burn()
        ' The disc is ejected even after the abort, so waiting for disc.ejected keeps the second
        ' burn from starting before the ejection.
        WaitFor(Function() ended AndAlso Directory.Exists(disc & ".ejected"))
        Assert.False(ok)
        Assert.Equal(101560000015, nr)
        ' The next burn of the same burner is not cancelled again.
        abortNow = False
        ended = False
        ok = True
        ' After CloseRecorder the same instance burns again; this run must succeed, and its copy
        ' is read from disc.ejected.
        b.CloseRecorder()
        b.Burn()
        WaitFor(Function() ended)
        Assert.True(ok)
        Assert.Equal(File.ReadAllBytes(source), File.ReadAllBytes(Path.Combine(disc & ".ejected", "dasi.zip")))
    End Sub

    <Fact>
    Public Sub GetsTheSpeedOfAFastDvdRecorder()
        Directory.CreateDirectory(Path.Combine(mstrRoot, "Recorder A", "disc"))
        File.WriteAllText(Path.Combine(mstrRoot, "Recorder A", "capacity"), "4700000000")
        File.WriteAllText(Path.Combine(mstrRoot, "Recorder A", "speed"), "24")
        ' With a capacity of 4700000000 bytes and a speed of 24, GetDriveSpeed gives exactly one
        ' entry.
        Assert.Single(New clsBurner().GetDriveSpeed())
    End Sub
End Class
