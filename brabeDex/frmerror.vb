' Shows a modal error dialog that fills its labels from an error number, function, module and file
' name, and builds a help link for nonzero numbers. It also adds result buttons at run time
' according to a MsgBoxStyle and returns the MsgBoxResult stored in the clicked button's Tag.
' Construct it with a clsErrorHandler first, then call ShowError. With a parent form, a
' translucent black overlay covers the parent while the dialog is open. The send button hands the
' work to the error handler, whose SendStart, Sendprogress and Sendend events drive the wait panel
' and progress bar.
Imports System.ComponentModel
Imports System.Diagnostics

Public Class frmError
    ''' <summary>
    ''' Every generated button uses this width and BUTTONHEIGHT. The row width in ShowError also
    ''' uses it, with a fixed 15 px gap between buttons.
    ''' </summary>
    Private Const BUTTENWIDTH As Integer = 75 'Breit der Controls
    Private Const BUTTONHEIGHT As Integer = 23

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the handler's send events. It stays
    ''' Nothing unless the constructor gets an instance, and then the send button does nothing.
    ''' </summary>
    Private WithEvents moErrorHandler As clsErrorHandler = Nothing

    <Description("Instanziierung der Klasse")> _
    Public Sub New(ByRef oErrorHandler As clsErrorHandler)

        ' Dieser Aufruf ist für den Designer erforderlich.
  InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  moErrorHandler = oErrorHandler
 End Sub

    ''' <summary>
    ''' Set only by buttonclick and read after ShowDialog returns. If the dialog closes without a
    ''' generated button, it keeps its earlier value, which starts at 0.
    ''' </summary>
    Private _Result As MsgBoxResult
    ''' <summary>
    ''' Starts as the base address. ShowError replaces it only for a nonzero error number, and
    ''' lblLink_LinkClicked opens whatever it holds.
    ''' </summary>
    Private mWELROLORLink As String = "http://faq.errorinfo.example"

    'Zeigt die Fehlermeldung.
    <Description("Anzeigen der Fehlermeldung")> _
    Public Function ShowError(ByVal txt As String, _
                                    ByVal lErr As Long, _
                                    ByVal funktionname As String, _
                                    ByVal modulname As String, _
                                    ByVal modulexe As String, _
                                    ByVal buttonstyle As MsgBoxStyle,
                                    Optional ByVal parentform As Form = Nothing) As MsgBoxResult
        ' Each handled style overwrites this default before it is used.
        Dim intButtonCount As Integer = 2
        Dim intRowWidth As Integer = 0
        Dim ofrm As Form = Nothing ' Overlayformular
        Dim obut As Button = Nothing 'Steuerelement

        Try
            'Controls mitTexten füllen...
            If funktionname Is Nothing Then funktionname = ""
            ' Together with the line above, this turns a null name into an empty string, so the
            ' Length checks and concatenations below cannot throw.
            If modulexe Is Nothing Then modulexe = ""
            If modulname Is Nothing Then modulname = ""

            'Fehlerbeschreibung in textbox verschieben
            Me.txtErr.Text = txt

            Me.lblErrNr.Text = "Fehler Nr.: " & lErr

            ' The help link is built only for a nonzero number. With 0, the link is hidden and
            ' mWELROLORLink keeps its base address.
            If lErr <> 0 Then
                'URL bilden für Informationen über die Fehler im Internet
                Me.mWELROLORLink = "http://faq.errorinfo.example/X6/index.php?errnr=" & lErr & _
                                                                            IIf(funktionname.Length <> 0, "&errfnkt=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(funktionname), "") & _
                                                                            "&modul=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(modulname) & _
                                                                            "&exe=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(modulexe) & _
                                                                            "&exmessage=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(txt)
            Else
                'Link deaktivieren
                Me.lblLink.Visible = False
            End If

            ' IIf returns Object, and the result is concatenated as text. Empty names show "Keine
            ' Angabe" instead.
            Me.lblFunktion.Text = "In Funktion: " & IIf(funktionname.Length = 0, "Keine Angabe", funktionname)
            ' With lErr = 0 the header reads "Fehler: " with nothing after it.
            Me.lblHeader.Text = "Fehler: " & IIf(lErr = 0, "", lErr)
            Me.lblmodul.Text = "In Modul: " & IIf(modulname.Length = 0, "Keine Angabe", modulname)
            Me.lblExe.Text = "Dateiname: " & IIf(modulexe.Length = 0, "Keine Angabe", modulexe)

            Me.lblLink.Text = "Weitere Informationen über diesen Fehler"

            ' Any style other than these three adds no buttons to pnlControls.
            Select Case buttonstyle
                Case MsgBoxStyle.AbortRetryIgnore 'Abbruch,wiederholen,Ignorieren
                    'Platz zwischen Controls (gemessen an Zwischenräumen)
                    intButtonCount = 3
                    ' intRowWidth / intButtonCount is the step per button. For three buttons, intRowWidth =
                    ' 3*75 + 2*15 = 255, so the step is 85. The first button's right edge sits at
                    ' the form's centre and the next ones start 85 and 170 px further right.
                    intRowWidth = (intButtonCount * BUTTENWIDTH) + ((intButtonCount - 1) * 15)

                    ' DialogResult makes a click close the modal dialog, and Tag carries the
                    ' MsgBoxResult that buttonclick copies into _Result.
                    obut = New Button
                    obut.DialogResult = DialogResult.Abort
                    obut.Text = "Abbruch"
                    obut.Tag = MsgBoxResult.Abort
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 0)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)

                    obut = New Button
                    obut.DialogResult = DialogResult.Retry
                    obut.Text = "wiederholen"
                    obut.Tag = MsgBoxResult.Retry
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 1)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)

                    obut = New Button
                    obut.DialogResult = DialogResult.Ignore
                    obut.Text = "Ignorieren"
                    obut.Tag = MsgBoxResult.Ignore
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 2)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)


                Case MsgBoxStyle.OkOnly '"OK"
                    'Platz zwischen Controls (gemessen an Zwischenräumen)
                    intButtonCount = 1
                    ' With one button the row width is just 75. The step is multiplied by 0, so
                    ' the OK button ends at the form's centre.
                    intRowWidth = (intButtonCount * BUTTENWIDTH) + ((intButtonCount - 1) * 15)

                    obut = New Button
                    obut.DialogResult = DialogResult.OK
                    obut.Text = "OK"
                    obut.Tag = MsgBoxResult.Ok
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 0)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)


                Case MsgBoxStyle.YesNo 'Janein
                    'Platz zwischen Controls (gemessen an Zwischenräumen)
                    intButtonCount = 2
                    ' Here intRowWidth = 2*75 + 15 = 165, so the step is 82.5. Assigning that to Left rounds
                    ' to an Integer.
                    intRowWidth = (intButtonCount * BUTTENWIDTH) + ((intButtonCount - 1) * 15)

                    obut = New Button
                    obut.DialogResult = DialogResult.Yes
                    obut.Text = "Ja"
                    obut.Tag = MsgBoxResult.Yes
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 0)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)

                    obut = New Button
                    obut.DialogResult = DialogResult.No
                    obut.Text = "Nein"
                    obut.Tag = MsgBoxResult.No
                    obut.Top = 6
                    obut.Width = BUTTENWIDTH
                    obut.Height = BUTTONHEIGHT
                    'Steuerelement hinzufügen
                    obut.Left = Me.Width / 2 - obut.Width + ((intRowWidth / intButtonCount) * 1)
                    AddHandler obut.Click, AddressOf buttonclick
                    Me.pnlControls.Controls.Add(obut)

            End Select

            Me.pnlwait.Visible = False
            ' The wait panel stays hidden until SendStart and is centred vertically on the form.
            Me.pnlwait.Top = Me.Height / 2 - (Me.pnlwait.Height / 2)

            If parentform Is Nothing Then
                ' Without a parent the dialog opens as a plain modal window with no overlay.
                Me.ShowDialog()
            Else
                'Dummyformular erzeugen
                ofrm = New Form
                ' The overlay is borderless, disabled, 60 % opaque and black, and it takes the
                ' parent's bounds. As the owner of ShowDialog, it darkens the parent and is the
                ' form CenterParent centres on.
                ofrm.ShowInTaskbar = False
                ofrm.FormBorderStyle = FormBorderStyle.None
                ofrm.Enabled = False
                ofrm.Visible = True
                ofrm.Opacity = 0.6
                'Parentform kopieren
                ofrm.Top = parentform.Top
                ofrm.Left = parentform.Left
                ofrm.Width = parentform.Width
                ofrm.Height = parentform.Height
                'Hintergrundfarbe ändern
                ofrm.BackColor = Color.Black
                'Dialog zentrieren
                Me.StartPosition = FormStartPosition.CenterParent
                'Wenn Parent gesetzt ist, diesen übergeben
                Me.ShowDialog(ofrm)
            End If

            ' Reached only after the modal loop ends, so a clicked button's Tag has already been
            ' copied.
            ShowError = Me._Result

        Catch ex As Exception
            ' Any exception is shown in a message box. The function then returns its default
            ' value, because ShowError was never assigned.
            MsgBox(ex.Message)
        Finally
            ' The Finally block disposes the overlay on both the normal and the exception path.
            If ofrm IsNot Nothing Then ofrm.Dispose()
        End Try
    End Function

    'Klick auf das Ergebnisbttón
    Private Sub buttonclick(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is Button Then
            ' The Click handler runs before the modal loop ends. The Tag is converted with CInt
            ' and then implicitly back to MsgBoxResult.
            _Result = CInt(CType(sender, Button).Tag)
        End If
    End Sub

    Private Sub lblLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
      Handles lblLink.LinkClicked

        ' Passes the link to the shell, which opens it with the default handler for the address.
        Process.Start(Me.mWELROLORLink)
    End Sub

    'Versenden des Fehlbref...
    Private Sub cmdsendData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsendData.Click
        ' Without an error handler, clicks on the send button are ignored.
        If moErrorHandler Is Nothing Then Exit Sub

        'Gesamte Datei zum Server senden
        Me.moErrorHandler.SendCompleteErrorData(True, True)
    End Sub

    ''' <summary>
    ''' Raised by the handler when sending ends. It hides the wait panel, and failure selects which
    ''' message appears.
    ''' </summary>
    Private Sub moErrorHandler_Sendend(ByVal failure As Boolean) Handles moErrorHandler.Sendend
        'Warten Balken verstecken
        Me.pnlwait.Visible = False

        If failure = False Then
            MsgBox("Die Daten wurden erfolgreich versendet!")
        Else
            MsgBox("Bei der Übertragung ist ein Fehler festgestellt aufgetreten, versuchen Sie es zu einem späteren Zeitpunkt erneut!")
        End If
    End Sub

    Private Sub moErrorHandler_Sendprogress(ByVal percent As Double) Handles moErrorHandler.Sendprogress
        'FRontend updaten
        Me.ProgressBar1.Style = ProgressBarStyle.Continuous
        ' percent is converted to Integer when assigned and must lie within the bar's Minimum and
        ' Maximum.
        Me.ProgressBar1.Value = percent
    End Sub

    ''' <summary>
    ''' Resets the bar and shows the wait panel before progress events arrive.
    ''' </summary>
    Private Sub moErrorHandler_SendStart() Handles moErrorHandler.SendStart
        'Anzeigen des Warte Balken
        Me.ProgressBar1.Value = 0
        Me.pnlwait.Visible = True

        ' Refresh repaints at once, so the wait panel appears without waiting for the next paint
        ' message.
        Me.Refresh()
    End Sub

End Class
