
''' <summary>
''' Checks that no licence holds without a licence file: LizensExists is False, index 5650 is not
''' "J" and KdKundenNr gives an empty string.
''' </summary>
Public Class LizenzTests
    <Fact>
    Public Sub OhneLizenzdateiIstKeineLizenzErteilt()
        ' Windows' common documents folder, as the host would hold it (Mono's registry lacks it).
        Dim docs As String = IO.Path.Combine(IO.Path.GetTempPath(), "lizenztest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(docs)
        ' The registry value is written only when it is missing, and it points the common
        ' documents folder at a fresh, empty temp folder.
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            If k.GetValue("Common Documents") Is Nothing Then k.SetValue("Common Documents", docs)
        End Using
        Dim liz As New WELROLOR.Lizenz.Lizenz("WELROLOR X5")
        Assert.False(liz.LizensExists)
        Assert.NotEqual("J", liz.GetLizenzStringByIndex(5650))
        Assert.Equal("", liz.GetLizenzStringByKey(WELROLOR.Lizenz.Lizenz.enmLiz.KdKundenNr))
    End Sub
End Class
