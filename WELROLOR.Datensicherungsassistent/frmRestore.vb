Imports WELROLOR.Backup
Imports WELROLOR.Zip.clsZip

''' <summary>
''' Restore wizard (/restore). Steps: 0 archive, 1 backup sets and other folders, 2 database server,
''' 3 options, 4 restore running; the log is shown at the end. Each step is a group box; only the
''' one of miSchritt is visible.
''' </summary>
Public Class frmRestore

    ''' <summary>
    ''' Current step 0..4.
    ''' </summary>
    Dim miSchritt As Integer = 0
    ''' <summary>
    ''' Created in the Load handler; the wizard steps fill its Config and RestoreConfig one after
    ''' another, and its events drive the progress, question and log display while the restore runs.
    ''' </summary>
    WithEvents moBackup As clsBackup
    ''' <summary>
    ''' Backup sets of the archive, in the order of lstSicherungssaetze.
    ''' </summary>
    Dim marSaetze As talvoFen.clsSicherungsSatzConfig() = {}
    ''' <summary>
    ''' True only between the StartBackup and EndBackup events of moBackup.
    ''' </summary>
    Dim mblnRestoring As Boolean = False

    Public Sub New()

        ' Dieser Aufruf ist für den Designer notwendig.
        InitializeComponent()

    End Sub

    Private Sub frmRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The configuration is needed before step 0 is shown, because its network drive letter
        ' prefills the options step.
        moBackup = New clsBackup(Application.StartupPath)
        txtNetzlaufwerk.Text = moBackup.Config.NetzlaufwerkBuchstabe
        ' The log box stays hidden until EndBackup places it over the step area.
        gpLogfile.Visible = False
        ShowStep(0)
    End Sub

    ''' <summary>
    ''' Makes exactly the group box at iSchritt visible and sets the navigation buttons; entering
    ''' step 4 also starts the restore, so callers must have validated steps 0 to 3 first.
    ''' </summary>
    Private Sub ShowStep(ByVal iSchritt As Integer)
        Dim gpSteps As GroupBox() = {gpArchiv, gpSicherungssaetze, gpServer, gpOptionen, gpStatus}
        For index As Integer = 0 To gpSteps.Length - 1
            gpSteps(index).Visible = (index = iSchritt)
        Next
        miSchritt = iSchritt
        ' Back works only in steps 1 to 3: step 0 has nothing before it, and step 4 is the running
        ' restore.
        cmdzurueck.Enabled = iSchritt > 0 And iSchritt < 4
        cmdWeiter.Enabled = iSchritt < 4
        ' The click in step 3 leads into step 4, which starts the restore, so the button is
        ' labelled for that.
        If iSchritt = 3 Then
            cmdWeiter.Text = "Starten"
        Else
            cmdWeiter.Text = "Weiter"
        End If
        If iSchritt = 4 Then
            Try
                ' The progress handlers call Application.DoEvents, which keeps the form repainting
                ' while RestoreIt works.
                moBackup.RestoreIt()
            Catch ex As Exception
                Dim Errorhandler As New brabeDex.clsErrorHandler
                Errorhandler.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Private Sub cmdWeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeiter.Click
        ' CheckEingaben both validates the current step and writes its inputs into moBackup, so
        ' the values of a step are taken over only when that step is left forwards.
        If CheckEingaben(miSchritt) Then
            ShowStep(miSchritt + 1)
        End If
    End Sub

    Private Sub cmdzurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdzurueck.Click
        ' Going back undoes nothing; the configuration of a step is rewritten when it is passed
        ' again, since steps 1 and 3 clear or overwrite their values.
        If miSchritt > 0 Then ShowStep(miSchritt - 1)
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        ' The second button (No) is the default, so pressing Enter does not close the wizard.
        If MessageBox.Show("Möchten Sie das Programm wirklich beenden?", "WELROLOR X5.Datenrücksicherung beenden", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the inputs of step iSchritt are valid; every Exit Function and every
    ''' caught exception leaves it False, so ShowStep is not called. Step 4 has no case and returns
    ''' False.
    ''' </summary>
    Private Function CheckEingaben(ByVal iSchritt As Integer) As Boolean
        CheckEingaben = False
        Dim Errorhandler As New brabeDex.clsErrorHandler
        Try
            Select Case iSchritt
                Case 0
                    'Archiv prüfen und Sicherungssätze lesen
                    If txtArchiv.Text.Length = 0 OrElse Not IO.File.Exists(txtArchiv.Text) Then
                        MessageBox.Show("Bitte wählen Sie das Sicherungsarchiv aus!", "Wählen des Sicherungsarchivs", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                    ' The archive path is stored before the archive is checked and read.
                    moBackup.Config.BackupPath = txtArchiv.Text
                    Dim blnArchiv As Boolean = False
                    Try
                        ' An exception during the check counts the same as a file that is not an
                        ' archive.
                        blnArchiv = moBackup.CheckBackupFile(txtArchiv.Text)
                    Catch ex As Exception
                    End Try
                    If Not blnArchiv Then
                        Errorhandler.ShowError(Me, New Exception("Die Datei '" & txtArchiv.Text & "' ist kein WELROLOR Datensicherungsarchiv!"), 0, 0, MsgBoxStyle.OkOnly)
                        Exit Function
                    End If
                    ' The backup sets are read from the restore folder under Tools.clsPath.Temp;
                    ' their order here fixes the order of lstSicherungssaetze, which step 1 relies
                    ' on.
                    marSaetze = moBackup.GetConfigFromFile(Tools.clsPath.Temp & "\WELROLOR\Restore")
                    lstSicherungssaetze.Items.Clear()
                    For Each oSatz As talvoFen.clsSicherungsSatzConfig In marSaetze
                        ' Every client is added checked, so by default all of them are restored.
                        lstSicherungssaetze.Items.Add("Mandant: " & oSatz.Mandantenname, True)
                    Next
                    lstWeitereOrdner.Items.Clear()
                    For Each Row As DataRow In moBackup.GetConfigOFFromFile(Tools.clsPath.Temp & "\WELROLOR\Restore").Rows
                        lstWeitereOrdner.Items.Add(Row("Directory"))
                    Next
                    ' The option for the other folders can only be chosen when the archive lists
                    ' some, and it is reset to off whenever an archive is read again.
                    chkWeitereOrdner.Enabled = lstWeitereOrdner.Items.Count > 0
                    chkWeitereOrdner.Checked = False
                    CheckEingaben = True
                Case 1
                    'Sicherungssätze und weitere Ordner
                    moBackup.RestoreConfig.FilesToRestore.Clear()
                    ' The checked positions index marSaetze directly, because step 0 filled the
                    ' list in array order. For example, with three clients and the first and third
                    ' checked, indices 0 and 2 add marSaetze(0) and marSaetze(2).
                    For Each index As Integer In lstSicherungssaetze.CheckedIndices
                        moBackup.RestoreConfig.FilesToRestore.Add(marSaetze(index))
                    Next
                    If moBackup.RestoreConfig.FilesToRestore.Count = 0 Then
                        MessageBox.Show("Bitte wählen Sie mindestens einen Mandanten aus!", "Wählen der Sicherungssätze", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                    moBackup.Config.SaveOtherFiles = chkWeitereOrdner.Checked
                    ' Cleared on every pass, so it holds at most the single target folder.
                    moBackup.Config.OtherFolders.Clear()
                    If chkWeitereOrdner.Checked Then
                        If txtZielOrdner.Text.Length = 0 Then
                            MessageBox.Show("Bitte geben Sie den Ordner an, in den die weiteren Ordner wiederhergestellt werden!", "Ziel der weiteren Ordner", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If
                        moBackup.Config.OtherFolders.Add(txtZielOrdner.Text)
                    End If
                    CheckEingaben = True
                Case 2
                    'Datenbankserver prüfen
                    moBackup.RestoreConfig.DBServer = txtDBServer.Text
                    moBackup.RestoreConfig.DBUser = txtDBUser.Text
                    moBackup.RestoreConfig.DBPasswort = txtDBPasswort.Text
                    ' Server, user and password are stored in RestoreConfig before the login test;
                    ' a failed login keeps the wizard in step 2.
                    If moBackup.SearchForRestoreServer(moBackup.RestoreConfig) Then
                        CheckEingaben = True
                    Else
                        Errorhandler.ShowError(Me, New Exception("Die Anmeldung am Datenbankserver '" & txtDBServer.Text & "' ist fehlgeschlagen." & Environment.NewLine & "Prüfen Sie bitte Server, Benutzername und Passwort!"), 0, 0, MsgBoxStyle.OkOnly)
                    End If
                Case 3
                    'Optionen
                    If txtNetzlaufwerk.Text.Length = 0 Then
                        MessageBox.Show("Bitte geben Sie den Laufwerksbuchstaben für das Netzlaufwerk an!", "Netzlaufwerk", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                    ' Only the first character is kept, upper-cased: an input of "z:" stores 'Z'.
                    moBackup.Config.NetzlaufwerkBuchstabe = txtNetzlaufwerk.Text.ToUpper.Chars(0)
                    ' AutoConfigPath has already been set by the checkbox handler when the option
                    ' was turned on.
                    moBackup.Config.AutoClientKonfiguration = chkAutoClient.Checked
                    CheckEingaben = True
            End Select
        Catch ex As Exception
            Errorhandler.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
        End Try
    End Function

    Private Sub cmdSearchArchiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchArchiv.Click
        If OFD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtArchiv.Text = OFD.FileName
        End If
    End Sub

    Private Sub cmdSearchZielOrdner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchZielOrdner.Click
        If FBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtZielOrdner.Text = FBD.SelectedPath
        End If
    End Sub

    Private Sub chkWeitereOrdner_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWeitereOrdner.CheckedChanged
        txtZielOrdner.Enabled = chkWeitereOrdner.Checked
        cmdSearchZielOrdner.Enabled = chkWeitereOrdner.Checked
    End Sub

    ''' <summary>
    ''' Asks for the USB stick (frmGetUSB) that receives the client configuration; without one the
    ''' option is turned off again.
    ''' </summary>
    Private Sub chkAutoClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoClient.CheckedChanged
        If chkAutoClient.Checked Then
            Dim frmUSB As New frmGetUSB
            Dim sPfad As String = frmUSB.ShowDialog(Me)
            ' A non-zero length counts as True; an empty result means that no stick was chosen.
            If sPfad.Length Then
                moBackup.Config.AutoConfigPath = sPfad
                lblUSBPfad.Text = "USB-Stick: " & sPfad
            Else
                ' This raises CheckedChanged again, and the Else branch then clears the path and
                ' the label.
                chkAutoClient.Checked = False
            End If
        Else
            moBackup.Config.AutoConfigPath = ""
            lblUSBPfad.Text = ""
        End If
    End Sub

#Region " Restore Events "
    ''' <summary>
    ''' Disables every control in pnlControl, so the wizard can't be navigated or ended while the
    ''' restore runs.
    ''' </summary>
    Private Sub moBackup_StartBackup() Handles moBackup.StartBackup
        For Each Cont As Control In pnlControl.Controls
            Cont.Enabled = False
        Next
        mblnRestoring = True
    End Sub

    Private Sub moBackup_Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String) Handles moBackup.Progress
        ' An out-of-range value keeps the old bar position, so the display never stops the restore.
        If value >= 0 AndAlso value <= Maximum Then
            ' Maximum is set before Value, so that a Value larger than the old maximum is
            ' accepted.
            prgRestore.Maximum = Maximum
            prgRestore.Value = value
        End If
        lblStatus.Text = statustext
        ' Lets the form repaint the bar and the status text during the restore.
        Application.DoEvents()
    End Sub

    Private Sub moBackup_ZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, ByVal CompressedFileSize As Long, ByVal Method As eZipMethod, ByRef Abort As Boolean) Handles moBackup.ZipProgress
        ' A percentage outside 0 to 100 leaves the bar as it is; Abort is never set here, so
        ' decompression always goes on.
        If percent >= 0 AndAlso percent <= 100 Then prgZip.Value = percent
        lblZip.Text = "Dekomprimiere " & FileToCompress
        Application.DoEvents()
    End Sub

    Private Sub moBackup_ZipFileProgress(ByVal percent As Double, ByVal speed As Integer) Handles moBackup.ZipFileProgress
        If percent >= 0 AndAlso percent <= 100 Then prgZip.Value = percent
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The restore asks whether an existing client gets a second one (Yes) or is overwritten (No).
    ''' </summary>
    Private Sub moBackup_Message(ByVal txt As String, ByRef Answer As Object) Handles moBackup.Message
        ' The Yes or No result is handed back to the restore through the ByRef Answer.
        Answer = MsgBox(txt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "WELROLOR X5.Datenrücksicherung")
    End Sub

    ''' <summary>
    ''' Shows the log over the step area and writes it to the log folder. The restore's settings are
    ''' not saved.
    ''' </summary>
    Private Sub moBackup_EndBackup(ByVal Succefull As Boolean) Handles moBackup.EndBackup
        ' Enables the controls of pnlControl again.
        mblnRestoring = False
        For Each Cont As Control In pnlControl.Controls
            Cont.Enabled = True
        Next
        lstLog.Items.Clear()
        For Each loopstring As String In moBackup.Log
            lstLog.Items.Add(loopstring)
        Next
        gpStatus.Visible = False
        ' The log box takes the bounds of the status box, so it appears exactly in the step area.
        gpLogfile.Bounds = gpStatus.Bounds
        gpLogfile.Visible = True
        gpLogfile.BringToFront()
        ' Both navigation buttons stay off after the restore, so it can't be repeated or stepped
        ' back from.
        cmdWeiter.Enabled = False
        cmdzurueck.Enabled = False
        ' The log is written out first, then an event log entry is added; on failure that entry
        ' names the folder of the full log.
        WriteLog(moBackup.Log)
        If Succefull Then
            AddToEventLog("Rücksicherung wurde erfolgreich beendet", EventLogEntryType.Information)
        Else
            AddToEventLog("Rücksicherung wurde nicht erfolgreich beendet." & Environment.NewLine & _
                          "Bitte prüfen Sie den Gesamtlog unter: " & Tools.clsPath.WELROLORLog, EventLogEntryType.Error)
        End If
    End Sub
#End Region

End Class
