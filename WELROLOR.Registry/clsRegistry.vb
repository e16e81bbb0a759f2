
''' <summary>
''' Reads one registry key at a time: LoadKey opens it (by hive and path, or by the full path that
''' getpath returns), then Name, Subkeys, Values and Value describe it.
''' </summary>
Public Class clsRegistry

    Public Enum Registry
        HKEY_CLASSES_ROOT
        HKEY_CURRENT_USER
        HKEY_LOCAL_MACHINE
        HKEY_USERS
        HKEY_CURRENT_CONFIG
    End Enum

    Private mHive As Registry
    Private mPath As String = ""
    Private mKey As RegistryKey

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens Path below the hive read-only; "\" (or an empty path) is the hive itself.
    ''' </summary>
    Public Function LoadKey(ByVal Hive As Registry, ByVal Path As String) As Boolean
        Dim oKey As RegistryKey
        Try
            Path = Path.Trim("\"c)
            oKey = GetHiveKey(Hive)
            If Path.Length > 0 Then oKey = oKey.OpenSubKey(Path)
            If oKey Is Nothing Then Return False
            mKey = oKey
            mHive = Hive
            mPath = Path
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a full path such as "HKEY_LOCAL_MACHINE\SOFTWARE\Vendor", the form getpath returns.
    ''' </summary>
    Public Function LoadKey(ByVal FullPath As String) As Boolean
        Dim iSep As Integer = FullPath.IndexOf("\"c)
        Dim sHive As String = If(iSep < 0, FullPath, FullPath.Substring(0, iSep))
        Dim oHive As Registry
        If Not [Enum].TryParse(sHive, True, oHive) Then Return False
        Return LoadKey(oHive, If(iSep < 0, "", FullPath.Substring(iSep + 1)))
    End Function

    ''' <summary>
    ''' The key's own name, or the hive's name for a hive root.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            If mPath.Length = 0 Then Return mHive.ToString
            Return mPath.Substring(mPath.LastIndexOf("\"c) + 1)
        End Get
    End Property

    ''' <summary>
    ''' The full path with the hive; a hive root ends in "\".
    ''' </summary>
    Public ReadOnly Property getpath() As String
        Get
            Return mHive.ToString & "\" & mPath
        End Get
    End Property

    Public ReadOnly Property Subkeys() As String()
        Get
            If mKey Is Nothing Then Return New String() {}
            Return mKey.GetSubKeyNames
        End Get
    End Property

    Public ReadOnly Property Values() As String()
        Get
            If mKey Is Nothing Then Return New String() {}
            Return mKey.GetValueNames
        End Get
    End Property

    Public ReadOnly Property Value(ByVal ValueName As String) As Object
        Get
            If mKey Is Nothing Then Return Nothing
            Dim oValue As Object = mKey.GetValue(ValueName)
            ' Callers show the value as text: a multi-string value as its strings on one line, a binary
            ' value as hex digits.
            If TypeOf oValue Is String() Then Return String.Join(" ", CType(oValue, String()))
            If TypeOf oValue Is Byte() Then Return BitConverter.ToString(CType(oValue, Byte())).Replace("-", " ")
            Return oValue
        End Get
    End Property

    Private Shared Function GetHiveKey(ByVal Hive As Registry) As RegistryKey
        Select Case Hive
            Case Registry.HKEY_CLASSES_ROOT : Return Global.Microsoft.Win32.Registry.ClassesRoot
            Case Registry.HKEY_CURRENT_USER : Return Global.Microsoft.Win32.Registry.CurrentUser
            Case Registry.HKEY_LOCAL_MACHINE : Return Global.Microsoft.Win32.Registry.LocalMachine
            Case Registry.HKEY_USERS : Return Global.Microsoft.Win32.Registry.Users
            Case Else : Return Global.Microsoft.Win32.Registry.CurrentConfig
        End Select
    End Function

End Class
