''' <summary>
''' Checks whether a string is a number made of digits, at most one decimal comma and an optional
''' leading minus, going character by character and stopping at the first character that breaks the
''' rule. An empty string gives False, and so does Nothing, because the loop throws and the empty
''' Catch swallows it.
''' </summary>
Public Class clsVB6
    Public Shared Function IsNumeric(ByVal str As String) As Boolean
        Dim pret As Boolean = False
        Dim pHasNumber As Boolean = False
        Dim pHasSign As Boolean = False

        Try
            Dim c As Char
            For Each c In str
                ' Codes 48 to 57 are the digits 0 to 9; only they set the result to True, so signs
                ' alone stay False.
                If Convert.ToInt16(c) >= 48 And Convert.ToInt16(c) <= 57 Then
                    pret = True
                    pHasNumber = True
                Else
                    ' A comma or minus passes only once and not as the last character, a minus
                    ' only in front: "1,5" and "-5" are True, "1,", "1,2,3" and "1-2" are False.
                    If c = "," Or c = "-" Then
                        If str.Substring(str.Length - 1) <> c And str.IndexOf(c) = str.LastIndexOf(c) And (c = "," Or str.IndexOf(c) = 0) Then
                            pHasSign = True
                        Else
                            pret = False
                            Exit For
                        End If
                    Else
                        pret = False
                        Exit For
                    End If
                End If
            Next
            If pHasSign = True Then
                If pHasNumber = False Then
                    pret = False
                End If
            End If
        Catch ex As Exception
        End Try
        Return pret
    End Function
End Class
