''' <summary>
''' Turns the pages of a TabControl into a step-by-step assistant. In live mode the tab control is
''' hidden and the current page's controls are moved into a group box that fills this control, with
''' back and forward buttons in its bottom corners. Button clicks, or the public NextStep and
''' BackStep, raise CheckStep so a handler can veto the move. If no handler vetoes it, they update
''' the step indices and call ShowContent, which returns the previous page's controls to their tab
''' page, pulls in the new page's controls and raises ContentChanged. The Resize handler creates the
''' group box and both buttons, which Paint and ShowContent then use directly.
''' </summary>
Public Class calriNix
    Public Event ContentChanged(ByVal iStep As Integer, ByVal ChangeWay As eChangedWay)
    Public Enum eChangedWay
        Backward
        Forward
    End Enum

    Public Event CheckStep(ByVal iStep As Integer, ByRef abort As Boolean, ByVal changeway As eChangedWay)
    Dim mintActualStep As Integer = 0
    Dim mintLastStep As Integer = 0

    ''' <summary>
    ''' Extra pages to skip on each move: forward goes from step s to s + 1 + this value, and back
    ''' by the same distance.
    ''' </summary>
    Dim mintAdditionalSteps As Integer = 0
    Dim mintLastAdditionalSteps As Integer = 0

    Dim moGroupBox As GroupBox
    Dim mblnLiveMode As Boolean = False

    Dim moBackButton As Button
    Dim moFowardButton As Button
    Dim tcAssist As New TabControl

    Dim mblnLife As Boolean = False
    ''' <summary>
    ''' Setting true hides the tab control, so only the group box shows pages; setting false does
    ''' not show it again.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property LifeMode() As Boolean
        Get
            Return mblnLife
        End Get
        Set(ByVal value As Boolean)
            mblnLife = value
            If mblnLife Then
                tcAssist.Visible = False
            End If
        End Set
    End Property

    Dim mblnForward As Boolean = True
    <System.ComponentModel.Description("Aktivieren/Deaktivieren des Vorwärtsbutton"), _
        System.ComponentModel.Category("Controls")> Public Property ForwardEnabled() As Boolean
        Get
            Return mblnForward
        End Get
        Set(ByVal value As Boolean)
            ' The flag is kept as well as applied, because ShowContent re-enables the button only
            ' while this flag is true.
            mblnForward = value
            If Not moFowardButton Is Nothing Then
                moFowardButton.Enabled = value
            End If
        End Set
    End Property


    Dim mblnBackward As Boolean = True
    <System.ComponentModel.Description("Aktivieren/Deaktivieren des Vorwärtsbutton"), _
        System.ComponentModel.Category("Controls")> Public Property BackwardEnabled() As Boolean
        Get
            Return mblnBackward
        End Get
        Set(ByVal value As Boolean)
            mblnBackward = value
            If Not moBackButton Is Nothing Then
                moBackButton.Enabled = value
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Stellt den Zurückbutton dar"), _
        System.ComponentModel.Category("Controls")> Public Property BackwardButton() As Button
        Get
            ' Reading the property creates the button, and the group box with it, on first use.
            If moBackButton Is Nothing Then
                CreateBackButton()
            End If
            Return moBackButton
        End Get
        Set(ByVal value As Button)
            ' The old button loses its handler and its parent so it no longer moves the assistant
            ' or stays on screen.
            If Not moBackButton Is Nothing Then
                RemoveHandler moBackButton.Click, AddressOf ClickBackward
                moBackButton.Parent = Nothing
            End If
            moBackButton = value
            If Not moBackButton Is Nothing Then AddHandler moBackButton.Click, AddressOf ClickBackward
        End Set
    End Property

    <System.ComponentModel.Description("Stellt den Vorwärtsbutton dar"), _
    System.ComponentModel.Category("Controls")> Public Property ForwardButton() As Button
        Get
            If moFowardButton Is Nothing Then
                CreateForwardButton()
            End If
            Return moFowardButton
        End Get
        Set(ByVal value As Button)
            If Not moFowardButton Is Nothing Then
                RemoveHandler moFowardButton.Click, AddressOf ClickForward
                moFowardButton.Parent = Nothing
            End If
            moFowardButton = value
            If Not moFowardButton Is Nothing Then AddHandler moFowardButton.Click, AddressOf ClickForward
        End Set
    End Property

    Public Property AssistTabs() As TabControl
        Get
            Return tcAssist
        End Get
        Set(ByVal value As TabControl)
            tcAssist = value
        End Set
    End Property

    Public ReadOnly Property Version() As String
        Get
            ' Reports the version of the assembly that contains this control, not the host
            ' application's.
            Dim asmName As System.Reflection.AssemblyName = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName()
            Return asmName.Version().ToString()
        End Get
    End Property

    Public Sub NextStep()
        Me.NextStep(Nothing)
    End Sub
    Private Sub NextStep(ByVal sender As Control)
        ' The move happens only if the target page exists and no CheckStep handler aborts. For
        ' example, with 4 tabs, step 1 and one additional step, 4 > 3 holds, so the assistant goes
        ' to page 3.
        If tcAssist.TabCount > mintActualStep + 1 + mintAdditionalSteps AndAlso Me.CheckEssentialsForStep(mintActualStep, sender) Then
            mintLastStep = mintActualStep
            mintActualStep = mintActualStep + 1 + mintAdditionalSteps
            mintLastAdditionalSteps = mintAdditionalSteps
            ' mintLastStep is the page ShowContent returns the group box contents to, so it must
            ' stay a valid index.
            If mintLastStep < 0 Then mintLastStep = 0
            Call ShowContent(mintActualStep, True, sender)
        End If
    End Sub

    Public Sub BackStep()
        Me.BackStep(moBackButton)
    End Sub
    Private Sub BackStep(ByVal sender As control)
        ' Recording the skip first makes the back move use the current additional steps. For
        ' example, step 2 with one additional step goes to 0, and a negative target is clamped to
        ' 0.
        mintLastAdditionalSteps = mintAdditionalSteps
        If Me.CheckEssentialsForStep(mintActualStep, sender) Then
            mintLastStep = mintActualStep
            mintActualStep = mintActualStep - 1 - mintLastAdditionalSteps
            If mintActualStep < 0 Then mintActualStep = 0
            ShowContent(mintActualStep, False, sender)
        End If
    End Sub

    Private Sub ShowContent(ByVal iStep As Integer, ByVal Forward As Boolean, ByVal sender As Control)
        ' Both buttons are disabled while controls move and ContentChanged runs, and are set again
        ' at the end.
        moBackButton.Enabled = False
        moFowardButton.Enabled = False

        If mblnLife Then
            If moGroupBox Is Nothing Then
                CreateGroupbox()
            End If
            If tcAssist.Visible Then
                tcAssist.Visible = False
            End If

            If tcAssist.TabCount > iStep And (iStep >= 0) Then
                moGroupBox.Text = tcAssist.TabPages(iStep).Text

                ' The loop runs backwards because reparenting removes a control from the
                ' collection, which would shift the indices still to visit. The buttons stay in
                ' the group box, and everything else goes back to the page that was left.
                For i As Integer = moGroupBox.Controls.Count - 1 To 0 Step -1
                    If moGroupBox.Controls(i).Name = "Forward" Or moGroupBox.Controls(i).Name = "Back" Then
                        'nothing
                    Else
                        moGroupBox.Controls(i).Parent = tcAssist.TabPages(mintLastStep)
                    End If
                Next

                For i As Integer = tcAssist.TabPages(iStep).Controls.Count - 1 To 0 Step -1
                    tcAssist.TabPages(iStep).Controls(i).Parent = moGroupBox
                Next
                ' Raised only in live mode, after the new page's controls are in place.
                RaiseEvent ContentChanged(iStep, Me.GetWay(sender))
            End If
        End If


        If mblnBackward Then
            ' Back is off on the first page. Forward is off once no page follows: with 3 tabs,
            ' step 2 gives 3 <= 3.
            If iStep = 0 Then
                moBackButton.Enabled = False
            Else
                moBackButton.Enabled = True
            End If
        Else
            moBackButton.Enabled = False
        End If

        If mblnForward Then
            If tcAssist.TabCount <= iStep + 1 Then
                moFowardButton.Enabled = False
            Else
                moFowardButton.Enabled = True
            End If
        Else
            moFowardButton.Enabled = False
        End If

    End Sub

    Private Function CheckEssentialsForStep(ByVal istep As Integer, ByVal sender As Control) As Boolean
        Dim aborted As Boolean = False
        Try
            ' Handlers receive the step being left and can set abort to True to cancel the move.
            RaiseEvent CheckStep(istep, aborted, Me.GetWay(sender))
            CheckEssentialsForStep = Not aborted
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Content is not loaded by default, so the button creators can build the group box without
    ''' showing a page.
    ''' </summary>
    Private Sub CreateGroupBox(Optional ByVal DontLoadContent As Boolean = True)
        moGroupBox = New GroupBox
        moGroupBox.Name = "gpAssist"
        moGroupBox.Parent = Me
        moGroupBox.Dock = DockStyle.Fill
        moGroupBox.Text = "Fabrikam AssistentenControl"
        If Not DontLoadContent Then
            mintActualStep = 0
            Call ShowContent(mintActualStep, True, Nothing)
        End If
    End Sub

    Private Sub CreateBackButton()
        If moGroupBox Is Nothing Then
            CreateGroupBox()
        End If
        If moBackButton Is Nothing Then
            moBackButton = New Button
            moBackButton.Text = "Zurück"
            moBackButton.Name = "Back"
            ' A button assigned through BackwardButton gets the Click handler there and is only
            ' renamed and repositioned here.
            moBackButton.Parent = moGroupBox
            moBackButton.Left = 10
            ' The button sits 10 pixels above the bottom edge: a 200-pixel-high group box and a
            ' 23-pixel button give Top 167.
            moBackButton.Top = moBackButton.Parent.Height - moBackButton.Height - 10
            AddHandler moBackButton.Click, AddressOf ClickBackward
        Else
            moBackButton.Name = "Back"
            moBackButton.Parent = moGroupBox
            moBackButton.Left = 10
            moBackButton.Top = moBackButton.Parent.Height - moBackButton.Height - 10
        End If
    End Sub

    Private Sub CreateForwardButton()
        If moGroupBox Is Nothing Then
            CreateGroupBox()
        End If
        If moFowardButton Is Nothing Then
            moFowardButton = New Button
            moFowardButton.Text = "Weiter"
            moFowardButton.Name = "Forward"
            moFowardButton.Parent = moGroupBox
            ' The right edge is kept 10 pixels from the group box's right side, so the button
            ' stays in the bottom-right corner.
            moFowardButton.Left = moFowardButton.Parent.Width - moFowardButton.Width - 10
            moFowardButton.Top = moFowardButton.Parent.Height - moFowardButton.Height - 10
            ' Only a newly created button is hooked here, since the ForwardButton setter already
            ' hooks an assigned one.
            AddHandler moFowardButton.Click, AddressOf ClickForward
        Else
            ' The else branch gives an assigned button the name "Forward" so that ShowContent
            ' keeps it in the group box instead of moving it to a page.
            moFowardButton.Name = "Forward"
            moFowardButton.Parent = moGroupBox
            moFowardButton.Left = moFowardButton.Parent.Width - moFowardButton.Width - 10
            moFowardButton.Top = moFowardButton.Parent.Height - moFowardButton.Height - 10
        End If

    End Sub

    Private Sub ClickForward(ByVal sender As Object, ByVal e As System.EventArgs)
        Call NextStep(sender)
    End Sub

    Private Sub ClickBackward(ByVal sender As Object, ByVal e As System.EventArgs)
        Call BackStep(sender)
    End Sub

    Private Sub Assistent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        moGroupBox.Visible = True
        ' Fewer than 3 controls means only the two buttons are present and no page has been loaded
        ' yet. A page with no controls therefore reloads on every paint.
        If moGroupBox.Controls.Count < 3 Then
            Call ShowContent(mintActualStep, True, Nothing)
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub UserControl2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono raises no Paint for this control while the group box covers it, so the first page
        ' is loaded here as well.
        Call Assistent_Paint(Me, Nothing)
    End Sub

    Private Sub UserControl2_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Running the creators on every resize also moves existing buttons back to the group box's
        ' bottom corners at the new size.
        CreateForwardButton()
        CreateBackButton()
    End Sub

    ''' <summary>
    ''' Only the back button, which the public BackStep() passes too, maps to Backward. A Nothing
    ''' sender, as from the public NextStep(), reports Forward.
    ''' </summary>
    Private Function GetWay(ByVal sender As Control) As eChangedWay
        If sender Is Nothing Then
            GetWay = eChangedWay.Forward
        ElseIf sender Is moBackButton Then
            GetWay = eChangedWay.Backward
        ElseIf sender Is moFowardButton Then
            GetWay = eChangedWay.Forward
        Else
            ' Any other control passed as sender also counts as Forward.
            GetWay = eChangedWay.Forward
        End If

    End Function
End Class
