Imports WELROLOR.Backup.X5POSBackup

Public Class X5PosInfoTests

    <Fact>
    Public Sub ClientWithoutDatabaseKeysIsLeftOutAndTheOthersAreRead()
        ' This database file is never created.
        Dim sKasse As String = Path.Combine(StandIn.NewFolder(), "Kasse.mdb")
        ' Two Kasse32 clients are configured, and only client 002 has a DBPath key, under
        ' Kasse32002.
        File.WriteAllText(Path.Combine(StandIn.Host(), "WELROLOR", "WELROLORDataConfig.ini"), String.Join(vbCrLf,
            "[Konfiguration]",
            "Software\WELROLOR Data GmbH\Mandanten\Kasse32\ID001=Filiale",
            "Software\WELROLOR Data GmbH\Mandanten\Kasse32\ID002=Laden",
            "Software\WELROLOR Data GmbH\Mandanten\Kasse32\DEFAULT=2",
            "Software\WELROLOR Data GmbH\Kasse32002\DBres\DBPath=" & sKasse))
        Dim oPosInfo As New X5PosInfo

        ' Client 001 is expected to be left out for lack of keys, and client 002 should give no
        ' row either but a warning that ends with its missing file's path.
        Assert.Equal(0, oPosInfo.GetInstalledPos().Rows.Count)
        Assert.Contains(oPosInfo.Messages.Cast(Of String), Function(s) s.EndsWith("ACHTUNG: Kassendatenbankdatei '" & sKasse & "' wurde nicht gefunden."))
    End Sub

End Class
