<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmError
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
        Me.pnlinfo = New System.Windows.Forms.Panel()
        Me.lblExe = New System.Windows.Forms.Label()
        Me.lblmodul = New System.Windows.Forms.Label()
        Me.lblErrNr = New System.Windows.Forms.Label()
        Me.lblFunktion = New System.Windows.Forms.Label()
        Me.pnlLink = New System.Windows.Forms.Panel()
        Me.lblLink = New System.Windows.Forms.LinkLabel()
        Me.pnlerr = New System.Windows.Forms.Panel()
        Me.txtErr = New System.Windows.Forms.TextBox()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.cmdsendData = New System.Windows.Forms.Button()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlwait = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlinfo.SuspendLayout()
        Me.pnlLink.SuspendLayout()
        Me.pnlerr.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.pnlHead.SuspendLayout()
        Me.pnlwait.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlinfo
        '
        Me.pnlinfo.Controls.Add(Me.lblExe)
        Me.pnlinfo.Controls.Add(Me.lblmodul)
        Me.pnlinfo.Controls.Add(Me.lblErrNr)
        Me.pnlinfo.Controls.Add(Me.lblFunktion)
        Me.pnlinfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlinfo.Location = New System.Drawing.Point(0, 155)
        Me.pnlinfo.Name = "pnlinfo"
        Me.pnlinfo.Size = New System.Drawing.Size(644, 95)
        Me.pnlinfo.TabIndex = 9
        '
        'lblExe
        '
        Me.lblExe.AutoSize = True
        Me.lblExe.Location = New System.Drawing.Point(8, 71)
        Me.lblExe.Name = "lblExe"
        Me.lblExe.Size = New System.Drawing.Size(35, 13)
        Me.lblExe.TabIndex = 3
        Me.lblExe.Text = "lblExe"
        '
        'lblmodul
        '
        Me.lblmodul.AutoSize = True
        Me.lblmodul.Location = New System.Drawing.Point(8, 51)
        Me.lblmodul.Name = "lblmodul"
        Me.lblmodul.Size = New System.Drawing.Size(45, 13)
        Me.lblmodul.TabIndex = 2
        Me.lblmodul.Text = "lblmodul"
        '
        'lblErrNr
        '
        Me.lblErrNr.AutoSize = True
        Me.lblErrNr.Location = New System.Drawing.Point(8, 11)
        Me.lblErrNr.Name = "lblErrNr"
        Me.lblErrNr.Size = New System.Drawing.Size(41, 13)
        Me.lblErrNr.TabIndex = 1
        Me.lblErrNr.Text = "lblErrNr"
        '
        'lblFunktion
        '
        Me.lblFunktion.AutoSize = True
        Me.lblFunktion.Location = New System.Drawing.Point(8, 31)
        Me.lblFunktion.Name = "lblFunktion"
        Me.lblFunktion.Size = New System.Drawing.Size(45, 13)
        Me.lblFunktion.TabIndex = 0
        Me.lblFunktion.Text = "funktion"
        '
        'pnlLink
        '
        Me.pnlLink.Controls.Add(Me.lblLink)
        Me.pnlLink.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLink.Location = New System.Drawing.Point(0, 250)
        Me.pnlLink.Name = "pnlLink"
        Me.pnlLink.Size = New System.Drawing.Size(644, 16)
        Me.pnlLink.TabIndex = 8
        '
        'lblLink
        '
        Me.lblLink.AutoSize = True
        Me.lblLink.Location = New System.Drawing.Point(0, 0)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(59, 13)
        Me.lblLink.TabIndex = 0
        Me.lblLink.TabStop = True
        Me.lblLink.Text = "LinkLabel1"
        '
        'pnlerr
        '
        Me.pnlerr.Controls.Add(Me.txtErr)
        Me.pnlerr.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlerr.Location = New System.Drawing.Point(0, 39)
        Me.pnlerr.Name = "pnlerr"
        Me.pnlerr.Size = New System.Drawing.Size(644, 65)
        Me.pnlerr.TabIndex = 7
        '
        'txtErr
        '
        Me.txtErr.AcceptsReturn = True
        Me.txtErr.BackColor = System.Drawing.SystemColors.Control
        Me.txtErr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtErr.Location = New System.Drawing.Point(0, 0)
        Me.txtErr.Multiline = True
        Me.txtErr.Name = "txtErr"
        Me.txtErr.Size = New System.Drawing.Size(644, 65)
        Me.txtErr.TabIndex = 3
        '
        'pnlControls
        '
        Me.pnlControls.Controls.Add(Me.cmdsendData)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControls.Location = New System.Drawing.Point(0, 266)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(644, 34)
        Me.pnlControls.TabIndex = 6
        '
        'cmdsendData
        '
        Me.cmdsendData.Location = New System.Drawing.Point(552, 6)
        Me.cmdsendData.Name = "cmdsendData"
        Me.cmdsendData.Size = New System.Drawing.Size(89, 23)
        Me.cmdsendData.TabIndex = 0
        Me.cmdsendData.Text = "Fehler senden"
        Me.cmdsendData.UseVisualStyleBackColor = True
        '
        'pnlHead
        '
        Me.pnlHead.BackColor = System.Drawing.Color.White
        Me.pnlHead.Controls.Add(Me.lblHeader)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(644, 39)
        Me.pnlHead.TabIndex = 5
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(36, 7)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(60, 20)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Fehler"
        '
        'pnlwait
        '
        Me.pnlwait.Controls.Add(Me.ProgressBar1)
        Me.pnlwait.Controls.Add(Me.Label1)
        Me.pnlwait.Location = New System.Drawing.Point(3, 154)
        Me.pnlwait.Name = "pnlwait"
        Me.pnlwait.Size = New System.Drawing.Size(629, 31)
        Me.pnlwait.TabIndex = 10
        Me.pnlwait.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(207, 8)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(410, 20)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 1
        Me.ProgressBar1.Value = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bitte warten, Daten werden gesendet..."
        '
        'frmError
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlwait)
        Me.Controls.Add(Me.pnlinfo)
        Me.Controls.Add(Me.pnlLink)
        Me.Controls.Add(Me.pnlerr)
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.pnlHead)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmError"
        Me.Text = "Ein Fehler ist aufgetreten"
        Me.pnlinfo.ResumeLayout(False)
        Me.pnlinfo.PerformLayout()
        Me.pnlLink.ResumeLayout(False)
        Me.pnlLink.PerformLayout()
        Me.pnlerr.ResumeLayout(False)
        Me.pnlerr.PerformLayout()
        Me.pnlControls.ResumeLayout(False)
        Me.pnlHead.ResumeLayout(False)
        Me.pnlHead.PerformLayout()
        Me.pnlwait.ResumeLayout(False)
        Me.pnlwait.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlinfo As System.Windows.Forms.Panel
    Friend WithEvents lblExe As System.Windows.Forms.Label
    Friend WithEvents lblmodul As System.Windows.Forms.Label
    Friend WithEvents lblErrNr As System.Windows.Forms.Label
    Friend WithEvents lblFunktion As System.Windows.Forms.Label
    Friend WithEvents pnlLink As System.Windows.Forms.Panel
    Friend WithEvents lblLink As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlerr As System.Windows.Forms.Panel
    Friend WithEvents txtErr As System.Windows.Forms.TextBox
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmdsendData As System.Windows.Forms.Button
    Friend WithEvents pnlwait As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
