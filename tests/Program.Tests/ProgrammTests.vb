' The program as started: modMain's command line (a child process, as a user or a scheduled task
' starts it) and the registry browser Form1 (/reg). Needs MONO_IOMAP=all and a display.
Imports WELROLOR.Datensicherungsassistent

Public Class ProgrammTests

    Private ReadOnly mRoot As String = StandIn.X5Installation()

    ''' <summary>Runs the program with the arguments; bounded wait, killed when it overruns.</summary>
    Private Sub Starte(ByVal sArgumente As String)
        Dim sProgramm As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WELROLORDatensicherungsassistent.exe")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", """" & sProgramm & """ " & sArgumente) With {.UseShellExecute = False})
            Dim blnEnde As Boolean = p.WaitForExit(120000)
            If Not blnEnde Then p.Kill()
            Assert.True(blnEnde, "Das Programm hat sich nicht beendet.")
        End Using
    End Sub

    ' config=<file> and a bare job file name both name the job of the unattended (/verbose) run.
    <Theory>
    <InlineData("/verbose config={0}")>
    <InlineData("{0} /verbose")>
    Public Sub UnattendedRunWithAJobFileWritesItsLog(ByVal sBefehl As String)
        Dim sJob As String = Path.Combine(StandIn.NewFolder(), "Auftrag.buj")
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        With New WELROLOR.Backup.clsBackup(StandIn.NewFolder()).Config
            .OnDisk = True
            .BackupPath = sArchiv
            .X5Catalogs.Add(1)
            Assert.True(.SaveOptions(Path.GetDirectoryName(sJob), "Auftrag.buj"))
        End With
        Dim dStart As Date = Now

        Starte(String.Format(sBefehl, sJob))

        Dim sLog As String = Assert.Single(StandIn.Logs(dStart))
        Assert.Contains("Starte Backup von X5", sLog)
        Assert.Contains("nicht über die erforderliche Lizenz verfügen", sLog)
    End Sub

    ' A job whose target folder is missing stops with an error, which goes to the event log (Mono
    ' keeps it in files of the folder that MONO_EVENTLOG_TYPE names).
    <Fact>
    Public Sub UnattendedRunThatFailsRecordsItsErrorInTheEventLog()
        Dim sFehlt As String = Path.Combine(StandIn.NewFolder(), "fehlt")
        Dim sJob As String = Path.Combine(StandIn.NewFolder(), "Auftrag.buj")
        With New WELROLOR.Backup.clsBackup(StandIn.NewFolder()).Config
            .OnDisk = True
            .BackupPath = Path.Combine(sFehlt, "Sicherung.zip")
            .X5Catalogs.Add(1)
            Assert.True(.SaveOptions(Path.GetDirectoryName(sJob), "Auftrag.buj"))
        End With
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & StandIn.NewFolder())
        Try
            Starte("/verbose config=" & sJob)
            Using oLog As New EventLog("Application")
                Assert.Contains(oLog.Entries.Cast(Of EventLogEntry), Function(x) x.EntryType = EventLogEntryType.Error AndAlso x.Message.Contains(sFehlt))
            End Using
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub RegistryBrowserListsTheHivesAndOpensAKey()
        Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\ProgramTests\Schluessel")
            oKey.SetValue("Wert", "abc")
            oKey.SetValue("Mandanten", {"Muster GmbH", "Filiale Nord"})
        End Using
        Using frm As New Form1
            frm.Show()
            Dim tv As TreeView = Bediener.Finde(Of TreeView)(frm, "tvRegistry")
            Assert.Equal({"HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE", "HKEY_USERS", "HKEY_CURRENT_CONFIG"}, tv.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' Mono's registry keeps key names in lower case; Windows compares them without case.
            Dim oKnoten As TreeNode = tv.Nodes(1)
            For Each sTeil As String In {"Software", "ProgramTests", "Schluessel"}
                oKnoten = oKnoten.Nodes.Cast(Of TreeNode).First(Function(n) String.Equals(n.Text, sTeil, StringComparison.OrdinalIgnoreCase))
                Bediener.KlickeKnoten(tv, oKnoten)
            Next
            Assert.Equal({"Mandanten Muster GmbH Filiale Nord", "Wert abc"}, Bediener.Finde(Of ListView)(frm, "lstView").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub RegistryBrowserEndsThroughItsMenu()
        Using frm As New Form1, oBediener As New Bediener(
            Function(f)
                If Not TypeOf f Is Form1 Then Return False
                Dim oDatei As ToolStripMenuItem = Bediener.Finde(Of MenuStrip)(f, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = "Datei")
                oDatei.DropDownItems.Cast(Of ToolStripItem).First(Function(m) m.Text = "Beenden").PerformClick()
                Return True
            End Function, 20)
            frm.ShowDialog()
            Assert.False(oBediener.Abgelaufen)
        End Using
    End Sub

End Class
