''' <summary>
''' Diese Klasse dient der Identifizierung von WELROLOR Data Systemen
''' </summary>
Public Class X5PosInfo
    Public Event Progress(ByVal value As Integer, ByVal maximum As Integer)
    Private _arMessages As ArrayList = Nothing
    ''' <summary>
    ''' Path of the INI file that LoadConfigFile reads. Only Init and GetInstalledPos set it, so a
    ''' new instance must call one of them before LoadPosMandant, or the reader gets an empty path
    ''' and LoadConfigFile throws.
    ''' </summary>
    Private _strWELROLORIniFile As String = ""
    ''' <summary>
    ''' Shared by GetPosName and InitializePosDBConnection. It is kept open between calls so that
    ''' several mandants on the same database file reuse one connection.
    ''' </summary>
    Private WithEvents _con As OleDb.OleDbConnection
    Private _dbName As String = ""
    Private _dbuser As String = ""
    Private _dbPasswort As String = ""
    Private _dbServerName As String = ""
    Private _dbPath As String = ""
    Private _dbType As String = ""
    Private _isDefault As Boolean = False
    ''' <summary>
    ''' Set by LoadPosMandant from the three-digit id, so "007" becomes 7.
    ''' </summary>
    Private _mandantID As Integer = 0

#Region "Properties"
    Public Property MandantID() As Integer
        Get
            Return _mandantID
        End Get
        Set(ByVal value As Integer)
            _mandantID = value
        End Set
    End Property
    Public Property DBName() As String
        Get
            Return _dbName
        End Get
        Set(ByVal value As String)
            _dbName = value
        End Set
    End Property
    Public Property DBUser() As String
        Get
            Return _dbuser
        End Get
        Set(ByVal value As String)
            _dbuser = value
        End Set
    End Property
    Public Property DBPasswort() As String
        Get
            Return _dbPasswort
        End Get
        Set(ByVal value As String)
            _dbPasswort = value
        End Set
    End Property
    Public Property DBServerName() As String
        Get
            Return _dbServerName
        End Get
        Set(ByVal value As String)
            _dbServerName = value
        End Set
    End Property
    Public Property DBPath() As String
        Get
            Return _dbPath
        End Get
        Set(ByVal value As String)
            _dbPath = value
        End Set
    End Property
    Public Property DBType() As String
        Get
            Return _dbType
        End Get
        Set(ByVal value As String)
            _dbType = value
        End Set
    End Property
    Public Property IsDefault() As Boolean
        Get
            Return _isDefault
        End Get
        Set(ByVal value As Boolean)
            _isDefault = value
        End Set
    End Property
#End Region

    Public Sub Init()
        ' An empty connection has an empty DataSource, so the first GetPosName call still sees a
        ' different path and opens a real connection.
        _con = New OleDb.OleDbConnection()
        _strWELROLORIniFile = IO.Path.Combine(WELROLOR.Tools.clsPath.GemeinsameDokumente, "WELROLOR\WELROLORDataConfig.ini")
    End Sub
    Public ReadOnly Property Messages() As ArrayList
        Get
            ' The list is created lazily, so callers and AddMessage never receive Nothing.
            If _arMessages Is Nothing Then
                _arMessages = New ArrayList
            End If
            Return _arMessages
        End Get
    End Property
    ''' <summary>
    ''' Builds one mandant from its "...\Kasse32&lt;id&gt;\DBres\&lt;key&gt;=&lt;value&gt;" lines.
    ''' It returns Nothing when no line matches, and throws when id is not exactly three characters.
    ''' </summary>
    Public Function LoadPosMandant(ByVal id As String) As X5PosInfo
        Try
            Dim pos As X5PosInfo = Nothing
            If id.Length <> 3 Then
                Throw New Exception("Parsing fehler")
            End If

            Dim s As String
            For Each s In LoadConfigFile()
                ' The match ignores case, but the Replace below does not. The prefix is only
                ' stripped when the line uses this exact casing; otherwise the Select finds no
                ' key.
                If s.ToLower.Contains("software\welrolor data gmbh\kasse32" & id & "\dbres\") Then
                    s = s.Replace("Software\WELROLOR Data GmbH\Kasse32" & id & "\DBres\", "")
                    ' A line can still end in a line-feed after splitting the file, so it is
                    ' removed before the key and value are separated.
                    s = s.Replace(vbLf, "")
                    ' A value that itself contains "=" gives more than two parts, so the whole
                    ' line is ignored. Example: "DBPath=C:\k.mdb" gives the parts DBPath and
                    ' C:\k.mdb, so pos.DBPath becomes C:\k.mdb.
                    If s.Split("=").Length = 2 Then
                        If pos Is Nothing Then pos = New X5PosInfo
                        Select Case s.Split("=")(0)
                            Case "DBUser" : pos.DBUser = s.Split("=")(1)
                            Case "DBServerName" : pos.DBServerName = s.Split("=")(1)
                            Case "DBPath" : pos.DBPath = s.Split("=")(1)
                            Case "DBType" : pos.DBType = s.Split("=")(1)
                            Case "DBName" : pos.DBName = s.Split("=")(1)
                            Case "DBPassword" : pos.DBPasswort = s.Split("=")(1)
                            Case "DEFAULT"
                                ' A value of 1 marks the mandant as default; any other value
                                ' clears the flag.
                                If s.Split("=")(1) = 1 Then
                                    pos.IsDefault = True
                                Else
                                    pos.IsDefault = False
                                End If

                        End Select
                        ' This is set on every recognised key=value line, so it only happens once
                        ' a matching line exists. For id "001" the MandantID is 1.
                        pos.MandantID = Convert.ToInt32(id)
                    End If
                End If
            Next
            Return pos
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Liefert eine Auflistung der installierten Kassensysteme
    ''' </summary>
    Public Function GetInstalledPos(Optional ByVal arMandanten2get As ArrayList = Nothing) As DataTable
        ' Collects the mandants found by LoadPosMandant; the DEFAULT line later marks them.
        Dim arr As ArrayList = New ArrayList
        Dim pos As X5PosInfo
        Dim row As DataRow

        ' The path is resolved again here, so this method also works without a prior Init call.
        _strWELROLORIniFile = IO.Path.Combine(WELROLOR.Tools.clsPath.GemeinsameDokumente, "WELROLOR\WELROLORDataConfig.ini")
        AddMessage("Ermittel installierte Kassensysteme")
        AddMessage(" - Suche WELROLOR Data Konfigurationsdatei")
        If IO.File.Exists(_strWELROLORIniFile) Then
            AddMessage(" - - Konfigurationdatei gefunden.")
            Dim lst As ArrayList
            Try
                lst = LoadConfigFile()
            Catch ex As Exception
                Throw ex
            End Try

            If Not lst Is Nothing And lst.Count > 0 Then
                Dim name As String
                Dim id As String
                AddMessage(" - Konfigurationsdatei erfolgreich geladen")
                For Each s As String In lst
                    ' Per-mandant detail lines are skipped here because LoadPosMandant reads them
                    ' separately. The Mandanten lines do not match this test, because "mandanten"
                    ' follows "gmbh\" in them.
                    If s.ToLower.Contains("software\welrolor data gmbh\kasse") Then
                        'SKIP

                    ElseIf s.Contains("Software\WELROLOR Data GmbH\Mandanten\Kasse32\DEFAULT") Then
                        ' The DEFAULT line only marks mandants already collected in arr. If it
                        ' appears in the file before the ID lines, no mandant is marked.
                        If s.Split("=").Length = 2 Then
                            Dim defaultID As String = s.Split("=")(1)
                            If WELROLOR.Tools.clsVB6.IsNumeric(defaultID) Then
                                Dim pos2Set As X5PosInfo
                                For Each pos2Set In arr
                                    If pos2Set.MandantID = Convert.ToInt64(defaultID) Then
                                        pos2Set.IsDefault = True
                                    End If
                                Next
                            End If
                        End If

                    ElseIf s.ToLower.Contains("software\welrolor data gmbh\mandanten\kasse32\id") Then
                        ' Example: "Software\WELROLOR Data GmbH\Mandanten\Kasse32\ID001=Filiale"
                        ' becomes "001=Filiale", so id is "001" and name is "Filiale".
                        s = s.Replace("Software\WELROLOR Data GmbH\Mandanten\Kasse32\ID", "")
                        If s.Split("=").Length = 2 Then
                            id = s.Split("=")(0)
                            name = s.Split("=")(1)

                            id = id.Replace(vbLf, "")
                            ' Both checks abort the whole listing with an exception rather than
                            ' skipping the faulty entry.
                            If Not WELROLOR.Tools.clsVB6.IsNumeric(id) Then
                                Throw New Exception("WELROLOR Data Konfiguration Parsing Fehler: ID nicht numerisch.")
                            End If
                            If name.Length = 0 Then
                                Throw New Exception("WELROLOR Data Konfiguration Parsing Fehler: Kein Kassenmandantname.")
                            End If
                            ' LoadPosMandant rereads the whole config file for every ID line, and
                            ' throws if the id is not three characters long.
                            pos = LoadPosMandant(id)
                            If Not pos Is Nothing Then arr.Add(pos)

                        End If
                    End If
                Next
            End If
        Else
            AddMessage("Es konnte keine Konfigurationdatei ermittelt werden.")
        End If
        'Datentabelle mit Infos zu allen Mandanten erstellen
        Dim dt As DataTable = CreateDataTable()
        If Not arr Is Nothing Then
            For Each pos In arr
                ' Mandants whose database file is missing are reported in Messages and left out of
                ' the table.
                If IO.File.Exists(pos.DBPath) Then
                    row = dt.NewRow
                    ' This opens or reuses the connection to the mandant's database. It throws
                    ' when the Kassen table is empty, which ends the whole listing.
                    row("Mandantenname") = GetPosName(pos.DBPath)
                    ' The ID column is a String, so MandantID 1 is stored as "1". The DBServer and
                    ' DBPath columns stay DBNull, because the path is written to "catalog".
                    row("ID") = pos.MandantID
                    row("catalog") = pos.DBPath
                    row("DBUser") = pos.DBUser
                    row("dbPW") = pos.DBPasswort
                    row("PrintserverPath") = ""
                    row("PrintserverReachable") = False
                    row("DBServerIsLocal") = True
                    row("Type") = "POS"
                    dt.Rows.Add(row)
                Else
                    AddMessage("ACHTUNG: Kassendatenbankdatei '" & pos.DBPath & "' wurde nicht gefunden.")
                End If
            Next
        End If
        Return dt
    End Function
    Private Function LoadConfigFile() As ArrayList
        Dim tr As IO.TextReader
        Dim arr As ArrayList = New ArrayList
        Dim lines As String = ""
        Try
            ' The whole file is read at once and split into lines. An empty file still returns one
            ' empty entry, so the caller's Count > 0 test passes.
            tr = New IO.StreamReader(_strWELROLORIniFile)
            lines = tr.ReadToEnd
            Dim s As String
            For Each s In lines.Split(Environment.NewLine)
                arr.Add(s)
            Next
        Catch ex As IO.IOException
            AddMessage(" - - IO Fehler während des ladens: " & ex.Message)
            ' Both catch blocks log the error first and then rethrow it with a German message that
            ' includes the original text.
            Throw New Exception("Ein Fehler ist während des ladens der WELROLOR Data Konfigurationsdatei aufgetreten:" & Environment.NewLine & ex.Message)
        Catch ex As Exception
            AddMessage(" - - Fehler während des ladens: " & ex.Message)
            Throw New Exception("Ein Fehler ist während des ladens der WELROLOR Data Konfigurationsdatei aufgetreten:" & Environment.NewLine & ex.Message)
        Finally
            If tr IsNot Nothing Then tr.Close()
            tr = Nothing
        End Try
        Return arr
    End Function
    Private Sub AddMessage(ByVal txt As String)
        ' Each entry gets a short local-time prefix, for example "14:05: text".
        Messages.Add(DateTime.Now.ToShortTimeString & ": " & txt)
    End Sub
    ''' <summary>
    ''' Reads Kassenname from the first row of the Kassen table, and throws "EmptyPos" when the
    ''' table has no rows. A connection is opened here when _con is Nothing or is not on DBPath.
    ''' </summary>
    Private Function GetPosName(ByVal DBPath As String) As String
        Dim strReturn As String = ""
        ' The database is only reconnected when the path differs from the current one. Consecutive
        ' mandants sharing a file therefore skip reconnecting.
        If _con Is Nothing OrElse _con.DataSource <> DBPath Then
            Try
                If Not InitializePosDBConnection(DBPath) Then
                    Throw New Exception("Konnte keine Verbindung zur Kassendatenbank '" & DBPath & "' aufbauen.")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End If
        ' Only the first row's Kassenname is used; any further rows are ignored.
        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Kassen]", _con)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            strReturn = CStr(dt.Rows(0)("Kassenname"))
        Else
            Throw New Exception("EmptyPos")
        End If
        Return strReturn
    End Function
    Private Function InitializePosDBConnection(ByVal databaseFile As String) As Boolean
        ' The file path is inserted into the <databasefile> placeholder below.
        Dim connstr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=<databasefile>;Persist Security Info=False;"
        Dim blnback As Boolean = False
        If Not _con Is Nothing Then
            ' An old connection is only closed and released when it is not already closed. In
            ' every case it is then replaced by a new one.
            If _con.State <> ConnectionState.Closed Then
                _con.Close()
                _con = Nothing
            End If
        End If
        ' A missing file throws here. A file that exists but cannot be opened makes the method
        ' return False instead, because the exception from Open is discarded.
        If Not IO.File.Exists(databaseFile) Then
            Throw New Exception("Konnte Datenbankdatei '" & databaseFile & "' nicht finden.")
        End If
        _con = New OleDb.OleDbConnection(connstr.Replace("<databasefile>", databaseFile))
        Try
            _con.Open()
            blnback = True
        Catch ex As Exception

        Finally
            connstr = Nothing
            GC.Collect()
        End Try
        Return blnback
    End Function
    ''' <summary>
    ''' Defines the column set that GetInstalledPos fills. The two Boolean columns hold the fixed
    ''' values False and True for every POS row.
    ''' </summary>
    Private Shared Function CreateDataTable() As DataTable
        Dim dt As New DataTable("Mandantendaten")
        Try
            dt.Columns.Add("Mandantenname", GetType(System.String))
            dt.Columns.Add("ID", GetType(System.String))
            dt.Columns.Add("catalog", GetType(System.String))
            dt.Columns.Add("DBUser", GetType(System.String))
            dt.Columns.Add("DBServer", GetType(System.String))
            dt.Columns.Add("DBPath", GetType(System.String))
            dt.Columns.Add("dbPW", GetType(System.String))
            dt.Columns.Add("PrintserverPath", GetType(System.String))
            dt.Columns.Add("PrintserverReachable", GetType(System.Boolean))
            dt.Columns.Add("DBServerIsLocal", GetType(System.Boolean))
            dt.Columns.Add("Type", GetType(System.String))
        Catch ex As Exception
            Throw ex
        Finally
            If dt Is Nothing Then dt = New DataTable("Mandantendaten")
        End Try
        Return dt
    End Function
End Class
