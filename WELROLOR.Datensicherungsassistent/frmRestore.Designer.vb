<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRestore
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblArchiv = New System.Windows.Forms.Label
        Me.lblArchivPfad = New System.Windows.Forms.Label
        Me.txtArchiv = New System.Windows.Forms.TextBox
        Me.cmdSearchArchiv = New System.Windows.Forms.Button
        Me.lblSicherungssaetze = New System.Windows.Forms.Label
        Me.lstSicherungssaetze = New System.Windows.Forms.CheckedListBox
        Me.chkWeitereOrdner = New System.Windows.Forms.CheckBox
        Me.lstWeitereOrdner = New System.Windows.Forms.ListBox
        Me.txtZielOrdner = New System.Windows.Forms.TextBox
        Me.cmdSearchZielOrdner = New System.Windows.Forms.Button
        Me.lblServerInfo = New System.Windows.Forms.Label
        Me.lblDBServer = New System.Windows.Forms.Label
        Me.txtDBServer = New System.Windows.Forms.TextBox
        Me.lblDBUser = New System.Windows.Forms.Label
        Me.txtDBUser = New System.Windows.Forms.TextBox
        Me.lblDBPasswort = New System.Windows.Forms.Label
        Me.txtDBPasswort = New System.Windows.Forms.TextBox
        Me.lblNetzlaufwerk = New System.Windows.Forms.Label
        Me.txtNetzlaufwerk = New System.Windows.Forms.TextBox
        Me.chkAutoClient = New System.Windows.Forms.CheckBox
        Me.lblUSBPfad = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.prgRestore = New System.Windows.Forms.ProgressBar
        Me.lblZip = New System.Windows.Forms.Label
        Me.prgZip = New System.Windows.Forms.ProgressBar
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.gpArchiv = New System.Windows.Forms.GroupBox
        Me.gpSicherungssaetze = New System.Windows.Forms.GroupBox
        Me.gpServer = New System.Windows.Forms.GroupBox
        Me.gpOptionen = New System.Windows.Forms.GroupBox
        Me.gpStatus = New System.Windows.Forms.GroupBox
        Me.gpLogfile = New System.Windows.Forms.GroupBox
        Me.cmdEnd = New System.Windows.Forms.Button
        Me.cmdzurueck = New System.Windows.Forms.Button
        Me.cmdWeiter = New System.Windows.Forms.Button
        Me.pnlControl = New System.Windows.Forms.Panel
        Me.picSaver = New System.Windows.Forms.PictureBox
        Me.OFD = New System.Windows.Forms.OpenFileDialog
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlControl.SuspendLayout()
        Me.gpArchiv.SuspendLayout()
        Me.gpSicherungssaetze.SuspendLayout()
        Me.gpServer.SuspendLayout()
        Me.gpOptionen.SuspendLayout()
        Me.gpStatus.SuspendLayout()
        Me.gpLogfile.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblArchiv
        '
        Me.lblArchiv.Location = New System.Drawing.Point(6, 20)
        Me.lblArchiv.Size = New System.Drawing.Size(560, 40)
        Me.lblArchiv.Text = "Bitte wählen Sie die Datensicherung (das Sicherungsarchiv), die wiederhergestellt werden soll." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das Archiv wird geprüft und die enthaltenen Sicherungssätze werden angezeigt."
        Me.lblArchiv.Name = "lblArchiv"
        '
        'lblArchivPfad
        '
        Me.lblArchivPfad.AutoSize = True
        Me.lblArchivPfad.Location = New System.Drawing.Point(6, 75)
        Me.lblArchivPfad.Text = "Sicherungsarchiv:"
        Me.lblArchivPfad.Name = "lblArchivPfad"
        '
        'txtArchiv
        '
        Me.txtArchiv.Location = New System.Drawing.Point(6, 92)
        Me.txtArchiv.Size = New System.Drawing.Size(460, 20)
        Me.txtArchiv.TabIndex = 0
        Me.txtArchiv.Name = "txtArchiv"
        '
        'cmdSearchArchiv
        '
        Me.cmdSearchArchiv.Location = New System.Drawing.Point(472, 90)
        Me.cmdSearchArchiv.Size = New System.Drawing.Size(94, 23)
        Me.cmdSearchArchiv.TabIndex = 1
        Me.cmdSearchArchiv.Text = "Durchsuchen"
        Me.cmdSearchArchiv.UseVisualStyleBackColor = True
        Me.cmdSearchArchiv.Name = "cmdSearchArchiv"
        '
        'lblSicherungssaetze
        '
        Me.lblSicherungssaetze.Location = New System.Drawing.Point(6, 20)
        Me.lblSicherungssaetze.Size = New System.Drawing.Size(560, 30)
        Me.lblSicherungssaetze.Text = "Folgende Mandanten sind in der Datensicherung enthalten. Wählen Sie die Mandanten, die wiederhergestellt werden sollen."
        Me.lblSicherungssaetze.Name = "lblSicherungssaetze"
        '
        'lstSicherungssaetze
        '
        Me.lstSicherungssaetze.CheckOnClick = True
        Me.lstSicherungssaetze.FormattingEnabled = True
        Me.lstSicherungssaetze.Location = New System.Drawing.Point(6, 53)
        Me.lstSicherungssaetze.Size = New System.Drawing.Size(560, 94)
        Me.lstSicherungssaetze.TabIndex = 0
        Me.lstSicherungssaetze.Name = "lstSicherungssaetze"
        '
        'chkWeitereOrdner
        '
        Me.chkWeitereOrdner.AutoSize = True
        Me.chkWeitereOrdner.Enabled = False
        Me.chkWeitereOrdner.Location = New System.Drawing.Point(6, 155)
        Me.chkWeitereOrdner.TabIndex = 1
        Me.chkWeitereOrdner.Text = "Weitere Ordner der Sicherung wiederherstellen nach:"
        Me.chkWeitereOrdner.UseVisualStyleBackColor = True
        Me.chkWeitereOrdner.Name = "chkWeitereOrdner"
        '
        'lstWeitereOrdner
        '
        Me.lstWeitereOrdner.FormattingEnabled = True
        Me.lstWeitereOrdner.Location = New System.Drawing.Point(6, 178)
        Me.lstWeitereOrdner.Size = New System.Drawing.Size(560, 56)
        Me.lstWeitereOrdner.TabIndex = 2
        Me.lstWeitereOrdner.Name = "lstWeitereOrdner"
        '
        'txtZielOrdner
        '
        Me.txtZielOrdner.Enabled = False
        Me.txtZielOrdner.Location = New System.Drawing.Point(6, 242)
        Me.txtZielOrdner.Size = New System.Drawing.Size(460, 20)
        Me.txtZielOrdner.TabIndex = 3
        Me.txtZielOrdner.Name = "txtZielOrdner"
        '
        'cmdSearchZielOrdner
        '
        Me.cmdSearchZielOrdner.Enabled = False
        Me.cmdSearchZielOrdner.Location = New System.Drawing.Point(472, 240)
        Me.cmdSearchZielOrdner.Size = New System.Drawing.Size(94, 23)
        Me.cmdSearchZielOrdner.TabIndex = 4
        Me.cmdSearchZielOrdner.Text = "Durchsuchen"
        Me.cmdSearchZielOrdner.UseVisualStyleBackColor = True
        Me.cmdSearchZielOrdner.Name = "cmdSearchZielOrdner"
        '
        'lblServerInfo
        '
        Me.lblServerInfo.Location = New System.Drawing.Point(6, 20)
        Me.lblServerInfo.Size = New System.Drawing.Size(560, 40)
        Me.lblServerInfo.Text = "Geben Sie den Datenbankserver an, auf dem die Mandanten wiederhergestellt werden, und die Anmeldung dafür. Die Anmeldung wird geprüft, bevor es weitergeht."
        Me.lblServerInfo.Name = "lblServerInfo"
        '
        'lblDBServer
        '
        Me.lblDBServer.AutoSize = True
        Me.lblDBServer.Location = New System.Drawing.Point(6, 73)
        Me.lblDBServer.Text = "Server"
        Me.lblDBServer.Name = "lblDBServer"
        '
        'txtDBServer
        '
        Me.txtDBServer.Location = New System.Drawing.Point(120, 70)
        Me.txtDBServer.Size = New System.Drawing.Size(300, 20)
        Me.txtDBServer.TabIndex = 12
        Me.txtDBServer.Text = "localhost"
        Me.txtDBServer.Name = "txtDBServer"
        '
        'lblDBUser
        '
        Me.lblDBUser.AutoSize = True
        Me.lblDBUser.Location = New System.Drawing.Point(6, 103)
        Me.lblDBUser.Text = "Benutzername"
        Me.lblDBUser.Name = "lblDBUser"
        '
        'txtDBUser
        '
        Me.txtDBUser.Location = New System.Drawing.Point(120, 100)
        Me.txtDBUser.Size = New System.Drawing.Size(300, 20)
        Me.txtDBUser.TabIndex = 14
        Me.txtDBUser.Name = "txtDBUser"
        '
        'lblDBPasswort
        '
        Me.lblDBPasswort.AutoSize = True
        Me.lblDBPasswort.Location = New System.Drawing.Point(6, 133)
        Me.lblDBPasswort.Text = "Passwort"
        Me.lblDBPasswort.Name = "lblDBPasswort"
        '
        'txtDBPasswort
        '
        Me.txtDBPasswort.Location = New System.Drawing.Point(120, 130)
        Me.txtDBPasswort.Size = New System.Drawing.Size(300, 20)
        Me.txtDBPasswort.TabIndex = 16
        Me.txtDBPasswort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBPasswort.Name = "txtDBPasswort"
        '
        'lblNetzlaufwerk
        '
        Me.lblNetzlaufwerk.AutoSize = True
        Me.lblNetzlaufwerk.Location = New System.Drawing.Point(6, 28)
        Me.lblNetzlaufwerk.Text = "Laufwerksbuchstabe des Netzlaufwerks für die X5 Dokumente:"
        Me.lblNetzlaufwerk.Name = "lblNetzlaufwerk"
        '
        'txtNetzlaufwerk
        '
        Me.txtNetzlaufwerk.Location = New System.Drawing.Point(340, 25)
        Me.txtNetzlaufwerk.MaxLength = 1
        Me.txtNetzlaufwerk.Size = New System.Drawing.Size(30, 20)
        Me.txtNetzlaufwerk.TabIndex = 0
        Me.txtNetzlaufwerk.Name = "txtNetzlaufwerk"
        '
        'chkAutoClient
        '
        Me.chkAutoClient.AutoSize = True
        Me.chkAutoClient.Location = New System.Drawing.Point(6, 60)
        Me.chkAutoClient.TabIndex = 1
        Me.chkAutoClient.Text = "X5 Client Konfiguration automatisch auf einem USB-Stick erstellen"
        Me.chkAutoClient.UseVisualStyleBackColor = True
        Me.chkAutoClient.Name = "chkAutoClient"
        '
        'lblUSBPfad
        '
        Me.lblUSBPfad.AutoSize = True
        Me.lblUSBPfad.Location = New System.Drawing.Point(24, 85)
        Me.lblUSBPfad.Text = ""
        Me.lblUSBPfad.Name = "lblUSBPfad"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(6, 30)
        Me.lblStatus.Size = New System.Drawing.Size(560, 30)
        Me.lblStatus.Text = "Starte Wiederherstellung"
        Me.lblStatus.Name = "lblStatus"
        '
        'prgRestore
        '
        Me.prgRestore.Location = New System.Drawing.Point(6, 63)
        Me.prgRestore.Size = New System.Drawing.Size(560, 23)
        Me.prgRestore.Name = "prgRestore"
        '
        'lblZip
        '
        Me.lblZip.Location = New System.Drawing.Point(6, 100)
        Me.lblZip.Size = New System.Drawing.Size(560, 30)
        Me.lblZip.Text = ""
        Me.lblZip.Name = "lblZip"
        '
        'prgZip
        '
        Me.prgZip.Location = New System.Drawing.Point(6, 133)
        Me.prgZip.Size = New System.Drawing.Size(560, 23)
        Me.prgZip.Name = "prgZip"
        '
        'lstLog
        '
        Me.lstLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.Location = New System.Drawing.Point(7, 16)
        Me.lstLog.Size = New System.Drawing.Size(560, 277)
        Me.lstLog.Name = "lstLog"
        '
        'gpArchiv
        '
        Me.gpArchiv.Location = New System.Drawing.Point(152, 1)
        Me.gpArchiv.Size = New System.Drawing.Size(580, 314)
        Me.gpArchiv.TabStop = False
        Me.gpArchiv.Text = "Sicherungsarchiv wählen"
        Me.gpArchiv.Name = "gpArchiv"
        Me.gpArchiv.Controls.Add(Me.lblArchiv)
        Me.gpArchiv.Controls.Add(Me.lblArchivPfad)
        Me.gpArchiv.Controls.Add(Me.txtArchiv)
        Me.gpArchiv.Controls.Add(Me.cmdSearchArchiv)
        '
        'gpSicherungssaetze
        '
        Me.gpSicherungssaetze.Location = New System.Drawing.Point(152, 1)
        Me.gpSicherungssaetze.Size = New System.Drawing.Size(580, 314)
        Me.gpSicherungssaetze.TabStop = False
        Me.gpSicherungssaetze.Text = "Sicherungssätze wählen"
        Me.gpSicherungssaetze.Name = "gpSicherungssaetze"
        Me.gpSicherungssaetze.Controls.Add(Me.lblSicherungssaetze)
        Me.gpSicherungssaetze.Controls.Add(Me.lstSicherungssaetze)
        Me.gpSicherungssaetze.Controls.Add(Me.chkWeitereOrdner)
        Me.gpSicherungssaetze.Controls.Add(Me.lstWeitereOrdner)
        Me.gpSicherungssaetze.Controls.Add(Me.txtZielOrdner)
        Me.gpSicherungssaetze.Controls.Add(Me.cmdSearchZielOrdner)
        '
        'gpServer
        '
        Me.gpServer.Location = New System.Drawing.Point(152, 1)
        Me.gpServer.Size = New System.Drawing.Size(580, 314)
        Me.gpServer.TabStop = False
        Me.gpServer.Text = "Datenbankserver"
        Me.gpServer.Name = "gpServer"
        Me.gpServer.Controls.Add(Me.lblServerInfo)
        Me.gpServer.Controls.Add(Me.lblDBServer)
        Me.gpServer.Controls.Add(Me.txtDBServer)
        Me.gpServer.Controls.Add(Me.lblDBUser)
        Me.gpServer.Controls.Add(Me.txtDBUser)
        Me.gpServer.Controls.Add(Me.lblDBPasswort)
        Me.gpServer.Controls.Add(Me.txtDBPasswort)
        '
        'gpOptionen
        '
        Me.gpOptionen.Location = New System.Drawing.Point(152, 1)
        Me.gpOptionen.Size = New System.Drawing.Size(580, 314)
        Me.gpOptionen.TabStop = False
        Me.gpOptionen.Text = "Optionen der Wiederherstellung"
        Me.gpOptionen.Name = "gpOptionen"
        Me.gpOptionen.Controls.Add(Me.lblNetzlaufwerk)
        Me.gpOptionen.Controls.Add(Me.txtNetzlaufwerk)
        Me.gpOptionen.Controls.Add(Me.chkAutoClient)
        Me.gpOptionen.Controls.Add(Me.lblUSBPfad)
        '
        'gpStatus
        '
        Me.gpStatus.Location = New System.Drawing.Point(152, 1)
        Me.gpStatus.Size = New System.Drawing.Size(580, 314)
        Me.gpStatus.TabStop = False
        Me.gpStatus.Text = "Wiederherstellung läuft"
        Me.gpStatus.Name = "gpStatus"
        Me.gpStatus.Controls.Add(Me.lblStatus)
        Me.gpStatus.Controls.Add(Me.prgRestore)
        Me.gpStatus.Controls.Add(Me.lblZip)
        Me.gpStatus.Controls.Add(Me.prgZip)
        '
        'gpLogfile
        '
        Me.gpLogfile.Location = New System.Drawing.Point(152, 1)
        Me.gpLogfile.Size = New System.Drawing.Size(580, 314)
        Me.gpLogfile.TabStop = False
        Me.gpLogfile.Text = "Ereignis Log"
        Me.gpLogfile.Name = "gpLogfile"
        Me.gpLogfile.Controls.Add(Me.lstLog)
        '
        'cmdEnd
        '
        Me.cmdEnd.Location = New System.Drawing.Point(632, 4)
        Me.cmdEnd.Size = New System.Drawing.Size(99, 23)
        Me.cmdEnd.TabIndex = 2
        Me.cmdEnd.Text = "Beenden"
        Me.cmdEnd.UseVisualStyleBackColor = True
        Me.cmdEnd.Name = "cmdEnd"
        '
        'cmdzurueck
        '
        Me.cmdzurueck.Location = New System.Drawing.Point(272, 3)
        Me.cmdzurueck.Size = New System.Drawing.Size(75, 23)
        Me.cmdzurueck.TabIndex = 1
        Me.cmdzurueck.Text = "Zurück"
        Me.cmdzurueck.UseVisualStyleBackColor = True
        Me.cmdzurueck.Name = "cmdzurueck"
        '
        'cmdWeiter
        '
        Me.cmdWeiter.Location = New System.Drawing.Point(353, 3)
        Me.cmdWeiter.Size = New System.Drawing.Size(75, 23)
        Me.cmdWeiter.TabIndex = 0
        Me.cmdWeiter.Text = "Weiter"
        Me.cmdWeiter.UseVisualStyleBackColor = True
        Me.cmdWeiter.Name = "cmdWeiter"
        '
        'pnlControl
        '
        Me.pnlControl.Location = New System.Drawing.Point(1, 325)
        Me.pnlControl.Size = New System.Drawing.Size(741, 30)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Controls.Add(Me.cmdEnd)
        Me.pnlControl.Controls.Add(Me.cmdzurueck)
        Me.pnlControl.Controls.Add(Me.cmdWeiter)
        '
        'picSaver
        '
        Me.picSaver.BackgroundImage = My.Resources.Resources.Wizzard
        Me.picSaver.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picSaver.Location = New System.Drawing.Point(1, 1)
        Me.picSaver.Size = New System.Drawing.Size(145, 314)
        Me.picSaver.TabStop = False
        Me.picSaver.Name = "picSaver"
        '
        'OFD
        '
        Me.OFD.Filter = "Sicherungsarchiv (*.zip)|*.zip|Alle Dateien (*.*)|*.*"
        Me.OFD.Title = "Auswahl des Sicherungsarchivs"
        '
        'FBD
        '
        Me.FBD.Description = "Ordner für die weiteren Ordner der Sicherung"
        '
        'frmRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 355)
        Me.Controls.Add(Me.gpArchiv)
        Me.Controls.Add(Me.gpSicherungssaetze)
        Me.Controls.Add(Me.gpServer)
        Me.Controls.Add(Me.gpOptionen)
        Me.Controls.Add(Me.gpStatus)
        Me.Controls.Add(Me.gpLogfile)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.picSaver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmRestore"
        Me.Text = "WELROLOR Data X5.Datenrücksicherung"
        Me.pnlControl.ResumeLayout(False)
        Me.gpArchiv.ResumeLayout(False)
        Me.gpArchiv.PerformLayout()
        Me.gpSicherungssaetze.ResumeLayout(False)
        Me.gpSicherungssaetze.PerformLayout()
        Me.gpServer.ResumeLayout(False)
        Me.gpServer.PerformLayout()
        Me.gpOptionen.ResumeLayout(False)
        Me.gpOptionen.PerformLayout()
        Me.gpStatus.ResumeLayout(False)
        Me.gpStatus.PerformLayout()
        Me.gpLogfile.ResumeLayout(False)
        Me.gpLogfile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblArchiv As System.Windows.Forms.Label
    Friend WithEvents lblArchivPfad As System.Windows.Forms.Label
    Friend WithEvents txtArchiv As System.Windows.Forms.TextBox
    Friend WithEvents cmdSearchArchiv As System.Windows.Forms.Button
    Friend WithEvents lblSicherungssaetze As System.Windows.Forms.Label
    Friend WithEvents lstSicherungssaetze As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkWeitereOrdner As System.Windows.Forms.CheckBox
    Friend WithEvents lstWeitereOrdner As System.Windows.Forms.ListBox
    Friend WithEvents txtZielOrdner As System.Windows.Forms.TextBox
    Friend WithEvents cmdSearchZielOrdner As System.Windows.Forms.Button
    Friend WithEvents lblServerInfo As System.Windows.Forms.Label
    Friend WithEvents lblDBServer As System.Windows.Forms.Label
    Friend WithEvents txtDBServer As System.Windows.Forms.TextBox
    Friend WithEvents lblDBUser As System.Windows.Forms.Label
    Friend WithEvents txtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents lblDBPasswort As System.Windows.Forms.Label
    Friend WithEvents txtDBPasswort As System.Windows.Forms.TextBox
    Friend WithEvents lblNetzlaufwerk As System.Windows.Forms.Label
    Friend WithEvents txtNetzlaufwerk As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoClient As System.Windows.Forms.CheckBox
    Friend WithEvents lblUSBPfad As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents prgRestore As System.Windows.Forms.ProgressBar
    Friend WithEvents lblZip As System.Windows.Forms.Label
    Friend WithEvents prgZip As System.Windows.Forms.ProgressBar
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents gpArchiv As System.Windows.Forms.GroupBox
    Friend WithEvents gpSicherungssaetze As System.Windows.Forms.GroupBox
    Friend WithEvents gpServer As System.Windows.Forms.GroupBox
    Friend WithEvents gpOptionen As System.Windows.Forms.GroupBox
    Friend WithEvents gpStatus As System.Windows.Forms.GroupBox
    Friend WithEvents gpLogfile As System.Windows.Forms.GroupBox
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents cmdzurueck As System.Windows.Forms.Button
    Friend WithEvents cmdWeiter As System.Windows.Forms.Button
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents picSaver As System.Windows.Forms.PictureBox
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog

End Class
