' Stand-in for the X5 component IxvaBex.clsConnection (a database connection to the X5 SQL Server),
' here opened on the stand-in server of X5Server.vb.
<ProgId("IxvaBex.clsConnection")>
Public Class clsConnection

    Private mConnected As Boolean
    Private mDatabase As String = ""
    Private mError As String = ""
    Friend LastErrorNumber As Integer

    ''' <summary>Opens the connection an OLE DB string describes (User ID, Password, Initial Catalog).</summary>
    Public Function OpenDBByConnectionString(Optional ByVal sConnectionString As String = "") As Boolean
        Dim oParts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each sPart As String In sConnectionString.Split(";"c)
            If sPart.Contains("=") Then oParts(sPart.Substring(0, sPart.IndexOf("=")).Trim) = sPart.Substring(sPart.IndexOf("=") + 1).Trim
        Next
        Return Open(ValueOf(oParts, "User ID"), ValueOf(oParts, "Password"), ValueOf(oParts, "Initial Catalog"))
    End Function

    Private Shared Function ValueOf(ByVal oParts As Dictionary(Of String, String), ByVal sKey As String) As String
        Dim sValue As String = ""
        oParts.TryGetValue(sKey, sValue)
        Return If(sValue, "")
    End Function

    Friend Function Open(ByVal sUser As String, ByVal sPassword As String, ByVal sDatabase As String) As Boolean
        mConnected = False
        ' An empty Initial Catalog opens master here, while SQL Server opens the login's default
        ' database.
        If sDatabase.Length = 0 Then sDatabase = "master"
        mError = X5Server.CheckLogin(sUser, sPassword, sDatabase, LastErrorNumber)
        If mError.Length > 0 Then Return False
        mDatabase = sDatabase
        mConnected = True
        Return True
    End Function

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mConnected
        End Get
    End Property

    Friend ReadOnly Property Database() As String
        Get
            Return mDatabase
        End Get
    End Property

    Public Function ExecuteSQL(ByVal SQL As String) As Boolean
        If Not mConnected Then
            mError = "Operation is not allowed when the object is closed."
            Return False
        End If
        Try
            X5Server.Execute(mDatabase, SQL)
            mError = ""
            Return True
        Catch ex As Exception
            mError = ex.Message
            Return False
        End Try
    End Function

    Public Function CloseConnection() As Object
        mConnected = False
        Return Nothing
    End Function

    Public Function LastErrorMsg() As String
        Return mError
    End Function

End Class
