''' <summary>
''' Edits the language file it was opened with through clsLanguageEditor; the grid shows the
''' editor's current table, so edits in the grid go straight into it.
''' </summary>
Friend Class frmLanguageEditorlinux

    Private WithEvents moEditor As clsLanguageEditor
    Private mstrLanguagePath As String

    Public Sub New(ByVal LanguagePath As String, ByVal standartPath As String)
        InitializeComponent()
        mstrLanguagePath = LanguagePath
        moEditor = New clsLanguageEditor(LanguagePath, standartPath)
    End Sub

    Private Sub frmLanguageEditorlinux_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            moEditor.Readfile(mstrLanguagePath)
        Catch ex As Exception
            ' Without a language table there is nothing to edit, and a save would empty the file.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub moEditor_LanguageHasChanged() Handles moEditor.LanguageHasChanged
        ' Readfile and NewLanguageFile replace the table, so the grid is bound anew each time.
        Me.dgvSprache.DataSource = Nothing
        Me.dgvSprache.DataSource = moEditor.LanguageTable
    End Sub

    Private Sub btnNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeu.Click
        Try
            moEditor.AddDatensatz()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKopieren.Click
        Try
            moEditor.CopyGermanToClipboard()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnEinfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEinfuegen.Click
        Try
            moEditor.CopyLanguagedFromClipboard()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Try
            ' Takes over a cell still being edited before the table is written.
            Me.dgvSprache.EndEdit()
            If Not Me.dgvSprache.DataSource Is Nothing Then
                Me.BindingContext(Me.dgvSprache.DataSource).EndCurrentEdit()
            End If
            moEditor.SaveFile(mstrLanguagePath)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnSchliessen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchliessen.Click
        Me.Close()
    End Sub
End Class
