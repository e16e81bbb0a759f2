Imports WELROLOR.Registry

Public Class ClsRegistryTests

    <Fact>
    Public Sub LoadsAKeyWithItsSubkeysAndValues()
        ' Host has to run before the first registry access, so that the key below lands in the
        ' temporary Mono registry.
        StandIn.Host()
        Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\X5Backup.Tests\Key")
            oKey.CreateSubKey("sub").Close()
            oKey.SetValue("BackupPath", "D:\Sicherung")
        End Using
        Dim oReg As New clsRegistry

        Assert.True(oReg.LoadKey(clsRegistry.Registry.HKEY_LOCAL_MACHINE, "SOFTWARE\X5Backup.Tests\Key"))
        Assert.Equal({"sub"}, oReg.Subkeys)
        Assert.Equal({"BackupPath"}, oReg.Values)
        Assert.Equal("D:\Sicherung", oReg.Value("BackupPath"))
        ' The one-argument LoadKey takes a full path, built here from the getpath of the key
        ' loaded just before.
        Assert.True(oReg.LoadKey(oReg.getpath & "\sub"))
        Assert.Equal("sub", oReg.Name)
    End Sub

End Class
