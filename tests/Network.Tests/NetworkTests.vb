
' The share/drive tests need stubs/net on PATH (the stand-in for Windows' net command).
Public Class NetworkTests
    <Fact>
    Public Sub HostNameAndAddresses_AreThisMachines()
        ' Host names are compared without regard to case.
        Assert.Equal(Environment.MachineName, clsNetwork.GetHostName(), StringComparer.OrdinalIgnoreCase)
        ' The unicast addresses of all network interfaces on this machine.
        Dim own As List(Of IPAddress) = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(u) u.Address).ToList()
        Dim addresses() As IPAddress = clsNetwork.GetHostsAdresses()
        Assert.NotEmpty(addresses)
        ' Each returned address must be a loopback address or one of this machine's own.
        Assert.All(addresses, Sub(a) Assert.True(IPAddress.IsLoopback(a) OrElse own.Contains(a), a.ToString & " is not an address of this machine"))
    End Sub

    <Fact>
    Public Sub ShareFolder_IsListedByGetShared_MapAndDelete()
        Dim state As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".state")
        ' NET_STUB_STATE names the file where the net command on PATH keeps its shares and
        ' mappings. The test reads that file below.
        Environment.SetEnvironmentVariable("NET_STUB_STATE", state)
        ' The folder name contains spaces.
        Dim folder As String = Path.Combine(Path.GetTempPath, "X5 Daten " & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim host As String = clsNetwork.GetHostName

        clsNetwork.ShareFolder(folder, "X5Database")
        ' A LIKE pattern without wildcards matches the whole name, and DataTable compares without
        ' regard to case by default, so "X5database" finds the share named "X5Database".
        Dim rows() As DataRow = clsNetwork.GetShared(host).Select("Name LIKE 'X5database'")
        Assert.Equal(folder, CStr(Assert.Single(rows)("Path")))

        ' The drive letter is given without a colon here and with one further down.
        clsNetwork.MapNetworkDevice("X", "\\" & host & "\X5database")
        Assert.Contains("use" & vbTab & "X:" & vbTab & "\\" & host & "\X5database", File.ReadAllText(state))

        ' What already stands exactly as asked is done; anything else still fails.
        clsNetwork.ShareFolder(folder, "x5database")
        ' The same share name on a different folder must fail.
        Assert.ThrowsAny(Of Exception)(Sub() clsNetwork.ShareFolder(Path.GetTempPath, "X5Database"))
        clsNetwork.MapNetworkDevice("X:", "\\" & host & "\X5database")
        ' The same drive mapped to a different share must fail.
        Assert.ThrowsAny(Of Exception)(Sub() clsNetwork.MapNetworkDevice("X", "\\" & host & "\Andere"))

        clsNetwork.DeleteShare("X5Database")
        ' After deletion the share no longer shows up.
        Assert.Empty(clsNetwork.GetShared(host).Select("Name LIKE 'X5database'"))
    End Sub
End Class
