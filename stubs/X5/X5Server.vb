' Stand-in for the SQL Server behind the X5 components (and for the X5 client registry): it keeps
' everything in the folder named by the environment variable X5_STUB_DIR (see README.md):
'   X5.xml            logins of the server and the registered clients ("Mandanten")
'   MSSQL\DATA\*.mdf  one file per database (tables of rows as XML); master.mdf is the master database
' It carries out the few statements the program issues on those files.

Friend Module X5Server

    ''' <summary>
    ''' A blank or unset variable throws here, but a folder that does not exist passes and fails
    ''' only when a file in it is read.
    ''' </summary>
    Friend Const RootVariable As String = "X5_STUB_DIR"

    Friend Function Root() As String
        Dim sRoot As String = Environment.GetEnvironmentVariable(RootVariable)
        If String.IsNullOrEmpty(sRoot) Then Throw New Exception("X5 stand-in: the environment variable " & RootVariable & " names no installation folder.")
        Return sRoot
    End Function

    Friend Function StateFile() As String
        Return Path.Combine(Root, "X5.xml")
    End Function

    Friend Function DataFolder() As String
        Return Path.Combine(Root, "MSSQL", "DATA")
    End Function

    Friend Function LoadState() As XDocument
        Return XDocument.Load(StateFile)
    End Function

    Friend Sub SaveState(ByVal oState As XDocument)
        oState.Save(StateFile)
    End Sub

    ''' <summary>Returns "" when the login may open the database, else the server's message.</summary>
    Friend Function CheckLogin(ByVal sUser As String, ByVal sPassword As String, ByVal sDatabase As String, ByRef iNumber As Integer) As String
        Dim blnLogin As Boolean = LoadState.Root.Elements("Login").Any(Function(l) String.Equals(CStr(l.@User), sUser, StringComparison.OrdinalIgnoreCase) AndAlso CStr(l.@Password) = sPassword)
        If Not blnLogin Then
            iNumber = 18456
            Return "Login failed for user '" & sUser & "'."
        End If
        If DatabaseFile(sDatabase) Is Nothing Then
            iNumber = 4060
            Return "Cannot open database """ & sDatabase & """ requested by the login. The login failed."
        End If
        Return ""
    End Function

    ''' <summary>The database's file, or Nothing when the server has no such database.</summary>
    Friend Function DatabaseFile(ByVal sDatabase As String) As String
        If Not Directory.Exists(DataFolder) Then Return Nothing
        For Each sFile As String In Directory.GetFiles(DataFolder, "*.mdf")
            If String.Equals(Path.GetFileNameWithoutExtension(sFile), sDatabase, StringComparison.OrdinalIgnoreCase) Then Return sFile
        Next
        Return Nothing
    End Function

    ''' <summary>BACKUP DATABASE "db" TO DISK = 'file' … and UPDATE table SET column = 'value'.</summary>
    Friend Sub Execute(ByVal sDatabase As String, ByVal SQL As String)
        Dim m As Match = Regex.Match(SQL, "^\s*BACKUP\s+DATABASE\s+""((?:[^""]|"""")*)""\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim sName As String = m.Groups(1).Value.Replace("""""", """")
            Dim sDisk As String = m.Groups(2).Value.Replace("''", "'")
            Dim sFile As String = DatabaseFile(sName)
            If sFile Is Nothing Then Throw New Exception("Database '" & sName & "' does not exist. Make sure that the name is entered correctly.")
            Try
                ' The database file is copied as it is, so the backup holds the same XML as the
                ' .mdf, whereas SQL Server writes a backup set in its own media format.
                File.Copy(sFile, sDisk, True)
            Catch ex As Exception
                Throw New Exception("Cannot open backup device '" & sDisk & "'. " & ex.Message & " BACKUP DATABASE is terminating abnormally.")
            End Try
            Return
        End If

        m = Regex.Match(SQL, "^\s*UPDATE\s+(\w+)\s+SET\s+(\w+)\s*=\s*'((?:[^']|'')*)'\s*$", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim oDb As XDocument = LoadDatabase(sDatabase)
            Dim oTable As XElement = GetTable(oDb, m.Groups(1).Value)
            Dim sColumn As String = m.Groups(2).Value
            Dim oRows = oTable.Elements("Row").ToList
            ' An unknown column is caught only when the table has rows: an empty table accepts any
            ' name and is saved unchanged, whereas SQL Server rejects the name in any case.
            If oRows.Count > 0 AndAlso Not oRows.Any(Function(r) r.Attribute(sColumn) IsNot Nothing) Then Throw New Exception("Invalid column name '" & sColumn & "'.")
            For Each oRow As XElement In oRows
                oRow.SetAttributeValue(sColumn, m.Groups(3).Value.Replace("''", "'"))
            Next
            oDb.Save(DatabaseFile(sDatabase))
            Return
        End If

        Throw New Exception("Incorrect syntax: the X5 stand-in does not carry out '" & SQL & "'.")
    End Sub

    ''' <summary>SELECT * FROM [db..]table [WHERE column LIKE 'pattern']; master..sysdatabases lists the databases.</summary>
    Friend Function Query(ByVal sDatabase As String, ByVal SQL As String) As DataTable
        Dim m As Match = Regex.Match(SQL, "^\s*SELECT\s+\*\s+FROM\s+(?:(\w+)\.\w*\.)?(\w+)(?:\s+WHERE\s+(\w+)\s+LIKE\s+'((?:[^']|'')*)')?\s*$", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New Exception("Incorrect syntax: the X5 stand-in does not carry out '" & SQL & "'.")
        If m.Groups(1).Success Then sDatabase = m.Groups(1).Value
        Dim sTable As String = m.Groups(2).Value
        Dim oResult As New DataTable(sTable)

        If String.Equals(sTable, "sysdatabases", StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(sDatabase, "master", StringComparison.OrdinalIgnoreCase) Then
            ' Only name and filename come back, one row per .mdf with its full path; SQL Server's
            ' sysdatabases has further columns.
            oResult.Columns.Add("name")
            oResult.Columns.Add("filename")
            For Each sFile As String In Directory.GetFiles(DataFolder, "*.mdf")
                oResult.Rows.Add(Path.GetFileNameWithoutExtension(sFile), sFile)
            Next
        Else
            If DatabaseFile(sDatabase) Is Nothing Then Throw New Exception("Database '" & sDatabase & "' does not exist.")
            Dim oTable As XElement = GetTable(LoadDatabase(sDatabase), sTable)
            For Each oAttribute As XAttribute In oTable.Elements("Row").Attributes
                If Not oResult.Columns.Contains(oAttribute.Name.LocalName) Then oResult.Columns.Add(oAttribute.Name.LocalName)
            Next
            For Each oRow As XElement In oTable.Elements("Row")
                Dim oNew As DataRow = oResult.NewRow
                For Each oAttribute As XAttribute In oRow.Attributes
                    oNew(oAttribute.Name.LocalName) = oAttribute.Value
                Next
                oResult.Rows.Add(oNew)
            Next
        End If

        If m.Groups(3).Success Then
            Dim sColumn As String = m.Groups(3).Value
            If Not oResult.Columns.Contains(sColumn) Then Throw New Exception("Invalid column name '" & sColumn & "'.")
            ' Only % and _ become wildcards; a [...] class, which SQL Server's LIKE accepts, is
            ' matched literally because Regex.Escape escapes the opening bracket.
            Dim sPattern As String = "^" & Regex.Escape(m.Groups(4).Value.Replace("''", "'")).Replace("%", ".*").Replace("_", ".") & "$"
            For Each oRow As DataRow In oResult.Select()
                If oRow.IsNull(sColumn) OrElse Not Regex.IsMatch(CStr(oRow(sColumn)), sPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then oRow.Delete()
            Next
            oResult.AcceptChanges()
        End If
        Return oResult
    End Function

    Friend Function LoadDatabase(ByVal sDatabase As String) As XDocument
        Return XDocument.Load(DatabaseFile(sDatabase))
    End Function

    Private Function GetTable(ByVal oDb As XDocument, ByVal sTable As String) As XElement
        Dim oTable As XElement = oDb.Root.Elements("Table").FirstOrDefault(Function(t) String.Equals(CStr(t.@Name), sTable, StringComparison.OrdinalIgnoreCase))
        If oTable Is Nothing Then Throw New Exception("Invalid object name '" & sTable & "'.")
        Return oTable
    End Function

End Module
