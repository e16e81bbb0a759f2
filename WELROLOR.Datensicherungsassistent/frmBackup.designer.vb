<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackup))
        Me.pnlControl = New System.Windows.Forms.Panel
        Me.cmdEnd = New System.Windows.Forms.Button
        Me.cmdzurueck = New System.Windows.Forms.Button
        Me.cmdWeiter = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpWelcome = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.tpMandant = New System.Windows.Forms.TabPage
        Me.trView = New System.Windows.Forms.TreeView
        Me.imgTyp = New System.Windows.Forms.ImageList(Me.components)
        Me.imgState = New System.Windows.Forms.ImageList(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tpweiteres = New System.Windows.Forms.TabPage
        Me.lblzusaetzlicherspeicherbedarf = New System.Windows.Forms.Label
        Me.tvFolder = New System.Windows.Forms.TreeView
        Me.Label6 = New System.Windows.Forms.Label
        Me.tpSichernauf = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.rbWELROLOR = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.rbOptical = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.rbFTP = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.rbLaufwerk = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.tpSichernLaufwerk = New System.Windows.Forms.TabPage
        Me.cmdSearchSavePath = New System.Windows.Forms.Button
        Me.txtPfad = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.tsSichernFTP = New System.Windows.Forms.TabPage
        Me.cmdCheckFTP = New System.Windows.Forms.Button
        Me.cmdGetFTPFolders = New System.Windows.Forms.Button
        Me.txtFTPPath = New System.Windows.Forms.TextBox
        Me.txtFTPServer = New System.Windows.Forms.TextBox
        Me.txtFTPPW = New System.Windows.Forms.TextBox
        Me.txtFTPUser = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.tpSichernWELROLOR = New System.Windows.Forms.TabPage
        Me.cmdCheckWELROLORTresor = New System.Windows.Forms.Button
        Me.txtWELROLORTresorPW = New System.Windows.Forms.TextBox
        Me.txtWELROLORTresorBenutzer = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.tpCD = New System.Windows.Forms.TabPage
        Me.cmbRecorder = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.tpzusammenfassung = New System.Windows.Forms.TabPage
        Me.cmdSaveConfig = New System.Windows.Forms.Button
        Me.lblInfoZusammenfassung = New System.Windows.Forms.Label
        Me.lstZusammenfassung = New System.Windows.Forms.ListBox
        Me.tpstatus = New System.Windows.Forms.TabPage
        Me.prgBackup = New System.Windows.Forms.ProgressBar
        Me.gpProcessDB = New System.Windows.Forms.GroupBox
        Me.prgDBCopy = New System.Windows.Forms.ProgressBar
        Me.lbldbCopy = New System.Windows.Forms.Label
        Me.prgDBZip = New System.Windows.Forms.ProgressBar
        Me.lblDBZip = New System.Windows.Forms.Label
        Me.lblStateBackup = New System.Windows.Forms.Label
        Me.gpContent = New System.Windows.Forms.GroupBox
        Me.gpWait = New System.Windows.Forms.GroupBox
        Me.prgWait = New System.Windows.Forms.ProgressBar
        Me.lblWait = New System.Windows.Forms.Label
        Me.OFD = New System.Windows.Forms.OpenFileDialog
        Me.SFD = New System.Windows.Forms.SaveFileDialog
        Me.gpLogfile = New System.Windows.Forms.GroupBox
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.picSaver = New System.Windows.Forms.PictureBox
        Me.pnlControl.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpWelcome.SuspendLayout()
        Me.tpMandant.SuspendLayout()
        Me.tpweiteres.SuspendLayout()
        Me.tpSichernauf.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpSichernLaufwerk.SuspendLayout()
        Me.tsSichernFTP.SuspendLayout()
        Me.tpSichernWELROLOR.SuspendLayout()
        Me.tpCD.SuspendLayout()
        Me.tpzusammenfassung.SuspendLayout()
        Me.tpstatus.SuspendLayout()
        Me.gpProcessDB.SuspendLayout()
        Me.gpWait.SuspendLayout()
        Me.gpLogfile.SuspendLayout()
        CType(Me.picSaver, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlControl
        '
        Me.pnlControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlControl.Controls.Add(Me.cmdEnd)
        Me.pnlControl.Controls.Add(Me.cmdzurueck)
        Me.pnlControl.Controls.Add(Me.cmdWeiter)
        Me.pnlControl.Location = New System.Drawing.Point(1, 325)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(741, 30)
        Me.pnlControl.TabIndex = 1
        '
        'cmdEnd
        '
        Me.cmdEnd.Image = My.Resources.Resources.button_Close
        Me.cmdEnd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEnd.Location = New System.Drawing.Point(632, 4)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.Size = New System.Drawing.Size(99, 23)
        Me.cmdEnd.TabIndex = 2
        Me.cmdEnd.Text = "Beenden"
        Me.cmdEnd.UseVisualStyleBackColor = True
        '
        'cmdzurueck
        '
        Me.cmdzurueck.Location = New System.Drawing.Point(272, 3)
        Me.cmdzurueck.Name = "cmdzurueck"
        Me.cmdzurueck.Size = New System.Drawing.Size(75, 23)
        Me.cmdzurueck.TabIndex = 1
        Me.cmdzurueck.Text = "Zurück"
        Me.cmdzurueck.UseVisualStyleBackColor = True
        '
        'cmdWeiter
        '
        Me.cmdWeiter.Location = New System.Drawing.Point(353, 3)
        Me.cmdWeiter.Name = "cmdWeiter"
        Me.cmdWeiter.Size = New System.Drawing.Size(75, 23)
        Me.cmdWeiter.TabIndex = 0
        Me.cmdWeiter.Text = "Weiter"
        Me.cmdWeiter.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpWelcome)
        Me.TabControl1.Controls.Add(Me.tpMandant)
        Me.TabControl1.Controls.Add(Me.tpweiteres)
        Me.TabControl1.Controls.Add(Me.tpSichernauf)
        Me.TabControl1.Controls.Add(Me.tpSichernLaufwerk)
        Me.TabControl1.Controls.Add(Me.tsSichernFTP)
        Me.TabControl1.Controls.Add(Me.tpSichernWELROLOR)
        Me.TabControl1.Controls.Add(Me.tpCD)
        Me.TabControl1.Controls.Add(Me.tpzusammenfassung)
        Me.TabControl1.Controls.Add(Me.tpstatus)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(152, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(580, 309)
        Me.TabControl1.TabIndex = 2
        '
        'tpWelcome
        '
        Me.tpWelcome.Controls.Add(Me.Label1)
        Me.tpWelcome.Location = New System.Drawing.Point(4, 22)
        Me.tpWelcome.Name = "tpWelcome"
        Me.tpWelcome.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWelcome.Size = New System.Drawing.Size(572, 283)
        Me.tpWelcome.TabIndex = 0
        Me.tpWelcome.Text = "Wilkommen"
        Me.tpWelcome.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(524, 39)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Willkommen zum WELROLOR Data X5.Datensicherungsassistenten." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Der Datensiche" & _
            "rungsassistent hilft Ihnen, mit wenigen klicks, alle X5 Daten zu sichern und wiede" & _
            "rherzustellen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ""
        '
        'tpMandant
        '
        Me.tpMandant.Controls.Add(Me.trView)
        Me.tpMandant.Controls.Add(Me.Label5)
        Me.tpMandant.Controls.Add(Me.Label2)
        Me.tpMandant.Controls.Add(Me.Label4)
        Me.tpMandant.Controls.Add(Me.Label3)
        Me.tpMandant.Location = New System.Drawing.Point(4, 22)
        Me.tpMandant.Name = "tpMandant"
        Me.tpMandant.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMandant.Size = New System.Drawing.Size(572, 283)
        Me.tpMandant.TabIndex = 1
        Me.tpMandant.Text = "Mandantenwahl"
        Me.tpMandant.UseVisualStyleBackColor = True
        '
        'trView
        '
        Me.trView.CheckBoxes = True
        Me.trView.ImageIndex = 0
        Me.trView.ImageList = Me.imgTyp
        Me.trView.Location = New System.Drawing.Point(3, 34)
        Me.trView.Name = "trView"
        Me.trView.SelectedImageIndex = 0
        Me.trView.Size = New System.Drawing.Size(365, 232)
        Me.trView.StateImageList = Me.imgState
        Me.trView.TabIndex = 6
        '
        'imgTyp
        '
        Me.imgTyp.ImageStream = CType(resources.GetObject("imgTyp.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTyp.TransparentColor = System.Drawing.Color.White
        Me.imgTyp.Images.SetKeyName(0, "Mandant.bmp")
        Me.imgTyp.Images.SetKeyName(1, "Kartei.bmp")
        Me.imgTyp.Images.SetKeyName(2, "32Datenbank.ico")
        Me.imgTyp.Images.SetKeyName(3, "ordner32.jpg")
        Me.imgTyp.Images.SetKeyName(4, "laufwerk.bmp")
        '
        'imgState
        '
        Me.imgState.ImageStream = CType(resources.GetObject("imgState.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgState.TransparentColor = System.Drawing.Color.Transparent
        Me.imgState.Images.SetKeyName(0, "16_abbrechen_backWhite.jpg")
        Me.imgState.Images.SetKeyName(1, "16_OK_Gruen_backWhite.jpg")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(374, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(203, 97)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Wählen Sie einfach die Daten undMandanten aus, die Sie sichern möchten." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Daten" & _
            " mit Hacken werden gesichert, Daten mit einem X werden beim backup" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "unbeachtet." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(287, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Bitte wählen Sie die X5 Daten, welche Sie sichern möchten"
        '
        'Label4
        '
        Me.Label4.Image = My.Resources.Resources._16_abbrechen_backWhite
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label4.Location = New System.Drawing.Point(374, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(126, 18)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Wird nicht gesichert"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Image = My.Resources.Resources._16_OK_Gruen_backWhite
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label3.Location = New System.Drawing.Point(374, 141)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Wird gesichert"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tpweiteres
        '
        Me.tpweiteres.Controls.Add(Me.lblzusaetzlicherspeicherbedarf)
        Me.tpweiteres.Controls.Add(Me.tvFolder)
        Me.tpweiteres.Controls.Add(Me.Label6)
        Me.tpweiteres.Location = New System.Drawing.Point(4, 22)
        Me.tpweiteres.Name = "tpweiteres"
        Me.tpweiteres.Size = New System.Drawing.Size(572, 283)
        Me.tpweiteres.TabIndex = 2
        Me.tpweiteres.Text = "Weitere Ordner sichern"
        Me.tpweiteres.UseVisualStyleBackColor = True
        '
        'lblzusaetzlicherspeicherbedarf
        '
        Me.lblzusaetzlicherspeicherbedarf.AutoSize = True
        Me.lblzusaetzlicherspeicherbedarf.Location = New System.Drawing.Point(5, 286)
        Me.lblzusaetzlicherspeicherbedarf.Name = "lblzusaetzlicherspeicherbedarf"
        Me.lblzusaetzlicherspeicherbedarf.Size = New System.Drawing.Size(145, 13)
        Me.lblzusaetzlicherspeicherbedarf.TabIndex = 1
        Me.lblzusaetzlicherspeicherbedarf.Text = "Zusätzlicher Speicherbedarf: "
        '
        'tvFolder
        '
        Me.tvFolder.CheckBoxes = True
        Me.tvFolder.ImageIndex = 0
        Me.tvFolder.ImageList = Me.imgTyp
        Me.tvFolder.Location = New System.Drawing.Point(8, 66)
        Me.tvFolder.Name = "tvFolder"
        Me.tvFolder.SelectedImageIndex = 0
        Me.tvFolder.Size = New System.Drawing.Size(572, 214)
        Me.tvFolder.StateImageList = Me.imgState
        Me.tvFolder.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(573, 39)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Der Datensicherungassistent gibt Ihnen die Möglichkeit auch weitere Dateien zu si" & _
            "chern, geben Sie dazu einfach weitere Ordner an, die Sie sichern möchten!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Beachten Sie jedo" & _
            "ch Ihren speicherbedarf!"
        '
        'tpSichernauf
        '
        Me.tpSichernauf.Controls.Add(Me.GroupBox1)
        Me.tpSichernauf.Controls.Add(Me.Label7)
        Me.tpSichernauf.Location = New System.Drawing.Point(4, 22)
        Me.tpSichernauf.Name = "tpSichernauf"
        Me.tpSichernauf.Size = New System.Drawing.Size(572, 283)
        Me.tpSichernauf.TabIndex = 3
        Me.tpSichernauf.Text = "Ziel der Sicherung"
        Me.tpSichernauf.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.rbWELROLOR)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.rbOptical)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.rbFTP)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.rbLaufwerk)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(562, 248)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(251, 149)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(314, 78)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'rbWELROLOR
        '
        Me.rbWELROLOR.AutoSize = True
        Me.rbWELROLOR.Location = New System.Drawing.Point(232, 124)
        Me.rbWELROLOR.Name = "rbWELROLOR"
        Me.rbWELROLOR.Size = New System.Drawing.Size(155, 17)
        Me.rbWELROLOR.TabIndex = 6
        Me.rbWELROLOR.TabStop = True
        Me.rbWELROLOR.Tag = "3"
        Me.rbWELROLOR.Text = "WELROLOR Datentresor nutzen"
        Me.rbWELROLOR.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 150)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(135, 52)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Sichern Sie Ihre Daten auf:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-einer CD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-einer DVD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-einer Blue" & _
            " Ray Disc"
        '
        'rbOptical
        '
        Me.rbOptical.AutoSize = True
        Me.rbOptical.Location = New System.Drawing.Point(7, 125)
        Me.rbOptical.Name = "rbOptical"
        Me.rbOptical.Size = New System.Drawing.Size(200, 17)
        Me.rbOptical.TabIndex = 4
        Me.rbOptical.TabStop = True
        Me.rbOptical.Tag = "4"
        Me.rbOptical.Text = "Auf einem Optischen Medium sichern"
        Me.rbOptical.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(251, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(304, 65)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = resources.GetString("Label9.Text")
        '
        'rbFTP
        '
        Me.rbFTP.AutoSize = True
        Me.rbFTP.Location = New System.Drawing.Point(232, 19)
        Me.rbFTP.Name = "rbFTP"
        Me.rbFTP.Size = New System.Drawing.Size(166, 17)
        Me.rbFTP.TabIndex = 2
        Me.rbFTP.TabStop = True
        Me.rbFTP.Tag = "2"
        Me.rbFTP.Text = "Auf einem FTP Server sichern"
        Me.rbFTP.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(135, 52)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Sichern Sie Ihre Daten auf:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-einer Internen Festplatte " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-e" & _
            "inem USB Stick " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-einer Externen Festplatte"
        '
        'rbLaufwerk
        '
        Me.rbLaufwerk.AutoSize = True
        Me.rbLaufwerk.Checked = True
        Me.rbLaufwerk.Location = New System.Drawing.Point(7, 20)
        Me.rbLaufwerk.Name = "rbLaufwerk"
        Me.rbLaufwerk.Size = New System.Drawing.Size(156, 17)
        Me.rbLaufwerk.TabIndex = 0
        Me.rbLaufwerk.TabStop = True
        Me.rbLaufwerk.Tag = "1"
        Me.rbLaufwerk.Text = "Auf einem Laufwerk sichern"
        Me.rbLaufwerk.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(333, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Wählen Sie nun bitte wo der Sicherungssatz gespeichert werden soll." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tpSichernLaufwerk
        '
        Me.tpSichernLaufwerk.Controls.Add(Me.cmdSearchSavePath)
        Me.tpSichernLaufwerk.Controls.Add(Me.txtPfad)
        Me.tpSichernLaufwerk.Controls.Add(Me.Label13)
        Me.tpSichernLaufwerk.Controls.Add(Me.Label12)
        Me.tpSichernLaufwerk.Location = New System.Drawing.Point(4, 22)
        Me.tpSichernLaufwerk.Name = "tpSichernLaufwerk"
        Me.tpSichernLaufwerk.Size = New System.Drawing.Size(572, 283)
        Me.tpSichernLaufwerk.TabIndex = 5
        Me.tpSichernLaufwerk.Text = "Sichern auf Laufwerk"
        Me.tpSichernLaufwerk.UseVisualStyleBackColor = True
        '
        'cmdSearchSavePath
        '
        Me.cmdSearchSavePath.Location = New System.Drawing.Point(420, 126)
        Me.cmdSearchSavePath.Name = "cmdSearchSavePath"
        Me.cmdSearchSavePath.Size = New System.Drawing.Size(86, 23)
        Me.cmdSearchSavePath.TabIndex = 3
        Me.cmdSearchSavePath.Text = "Durchsuchen"
        Me.cmdSearchSavePath.UseVisualStyleBackColor = True
        '
        'txtPfad
        '
        Me.txtPfad.Location = New System.Drawing.Point(61, 128)
        Me.txtPfad.Name = "txtPfad"
        Me.txtPfad.Size = New System.Drawing.Size(353, 20)
        Me.txtPfad.TabIndex = 2
        Me.txtPfad.Text = "Bitte ein Ziel angeben ..."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 131)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Zielpfad:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(4, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(515, 52)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'tsSichernFTP
        '
        Me.tsSichernFTP.Controls.Add(Me.cmdCheckFTP)
        Me.tsSichernFTP.Controls.Add(Me.cmdGetFTPFolders)
        Me.tsSichernFTP.Controls.Add(Me.txtFTPPath)
        Me.tsSichernFTP.Controls.Add(Me.txtFTPServer)
        Me.tsSichernFTP.Controls.Add(Me.txtFTPPW)
        Me.tsSichernFTP.Controls.Add(Me.txtFTPUser)
        Me.tsSichernFTP.Controls.Add(Me.Label20)
        Me.tsSichernFTP.Controls.Add(Me.Label19)
        Me.tsSichernFTP.Controls.Add(Me.Label18)
        Me.tsSichernFTP.Controls.Add(Me.Label17)
        Me.tsSichernFTP.Controls.Add(Me.Label16)
        Me.tsSichernFTP.Location = New System.Drawing.Point(4, 22)
        Me.tsSichernFTP.Name = "tsSichernFTP"
        Me.tsSichernFTP.Size = New System.Drawing.Size(572, 283)
        Me.tsSichernFTP.TabIndex = 4
        Me.tsSichernFTP.Text = "Sichern auf FTP Server"
        Me.tsSichernFTP.UseVisualStyleBackColor = True
        '
        'cmdCheckFTP
        '
        Me.cmdCheckFTP.Location = New System.Drawing.Point(9, 130)
        Me.cmdCheckFTP.Name = "cmdCheckFTP"
        Me.cmdCheckFTP.Size = New System.Drawing.Size(118, 23)
        Me.cmdCheckFTP.TabIndex = 10
        Me.cmdCheckFTP.Text = "Verbindung prüfen"
        Me.cmdCheckFTP.UseVisualStyleBackColor = True
        '
        'cmdGetFTPFolders
        '
        Me.cmdGetFTPFolders.Enabled = False
        Me.cmdGetFTPFolders.Location = New System.Drawing.Point(455, 180)
        Me.cmdGetFTPFolders.Name = "cmdGetFTPFolders"
        Me.cmdGetFTPFolders.Size = New System.Drawing.Size(83, 23)
        Me.cmdGetFTPFolders.TabIndex = 9
        Me.cmdGetFTPFolders.Text = "Durchsuchen"
        Me.cmdGetFTPFolders.UseVisualStyleBackColor = True
        '
        'txtFTPPath
        '
        Me.txtFTPPath.Enabled = False
        Me.txtFTPPath.Location = New System.Drawing.Point(134, 184)
        Me.txtFTPPath.Name = "txtFTPPath"
        Me.txtFTPPath.Size = New System.Drawing.Size(314, 20)
        Me.txtFTPPath.TabIndex = 8
        '
        'txtFTPServer
        '
        Me.txtFTPServer.Location = New System.Drawing.Point(88, 67)
        Me.txtFTPServer.Name = "txtFTPServer"
        Me.txtFTPServer.Size = New System.Drawing.Size(364, 20)
        Me.txtFTPServer.TabIndex = 7
        '
        'txtFTPPW
        '
        Me.txtFTPPW.Location = New System.Drawing.Point(301, 99)
        Me.txtFTPPW.Name = "txtFTPPW"
        Me.txtFTPPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPPW.ShortcutsEnabled = False
        Me.txtFTPPW.Size = New System.Drawing.Size(151, 20)
        Me.txtFTPPW.TabIndex = 6
        '
        'txtFTPUser
        '
        Me.txtFTPUser.Location = New System.Drawing.Point(88, 99)
        Me.txtFTPUser.Name = "txtFTPUser"
        Me.txtFTPUser.Size = New System.Drawing.Size(151, 20)
        Me.txtFTPUser.TabIndex = 5
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 184)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(121, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Ordner des FTP Servers"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(245, 102)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Passwort"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(7, 102)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Benutzername"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 70)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(61, 13)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "FTP Server"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(4, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(566, 39)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Um auf einem FTP Server zu sichern, benötigen Sie den Namen des Servers, einem B" & _
            "enutzernamen und ein Passwort." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese " & _
            "Daten geben Sie bitte hier an."
        '
        'tpSichernWELROLOR
        '
        Me.tpSichernWELROLOR.Controls.Add(Me.cmdCheckWELROLORTresor)
        Me.tpSichernWELROLOR.Controls.Add(Me.txtWELROLORTresorPW)
        Me.tpSichernWELROLOR.Controls.Add(Me.txtWELROLORTresorBenutzer)
        Me.tpSichernWELROLOR.Controls.Add(Me.Label22)
        Me.tpSichernWELROLOR.Controls.Add(Me.Label23)
        Me.tpSichernWELROLOR.Controls.Add(Me.Label21)
        Me.tpSichernWELROLOR.Location = New System.Drawing.Point(4, 22)
        Me.tpSichernWELROLOR.Name = "tpSichernWELROLOR"
        Me.tpSichernWELROLOR.Size = New System.Drawing.Size(572, 283)
        Me.tpSichernWELROLOR.TabIndex = 6
        Me.tpSichernWELROLOR.Text = "Datentresor von WELROLOR Nutzen"
        Me.tpSichernWELROLOR.UseVisualStyleBackColor = True
        '
        'cmdCheckWELROLORTresor
        '
        Me.cmdCheckWELROLORTresor.Location = New System.Drawing.Point(12, 116)
        Me.cmdCheckWELROLORTresor.Name = "cmdCheckWELROLORTresor"
        Me.cmdCheckWELROLORTresor.Size = New System.Drawing.Size(118, 23)
        Me.cmdCheckWELROLORTresor.TabIndex = 11
        Me.cmdCheckWELROLORTresor.Text = "Logindaten prüfen"
        Me.cmdCheckWELROLORTresor.UseVisualStyleBackColor = True
        '
        'txtWELROLORTresorPW
        '
        Me.txtWELROLORTresorPW.Location = New System.Drawing.Point(303, 80)
        Me.txtWELROLORTresorPW.Name = "txtWELROLORTresorPW"
        Me.txtWELROLORTresorPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWELROLORTresorPW.ShortcutsEnabled = False
        Me.txtWELROLORTresorPW.Size = New System.Drawing.Size(151, 20)
        Me.txtWELROLORTresorPW.TabIndex = 10
        '
        'txtWELROLORTresorBenutzer
        '
        Me.txtWELROLORTresorBenutzer.Location = New System.Drawing.Point(90, 80)
        Me.txtWELROLORTresorBenutzer.Name = "txtWELROLORTresorBenutzer"
        Me.txtWELROLORTresorBenutzer.Size = New System.Drawing.Size(151, 20)
        Me.txtWELROLORTresorBenutzer.TabIndex = 9
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(247, 83)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 13)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "Passwort"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 83)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(75, 13)
        Me.Label23.TabIndex = 7
        Me.Label23.Text = "Benutzername"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 14)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(505, 26)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Wenn Sie den WELROLOR Datentresor nutzen, müssen Sie hier Ihren Benutzername und Ke" & _
            "nnwort eintragen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Den Rest der Datensicherung übernimmt der Datensicherungsassistent für" & _
            " Sie."
        '
        'tpCD
        '
        Me.tpCD.Controls.Add(Me.cmbRecorder)
        Me.tpCD.Controls.Add(Me.Label15)
        Me.tpCD.Controls.Add(Me.Label14)
        Me.tpCD.Location = New System.Drawing.Point(4, 22)
        Me.tpCD.Name = "tpCD"
        Me.tpCD.Size = New System.Drawing.Size(572, 283)
        Me.tpCD.TabIndex = 7
        Me.tpCD.Text = "Auf CD / DVD oder Blueray sichern"
        Me.tpCD.UseVisualStyleBackColor = True
        '
        'cmbRecorder
        '
        Me.cmbRecorder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbRecorder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecorder.FormattingEnabled = True
        Me.cmbRecorder.Location = New System.Drawing.Point(85, 60)
        Me.cmbRecorder.Name = "cmbRecorder"
        Me.cmbRecorder.Size = New System.Drawing.Size(288, 21)
        Me.cmbRecorder.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 63)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "CD Rekorder"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(7, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(342, 26)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Bitte wählen Sie nun den Recorder aus und starten den Brennvorgang," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "indem Sie auf ""w" & _
            "eiter"" klicken."
        '
        'tpzusammenfassung
        '
        Me.tpzusammenfassung.Controls.Add(Me.cmdSaveConfig)
        Me.tpzusammenfassung.Controls.Add(Me.lblInfoZusammenfassung)
        Me.tpzusammenfassung.Controls.Add(Me.lstZusammenfassung)
        Me.tpzusammenfassung.Location = New System.Drawing.Point(4, 22)
        Me.tpzusammenfassung.Name = "tpzusammenfassung"
        Me.tpzusammenfassung.Size = New System.Drawing.Size(572, 283)
        Me.tpzusammenfassung.TabIndex = 8
        Me.tpzusammenfassung.Text = "Zusammenfassung"
        Me.tpzusammenfassung.UseVisualStyleBackColor = True
        '
        'cmdSaveConfig
        '
        Me.cmdSaveConfig.Location = New System.Drawing.Point(421, 201)
        Me.cmdSaveConfig.Name = "cmdSaveConfig"
        Me.cmdSaveConfig.Size = New System.Drawing.Size(75, 23)
        Me.cmdSaveConfig.TabIndex = 2
        Me.cmdSaveConfig.Text = "Speichern"
        Me.cmdSaveConfig.UseVisualStyleBackColor = True
        '
        'lblInfoZusammenfassung
        '
        Me.lblInfoZusammenfassung.Location = New System.Drawing.Point(418, 16)
        Me.lblInfoZusammenfassung.Name = "lblInfoZusammenfassung"
        Me.lblInfoZusammenfassung.Size = New System.Drawing.Size(151, 175)
        Me.lblInfoZusammenfassung.TabIndex = 1
        Me.lblInfoZusammenfassung.Text = resources.GetString("lblInfoZusammenfassung.Text")
        '
        'lstZusammenfassung
        '
        Me.lstZusammenfassung.FormattingEnabled = True
        Me.lstZusammenfassung.Location = New System.Drawing.Point(4, 16)
        Me.lstZusammenfassung.Name = "lstZusammenfassung"
        Me.lstZusammenfassung.Size = New System.Drawing.Size(407, 251)
        Me.lstZusammenfassung.TabIndex = 0
        '
        'tpstatus
        '
        Me.tpstatus.Controls.Add(Me.prgBackup)
        Me.tpstatus.Controls.Add(Me.gpProcessDB)
        Me.tpstatus.Controls.Add(Me.lblStateBackup)
        Me.tpstatus.Location = New System.Drawing.Point(4, 22)
        Me.tpstatus.Name = "tpstatus"
        Me.tpstatus.Size = New System.Drawing.Size(572, 283)
        Me.tpstatus.TabIndex = 9
        Me.tpstatus.Text = "Sicherung läuft"
        Me.tpstatus.UseVisualStyleBackColor = True
        '
        'prgBackup
        '
        Me.prgBackup.Location = New System.Drawing.Point(12, 37)
        Me.prgBackup.Name = "prgBackup"
        Me.prgBackup.Size = New System.Drawing.Size(506, 23)
        Me.prgBackup.TabIndex = 5
        '
        'gpProcessDB
        '
        Me.gpProcessDB.Controls.Add(Me.prgDBCopy)
        Me.gpProcessDB.Controls.Add(Me.lbldbCopy)
        Me.gpProcessDB.Controls.Add(Me.prgDBZip)
        Me.gpProcessDB.Controls.Add(Me.lblDBZip)
        Me.gpProcessDB.Location = New System.Drawing.Point(12, 66)
        Me.gpProcessDB.Name = "gpProcessDB"
        Me.gpProcessDB.Size = New System.Drawing.Size(506, 118)
        Me.gpProcessDB.TabIndex = 6
        Me.gpProcessDB.TabStop = False
        Me.gpProcessDB.Text = "Sammeln der Datenbanken"
        '
        'prgDBCopy
        '
        Me.prgDBCopy.Location = New System.Drawing.Point(9, 35)
        Me.prgDBCopy.Name = "prgDBCopy"
        Me.prgDBCopy.Size = New System.Drawing.Size(491, 23)
        Me.prgDBCopy.TabIndex = 7
        '
        'lbldbCopy
        '
        Me.lbldbCopy.AutoSize = True
        Me.lbldbCopy.Location = New System.Drawing.Point(6, 19)
        Me.lbldbCopy.Name = "lbldbCopy"
        Me.lbldbCopy.Size = New System.Drawing.Size(176, 13)
        Me.lbldbCopy.TabIndex = 6
        Me.lbldbCopy.Text = "Zusammenfassen der Datenbanken"
        '
        'prgDBZip
        '
        Me.prgDBZip.Location = New System.Drawing.Point(9, 89)
        Me.prgDBZip.Name = "prgDBZip"
        Me.prgDBZip.Size = New System.Drawing.Size(491, 23)
        Me.prgDBZip.TabIndex = 5
        '
        'lblDBZip
        '
        Me.lblDBZip.AutoSize = True
        Me.lblDBZip.Location = New System.Drawing.Point(6, 71)
        Me.lblDBZip.Name = "lblDBZip"
        Me.lblDBZip.Size = New System.Drawing.Size(146, 13)
        Me.lblDBZip.TabIndex = 4
        Me.lblDBZip.Text = "Archivieren der Datenbanken"
        '
        'lblStateBackup
        '
        Me.lblStateBackup.AutoSize = True
        Me.lblStateBackup.Location = New System.Drawing.Point(9, 11)
        Me.lblStateBackup.Name = "lblStateBackup"
        Me.lblStateBackup.Size = New System.Drawing.Size(81, 13)
        Me.lblStateBackup.TabIndex = 4
        Me.lblStateBackup.Text = "Erstelle Backup"
        '
        'gpContent
        '
        Me.gpContent.Location = New System.Drawing.Point(152, 1)
        Me.gpContent.Name = "gpContent"
        Me.gpContent.Size = New System.Drawing.Size(580, 314)
        Me.gpContent.TabIndex = 4
        Me.gpContent.TabStop = False
        Me.gpContent.Text = "inhalt"
        '
        'gpWait
        '
        Me.gpWait.Controls.Add(Me.prgWait)
        Me.gpWait.Controls.Add(Me.lblWait)
        Me.gpWait.Location = New System.Drawing.Point(12, 213)
        Me.gpWait.Name = "gpWait"
        Me.gpWait.Size = New System.Drawing.Size(517, 63)
        Me.gpWait.TabIndex = 3
        Me.gpWait.TabStop = False
        Me.gpWait.Text = "Bitte warten"
        Me.gpWait.Visible = False
        '
        'prgWait
        '
        Me.prgWait.Location = New System.Drawing.Point(9, 33)
        Me.prgWait.Name = "prgWait"
        Me.prgWait.Size = New System.Drawing.Size(504, 23)
        Me.prgWait.TabIndex = 1
        '
        'lblWait
        '
        Me.lblWait.AutoSize = True
        Me.lblWait.Location = New System.Drawing.Point(6, 16)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(52, 13)
        Me.lblWait.TabIndex = 0
        Me.lblWait.Text = "statustext"
        '
        'OFD
        '
        Me.OFD.FileName = "Sicherung"
        Me.OFD.Title = "Auswahl des Pfades für die Sicherung"
        '
        'gpLogfile
        '
        Me.gpLogfile.Controls.Add(Me.lstLog)
        Me.gpLogfile.Location = New System.Drawing.Point(734, 12)
        Me.gpLogfile.Name = "gpLogfile"
        Me.gpLogfile.Size = New System.Drawing.Size(190, 150)
        Me.gpLogfile.TabIndex = 7
        Me.gpLogfile.TabStop = False
        Me.gpLogfile.Text = "Ereignis Log"
        '
        'lstLog
        '
        Me.lstLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(7, 16)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(177, 95)
        Me.lstLog.TabIndex = 0
        '
        'picSaver
        '
        Me.picSaver.BackgroundImage = My.Resources.Resources.Wizzard
        Me.picSaver.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picSaver.ErrorImage = Nothing
        Me.picSaver.InitialImage = Nothing
        Me.picSaver.Location = New System.Drawing.Point(1, 1)
        Me.picSaver.Name = "picSaver"
        Me.picSaver.Size = New System.Drawing.Size(145, 314)
        Me.picSaver.TabIndex = 3
        Me.picSaver.TabStop = False
        '
        'frmBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 355)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.gpLogfile)
        Me.Controls.Add(Me.gpWait)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.gpContent)
        Me.Controls.Add(Me.picSaver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmBackup"
        Me.Text = "WELROLOR Data X5.Datensicherungsassisten 2.0"
        Me.pnlControl.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpWelcome.ResumeLayout(False)
        Me.tpWelcome.PerformLayout()
        Me.tpMandant.ResumeLayout(False)
        Me.tpMandant.PerformLayout()
        Me.tpweiteres.ResumeLayout(False)
        Me.tpweiteres.PerformLayout()
        Me.tpSichernauf.ResumeLayout(False)
        Me.tpSichernauf.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpSichernLaufwerk.ResumeLayout(False)
        Me.tpSichernLaufwerk.PerformLayout()
        Me.tsSichernFTP.ResumeLayout(False)
        Me.tsSichernFTP.PerformLayout()
        Me.tpSichernWELROLOR.ResumeLayout(False)
        Me.tpSichernWELROLOR.PerformLayout()
        Me.tpCD.ResumeLayout(False)
        Me.tpCD.PerformLayout()
        Me.tpzusammenfassung.ResumeLayout(False)
        Me.tpstatus.ResumeLayout(False)
        Me.tpstatus.PerformLayout()
        Me.gpProcessDB.ResumeLayout(False)
        Me.gpProcessDB.PerformLayout()
        Me.gpWait.ResumeLayout(False)
        Me.gpWait.PerformLayout()
        Me.gpLogfile.ResumeLayout(False)
        CType(Me.picSaver, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpWelcome As System.Windows.Forms.TabPage
    Friend WithEvents tpMandant As System.Windows.Forms.TabPage
    Friend WithEvents tpweiteres As System.Windows.Forms.TabPage
    Friend WithEvents tpSichernauf As System.Windows.Forms.TabPage
    Friend WithEvents tsSichernFTP As System.Windows.Forms.TabPage
    Friend WithEvents tpSichernLaufwerk As System.Windows.Forms.TabPage
    Friend WithEvents tpSichernWELROLOR As System.Windows.Forms.TabPage
    Friend WithEvents tpCD As System.Windows.Forms.TabPage
    Friend WithEvents tpzusammenfassung As System.Windows.Forms.TabPage
    Friend WithEvents tpstatus As System.Windows.Forms.TabPage
    Friend WithEvents picSaver As System.Windows.Forms.PictureBox
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents cmdzurueck As System.Windows.Forms.Button
    Friend WithEvents cmdWeiter As System.Windows.Forms.Button
    Friend WithEvents gpContent As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gpWait As System.Windows.Forms.GroupBox
    Friend WithEvents prgWait As System.Windows.Forms.ProgressBar
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblzusaetzlicherspeicherbedarf As System.Windows.Forms.Label
    Friend WithEvents tvFolder As System.Windows.Forms.TreeView
    Friend WithEvents trView As System.Windows.Forms.TreeView
    Friend WithEvents imgTyp As System.Windows.Forms.ImageList
    Friend WithEvents imgState As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLaufwerk As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbFTP As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbWELROLOR As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rbOptical As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmdSearchSavePath As System.Windows.Forms.Button
    Friend WithEvents txtPfad As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lstZusammenfassung As System.Windows.Forms.ListBox
    Friend WithEvents lblInfoZusammenfassung As System.Windows.Forms.Label
    Friend WithEvents cmdSaveConfig As System.Windows.Forms.Button
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents gpProcessDB As System.Windows.Forms.GroupBox
    Friend WithEvents prgBackup As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStateBackup As System.Windows.Forms.Label
    Friend WithEvents prgDBZip As System.Windows.Forms.ProgressBar
    Friend WithEvents lblDBZip As System.Windows.Forms.Label
    Friend WithEvents prgDBCopy As System.Windows.Forms.ProgressBar
    Friend WithEvents lbldbCopy As System.Windows.Forms.Label
    Friend WithEvents gpLogfile As System.Windows.Forms.GroupBox
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents cmbRecorder As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtFTPServer As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPPW As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPUser As System.Windows.Forms.TextBox
    Friend WithEvents cmdCheckFTP As System.Windows.Forms.Button
    Friend WithEvents cmdGetFTPFolders As System.Windows.Forms.Button
    Friend WithEvents txtFTPPath As System.Windows.Forms.TextBox
    Friend WithEvents txtWELROLORTresorPW As System.Windows.Forms.TextBox
    Friend WithEvents txtWELROLORTresorBenutzer As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmdCheckWELROLORTresor As System.Windows.Forms.Button

End Class
