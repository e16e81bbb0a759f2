''' <summary>
''' Builds an OLE DB connection string for SQL Server from a server name, a user name and an
''' optional password, aimed at the master catalog. It then opens that string through a late-bound
''' IxvaBex.clsConnection COM object. CheckServer opens the connection, reads its state and closes
''' it again. GetConnection returns the still-open object, so the caller must close it. Both store
''' the object in the shared oConnection field, so each call replaces the previous one.
''' </summary>
Public Class clsServerInfo

    ''' <summary>
    ''' Declared without a type, so it is Object, and its members such as OpenDBByConnectionString
    ''' are bound at run time.
    ''' </summary>
    Private Shared oConnection
    Public Shared Function CheckServer(ByVal server As String, ByVal User As String, ByVal Passwort As String) As Boolean

        Dim Connectionstring_ As String = ""

        Connectionstring_ = "Provider=SQLOLEDB"

        ' An empty user name aborts before any connection attempt, while an empty password just
        ' leaves out the Password key.
        If (Not User.Length() = 0) Then
            Connectionstring_ += ";User ID = " + User
        Else
            Throw New Exception("Es wurde kein Benutzername für die Datenbankverbindung angegeben!")
        End If
        If (Not Passwort.Length = 0) Then
            Connectionstring_ += ";Password = " + Passwort
        End If

        Connectionstring_ += ";Current Language=english"
        Connectionstring_ += ";Connect Timeout = 10"
        Connectionstring_ += ";Integrated Secutity= true"
        Connectionstring_ += ";Persist Security Info= false"
        Connectionstring_ += ";Net=dbmssocn"
        Connectionstring_ += ";Initial Catalog=master"
        Connectionstring_ += ";Data Source=" + server
        Dim Connected As Boolean
        Try
            oConnection = CreateObject("IxvaBex.clsConnection")
            Connected = oConnection.OpenDBByConnectionString(Connectionstring_)
            ' The returned value comes from IsConnected, read here before CloseConnection, and
            ' replaces the value from the open call.
            Connected = oConnection.IsConnected
            ' The check needs the connection no longer.
            oConnection.CloseConnection()
        Catch ex As Exception
            Throw ex
        End Try

        Return Connected
    End Function
    Public Shared Function GetConnection(ByVal server As String, ByVal User As String, ByVal Passwort As String) As Object

        Dim Connectionstring_ As String = ""

        Connectionstring_ = "Provider=SQLOLEDB"

        If (Not User.Length() = 0) Then
            Connectionstring_ += ";User ID = " + User
        Else
            Throw New Exception("Es wurde kein Benutzername für die Datenbankverbindung angegeben!")
        End If
        If (Not Passwort.Length = 0) Then
            Connectionstring_ += ";Password = " + Passwort
        End If

        Connectionstring_ += ";Current Language=english"
        Connectionstring_ += ";Connect Timeout = 10"
        Connectionstring_ += ";Integrated Secutity= true"
        Connectionstring_ += ";Persist Security Info= false"
        Connectionstring_ += ";Net=dbmssocn"
        Connectionstring_ += ";Initial Catalog=master"
        Connectionstring_ += ";Data Source=" + server
        Try
            oConnection = New Object()
            oConnection = CreateObject("IxvaBex.clsConnection")
            ' Failures to open reach the caller only as exceptions, because the open call's return
            ' value is not kept.
            oConnection.OpenDBByConnectionString(Connectionstring_)
        Catch ex As Exception
            Throw ex
        End Try

        Return oConnection
    End Function
End Class
