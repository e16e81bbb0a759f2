Imports brabeDex

' Needs a display (xvfb-run) and the report receiver (stubs/ReportReceiver) on 127.0.0.1:80 for faq.example,
' its report folder given in REPORT_RECEIVER_DIR.
Public Class ErrorHandlerTests

    ' Shows the error through the handler while a timer plays the user: each step gets the open forms
    ' and returns True when it is done; message boxes that pop up in between are confirmed.
    Private Shared Function ShowAndAct(handler As clsErrorHandler, ex As Exception, style As MsgBoxStyle,
                                       ParamArray steps() As Func(Of frmError, Boolean)) As MsgBoxResult
        Dim stepNo As Integer = 0
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not f.Visible Then Continue For
                    If TypeOf f Is frmError Then
                        If stepNo < steps.Length AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(o) o.Visible AndAlso Not TypeOf o Is frmError) Then
                            Dim s = steps(stepNo)
                            stepNo += 1
                            ' run the step from the message loop, so that the timer keeps ticking under a message box it opens
                            f.BeginInvoke(Sub() s(CType(f, frmError)))
                        End If
                    Else
                        f.BeginInvoke(Sub() f.Close())
                    End If
                Next
            End Sub
        timer.Start()
        Try
            Return handler.ShowError(Nothing, ex, 0, 0, style)
        Finally
            timer.Stop()
        End Try
    End Function

    Private Shared Function Press(f As Form, text As String) As Boolean
        f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).OfType(Of Button).First(Function(b) b.Text = text).PerformClick()
        Return True
    End Function

    Private Shared Function Thrown(message As String) As Exception
        Try
            Throw New InvalidOperationException(message)
        Catch ex As Exception
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub ShowError_ShowsFrmErrorAndReturnsPressedButton()
        Dim handler As New clsErrorHandler()
        Dim shownText As String = Nothing
        Dim result = ShowAndAct(handler, Thrown("Platte voll"), MsgBoxStyle.YesNo,
                                Function(f)
                                    shownText = f.Controls.Find("txtErr", True)(0).Text
                                    Return Press(f, "Nein")
                                End Function)
        Assert.Equal(MsgBoxResult.No, result)
        Assert.Equal("Platte voll", shownText)
    End Sub

    <Fact>
    Public Sub SendButton_SendsReportWithMessageAndStackTrace()
        Dim folder = Environment.GetEnvironmentVariable("REPORT_RECEIVER_DIR")
        Assert.False(String.IsNullOrEmpty(folder), "REPORT_RECEIVER_DIR not set")
        Dim message = "Sicherung & Prüfung fehlgeschlagen " & Guid.NewGuid().ToString()
        Dim ex = Thrown(message)
        Dim handler As New clsErrorHandler()
        Dim failure As Boolean? = Nothing
        AddHandler handler.Sendend, Sub(failed) failure = failed
        Dim result = ShowAndAct(handler, ex, MsgBoxStyle.OkOnly,
                                Function(f) Press(f, "Fehler senden"),
                                Function(f) Press(f, "OK"))
        Assert.Equal(MsgBoxResult.Ok, result)
        Assert.Equal(False, failure)
        Dim report = Directory.GetFiles(folder).Select(Function(p) File.ReadAllText(p)).Single(Function(t) t.Contains(message))
        Assert.Contains(ex.StackTrace, report)
        ' no licence file: the customer number stays empty
        Assert.Contains("[kd]" & vbLf & vbLf, report)
    End Sub

    <Fact>
    Public Sub Send_WithoutSendok_ReturnsFalse()
        ' nothing shown yet: the report lacks message and trace, and the receiver answers without "sendok"
        Assert.False(New clsErrorHandler().SendCompleteErrorData())
    End Sub
End Class
