''' <summary>
''' Plays the user at modal dialogs: a Windows Forms timer on the test's thread hands every newly
''' shown form to the handler (which answers it and returns True). After the time limit every open
''' form is closed, so no test hangs, and Abgelaufen tells it.
''' </summary>
Public Class Bediener
    Implements IDisposable

    Private WithEvents mTimer As New Timer With {.Interval = 100}
    Private ReadOnly mHandler As Func(Of Form, Boolean)
    Private ReadOnly mErledigt As New HashSet(Of Form)
    Private ReadOnly mEnde As Date
    Public ReadOnly Property Dialoge As New List(Of String)
    Public Property Abgelaufen As Boolean

    Public Sub New(ByVal handler As Func(Of Form, Boolean), Optional ByVal iSekunden As Integer = 90)
        mHandler = handler
        mEnde = Now.AddSeconds(iSekunden)
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Now > mEnde Then
                Abgelaufen = True
                f.Close()
            ElseIf f.Visible AndAlso Not mErledigt.Contains(f) AndAlso mHandler(f) Then
                mErledigt.Add(f)
                Dialoge.Add(f.GetType.Name & ": " & f.Text)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub

    ''' <summary>Pumps messages until the condition holds or the seconds are over.</summary>
    Public Shared Function Warte(ByVal bedingung As Func(Of Boolean), Optional ByVal iSekunden As Integer = 30) As Boolean
        Dim dEnde As Date = Now.AddSeconds(iSekunden)
        Do Until bedingung()
            If Now > dEnde Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Shared Function Finde(Of T As Control)(ByVal f As Control, ByVal sName As String) As T
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    Public Shared Function Knoepfe(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(k) Knoepfe(k)))
    End Function

    ''' <summary>Clicks the button of the dialog that gives the result (or bears one of the texts).</summary>
    Public Shared Sub Klicke(ByVal f As Form, ByVal ergebnis As DialogResult, ParamArray sTexte As String())
        Dim b As Button = Knoepfe(f).FirstOrDefault(Function(k) ergebnis <> DialogResult.None AndAlso k.DialogResult = ergebnis)
        If b Is Nothing Then b = Knoepfe(f).First(Function(k) sTexte.Contains(k.Text.Replace("&", "")))
        b.PerformClick()
    End Sub

    ''' <summary>A real mouse click (xdotool) in the middle of the control, which reaches it through the
    ''' message loop as the user's click does.</summary>
    Public Shared Sub KlickeMaus(ByVal c As Control)
        Dim p As Point = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2))
        Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", p.X, p.Y)).WaitForExit()
    End Sub

    ''' <summary>A mouse click on the node, as the tree's MouseUp handler receives it.</summary>
    Public Shared Sub KlickeKnoten(ByVal tv As TreeView, ByVal oKnoten As TreeNode)
        oKnoten.EnsureVisible()
        Application.DoEvents()
        Dim r As Rectangle = oKnoten.Bounds
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tv, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + r.Height \ 2, 0)})
    End Sub

    ''' <summary>Mono's file dialog: types the file name into its name box and presses Save/Open.</summary>
    Public Shared Sub Dateiname(ByVal f As Form, ByVal sDatei As String)
        Dim Alle As Func(Of Control, IEnumerable(Of Control)) = Nothing
        Alle = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(Alle(k)))
        Alle(f).OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sDatei
        Klicke(f, DialogResult.None, "Save", "Open", "Speichern", "Öffnen")
    End Sub

End Class
