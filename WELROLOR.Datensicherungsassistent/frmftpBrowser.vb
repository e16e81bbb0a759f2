' Lets the user browse an FTP server through a clsBackup instance and pick a folder, or a zip
' backup when file display is on. The chosen path is returned by the ShowDialog overload.
' GetFolders fills the list from the backup object's directory table and writes txtPath, which
' every handler then reads and extends as the current path. Selecting an entry either descends,
' goes up on "..", or appends a zip name without reloading. OK and Abort store the result before
' closing, and a context menu deletes the selected backup through the same object and reloads.
Imports WELROLOR.Backup
Public Class frmftpBrowser
    Private WithEvents mobackup As clsBackup
    ''' <summary>
    ''' Value returned by ShowDialog: it stays "/" when the dialog never opens and becomes "" on
    ''' abort.
    ''' </summary>
    Dim mstrFolder As String = "/"
    Dim mblnShowFiles As Boolean = False
    Public Overloads Function ShowDialog(ByVal [parent] As Form, ByVal oBackupclass As clsBackup, Optional ByVal ShowFilesOnServer As Boolean = False) As String
        Try
            If Not [parent] Is Nothing AndAlso Not oBackupclass Is Nothing Then
                mobackup = oBackupclass

                mblnShowFiles = ShowFilesOnServer
                GetFolders("/", mblnShowFiles)
                ' Returns once cmdOK or cmdAbort closes the form (Mono leaves the owner disabled when a modal form is only hidden).
                Me.ShowDialog([parent])
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Fehler beim Anzeigen des FTP Browsers")
        End Try
        Return mstrFolder
    End Function
    ''' <summary>
    ''' Lists ".." first, then each entry whose third column is not "file", by the name in the
    ''' second column. When ShowFiles is set, it adds only files ending in "zip" in a second pass
    ''' that requests the directory table again. txtPath is set only after listing succeeds, so on
    ''' error the shown path keeps its old value.
    ''' </summary>
    Private Sub GetFolders(ByVal Path As String, ByVal ShowFiles As Boolean)
        lstDirectorys.Items.Clear()
        lstDirectorys.Items.Add("..")
        Try
            For Each row As DataRow In mobackup.getFTPDirectorys(Path).Rows
                If Not row(2) = "file" Then
                    lstDirectorys.Items.Add(row(1))

                End If
            Next
            If ShowFiles Then
                For Each row As DataRow In mobackup.getFTPDirectorys(Path).Rows
                    If row(2) = "file" Then
                        If row(1).ToString.EndsWith("zip") Then
                            lstDirectorys.Items.Add(row(1))
                        End If
                    End If

                Next
            End If
            txtPath.Text = Path
        Catch ex As Exception
            MessageBox.Show("Konnte Dateiliste nicht empfangen: " & Environment.NewLine & ex.Message, "Fehler beim Anzeigen des FTP Browsers")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the path already in txtPath, which the selection handler has already extended.
    ''' </summary>
    Private Sub lstDirectorys_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDirectorys.DoubleClick
        If Not lstDirectorys.SelectedItem Is Nothing Then
            GetFolders(txtPath.Text, mblnShowFiles)
        End If
    End Sub
    Private Sub lstDirectorys_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstDirectorys.MouseDoubleClick

    End Sub

    Private Sub lstDirectorys_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDirectorys.SelectedIndexChanged
        Dim sPath As String = ""
        If Not lstDirectorys.SelectedItem Is Nothing Then
            ' A zip chosen before only extended the path while its folder stays listed, so the path
            ' goes back to that folder first ("/a/b.zip" to "/a", "/b.zip" to "/").
            If txtPath.Text.EndsWith("zip") Then txtPath.Text = txtPath.Text.Substring(0, Math.Max(txtPath.Text.LastIndexOf("/"), 1))
            If Not lstDirectorys.SelectedItem = ".." Then
                If txtPath.Text.EndsWith("/") Then
                    txtPath.Text = txtPath.Text & lstDirectorys.SelectedItem
                Else
                    txtPath.Text = txtPath.Text & "/" & lstDirectorys.SelectedItem
                End If
                ' For a zip the listing stays as it is, so the file can be confirmed with OK.
                If Not txtPath.Text.EndsWith("zip") Then
                    GetFolders(txtPath.Text, mblnShowFiles)
                End If
            Else
                sPath = ""
                ' Rebuilds the parent from all but the last segment. "/a/b" splits into "", "a"
                ' and "b", building "/" then "//a", which Replace turns into "/a". "/a" and "/"
                ' both yield "/".
                For i As Integer = 0 To txtPath.Text.Split("/").Length - 2
                    sPath &= "/" & txtPath.Text.Split("/")(i)
                Next
                GetFolders(sPath.Replace("//", "/"), mblnShowFiles)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Mirrors the backup class's Progress events on prgWait while listings load.
    ''' </summary>
    Private Sub mobackup_Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String) Handles mobackup.Progress
        prgWait.Maximum = Maximum
        prgWait.Value = value
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        mstrFolder = txtPath.Text
        ' An empty path keeps the dialog open until a folder is chosen or Abort is pressed.
        If mstrFolder.Length = 0 Then
            MessageBox.Show("Sie müssen ein Ordner auswählen!" _
                                 , "FTP Ordner Einstellung")
        Else
            Me.Close()
        End If

    End Sub

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        ' An empty string tells the caller that nothing was chosen.
        mstrFolder = ""
        Me.Close()
    End Sub

    Private Sub DatensicherungEntfernenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatensicherungEntfernenToolStripMenuItem.Click
        Dim sPath As String = ""
        If Not lstDirectorys.SelectedIndex = -1 Then
            If MessageBox.Show("Möchten Sie diese Datensicherung '" & txtPath.Text & "' unwiederbringlich löschen?", "Endgültiges entfernen von Datensicherungen", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                ' Deletes the path in txtPath, which after selecting a zip is that file's full
                ' path.
                If mobackup.FTPDeleteFile(txtPath.Text) Then
                    ' Reloads the containing folder by cutting the selected name out of the path,
                    ' so "/a/b.zip" minus "b.zip" gives "/a/".
                    GetFolders(txtPath.Text.Replace(lstDirectorys.SelectedItem.ToString, ""), mblnShowFiles)
                Else
                    With New brabeDex.clsErrorHandler
                        .ShowError(Me, New Exception("Datei kann nicht vom FTP Server entfernt werden!"), 0L, 0L, MsgBoxStyle.OkOnly)
                    End With

                End If
            End If
        End If
    End Sub
End Class
