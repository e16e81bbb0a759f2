' Turns a caught exception into a report held in instance fields and shows it in an error dialog.
' ShowError fills the message, a numeric error code, the failing function, the source, the module
' name and the stack trace, then passes them to an frmError and returns that dialog's result.
' SendCompleteErrorData then posts those same fields, plus a value read from the license, over
' HTTP. It reports the send through the SendStart, Sendprogress and Sendend events. ShowError must
' run first on the same instance, or the send posts empty fields.
Imports WELROLOR.Network

Public Class clsErrorHandler

    Public Event SendStart()
    Public Event Sendprogress(ByVal percent As Double)
    Public Event Sendend(ByVal failure As Boolean)
    ''' <summary>
    ''' Severity levels that GetSchweregrad returns; -1 marks a code with no matching row.
    ''' </summary>
    Public Enum eErrorSchwereGrad
        undefiniert = -1
        Normal = 0
        Problematisch = 1
        Kritisch = 2
    End Enum
    ''' <summary>
    ''' WithEvents lets moNet_progress handle the client's progress event, and each send assigns a
    ''' new client here.
    ''' </summary>
    Dim WithEvents moNet As clsHTTP
    Dim moEx As Exception
    Dim mstrErr As String
    Dim mlngErr As Long
    Dim mstrFunction As String
    Dim mstrModulName As String
    Dim mstrModulExe As String
    Dim mstrStackTrace As String
    Dim mstrErrDeklarationpath As String
    ''' <summary>
    ''' The table GetSchweregrad queries; while it is Nothing, that function returns 0 (Normal)
    ''' rather than undefiniert.
    ''' </summary>
    Dim mDT As DataTable

    <System.ComponentModel.Description("Instalziierung der Klasse")> _
    Public Sub New(ByVal ErrorDeklarationPath As String)
        mstrErrDeklarationpath = ErrorDeklarationPath
    End Sub


    <System.ComponentModel.Description("Instalziierung der Klasse")> _
    Public Sub New()
    End Sub


    <System.ComponentModel.Description("Anzeigen der WELROLOR Messagebox")> _
    Public Function ShowError(ByVal parentform As Form, ByVal ex As Exception, _
    Optional ByVal lngAppErrCode As Long = 0, _
    Optional ByVal ErrCode As Long = 0, _
    Optional ByVal MsgBStyle As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        Dim frm As frmError = New frmError(Me)
        Dim mstrErrAdd As String = ""
        Dim lngInnerErr As Long = 0
        If Me.mstrFunction Is Nothing Then Me.mstrFunction = ""
        mstrErr = ex.Message
        Try
            mlngErr = GethResult(ex)
            ' Builds the function label. Without a form it is the target site name, or empty. With
            ' a form it is "FormName." followed by the method name or a placeholder text.
            If parentform Is Nothing Then
                If Not ex.TargetSite Is Nothing Then
                    mstrFunction = ex.TargetSite.Name
                Else
                    mstrFunction = ""
                End If
            Else
                mstrFunction = parentform.Name & "."
                If ex.TargetSite Is Nothing Then
                    mstrFunction = mstrFunction & "Keine Funktionsangabe"
                Else
                    mstrFunction = mstrFunction & ex.TargetSite.Name
                End If
            End If
            If Not ex.Source Is Nothing Then
                mstrModulName = ex.Source
            Else
                mstrModulName = "Keine Angabe"
            End If
            If Not ex.TargetSite Is Nothing Then
                mstrModulExe = ex.TargetSite.Module.Name
            Else
                mstrModulExe = "Keine Angabe"
            End If
            If Not ex.StackTrace Is Nothing Then
                mstrStackTrace = ex.StackTrace
            Else
                mstrStackTrace = "Keine Angabe"
            End If
            ' An empty inner message fails the digit check, so the HRESULT or the code from
            ' GethResult stays.
            If Not ex.InnerException Is Nothing Then
                ' A digit string too long for a Long keeps the code found so far.
                If IsNumeric(ex.InnerException.Message) AndAlso Long.TryParse(ex.InnerException.Message, lngInnerErr) Then
                    mlngErr = lngInnerErr
                End If
            End If
            If Trim(mstrErrAdd).Length = 0 Then
                mstrErrAdd = mstrErr
            End If

            ' A nonzero application code overrides both the HRESULT and the inner-message code;
            ' for example, passing 5 shows 5.
            If Not lngAppErrCode = 0 Then
                mlngErr = lngAppErrCode
            End If


            ' Any failure up to here is caught and swallowed, so the function then returns
            ' MsgBoxResult's default value 0.
            ShowError = frm.ShowError(mstrErr, mlngErr, mstrFunction, mstrModulName, mstrModulExe, MsgBStyle, parentform)
        Catch ex2 As Exception
        End Try

    End Function
    <System.ComponentModel.Description("Ermitteln einer Eindeutigen Fehlernummer")> _
    Private Function GethResult(ByVal ex As Exception) As Long
        ' The HRESULT is taken first. If an all-digit inner message overflows Int64 (for example,
        ' 25 digits), Resume Next skips the assignment and the HRESULT is kept.
        On Error Resume Next
        Dim lngReturn As Long = 0
        Dim blnReturn As Boolean = False
        lngReturn = System.Runtime.InteropServices.Marshal.GetHRForException(ex)
        Dim c As Char
        If Not ex.InnerException Is Nothing Then
            For Each c In ex.InnerException.Message
                ' Codes 48 to 57 are the ASCII digits. The first non-digit ends the loop with
                ' False, and an empty message never sets True.
                If Convert.ToInt16(c) >= 48 And Convert.ToInt16(c) <= 57 Then
                    blnReturn = True
                Else
                    blnReturn = False
                    Exit For
                End If
            Next
            If blnReturn Then
                lngReturn = Convert.ToInt64(ex.InnerException.Message)
            End If
        End If
        Return lngReturn
    End Function

    <System.ComponentModel.Description("Es kann eine XML Datei mitgeliefert werden, die Fehler und Lösungsansätze enthält, dieser Ansatz wird dann geladen..")> _
    Private Function GetSchweregrad(ByVal lngErrCode As Long, Optional ByVal strFunction As String = "") As eErrorSchwereGrad
        On Error Resume Next
        If mDT Is Nothing Then
            Exit Function
        End If
        ' Sorting by Prio descending makes the first row the highest-priority entry for this code;
        ' its severity column is cast to the enum.
        Dim dr() As DataRow = mDT.Select("Fehlernr=" & lngErrCode, "Prio desc")
        If Not dr Is Nothing Then
            If dr.Length > 0 Then
                Return CInt(dr(0).Item("schweregrad"))
            End If
        End If
        Return eErrorSchwereGrad.undefiniert
    End Function

    <System.ComponentModel.Description("Senden von Fehlern an WELROLOR Data")> _
    Public Function SendCompleteErrorData(Optional ByVal withLog As Boolean = True, Optional ByVal withKDNr As Boolean = True) As Boolean

        Dim strStatus As String
        Dim bOK As Boolean = False
        Dim mcolPostParams As ArrayList

        Dim strKDNr As String = 0
        Dim strResponse As String
        Try
            RaiseEvent SendStart()


            Dim lizenz As New WELROLOR.Lizenz.Lizenz
            strKDNr = lizenz.GetLizenzStringByKey(WELROLOR.Lizenz.Lizenz.enmLiz.KdKundenNr)

            ' A new client is made on every call, so the progress handler follows the latest send
            ' only.
            moNet = New WELROLOR.Network.clsHTTP
            mcolPostParams = New ArrayList()
            ' Each parameter is a "name=value" string; the text values are passed through
            ' ReplaceNonHTML2HTML, while the numeric code is not.
            mcolPostParams.Add("exmessage=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(mstrErr))
            mcolPostParams.Add("exnr=" & CStr(mlngErr))
            mcolPostParams.Add("function=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(mstrFunction))
            mcolPostParams.Add("modul=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(mstrModulName))
            mcolPostParams.Add("exe=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(mstrModulExe))
            mcolPostParams.Add("kd=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(strKDNr))
            mcolPostParams.Add("trace=" & WELROLOR.Network.clsHTTP.ReplaceNonHTML2HTML(mstrStackTrace))

            strResponse = moNet.GetHTTPSite("http://faq.example/X6/sendfailure.php", mcolPostParams)

            ' Success needs the word "sendok", in any letter case, among the space-separated
            ' response words. "status SendOK" gives True; an empty response gives False.
            If Not strResponse.Length = 0 Then
                For Each strStatus In Split(strResponse, " ")
                    If LCase(strStatus) = "sendok" Then
                        bOK = True
                        Exit For
                    End If
                Next
            Else
                bOK = False
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' This runs whether the post succeeds, fails or throws, so every SendStart is followed
            ' by a Sendend carrying the failure flag.
            RaiseEvent Sendend(Not bOK)
        End Try
        Return bOK
    End Function


    ''' <summary>
    ''' Returns True only when the string is non-empty and every character is an ASCII digit, so
    ''' "-5" and "1.5" give False.
    ''' </summary>
    Private Function IsNumeric(ByVal str As String) As Boolean

        Dim c As Char

        IsNumeric = False
        Try
            For Each c In str
                If Convert.ToInt16(c) >= 48 And Convert.ToInt16(c) <= 57 Then
                    IsNumeric = True
                Else
                    IsNumeric = False
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

    End Function

    Private Sub moNet_progress(ByVal value As Integer, ByVal maximum As Integer, ByVal Percent As Double, ByVal text As String) Handles moNet.progress
        ' Scales the client's progress to a percentage; value 25 of maximum 200 gives 12.5.
        RaiseEvent Sendprogress(value * 100 / maximum)
    End Sub
End Class
