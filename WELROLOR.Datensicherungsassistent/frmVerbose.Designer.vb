<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerbose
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerbose))
        Me.prgstat1 = New System.Windows.Forms.ProgressBar()
        Me.prgstat2 = New System.Windows.Forms.ProgressBar()
        Me.lblStat1 = New System.Windows.Forms.Label()
        Me.lblstat2 = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'prgstat1
        '
        Me.prgstat1.Location = New System.Drawing.Point(0, 32)
        Me.prgstat1.Name = "prgstat1"
        Me.prgstat1.Size = New System.Drawing.Size(290, 23)
        Me.prgstat1.TabIndex = 0
        '
        'prgstat2
        '
        Me.prgstat2.Location = New System.Drawing.Point(0, 72)
        Me.prgstat2.Name = "prgstat2"
        Me.prgstat2.Size = New System.Drawing.Size(290, 23)
        Me.prgstat2.TabIndex = 1
        '
        'lblStat1
        '
        Me.lblStat1.AutoSize = True
        Me.lblStat1.Location = New System.Drawing.Point(0, 13)
        Me.lblStat1.Name = "lblStat1"
        Me.lblStat1.Size = New System.Drawing.Size(39, 13)
        Me.lblStat1.TabIndex = 2
        Me.lblStat1.Text = "Label1"
        '
        'lblstat2
        '
        Me.lblstat2.AutoSize = True
        Me.lblstat2.Location = New System.Drawing.Point(0, 58)
        Me.lblstat2.Name = "lblstat2"
        Me.lblstat2.Size = New System.Drawing.Size(39, 13)
        Me.lblstat2.TabIndex = 3
        Me.lblstat2.Text = "Label1"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "WELROLOR X5.Datensicherung"
        Me.NotifyIcon1.Visible = True
        '
        'frmVerbose
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(293, 98)
        Me.Controls.Add(Me.lblstat2)
        Me.Controls.Add(Me.lblStat1)
        Me.Controls.Add(Me.prgstat2)
        Me.Controls.Add(Me.prgstat1)
        Me.Name = "frmVerbose"
        Me.Text = "X5.Datensicherung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents prgstat1 As System.Windows.Forms.ProgressBar
    Friend WithEvents prgstat2 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStat1 As System.Windows.Forms.Label
    Friend WithEvents lblstat2 As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
