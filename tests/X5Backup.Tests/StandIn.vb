
''' <summary>
''' Makes what the program finds on a Windows machine with X5 installed, for the test projects that
''' link this file: Host() seeds Mono's registry (a temp folder as MONO_REGISTRY_PATH) with Windows'
''' own "Common Documents" Shell Folder and creates that folder with its WELROLOR subfolder, and sets
''' CommonProgramFiles and a fresh state file for stubs/net; X5Installation() writes a stand-in X5
''' installation (see stubs/X5/README.md) with the login sa / X5geheim and two clients, and points
''' X5_STUB_DIR at it. Child processes inherit all of it.
''' </summary>
Public Module StandIn

    Public Const Login As String = "sa"
    Public Const Passwort As String = "X5geheim"
    Public Const LocalServer As String = "localhost\SQLEXPRESS"
    Public Const RemoteServer As String = "zentrale.example\X5"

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

    ''' <summary>A new installation, databases named "X5_" and the client's name as X5 names them:
    ''' client 1 "Muster GmbH" (X5_Muster GmbH on the local server, documents folder Belege\Muster
    ''' holds one document), client 2 "Filiale Nord" (X5_Filiale Nord on another server, its documents
    ''' folder is missing). Returns the installation folder.</summary>
    Public Function X5Installation() As String
        Host()
        Dim sRoot As String = NewFolder()
        Dim sData As String = Path.Combine(sRoot, "MSSQL", "DATA")
        Directory.CreateDirectory(sData)
        Directory.CreateDirectory(Path.Combine(sRoot, "MSSQL", "backup"))
        Directory.CreateDirectory(Path.Combine(sRoot, "Belege", "Muster"))
        File.WriteAllText(Path.Combine(sRoot, "Belege", "Muster", "Rechnung 1.lst"), "Beleg")
        File.WriteAllText(Path.Combine(sData, "master.mdf"), "<Database />")
        WriteDatabase(Path.Combine(sData, "X5_Muster GmbH.mdf"), Path.Combine(sRoot, "Belege", "Muster"))
        WriteDatabase(Path.Combine(sData, "X5_Filiale Nord.mdf"), Path.Combine(sRoot, "Belege", "Nord"))
        Dim oState As New XElement("X5",
            New XElement("Login", New XAttribute("User", Login), New XAttribute("Password", Passwort)),
            Mandant(1, "Muster GmbH", "X5_Muster GmbH", LocalServer, sData),
            Mandant(2, "Filiale Nord", "X5_Filiale Nord", RemoteServer, sData))
        oState.Save(Path.Combine(sRoot, "X5.xml"))
        Environment.SetEnvironmentVariable("X5_STUB_DIR", sRoot)
        Return sRoot
    End Function

    Private Function Mandant(ByVal iID As Integer, ByVal sName As String, ByVal sDB As String, ByVal sServer As String, ByVal sData As String) As XElement
        Return New XElement("Mandant", New XAttribute("App", "PP32"), New XAttribute("ID", iID), New XAttribute("MandantenName", sName),
                            New XAttribute("DBName", sDB), New XAttribute("DBServerName", sServer), New XAttribute("DBUser", Login),
                            New XAttribute("DBPassword", Passwort), New XAttribute("DBPath", Path.Combine(sData, sDB & ".mdf")))
    End Function

    Private Sub WriteDatabase(ByVal sFile As String, ByVal sBelege As String)
        Call New XElement("Database", New XElement("Table", New XAttribute("Name", "Mandanten"),
                          New XElement("Row", New XAttribute("Objektpfad01", sBelege)))).Save(sFile)
    End Sub

    Public Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "X5Backup.Tests", Guid.NewGuid.ToString("N"))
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
