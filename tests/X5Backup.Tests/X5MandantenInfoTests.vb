Imports WELROLOR.Backup.X5Backup

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class X5MandantenInfoTests

    ''' <summary>
    ''' xUnit builds the class anew for every test, so each test gets a fresh installation and
    ''' X5_STUB_DIR points at it.
    ''' </summary>
    Private ReadOnly mRoot As String = StandIn.X5Installation()

    <Fact>
    Public Sub ListsTheClientsWithDocumentsPathAndLocalServer()
        ' The rows follow the client order of the installation: "Muster GmbH" first, then "Filiale
        ' Nord".
        Dim oRows = clsX5MandantenInfo.GetX5Mandanten().Rows

        Assert.Equal(2, oRows.Count)
        Assert.Equal("Muster GmbH", oRows(0)("Mandantenname"))
        Assert.Equal("X5_Muster GmbH", oRows(0)("catalog"))
        Assert.Equal(Path.Combine(mRoot, "Belege", "Muster"), oRows(0)("PrintserverPath"))
        Assert.True(CBool(oRows(0)("PrintserverReachable")))
        Assert.True(CBool(oRows(0)("DBServerIsLocal")))
        Assert.Equal("Filiale Nord", oRows(1)("Mandantenname"))
        ' Filiale Nord's documents folder Belege\Nord was never created and its server is
        ' RemoteServer, so both flags should be false.
        Assert.False(CBool(oRows(1)("PrintserverReachable")))
        Assert.False(CBool(oRows(1)("DBServerIsLocal")))
    End Sub

    <Fact>
    Public Sub SavesTheClientsDatabaseIntoTheFolder()
        Dim sZiel As String = StandIn.NewFolder()

        Assert.True(clsX5MandantenInfo.SaveX5DB(1, sZiel))
        ' The backup is named after the database, then an underscore, then today's date as
        ' yyyyMMdd, then ".bak".
        Assert.Single(Directory.GetFiles(sZiel, "X5_Muster GmbH_" & Now.ToString("yyyyMMdd") & ".bak"))
    End Sub

    <Fact>
    Public Sub FailedBackupDoesNotHandOverTheEarlierBackupOfTheDay()
        ' A file with the name of today's backup is put into the installation's MSSQL\backup
        ' folder before the test runs.
        Dim sFrueher As String = Path.Combine(mRoot, "MSSQL", "backup", "X5_Muster GmbH_" & Now.ToString("yyyyMMdd") & ".bak")
        File.WriteAllText(sFrueher, "<Database />")
        Dim sZiel As String = StandIn.NewFolder()

        ' The server cannot write the backup file while another program reads it.
        Using oLeser As New FileStream(sFrueher, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim ex = Assert.ThrowsAny(Of Exception)(Function() clsX5MandantenInfo.SaveX5DB(1, sZiel))
            Assert.Contains("Cannot open backup device", ex.Message)
        End Using
        ' Although a file with today's name exists in the backup folder, the test expects nothing
        ' to be copied to the target when the backup fails.
        Assert.Empty(Directory.GetFiles(sZiel))
    End Sub

    <Fact>
    Public Sub RestoresABackupAsANewClient()
        Dim sZiel As String = StandIn.NewFolder()
        clsX5MandantenInfo.SaveX5DB(1, sZiel)
        Dim sBak As String = Directory.GetFiles(sZiel, "*.bak")(0)

        ' The restored database is expected to be named "X5_" followed by the new client name.
        Assert.Equal("X5_Kopie", clsX5MandantenInfo.RestoreX5DB(sBak, "Kopie", StandIn.LocalServer, StandIn.Login, StandIn.Passwort))

        Dim oNeu = clsX5MandantenInfo.GetX5Mandanten().Select("Mandantenname = 'Kopie'")
        Assert.Single(oNeu)
        Assert.Equal("X5_Kopie", oNeu(0)("catalog"))
        ' The new client should keep the documents path stored in the backed-up database, which is
        ' Muster's.
        Assert.Equal(Path.Combine(mRoot, "Belege", "Muster"), oNeu(0)("PrintserverPath"))
    End Sub

    <Fact>
    Public Sub RestoreHandsTheServerTheNetworkPathOfTheBackup()
        Dim sBak As String = "\\nas.example\Sicherung\X5_Muster GmbH.bak"

        ' Here a failure gives an empty string and a message in Errors rather than an exception,
        ' and the message must quote the UNC path unchanged.
        Assert.Equal("", clsX5MandantenInfo.RestoreX5DB(sBak, "Kopie", StandIn.LocalServer, StandIn.Login, StandIn.Passwort))
        Assert.Contains(clsX5MandantenInfo.Errors.Cast(Of String), Function(s) s.Contains("Cannot open backup device '" & sBak & "'"))
    End Sub

    <Fact>
    Public Sub PointsAClientAtAnotherDocumentsFolder()
        Dim sNeu As String = StandIn.NewFolder()

        Assert.True(clsX5MandantenInfo.SetPrintserverPathFromMandant(2, sNeu))

        ' Row 1 is client 2, as in the listing test.
        Dim oRow = clsX5MandantenInfo.GetX5Mandanten().Rows(1)
        Assert.Equal(sNeu, oRow("PrintserverPath"))
        Assert.True(CBool(oRow("PrintserverReachable")))
    End Sub

    <Fact>
    Public Sub WrongDatabasePasswordFailsWithTheMessage()
        ' With the wrong password the call is expected to throw with the server's login message;
        ' the backup file named here is never created.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() clsX5MandantenInfo.RestoreX5DB("X5_Muster.bak", "Kopie", StandIn.LocalServer, StandIn.Login, "falsch"))

        Assert.Contains("Login failed for user 'sa'.", ex.Message)
    End Sub

End Class
