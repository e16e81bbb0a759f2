' Stand-in for the X5 component IxvaBex.clsRecordset (a recordset over a query on the X5 SQL Server),
' here reading the stand-in server of X5Server.vb.
<ProgId("IxvaBex.clsRecordset")>
Public Class clsRecordset

    Private mTable As DataTable
    Private mPosition As Integer
    Private mError As String = ""
    Private mSQL As String = ""

    Public Function OpenRecordset(ByVal SQL As String, Optional ByVal Cursortype As Object = Nothing, Optional ByVal Locktype As Object = Nothing, Optional ByVal CursorLocation As Object = Nothing, Optional ByVal AternativeConnection As Object = Nothing) As Boolean
        Dim oConnection As clsConnection = TryCast(AternativeConnection, clsConnection)
        mSQL = SQL
        mTable = Nothing
        If oConnection Is Nothing OrElse Not oConnection.IsConnected Then
            mError = "Operation is not allowed when the object is closed."
            Return False
        End If
        Try
            mTable = X5Server.Query(oConnection.Database, SQL)
            mPosition = 0
            mError = ""
            Return True
        Catch ex As Exception
            mError = ex.Message
            Return False
        End Try
    End Function

    Public ReadOnly Property RecordCount() As Integer
        Get
            If mTable Is Nothing Then Return 0
            Return mTable.Rows.Count
        End Get
    End Property

    Public Sub MoveFirst()
        mPosition = 0
    End Sub

    Public Sub MoveNext()
        mPosition += 1
    End Sub

    Public Function Fields(ByVal Index As Object) As clsField
        If mTable Is Nothing OrElse mPosition >= mTable.Rows.Count Then Throw New Exception("Either BOF or EOF is True, or the current record has been deleted.")
        If Not mTable.Columns.Contains(CStr(Index)) Then Throw New Exception("Item cannot be found in the collection corresponding to the requested name or ordinal.")
        Return New clsField(mTable.Rows(mPosition)(CStr(Index)))
    End Function

    ''' <summary>1 while open, 0 when closed.</summary>
    Public ReadOnly Property State() As Integer
        Get
            Return If(mTable Is Nothing, 0, 1)
        End Get
    End Property

    Public Sub CloseRecordset()
        mTable = Nothing
    End Sub

    Public Function LastErrorMsg() As String
        Return mError
    End Function

    Public ReadOnly Property LastSQL() As String
        Get
            Return mSQL
        End Get
    End Property

End Class

' Stand-in for IxvaBex.clsField, one column of the current record.
Public Class clsField

    Private ReadOnly mValue As Object

    Friend Sub New(ByVal oValue As Object)
        mValue = oValue
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return mValue
        End Get
    End Property

End Class
