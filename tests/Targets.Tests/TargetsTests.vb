' The FTP and vault targets of the backup wizard (frmBackup steps 5 and 6), through
' WELROLOR.Backup.clsBackup as the program joins it. Its BackItUp stops at its licence check, so
' the archive comes from WELROLOR.talvoFen's BackItUp and is uploaded with clsFTP exactly as WELROLOR.Backup's BackItUp calls it;
' WELROLOR.talvoFen's BackItUp (no licence check) also uploads into the vault itself.
' Needs the FTP server of .ci/ftp/start.sh (vsftpd on 127.0.0.1:21, user x5ftp), the /etc/hosts
' entries 127.0.0.1 backup3.datentresor.example and vault1.example, MONO_IOMAP=all and LANG=de_DE.UTF-8.
Imports WELROLOR.Network.FTP

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TargetsTests

    Private Const Server As String = "ftp://127.0.0.1"
    Private Const User As String = "x5ftp"
    Private Const Passwort As String = "x5ftp-Test1"

    ''' <summary>
    ''' Each call gets a new folder and only sets the FTP login. The server may be left empty for
    ''' CheckWELROLORTresor to fill in.
    ''' </summary>
    Private Shared Function NewBackup(ByVal sServer As String, ByVal sUser As String, ByVal sPasswort As String) As WELROLOR.Backup.clsBackup
        StandIn.Host()
        Dim oBackup As New WELROLOR.Backup.clsBackup(StandIn.NewFolder())
        oBackup.Config.FTPServer = sServer
        oBackup.Config.FTPUser = sUser
        oBackup.Config.FTPPasswort = sPasswort
        Return oBackup
    End Function

    ''' <summary>
    ''' These are the entry names in the "name" column of a listing from getFTPDirectorys.
    ''' </summary>
    Private Shared Function Names(ByVal dt As DataTable) As List(Of String)
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name"))).ToList()
    End Function

    ''' <summary>A new folder under /users/x5ftp whose name holds '+', umlauts and a space.</summary>
    Private Shared Function NeuerOrdner() As String
        ' Six hex digits of a new Guid (format "N" has no hyphens) keep each run's folder apart,
        ' for example "Müller+Söhne 3f9a1c".
        Dim sOrdner As String = "Müller+Söhne " & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim ofc As New clsFTP(Server, User, Passwort, 21, "/")
        ofc.AddFolderToCreate(sOrdner, "/users/x5ftp")
        ' DoFileEvents returns nonzero when the batch succeeded. If not, the collected errors
        ' become the failure message.
        Assert.True(ofc.DoFileEvents(False) <> 0, String.Join(Environment.NewLine, ofc.Errors))
        Return sOrdner
    End Function

    ''' <summary>
    ''' The result is not checked, because this only clears away a test folder.
    ''' </summary>
    Private Shared Sub OrdnerEntfernen(ByVal sOrdner As String)
        Dim ofc As New clsFTP(Server, User, Passwort, 21, "/")
        ofc.AddFolderToDelete(sOrdner, "/users/x5ftp")
        ofc.DoFileEvents(False)
    End Sub

    ''' <summary>The archive of client 1 as WELROLOR.talvoFen's BackItUp writes it, in a folder of its own as dasi.zip.</summary>
    Private Shared Function Archiv() As String
        StandIn.X5Installation()
        Dim sDir As String = StandIn.NewFolder()
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(sDir)
        oBackup.Config.OnDisk = True
        ' The name dasi.zip matches the local file name that Hochladen passes to AddFileToUpload.
        oBackup.Config.BackupPath = Path.Combine(sDir, "dasi.zip")
        oBackup.Config.X5Catalogs.Add(1)
        oBackup.BackItUp()
        Return oBackup.Config.BackupPath
    End Function

    ''' <summary>WELROLOR.Backup's BackItUp, FTP and vault branch: the archive's name and the call of clsFTP.</summary>
    Private Shared Function Hochladen(ByVal oConfig As WELROLOR.talvoFen.clsOption, ByVal sArchiv As String, ByVal blnTresor As Boolean) As String
        Dim sBackupCDName As String = WELROLOR.Backup.X5Backup.clsX5MandantenInfo.GetMandantenName(1)
        ' Under de_DE, Now.Date.ToString gives "dd.MM.yyyy 00:00:00". Swapping the dots for
        ' underscores and stripping the time and the spaces leaves "dd_MM_yyyy". Only the date
        ' string is changed, so a space in the client's name stays.
        Dim sName As String = "Datensicherung_von_" & sBackupCDName & "_" & Now.Date.ToString.Replace(".", "_").Replace("00:00:00", "").Replace(" ", "") & ".zip"
        Dim ofc As New clsFTP(oConfig.FTPServer, oConfig.FTPUser, oConfig.FTPPasswort, 21, "/")
        ' The vault upload goes into the account's folder /users/<user>/. The FTP upload goes into
        ' the chosen BackupPath, with KeepAlive switched off.
        If blnTresor Then
            ofc.AddFileToUpload(sName, "dasi.zip", "/users/" & ofc.User & "/", Path.GetDirectoryName(sArchiv) & "\")
        Else
            ofc.KeepAlive = False
            ofc.AddFileToUpload(sName, "dasi.zip", oConfig.BackupPath, Path.GetDirectoryName(sArchiv) & "\")
        End If
        Assert.True(ofc.DoFileEvents(False) <> 0, String.Join(Environment.NewLine, ofc.Errors))
        Return sName
    End Function

    <Fact>
    Public Sub CheckFtpAcceptsOnlyTheRightLogin()
        Assert.True(NewBackup("127.0.0.1", User, Passwort).CheckFTP())
        Dim oFalsch As WELROLOR.Backup.clsBackup = NewBackup(Server, User, "falsch")
        Assert.False(oFalsch.CheckFTP())
        ' A failed check returns False and writes its reason into the log.
        Assert.Contains(oFalsch.Log, Function(s) s.Contains("Server Verbindungstest ist fehlgeschlagen"))
    End Sub

    <Fact>
    Public Sub CheckWELROLORTresorLogsInToTheVaultServer()
        Dim oBackup As WELROLOR.Backup.clsBackup = NewBackup("", User, Passwort)
        ' The check replaces the empty server with the vault host and clears the Intern flag.
        oBackup.Config.WELROLORTresorIntern = True
        Assert.True(oBackup.CheckWELROLORTresor())
        Assert.Equal("ftp://backup3.datentresor.example", oBackup.Config.FTPServer)
        Assert.False(oBackup.Config.WELROLORTresorIntern)

        ' A wrong password throws here rather than returning False.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() NewBackup("", User, "falsch").CheckWELROLORTresor())
        Assert.StartsWith("Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!", ex.Message)
    End Sub

    <Fact>
    Public Sub BackupUploadsIntoTheChosenFtpFolder()
        Dim sArchiv As String = Archiv()
        Dim oBackup As WELROLOR.Backup.clsBackup = NewBackup(Server, User, Passwort)
        Dim sOrdner As String = NeuerOrdner()
        ' The listing of the parent folder must already contain the new folder before anything is
        ' uploaded into it.
        Assert.Contains(sOrdner, Names(oBackup.getFTPDirectorys("/users/x5ftp")))
        oBackup.Config.BackupPath = "/users/x5ftp/" & sOrdner

        Dim sName As String = Hochladen(oBackup.Config, sArchiv, False)

        ' Single requires the folder to hold only the uploaded file. Its size on the server must
        ' match the local archive byte for byte.
        Dim oRow As DataRow = oBackup.getFTPDirectorys(oBackup.Config.BackupPath).Rows.Cast(Of DataRow).Single()
        Assert.Equal(sName, oRow("name"))
        Assert.Equal(New FileInfo(sArchiv).Length, CLng(oRow("length")))
        Assert.True(oBackup.FTPDeleteFile(oBackup.Config.BackupPath & "/" & sName))
        OrdnerEntfernen(sOrdner)
    End Sub

    <Fact>
    Public Sub FtpBrowserListsTheServerFoldersAndReturnsTheChosenOne()
        Dim sOrdner As String = NeuerOrdner()
        ' This records the list's items before each click, one snapshot for each folder level.
        Dim oListen As New List(Of List(Of String))
        Using oParent As New Form, oBrowser As New WELROLOR.Datensicherungsassistent.frmftpBrowser
            Dim lst As ListBox = CType(oBrowser.Controls.Find("lstDirectorys", True).Single(), ListBox)
            ' Shown fires inside ShowDialog's message loop. The handler walks the folders and
            ' presses OK, and the overload then returns the chosen path.
            AddHandler oBrowser.Shown,
                Sub()
                    ' A click on a folder opens it (SelectedIndexChanged), as in the program.
                    For Each sName As String In {"users", "x5ftp", sOrdner}
                        oListen.Add(lst.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList())
                        ' Setting SelectedItem raises SelectedIndexChanged, which opens the folder
                        ' and refills the list before the next snapshot is taken.
                        lst.SelectedItem = sName
                    Next
                    CType(oBrowser.Controls.Find("cmdOK", True).Single(), Button).PerformClick()
                End Sub

            Assert.Equal("/users/x5ftp/" & sOrdner, oBrowser.ShowDialog(oParent, NewBackup(Server, User, Passwort)))
        End Using
        ' The root listing starts with "..". At /users there is only ".." and the account's
        ' folder.
        Assert.Equal("..", oListen(0)(0))
        Assert.Contains("users", oListen(0))
        Assert.Equal({"..", "x5ftp"}, oListen(1))
        Assert.Contains(sOrdner, oListen(2))
        OrdnerEntfernen(sOrdner)
    End Sub

    <Fact>
    Public Sub FtpBrowserWithFilesReturnsTheArchiveChosenLast()
        Dim sOrdner As String = NeuerOrdner()
        Dim sDir As String = StandIn.NewFolder()
        Dim ofc As New clsFTP(Server, User, Passwort, 21, "/")
        ' Both files are queued and then uploaded in one DoFileEvents batch.
        For Each sName As String In {"a.zip", "b.zip"}
            File.WriteAllText(Path.Combine(sDir, sName), "Sicherung")
            ofc.AddFileToUpload(sName, sName, "/users/x5ftp/" & sOrdner, sDir & "\")
        Next
        Assert.True(ofc.DoFileEvents(False) <> 0, String.Join(Environment.NewLine, ofc.Errors))
        Dim oBackup As WELROLOR.Backup.clsBackup = NewBackup(Server, User, Passwort)
        Using oParent As New Form, oBrowser As New WELROLOR.Datensicherungsassistent.frmftpBrowser
            Dim lst As ListBox = CType(oBrowser.Controls.Find("lstDirectorys", True).Single(), ListBox)
            AddHandler oBrowser.Shown,
                Sub()
                    ' In the folder the user clicks one archive, then the other.
                    For Each sName As String In {"users", "x5ftp", sOrdner, "a.zip", "b.zip"}
                        ' Setting SelectedItem on a file selects it rather than opening it, so the
                        ' later choice, b.zip, is the one returned.
                        lst.SelectedItem = sName
                    Next
                    CType(oBrowser.Controls.Find("cmdOK", True).Single(), Button).PerformClick()
                End Sub

            ' The third argument lets files be chosen, and the result is then the file's full
            ' path.
            Assert.Equal("/users/x5ftp/" & sOrdner & "/b.zip", oBrowser.ShowDialog(oParent, oBackup, True))
        End Using
        For Each sName As String In {"a.zip", "b.zip"}
            Assert.True(oBackup.FTPDeleteFile("/users/x5ftp/" & sOrdner & "/" & sName))
        Next
        OrdnerEntfernen(sOrdner)
    End Sub

    <Fact>
    Public Sub BackupUploadsIntoTheVaultFolder()
        ' WELROLOR.Backup: the vault account's folder /users/<user>/ on backup3.datentresor.example.
        Dim sArchiv As String = Archiv()
        ' The server is left empty here, and CheckWELROLORTresor sets it to the vault host.
        Dim oBackup As WELROLOR.Backup.clsBackup = NewBackup("", User, Passwort)
        Assert.True(oBackup.CheckWELROLORTresor())
        Dim sName As String = Hochladen(oBackup.Config, sArchiv, True)
        ' DataTable.Select filters the listing by name. The name is quoted as a string literal.
        Dim oRow As DataRow = oBackup.getFTPDirectorys("/users/x5ftp").Select("name = '" & sName & "'").Single()
        Assert.Equal(New FileInfo(sArchiv).Length, CLng(oRow("length")))
        Assert.True(oBackup.FTPDeleteFile("/users/x5ftp/" & sName))

        ' WELROLOR.talvoFen's BackItUp uploads itself, into the root of the account it found on vault1.example.
        Dim oTalvoFen As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oTalvoFen.Config.FTPUser = User
        oTalvoFen.Config.FTPPasswort = Passwort
        Assert.True(oTalvoFen.CheckWELROLORTresor())
        Assert.Equal("ftp://vault1.example", oTalvoFen.Config.FTPServer)
        ' OnDisk False together with WELROLORTresor makes this BackItUp upload the archive itself,
        ' into the account root "\".
        oTalvoFen.Config.OnDisk = False
        oTalvoFen.Config.WELROLORTresor = True
        oTalvoFen.Config.BackupPath = "\"
        oTalvoFen.Config.X5Catalogs.Add(1)
        Dim blnErfolg As Boolean
        ' EndBackup passes the success flag. The log becomes the failure message.
        AddHandler oTalvoFen.EndBackup, Sub(b) blnErfolg = b
        oTalvoFen.BackItUp()
        Assert.True(blnErfolg, String.Join(Environment.NewLine, oTalvoFen.Log))
        ' This name carries only the date, in the form dd_MM_yyyy, with no client name.
        sName = "Datensicherung_von_" & Now.ToString("dd_MM_yyyy") & ".zip"
        Assert.Contains(sName, Names(oBackup.getFTPDirectorys("/")))
        Assert.True(oTalvoFen.FTPDeleteFile("/" & sName))
    End Sub

    <Fact>
    Public Sub FtpDeleteFileRemovesABackup()
        Dim sDir As String = StandIn.NewFolder()
        ' The Guid makes the name unique, so an older file cannot pass the assertions.
        Dim sName As String = "Datensicherung_" & Guid.NewGuid.ToString("N") & ".zip"
        File.WriteAllText(Path.Combine(sDir, sName), "Sicherung")
        Dim ofc As New clsFTP(Server, User, Passwort, 21, "/")
        ofc.AddFileToUpload(sName, sName, "/users/x5ftp", sDir & "\")
        Assert.True(ofc.DoFileEvents(False) <> 0)
        Dim oBackup As WELROLOR.Backup.clsBackup = NewBackup(Server, User, Passwort)
        Assert.Contains(sName, Names(oBackup.getFTPDirectorys("/users/x5ftp")))

        Assert.True(oBackup.FTPDeleteFile("/users/x5ftp/" & sName))
        Assert.DoesNotContain(sName, Names(oBackup.getFTPDirectorys("/users/x5ftp")))
        ' A second delete of the same file returns False.
        Assert.False(oBackup.FTPDeleteFile("/users/x5ftp/" & sName))
    End Sub

End Class
