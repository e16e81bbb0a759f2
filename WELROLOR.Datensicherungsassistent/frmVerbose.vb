''' <summary>
''' Shows two labelled progress bars that callers update during long work, and the tray icon click
''' toggles the window's visibility. SetStat1 and SetStat2 set the text and maximum, then cap the
''' value at the maximum (value 120 with max 100 shows 100). They then repaint and pump messages so
''' the display updates while the caller holds the UI thread. On Error Resume Next discards any
''' errors.
''' </summary>
Public Class frmVerbose
    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        If Me.Visible = False Then
            Me.Visible = True
        Else
            Me.Visible = False
        End If
    End Sub
    Public Function SetStat1(ByVal value As Integer, ByVal max As Integer, ByVal txt As String)
        On Error Resume Next
        lblStat1.Text = txt
        prgstat1.Maximum = max
        If value <= max Then
            prgstat1.Value = value
        Else
            prgstat1.Value = max
        End If
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Function
    Public Function SetStat2(ByVal value As Integer, ByVal max As Integer, ByVal txt As String)
        On Error Resume Next
        lblstat2.Text = txt
        prgstat2.Maximum = max
        If value <= max Then
            prgstat2.Value = value
        Else
            prgstat2.Value = max
        End If
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Function


End Class
