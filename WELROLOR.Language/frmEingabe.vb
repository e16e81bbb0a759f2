''' <summary>
''' Collects new entries; the caller reads Eingaben after ShowDialog returns.
''' </summary>
Friend Class frmEingabe

    Private odt As DataTable

    Public ReadOnly Property Eingaben() As DataTable
        Get
            If odt Is Nothing Then
                odt = New DataTable
            End If
            Return odt
        End Get
    End Property

    Private Sub frmEingabe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each load starts a fresh table, so entries from an earlier showing are not kept.
        Me.odt = New DataTable("Neueingabe")
        Me.odt.Columns.Add("txt")
        Me.odt.Columns.Add("lang")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SaveEingabe()
        ' Closing the form ends ShowDialog (Mono leaves the owner disabled when a modal form is only
        ' hidden). With the box checked, the form stays open for the next entry.
        If Me.CheckBox1.Checked = False Then
            Me.Close()
        Else
            Me.txtlang.Text = ""
            Me.txtstandart.Text = ""
            Me.txtstandart.Focus()
        End If
    End Sub

    Private Sub SaveEingabe()
        Dim oDatarow As DataRow = Me.odt.NewRow()
        oDatarow(0) = Me.txtstandart.Text
        ' Without a translation, the standard text fills both columns.
        If Me.txtlang.Text.Length <> 0 Then
            oDatarow(1) = Me.txtlang.Text
        Else
            oDatarow(1) = Me.txtstandart.Text
        End If
        Me.odt.Rows.Add(oDatarow)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Discards only the current fields; rows already saved stay in Eingaben.
        Me.Close()
    End Sub
End Class
