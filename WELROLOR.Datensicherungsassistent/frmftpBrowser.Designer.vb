<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmftpBrowser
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
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.prgWait = New System.Windows.Forms.ProgressBar()
        Me.cmdAbort = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.lstDirectorys = New System.Windows.Forms.ListBox()
        Me.lstContextMenue = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DatensicherungEntfernenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlControl.SuspendLayout()
        Me.lstContextMenue.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControl
        '
        Me.pnlControl.Controls.Add(Me.prgWait)
        Me.pnlControl.Controls.Add(Me.cmdAbort)
        Me.pnlControl.Controls.Add(Me.cmdOK)
        Me.pnlControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControl.Location = New System.Drawing.Point(0, 278)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(309, 33)
        Me.pnlControl.TabIndex = 0
        '
        'prgWait
        '
        Me.prgWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgWait.Location = New System.Drawing.Point(93, 7)
        Me.prgWait.Name = "prgWait"
        Me.prgWait.Size = New System.Drawing.Size(117, 23)
        Me.prgWait.TabIndex = 4
        '
        'cmdAbort
        '
        Me.cmdAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbort.Location = New System.Drawing.Point(231, 6)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(75, 23)
        Me.cmdAbort.TabIndex = 1
        Me.cmdAbort.Text = "Abbrechen"
        Me.cmdAbort.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(3, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 255)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Aktueller Pfad"
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(79, 252)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(227, 20)
        Me.txtPath.TabIndex = 2
        '
        'lstDirectorys
        '
        Me.lstDirectorys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDirectorys.ContextMenuStrip = Me.lstContextMenue
        Me.lstDirectorys.FormattingEnabled = True
        Me.lstDirectorys.Location = New System.Drawing.Point(3, 3)
        Me.lstDirectorys.Name = "lstDirectorys"
        Me.lstDirectorys.Size = New System.Drawing.Size(303, 238)
        Me.lstDirectorys.TabIndex = 3
        '
        'lstContextMenue
        '
        Me.lstContextMenue.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatensicherungEntfernenToolStripMenuItem})
        Me.lstContextMenue.Name = "lstContextMenue"
        Me.lstContextMenue.Size = New System.Drawing.Size(239, 48)
        '
        'DatensicherungEntfernenToolStripMenuItem
        '
        Me.DatensicherungEntfernenToolStripMenuItem.Name = "DatensicherungEntfernenToolStripMenuItem"
        Me.DatensicherungEntfernenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DatensicherungEntfernenToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.DatensicherungEntfernenToolStripMenuItem.Text = "Datensicherung entfernen"
        '
        'frmftpBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(309, 311)
        Me.Controls.Add(Me.lstDirectorys)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlControl)
        Me.Name = "frmftpBrowser"
        Me.Text = "FTP Pfade"
        Me.pnlControl.ResumeLayout(False)
        Me.lstContextMenue.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents prgWait As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdAbort As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents lstDirectorys As System.Windows.Forms.ListBox
    Friend WithEvents lstContextMenue As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DatensicherungEntfernenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
