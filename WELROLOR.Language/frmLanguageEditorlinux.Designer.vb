<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLanguageEditorlinux
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.dgvSprache = New System.Windows.Forms.DataGridView
    Me.btnNeu = New System.Windows.Forms.Button
    Me.btnKopieren = New System.Windows.Forms.Button
    Me.btnEinfuegen = New System.Windows.Forms.Button
    Me.btnSpeichern = New System.Windows.Forms.Button
    Me.btnSchliessen = New System.Windows.Forms.Button
    CType(Me.dgvSprache, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dgvSprache
    '
    Me.dgvSprache.AllowUserToAddRows = False
    Me.dgvSprache.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgvSprache.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
    Me.dgvSprache.Location = New System.Drawing.Point(12, 12)
    Me.dgvSprache.Name = "dgvSprache"
    Me.dgvSprache.Size = New System.Drawing.Size(560, 300)
    Me.dgvSprache.TabIndex = 0
    '
    'btnNeu
    '
    Me.btnNeu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnNeu.Location = New System.Drawing.Point(12, 322)
    Me.btnNeu.Name = "btnNeu"
    Me.btnNeu.Size = New System.Drawing.Size(100, 23)
    Me.btnNeu.TabIndex = 1
    Me.btnNeu.Text = "Neuer Eintrag"
    Me.btnNeu.UseVisualStyleBackColor = True
    '
    'btnKopieren
    '
    Me.btnKopieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnKopieren.Location = New System.Drawing.Point(118, 322)
    Me.btnKopieren.Name = "btnKopieren"
    Me.btnKopieren.Size = New System.Drawing.Size(100, 23)
    Me.btnKopieren.TabIndex = 2
    Me.btnKopieren.Text = "Deutsch kopieren"
    Me.btnKopieren.UseVisualStyleBackColor = True
    '
    'btnEinfuegen
    '
    Me.btnEinfuegen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnEinfuegen.Location = New System.Drawing.Point(224, 322)
    Me.btnEinfuegen.Name = "btnEinfuegen"
    Me.btnEinfuegen.Size = New System.Drawing.Size(100, 23)
    Me.btnEinfuegen.TabIndex = 3
    Me.btnEinfuegen.Text = "Einfügen"
    Me.btnEinfuegen.UseVisualStyleBackColor = True
    '
    'btnSpeichern
    '
    Me.btnSpeichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSpeichern.Location = New System.Drawing.Point(391, 322)
    Me.btnSpeichern.Name = "btnSpeichern"
    Me.btnSpeichern.Size = New System.Drawing.Size(85, 23)
    Me.btnSpeichern.TabIndex = 4
    Me.btnSpeichern.Text = "Speichern"
    Me.btnSpeichern.UseVisualStyleBackColor = True
    '
    'btnSchliessen
    '
    Me.btnSchliessen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSchliessen.Location = New System.Drawing.Point(487, 322)
    Me.btnSchliessen.Name = "btnSchliessen"
    Me.btnSchliessen.Size = New System.Drawing.Size(85, 23)
    Me.btnSchliessen.TabIndex = 5
    Me.btnSchliessen.Text = "Schließen"
    Me.btnSchliessen.UseVisualStyleBackColor = True
    '
    'frmLanguageEditorlinux
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(584, 357)
    Me.Controls.Add(Me.btnSchliessen)
    Me.Controls.Add(Me.btnSpeichern)
    Me.Controls.Add(Me.btnEinfuegen)
    Me.Controls.Add(Me.btnKopieren)
    Me.Controls.Add(Me.btnNeu)
    Me.Controls.Add(Me.dgvSprache)
    Me.Name = "frmLanguageEditorlinux"
    Me.Text = "Sprachdatei bearbeiten"
    CType(Me.dgvSprache, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents dgvSprache As System.Windows.Forms.DataGridView
  Friend WithEvents btnNeu As System.Windows.Forms.Button
  Friend WithEvents btnKopieren As System.Windows.Forms.Button
  Friend WithEvents btnEinfuegen As System.Windows.Forms.Button
  Friend WithEvents btnSpeichern As System.Windows.Forms.Button
  Friend WithEvents btnSchliessen As System.Windows.Forms.Button
End Class
