' Needs the FTP server of .ci/ftp/start.sh (vsftpd on 127.0.0.1:21, user x5ftp) and MONO_IOMAP=all.
' Calls clsFTP the way clsBackup (001/015) does: host, user, password, port 21, folder "/".
Public Class FTPTests
    Private Const Server As String = "ftp://127.0.0.1"
    Private Const User As String = "x5ftp"
    Private Const Password As String = "x5ftp-Test1"

    Private Shared Function NewLocalFile(ByRef folder As String) As String
        folder = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim name As String = "dasi_" & Guid.NewGuid.ToString("N") & ".zip"
        File.WriteAllText(Path.Combine(folder, name), "Sicherung 123")
        Return name
    End Function

    Private Shared Function Names(ByVal dt As DataTable) As List(Of String)
        Return dt.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("name"))).Select(Function(r) CStr(r("name"))).ToList()
    End Function

    <Fact>
    Public Sub CheckConnection_AcceptsOnlyTheRightPassword()
        Assert.True(New clsFTP(Server, User, Password, 21, "/").CheckConnection())
        Dim wrong As New clsFTP(Server, User, "falsch", 21, "/")
        Assert.False(wrong.CheckConnection())
        Assert.NotEmpty(wrong.Errors)
    End Sub

    <Fact>
    Public Sub Upload_IntoFolder_ListShowsFileWithSize()
        Dim folder As String = ""
        Dim name As String = NewLocalFile(folder)
        Dim ftp As New clsFTP(Server, User, Password, 21, "/")
        ftp.AddFileToUpload(name, name, "/users/x5ftp", folder & "\")
        Assert.True(ftp.DoFileEvents(False) <> 0)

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
        ftp.AddFileToUpload(name, name, "\", folder & "\")
        Assert.True(ftp.DoFileEvents(False) <> 0)
        Assert.Contains(name, Names(ftp.List("/")))

        ftp = New clsFTP(Server, User, Password, 21, "/")
        ftp.AddFileToDelete(name, "/")
        Assert.Equal(-1, CInt(ftp.DoFileEvents(False)))
        Assert.DoesNotContain(name, Names(ftp.List("/")))
    End Sub
End Class
