' Needs the FTP server of .ci/ftp/start.sh (vsftpd on 127.0.0.1:21, user x5ftp) and MONO_IOMAP=all.
' Calls clsFTP the way clsBackup (WELROLOR.talvoFen, WELROLOR.Backup) does: host, user, password, port 21, folder "/".
Public Class FTPTests
    ''' <summary>
    ''' All tests use port 21 and start folder "/", as given to each clsFTP constructor.
    ''' </summary>
    Private Const Server As String = "ftp://127.0.0.1"
    Private Const User As String = "x5ftp"
    Private Const Password As String = "x5ftp-Test1"

    Private Shared Function NewLocalFile(ByRef folder As String) As String
        ' The local folder is handed back through ByRef, and the name is returned. The file name
        ' is unique, so files left on the server by other runs never match.
        folder = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim name As String = "dasi_" & Guid.NewGuid.ToString("N") & ".zip"
        ' The content is 13 characters, which is the length the upload test expects on the server.
        File.WriteAllText(Path.Combine(folder, name), "Sicherung 123")
        Return name
    End Function

    Private Shared Function Names(ByVal dt As DataTable) As List(Of String)
        ' Rows whose name is DBNull are skipped, so only named entries are compared.
        Return dt.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("name"))).Select(Function(r) CStr(r("name"))).ToList()
    End Function

    <Fact>
    Public Sub CheckConnection_AcceptsOnlyTheRightPassword()
        Assert.True(New clsFTP(Server, User, Password, 21, "/").CheckConnection())
        Dim wrong As New clsFTP(Server, User, "falsch", 21, "/")
        Assert.False(wrong.CheckConnection())
        ' A failed check leaves at least one entry in Errors.
        Assert.NotEmpty(wrong.Errors)
    End Sub

    <Fact>
    Public Sub Upload_IntoFolder_ListShowsFileWithSize()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim ftp As New clsFTP(Server, User, Password, 21, "/")
        ' The local folder is passed with a trailing "\" because paths are joined with that
        ' separator.
        ftp.AddFileToUpload(name, name, "/users/x5ftp", folder & "\")
        ' Here any nonzero result counts as done; the tests below expect exactly -1 for success.
        Assert.True(ftp.DoFileEvents(False) <> 0)

        ' Single fails unless exactly one entry has this name.
        Dim row As DataRow = ftp.List("/users/x5ftp").Select("name = '" & name & "'").Single()
        Assert.Equal(13L, CLng(row("length")))
        Assert.Equal("file", row("type"))
        Assert.Contains("users", Names(ftp.List("/")))
    End Sub

    <Fact>
    Public Sub Delete_RemovesUploadedFile()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim ftp As New clsFTP(Server, User, Password, 21, "/")
        ' "\" stands for the server's root folder.
        ftp.AddFileToUpload(name, name, "\", folder & "\")
        Assert.True(ftp.DoFileEvents(False) <> 0)
        Assert.Contains(name, Names(ftp.List("/")))

        ' A new instance with only the delete queued.
        ftp = New clsFTP(Server, User, Password, 21, "/")
        ftp.AddFileToDelete(name, "/")
        Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))
        Assert.DoesNotContain(name, Names(ftp.List("/")))
    End Sub

    ''' <summary>A new folder of its own under /users/x5ftp, for cases that need one.</summary>
    Private Shared Function NewRemoteFolder() As String
        Dim remote As String = "/users/x5ftp/NetworkTests_" & Guid.NewGuid.ToString("N")
        Dim ftp As New clsFTP(Server, User, Password, 21, "/")
        ftp.AddFolderToCreate(remote, "/")
        ' -1 means every queued action succeeded.
        Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))
        Return remote
    End Function

    <Fact>
    Public Sub AddWithEmptyPathArgument_UsesRemotePath()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim sub1 As String = "sub_" & Guid.NewGuid.ToString("N")
        Dim ftp As New clsFTP(Server, User, Password, 21, "/")
        ftp.RemotePath = NewRemoteFolder()
        ' An empty path argument makes both the folder and the upload use RemotePath.
        ftp.AddFolderToCreate(sub1, "")
        ftp.AddFileToUpload(name, name, "", folder & "\")
        ftp.DoFileEvents(False)
        Assert.Contains(sub1, Names(ftp.List(ftp.RemotePath)))

        ftp.AddFolderToDelete(sub1, "")
        ftp.AddFileToDelete(name, "")
        ftp.DoFileEvents(False)
        ' Both the subfolder and the file are removed, so the folder lists nothing.
        Assert.Empty(Names(ftp.List(ftp.RemotePath)))
    End Sub

    <Fact>
    Public Sub QueuedTransferThrows_ResultIsNoSuccess()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim remote As String = NewRemoteFolder()
        ' Whether the ErrorMsg handler asks to abort or to go on, the result must be
        ' AbgebrochenAutomatisch.
        For Each abort As Boolean In {False, True}
            Dim ftp As New clsFTP(Server, User, Password, 21, remote)
            AddHandler ftp.ErrorMsg, Sub(ex As Exception, ByRef bAbort As Boolean, ByRef bMore As Boolean) bAbort = abort
            ftp.AddFileToUpload(name, name, "", folder & "\")
            ' The middle file does not exist locally, so its upload throws between two good ones.
            ftp.AddFileToUpload("fehlt.zip", "fehlt.zip", "", folder & "\")
            ftp.AddFileToUpload(name, name, "", folder & "\")
            Assert.Equal(clsFTP.FTPResults.AbgebrochenAutomatisch, ftp.DoFileEvents(False))
        Next
    End Sub

    <Fact>
    Public Sub AbortDuringDownload_IsNoSuccess()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        ' 300000 zero bytes replace the short content.
        File.WriteAllBytes(Path.Combine(folder, name), New Byte(299999) {})
        Dim ftp As New clsFTP(Server, User, Password, 21, NewRemoteFolder())
        ftp.AddFileToUpload(name, name, "", folder & "\")
        Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))

        ' Abort is asked only when the progress text starts with "Download", so the earlier upload
        ' is not affected.
        AddHandler ftp.progress, Sub(value As Integer, maximum As Integer, percent As Double, text As String, ByRef bAbort As Boolean) bAbort = text.StartsWith("Download")
        ftp.AddFileToDownload(name, "geladen.zip", "", folder & "\")
        Assert.Equal(clsFTP.FTPResults.AbgebrochenUser, ftp.DoFileEvents(False))
    End Sub

    <Fact>
    Public Sub Upload_FileOpenedForReadingElsewhere()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim ftp As New clsFTP(Server, User, Password, 21, NewRemoteFolder())
        ' The file stays open with FileShare.Read while it is uploaded, so reading it must allow
        ' another reader.
        Using other As New FileStream(Path.Combine(folder, name), FileMode.Open, FileAccess.Read, FileShare.Read)
            ftp.AddFileToUpload(name, name, "", folder & "\")
            Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))
        End Using
        Assert.Contains(name, Names(ftp.List(ftp.RemotePath)))
    End Sub

    <Fact>
    Public Sub List_EntryOlderThanSixMonths_HasItsName()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim ftp As New clsFTP(Server, User, Password, 21, NewRemoteFolder())
        ftp.AddFileToUpload(name, name, "", folder & "\")
        Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))
        ' Sets the file's time on the server to 2020 (vsftpd's MDTM with a time), so the listing shows the year.
        Using client As New Sockets.TcpClient("127.0.0.1", 21)
            Dim reader As New StreamReader(client.GetStream)
            Dim writer As New StreamWriter(client.GetStream) With {.AutoFlush = True, .NewLine = vbCrLf}
            reader.ReadLine()
            For Each command As String In {"USER " & User, "PASS " & Password, "MDTM 20200102030405 " & ftp.RemotePath & "/" & name}
                writer.WriteLine(command)
                ' USER is answered with a 3xx reply asking for the password; PASS and MDTM are
                ' answered with 2xx.
                Assert.StartsWith(If(command.StartsWith("USER"), "3", "2"), reader.ReadLine())
            Next
        End Using
        ' A listing line that shows a year instead of a time must still give the right name.
        Assert.Equal({name}, Names(ftp.List(ftp.RemotePath)))
    End Sub
End Class
