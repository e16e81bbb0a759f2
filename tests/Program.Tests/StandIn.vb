Imports Microsoft.Win32

''' <summary>
''' What the program finds on a Windows machine with X5 installed (as tests/Backup.Tests/StandIn.vb):
''' Host() seeds Mono's registry (a temp folder as MONO_REGISTRY_PATH) with Windows' "Common
''' Documents" Shell Folder, sets CommonProgramFiles and a fresh state file for stubs/net;
''' X5Installation() writes a stand-in X5 installation (stubs/X5/README.md) with the login sa / X5geheim and the client "Muster GmbH" on
''' the local server, and points X5_STUB_DIR at it. Child processes inherit all of it.
''' </summary>
Public Module StandIn

    Public Const Login As String = "sa"
    Public Const Passwort As String = "X5geheim"

    Private mHost As String

    ''' <summary>Once per process, before any registry access: returns the Common Documents folder.</summary>
    Public Function Host() As String
        If mHost Is Nothing Then
            Dim sTemp As String = NewFolder()
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(sTemp, "registry"))
            Environment.SetEnvironmentVariable("CommonProgramFiles", Directory.CreateDirectory(Path.Combine(sTemp, "Common Files")).FullName)
            Environment.SetEnvironmentVariable("NET_STUB_STATE", Path.Combine(sTemp, "net.state"))
            mHost = Path.Combine(sTemp, "Common Documents")
            Directory.CreateDirectory(Path.Combine(mHost, "WELROLOR"))
            Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
                oKey.SetValue("Common Documents", mHost)
            End Using
        End If
        Return mHost
    End Function

    ''' <summary>A new installation with client 1 "Muster GmbH" (X5_Muster, documents folder
    ''' Belege\Muster holding one document). Returns the installation folder.</summary>
    Public Function X5Installation() As String
        Host()
        Dim sRoot As String = NewFolder()
        Dim sData As String = Path.Combine(sRoot, "MSSQL", "DATA")
        Dim sBelege As String = Path.Combine(sRoot, "Belege", "Muster")
        Directory.CreateDirectory(sData)
        Directory.CreateDirectory(Path.Combine(sRoot, "MSSQL", "backup"))
        Directory.CreateDirectory(sBelege)
        File.WriteAllText(Path.Combine(sBelege, "Rechnung 1.lst"), "Beleg")
        File.WriteAllText(Path.Combine(sData, "master.mdf"), "<Database />")
        Call New XElement("Database", New XElement("Table", New XAttribute("Name", "Mandanten"),
                          New XElement("Row", New XAttribute("Objektpfad01", sBelege)))).Save(Path.Combine(sData, "X5_Muster.mdf"))
        Call New XElement("X5", New XAttribute("BackupPath", ""),
            New XElement("Login", New XAttribute("User", Login), New XAttribute("Password", Passwort)),
            New XElement("Mandant", New XAttribute("App", "PP32"), New XAttribute("ID", 1), New XAttribute("MandantenName", "Muster GmbH"),
                         New XAttribute("DBName", "X5_Muster"), New XAttribute("DBServerName", "localhost\SQLEXPRESS"), New XAttribute("DBUser", Login),
                         New XAttribute("DBPassword", Passwort), New XAttribute("DBPath", Path.Combine(sData, "X5_Muster.mdf")))).Save(Path.Combine(sRoot, "X5.xml"))
        Environment.SetEnvironmentVariable("X5_STUB_DIR", sRoot)
        Return sRoot
    End Function

    Public Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "Program.Tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>The texts of the program's log files (modMain.WriteLog) written since the time.</summary>
    Public Function Logs(ByVal dSeit As Date) As String()
        Dim sDasi As String = Path.Combine(Host(), "WELROLOR", "Log", "Dasi")
        If Not Directory.Exists(sDasi) Then Return New String() {}
        Return Directory.GetFiles(sDasi).Where(Function(f) File.GetLastWriteTime(f) >= dSeit).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

End Module
