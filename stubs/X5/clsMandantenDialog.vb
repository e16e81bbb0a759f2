' Stand-in for the X5 component LorveLio.clsMandantenDialog: selects, registers and restores X5 clients
' ("Mandanten"). The clients are the <Mandant> entries of X5.xml in the stand-in's folder (X5Server.vb).

<ProgId("LorveLio.clsMandantenDialog")>
Public Class clsMandantenDialog

    Private Shared ReadOnly DatenFelder As String() = {"MandantenName", "DBName", "DBServerName", "DBUser", "DBPassword", "DBPath"}

    Private mDaten As clsMandantenDaten
    Private mConnection As clsConnection
    Private mError As String = ""
    Private mErrorNumber As Integer

    ''' <summary>Selects the client of the application whose ID is Index and opens its database.</summary>
    Public Function SetMandantByIndex(ByVal sApplication As String, ByVal Index As Short, Optional ByVal bNoBackup As Boolean = True, Optional ByVal bAskWhenBackup As Boolean = False) As Boolean
        Dim oEntry As XElement = Mandanten(X5Server.LoadState, sApplication).FirstOrDefault(Function(e) CInt(e.@ID) = Index)
        If oEntry Is Nothing Then Return Fail(1, "Mandant " & Index & " der Anwendung " & sApplication & " ist nicht angelegt.")

        Dim oDaten As New clsMandantenDaten
        oDaten.MandantenID = CInt(oEntry.@ID)
        For Each sFeld As String In DatenFelder
            CallByName(oDaten, sFeld, CallType.Let, If(oEntry.Attribute(sFeld)?.Value, ""))
        Next
        Dim oConnection As New clsConnection
        If Not oConnection.Open(oDaten.DBUser, oDaten.DBPassword, oDaten.DBName) Then Return Fail(oConnection.LastErrorNumber, oConnection.LastErrorMsg)

        mDaten = oDaten
        mConnection = oConnection
        Return True
    End Function

    Public Function GetMandantenCount(Optional ByVal sApplication As String = "PP32") As Short
        Return CShort(Mandanten(X5Server.LoadState, sApplication).Count)
    End Function

    Public Function GetMandantenDaten() As clsMandantenDaten
        Return mDaten
    End Function

    ''' <summary>The open connection of the selected client (the same object on every call).</summary>
    Public Function GetConnection() As clsConnection
        Return mConnection
    End Function

    ''' <summary>The installation's backup folder (attribute BackupPath of X5.xml), "" when none is set.</summary>
    Public Function GetBackupPath() As String
        Return If(X5Server.LoadState.Root.@BackupPath, "")
    End Function

    ''' <summary>Registers the client under the application after logging in to its database; a client of
    ''' the same database is updated instead. The new ID is written back into the data.</summary>
    Public Function CreateMandant(ByVal oMandantenDaten As clsMandantenDaten, Optional ByVal sApp As String = "PP32") As Boolean
        Dim oConnection As New clsConnection
        If Not oConnection.Open(oMandantenDaten.DBUser, oMandantenDaten.DBPassword, oMandantenDaten.DBName) Then Return Fail(oConnection.LastErrorNumber, oConnection.LastErrorMsg)

        Dim oState As XDocument = X5Server.LoadState
        Dim oListe As List(Of XElement) = Mandanten(oState, sApp).ToList
        Dim oEntry As XElement = oListe.FirstOrDefault(Function(e) String.Equals(e.@DBName, oMandantenDaten.DBName, StringComparison.OrdinalIgnoreCase))
        If oEntry Is Nothing Then
            oEntry = New XElement("Mandant", New XAttribute("App", sApp), New XAttribute("ID", If(oListe.Count = 0, 1, oListe.Max(Function(e) CInt(e.@ID)) + 1)))
            oState.Root.Add(oEntry)
        End If
        For Each sFeld As String In DatenFelder
            oEntry.SetAttributeValue(sFeld, CallByName(oMandantenDaten, sFeld, CallType.Get))
        Next
        X5Server.SaveState(oState)
        oMandantenDaten.MandantenID = CInt(oEntry.@ID)
        Return True
    End Function

    ''' <summary>Restores a backup file (written by BACKUP DATABASE) as database NewDBName (or the data's
    ''' DBName), replacing one of that name; logs in with the data's user and password.</summary>
    Public Function RestoreDatabaseFromFile(ByVal Filename As String, ByVal oMandantenDaten As clsMandantenDaten, Optional ByVal NewDBName As String = "") As Boolean
        Dim oConnection As New clsConnection
        If Not oConnection.Open(oMandantenDaten.DBUser, oMandantenDaten.DBPassword, "master") Then Return Fail(oConnection.LastErrorNumber, oConnection.LastErrorMsg)
        If NewDBName.Length = 0 Then NewDBName = oMandantenDaten.DBName
        If Not File.Exists(Filename) Then Return Fail(3201, "Cannot open backup device '" & Filename & "'. Operating system error 2(The system cannot find the file specified.).")
        Dim oBackup As XDocument
        Try
            oBackup = XDocument.Load(Filename)
            If oBackup.Root.Name.LocalName <> "Database" Then Throw New Exception()
        Catch ex As Exception
            Return Fail(3241, "The media family on device '" & Filename & "' is incorrectly formed. SQL Server cannot process this media family.")
        End Try
        Dim sOld As String = X5Server.DatabaseFile(NewDBName)
        If sOld IsNot Nothing Then File.Delete(sOld)
        oBackup.Save(Path.Combine(X5Server.DataFolder, NewDBName & ".mdf"))
        Return True
    End Function

    Public Function LastErrorMsg() As String
        Return mError
    End Function

    Public Function LastErrorNumber() As Integer
        Return mErrorNumber
    End Function

    Private Function Fail(ByVal iNumber As Integer, ByVal sMessage As String) As Boolean
        mErrorNumber = iNumber
        mError = sMessage
        Return False
    End Function

    Private Shared Function Mandanten(ByVal oState As XDocument, ByVal sApplication As String) As IEnumerable(Of XElement)
        Return oState.Root.Elements("Mandant").Where(Function(e) String.Equals(e.@App, sApplication, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
