' The catalogue of the Windows Update stand-in (stubs/WindowsUpdate) is named by an environment
' variable, so all tests are in this one class and run one after another.
Public Class WindowsUpdateAgentTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary catalogue file, because xUnit creates a new instance of the
    ''' class for every test.
    ''' </summary>
    Private ReadOnly msFile As String = Path.GetTempFileName()

    Public Sub New()
        ' The variable is set before any agent is created, so every agent made in this test reads
        ' this test's file.
        Environment.SetEnvironmentVariable("WINDOWSUPDATE_CATALOG", msFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose runs after each test and removes only that test's catalogue.
        File.Delete(msFile)
    End Sub

    ' Title, Type, IsInstalled, IsDownloaded, EulaAccepted, EulaText
    Private Sub WriteCatalogue(ParamArray lines() As String)
        ' Fields are written with "|" and turned into tabs, so "SW1|Software|0|0|0|" becomes six
        ' fields whose licence text is empty.
        File.WriteAllLines(msFile, lines.Select(Function(l) l.Replace("|", vbTab)))
    End Sub

    Private Function Entry(sTitle As String) As String()
        ' Reads the file after the agent has written it and returns the fields of the first line
        ' with that title: field 2 is IsInstalled, 3 IsDownloaded and 4 EulaAccepted; First throws
        ' if the title is missing.
        Return File.ReadAllLines(msFile).Select(Function(l) l.Split(ControlChars.Tab)).First(Function(f) f(0) = sTitle)
    End Function

    Private Shared Function Titles(agent As WindowsUpdateAgent) As String()
        ' The titles are sorted so that the assertions don't depend on the order the agent lists
        ' updates in.
        Return agent.Updates.Cast(Of Update).Select(Function(u) u.Title).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub CheckForWindowsUpdates_FindsNotInstalledUpdatesOfTheType()
        ' SW2 is already installed and DRV is a driver, so the default type should find only SW1
        ' and SW3.
        WriteCatalogue("SW1|Software|0|0|0|", "SW2|Software|1|1|1|", "DRV|Driver|0|0|0|", "SW3|Software|0|0|0|")
        Dim agent As New WindowsUpdateAgent
        Assert.Equal(1L, agent.CheckForWindowsUpdates())
        Assert.Equal({"SW1", "SW3"}, Titles(agent))
        ' A second check on the same agent must not add the same updates again.
        agent.CheckForWindowsUpdates()
        Assert.Equal({"SW1", "SW3"}, Titles(agent))

        Dim drivers As New WindowsUpdateAgent With {.UpdateType = WindowsUpdateAgent.eUpdateType.Driver}
        Assert.Equal(0L, drivers.CheckForWindowsUpdates())
        Assert.Equal({"DRV"}, Titles(drivers))
    End Sub

    <Fact>
    Public Sub DownloadWindowsUpdates_MarksThemDownloaded_LicenceNotYetAcceptedIsLeftOut()
        ' LIC has licence text that is not yet accepted, so the download should skip it; OK's
        ' licence is already accepted.
        WriteCatalogue("SW1|Software|0|0|0|", "LIC|Software|0|0|0|Licence text", "OK|Software|0|0|1|Licence text")
        Dim agent As New WindowsUpdateAgent
        agent.CheckForWindowsUpdates()
        agent.DownloadWindowsUpdates()
        Assert.Equal("1", Entry("SW1")(3))
        Assert.Equal("1", Entry("OK")(3))
        Assert.Equal("0", Entry("LIC")(3))
    End Sub

    <Fact>
    Public Sub InstallWindowsUpdates_InstallsTheDownloadedOnes_AcceptingTheLicence()
        WriteCatalogue("DL|Software|0|1|0|Licence text", "NEW|Software|0|0|0|")
        Dim agent As New WindowsUpdateAgent
        ' This agent is never checked first; DL is downloaded with an unaccepted licence and
        ' should end up installed with the licence accepted, while NEW stays uninstalled because
        ' it was never downloaded.
        agent.InstallWindowsUpdates()
        Assert.Equal({"1", "1"}, {Entry("DL")(2), Entry("DL")(4)})
        Assert.Equal("0", Entry("NEW")(2))
        ' A fresh agent reads the catalogue again, which shows that the install was written back
        ' to the file.
        Dim again As New WindowsUpdateAgent
        again.CheckForWindowsUpdates()
        Assert.Equal({"NEW"}, Titles(again))
    End Sub
End Class
