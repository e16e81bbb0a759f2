' Reads tenant (Mandant) data through late-bound COM objects made with CreateObject, returns it as
' DataTables, and backs up or restores a tenant's SQL Server database. Each public method creates
' its own mandant dialog object, selects a tenant by index with SetMandantByIndex and then reads
' GetMandantenDaten or uses its connection. The private helpers add the print-server path, whether
' that folder is reachable and whether the database server is this machine. Every method writes
' timestamped progress and error text into one shared list through AddError, and nothing in the
' class clears it. RestoreX5DB registers a helper tenant first, then restores the file and
' re-reads the tenant list through GetX5Mandanten before it registers the restored tenant.
Imports System.IO
Imports WELROLOR.Registry
Imports WELROLOR.Network
Imports WELROLOR.Tools
Imports WELROLOR


''' <summary>
''' All members are Shared, so the message list and the Progress event are process-wide and shared
''' by every caller.
''' </summary>
Public Class clsX5MandantenInfo

    ''' <summary>
    ''' Created lazily by Errors or AddError; each entry is a string made of the current time, a
    ''' space and the message.
    ''' </summary>
    Private Shared marError As ArrayList
    ''' <summary>
    ''' Raised by GetX5Mandanten once per tenant, with value set to the tenant index itself rather
    ''' than its position in the list. With a caller list {3, 7}, the two events are (3, 2) and (7,
    ''' 2), so value can exceed maximum.
    ''' </summary>
    Public Shared Event Progress(ByVal value As Integer, ByVal maximum As Integer)

#Region "Properties"

    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller that clears it clears it for all
    ''' methods. It also holds plain progress lines, not only errors.
    ''' </summary>
    Public Shared ReadOnly Property Errors() As ArrayList
        Get
            If marError Is Nothing Then marError = New ArrayList
            Return marError
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Builds a table with at most one row, for the tenant whose index is MandantID. The index is
    ''' converted to Single for SetMandantByIndex. Unlike GetX5Mandanten, this method leaves the
    ''' Type column empty. If the tenant cannot be selected, the message goes to Errors and an empty
    ''' table is returned; exceptions are recorded and rethrown.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten aller auf dem Computer installierte Mandanten")> _
 Public Shared Function GetMandantInfo(ByVal MandantID As Long) As DataTable

        Dim dTableMandanten As DataTable = Nothing
        Dim oRowMandant As DataRow
        Dim arLog As New ArrayList
        Dim oMandantenDialog As Object

        Try

            dTableMandanten = CreateDataTable()

            arLog.Add("Erstelle mandantenklasse")
            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            'Nächsten gesetzten Mandanten auswählen
            If oMandantenDialog.SetMandantByIndex("pp32", Convert.ToSingle(MandantID), True, False) Then
                arLog.Add("Mandant gesetted")

                ' Exit Try runs the Finally block and then returns the empty table, without adding
                ' anything to Errors.
                If oMandantenDialog.GetMandantenDaten Is Nothing Then Exit Try

                arLog.Add("Sammel Daten")

                oRowMandant = dTableMandanten.NewRow

                arLog.Add("neue dr in dt")

                ' Each GetMandantenDaten access is a new late-bound call on the COM object. The
                ' column names must match those created in CreateDataTable, or the row indexer
                ' throws.
                oRowMandant("Mandantenname") = oMandantenDialog.GetMandantenDaten.MandantenName
                arLog.Add(oRowMandant("Mandantenname"))
                oRowMandant("ID") = oMandantenDialog.GetMandantenDaten.MandantenID
                arLog.Add(oRowMandant("ID"))
                oRowMandant("catalog") = oMandantenDialog.GetMandantenDaten.DBName
                arLog.Add(oRowMandant("catalog"))
                oRowMandant("DBUser") = oMandantenDialog.GetMandantenDaten.DBUser
                arLog.Add(oRowMandant("DBUser"))
                oRowMandant("DBServer") = oMandantenDialog.GetMandantenDaten.DBServerName
                arLog.Add(oRowMandant("DBServer"))
                ' Reads the server name back from the row just filled, and Option Strict Off
                ' converts it from Object to String.
                oRowMandant("DBServerIsLocal") = clsX5MandantenInfo.CheckSQLServer(oRowMandant("DBServer"))
                oRowMandant("DBPath") = oMandantenDialog.GetMandantenDaten.DBPath
                arLog.Add(oRowMandant("DBPath"))
                oRowMandant("dbPW") = oMandantenDialog.GetMandantenDaten.DBPassword
                arLog.Add(oRowMandant("dbPW"))
                ' GetPrintserverPathFromMandant never returns an empty string. When no path is
                ' found it returns placeholder text, and CheckPrintserver then reports that text
                ' as unreachable, so the two columns stay consistent.
                oRowMandant("PrintserverPath") = GetPrintserverPathFromMandant(oMandantenDialog)
                oRowMandant("PrintserverReachable") = clsX5MandantenInfo.CheckPrintserver(oRowMandant("PrintserverPath"))
                arLog.Add(oRowMandant("PrintserverPath"))
                dTableMandanten.Rows.Add(oRowMandant)

                arLog.Add("daten gesammlt:")

            Else
                arLog.Add("  Mandant nicht gesetted")
                arLog.Add(oMandantenDialog.LastErrorMsg)
                AddError(oMandantenDialog.LastErrorMsg)

            End If

        Catch ex As Exception
            AddError(ex.Message)
            arLog.Add(ex.Message)
            Throw ex
        Finally
            ' Releases this method's reference to the COM object on both the success and the
            ' exception path.
            oMandantenDialog = Nothing

            If dTableMandanten Is Nothing Then
                dTableMandanten = New DataTable("Mandantendaten")
            End If
        End Try

        Return dTableMandanten

    End Function

    ''' <summary>
    ''' Collects one row per tenant index. Without a list, the indices run from 1 to
    ''' GetMandantenCount; with a list, the caller's indices are used. If a tenant cannot be
    ''' selected, the message is recorded and the loop goes on. Any exception aborts the whole call,
    ''' and the rows gathered so far are lost to the caller.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten aller auf dem Computer installierte Mandanten")> _
    Public Shared Function GetX5Mandanten(Optional ByVal arMandantenIDs As ArrayList = Nothing) As DataTable

        Dim dTableMandanten As DataTable = Nothing

        Dim oHMandantenDaten As Object

        Dim oRowMandant As DataRow

        Dim oMandantenDialog As Object

        Dim arLog As New ArrayList
        Dim intMandantIndex As Integer
        Dim arMandantenIDs_intern As ArrayList = Nothing
        Try

            dTableMandanten = CreateDataTable()

            arLog.Add("Erstelle mandantenklasse")
            Try
                ' This first dialog object is used only for GetMandantenCount; each tenant is
                ' later selected on a fresh object.
                oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            Catch ex As Exception
                ' Wraps the creation failure so the caller gets a readable message, with the COM
                ' error kept as InnerException.
                Throw New Exception("ActiveX Komponente Mandant Dialog konnte nicht erstellt werden.(tdX5Backup.clsX5Mandanteninfo.GetX5Mandanten()", ex)
            End Try

            arLog.Add("mandantenklasse erstellt")

            'Mandanten erfassung
            '-------------------

            arLog.Add("ermitteln anzahl der mandanten")
            arMandantenIDs_intern = New ArrayList

            ' With no list and a count of 0, the For loop does not run, and an empty table with
            ' all columns is returned.
            If arMandantenIDs Is Nothing Then

                For i As Integer = 1 To oMandantenDialog.GetMandantenCount
                    If arMandantenIDs_intern Is Nothing Then arMandantenIDs_intern = New ArrayList
                    arMandantenIDs_intern.Add(i)
                Next

            Else
                ' The caller's list is used as is. Each element must convert to Integer, because
                ' For Each assigns it to intMandantIndex.
                arMandantenIDs_intern = arMandantenIDs
            End If

            arLog.Add("mandantenanzahl: " & arMandantenIDs_intern.Count)

            Try
                oHMandantenDaten = CreateObject("LorveLio.clsHMandantenDaten")
            Catch ex As Exception
                Throw New Exception("ActiveX Komponente Mandant Handler konnte nicht erstellt werden.(tdX5Backup.clsX5Mandanteninfo.GetX5Mandanten()", ex)
            End Try

            arLog.Add("Erstelle Mandantendaten handler")

            For Each intMandantIndex In arMandantenIDs_intern

                arLog.Add("Mandant " & intMandantIndex)
                ' For example, tenants 1 to 4 without a caller list raise (1, 4), (2, 4), (3, 4)
                ' and (4, 4), before that tenant is read.
                RaiseEvent Progress(intMandantIndex, arMandantenIDs_intern.Count)

                'Nächsten gesetzten Mandanten auswählen
                arLog.Add("  setmandant")
                ' A new dialog object for every tenant, so each selection starts on an object that
                ' has not held another tenant.
                oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")

                ' The index is narrowed to Int16 here, so an index above 32767 throws
                ' OverflowException, which the outer Catch turns into a failure of the whole call.
                If oMandantenDialog.SetMandantByIndex("pp32", Convert.ToInt16(intMandantIndex), True, False) Then

                    arLog.Add("Mandant gesetted")

                    ' A tenant that is selected but returns no data is skipped silently; no row is
                    ' added and nothing goes to Errors.
                    If Not oMandantenDialog.GetMandantenDaten Is Nothing Then

                        arLog.Add("Sammel daten")

                        oRowMandant = dTableMandanten.NewRow

                        arLog.Add("neue dr in dt")

                        oRowMandant("Mandantenname") = oMandantenDialog.GetMandantenDaten.MandantenName
                        arLog.Add(oRowMandant("Mandantenname"))
                        oRowMandant("ID") = oMandantenDialog.GetMandantenDaten.MandantenID
                        arLog.Add(oRowMandant("ID"))
                        oRowMandant("catalog") = oMandantenDialog.GetMandantenDaten.DBName
                        arLog.Add(oRowMandant("catalog"))
                        oRowMandant("DBUser") = oMandantenDialog.GetMandantenDaten.DBUser
                        arLog.Add(oRowMandant("DBUser"))
                        oRowMandant("DBServer") = oMandantenDialog.GetMandantenDaten.DBServerName
                        arLog.Add(oRowMandant("DBServer"))
                        oRowMandant("DBServerIsLocal") = clsX5MandantenInfo.CheckSQLServer(oRowMandant("DBServer"))
                        oRowMandant("DBPath") = oMandantenDialog.GetMandantenDaten.DBPath
                        arLog.Add(oRowMandant("DBPath"))
                        oRowMandant("dbPW") = oMandantenDialog.GetMandantenDaten.DBPassword
                        arLog.Add(oRowMandant("dbPW"))
                        oRowMandant("PrintserverPath") = GetPrintserverPathFromMandant(oMandantenDialog)
                        oRowMandant("PrintserverReachable") = clsX5MandantenInfo.CheckPrintserver(oRowMandant("PrintserverPath"))
                        ' Marks rows from this method as "X5"; GetMandantInfo leaves the column
                        ' empty.
                        oRowMandant("Type") = "X5"
                        arLog.Add(oRowMandant("PrintserverPath"))
                        dTableMandanten.Rows.Add(oRowMandant)

                        arLog.Add("daten gesammlt:")

                    End If

                Else
                    arLog.Add("  Mandant nicht gesetted")
                    arLog.Add(oMandantenDialog.LastErrorMsg & " Mandant ID: " & intMandantIndex)
                    ' The failing index is added so entries in Errors can be matched to a tenant.
                    AddError(oMandantenDialog.LastErrorMsg & "Mandant ID: " & intMandantIndex)

                End If

                arLog.Add("")

            Next

        Catch ex As Exception
            AddError(ex.Message)
            arLog.Add(ex.Message)
            Throw ex
        Finally
            oMandantenDialog = Nothing
            oHMandantenDaten = Nothing

            If dTableMandanten Is Nothing Then

                dTableMandanten = New DataTable("Mandantendaten")

            End If
        End Try

        Return dTableMandanten

    End Function

    ''' <summary>
    ''' Selects the tenant by index and returns its name. A failed selection is turned into an
    ''' Exception that carries LastErrorMsg. If selection succeeds but GetMandantenDaten is Nothing,
    ''' the late-bound member access throws NullReferenceException.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten des Mandantenname")> _
    Public Shared Function GetMandantenName(ByVal MandantIndex As Integer) As String
        Dim oMandantenDialog As Object
        Dim strMandantenname As String = ""
        Dim ex As Exception
        Try

            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            If Not oMandantenDialog.SetMandantByIndex("PP32", Convert.ToSingle(MandantIndex)) Then
                ex = New Exception(oMandantenDialog.LastErrorMsg)
                Throw ex
            End If
            strMandantenname = oMandantenDialog.GetMandantenDaten.MandantenName

        Catch ex1 As Exception
            Throw ex1
        End Try

        Return strMandantenname

    End Function

    ''' <summary>
    ''' Same pattern as GetMandantenName, but returns the tenant's database name.
    ''' </summary>
    <System.ComponentModel.Description("Erhalten des Datenbanknamen")> _
    Public Shared Function GetDBName(ByVal MandantIndex As Integer) As String

        Dim oMandantenDialog As Object
        Dim strDBName As String = ""
        Dim ex As Exception

        Try

            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            If Not oMandantenDialog.SetMandantByIndex("PP32", Convert.ToSingle(MandantIndex)) Then
                ex = New Exception(oMandantenDialog.LastErrorMsg)
                Throw ex
            End If
            strDBName = oMandantenDialog.GetMandantenDaten.DBName

        Catch ex1 As Exception
            Throw ex1
        End Try

        Return strDBName

    End Function

    ''' <summary>
    ''' Selects the tenant with both trailing flags False, then lets CreateDBBackup run the SQL
    ''' backup and copy the .bak file to CopyTo. It returns True only when the copied file exists at
    ''' the target. An empty CopyTo returns False without an exception.
    ''' </summary>
    <System.ComponentModel.Description("Erstellt von der X5 Datenbank des Angegebenen Mandanten eine Sicherung und kopiert diese zum Zielpfad")> _
    Public Shared Function SaveX5DB(ByVal MandantID As Integer, ByVal CopyTo As String) As Boolean

        Dim oMandantenDialog As Object
        Dim ex As Exception
        Dim strError As String = ""
        Try

            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            If Not oMandantenDialog.SetMandantByIndex("PP32", Convert.ToSingle(MandantID), False, False) Then
                ' The message includes the tenant index and the dialog's LastErrorMsg, separated
                ' by a line break.
                ex = New Exception("Fehler beim SQL Server Backup von Mandant: " & MandantID & System.Environment.NewLine & oMandantenDialog.LastErrorMsg)
                Throw ex
            End If
            Return CreateDBBackup(oMandantenDialog, CopyTo)

        Catch ex1 As Exception
            Throw ex1
        Finally
            oMandantenDialog = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Restores Bakfile into a database named from MandantName and registers the tenant. It returns
    ''' that database name on success, and "" when an input is empty or the restore itself fails.
    ''' Database names follow the X5_ prefix rule: "Firma" becomes "X5_Firma", "X5_Firma" stays
    ''' "X5_Firma", and "X5" becomes "X5_X5". Progress and failures are written to Errors.
    ''' </summary>
    Public Shared Function RestoreX5DB(ByVal Bakfile As String, ByVal MandantName As String, ByVal sServer As String, ByVal sUser As String, ByVal sPasswort As String, Optional ByVal bOnlyRestore As Boolean = False) As String
        Dim oMandantenDialog As Object
        Dim sDatenbank As String = "X5"
        Dim bCreated As Boolean = False
        Dim oConnection As Object
        Dim strDBName As String = ""
        Dim oMandantendaten As Object
        Dim dr As DataRow
        Dim blMandantenPrüfungVorher As Boolean = False
        Dim blMandantAngelegt As Boolean = False

        Try
            ' This runs before the inputs are checked, so the helper tenant is registered even
            ' when Bakfile is empty. VerifyMinOneMandantExists returns Created or throws, so a
            ' failure there aborts the restore.
            Select Case VerifyMinOneMandantExists(sServer, sUser, sPasswort)

                Case enmMandantVerify.Failure

                Case enmMandantVerify.Exist

                Case enmMandantVerify.Created
                    blMandantAngelegt = True

            End Select

            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")
            oMandantendaten = CreateObject("LorveLio.clsMandantenDaten")

            ' Or evaluates both sides, so a Nothing argument in either parameter throws here; the
            ' Catch logs that exception and rethrows it.
            If Bakfile.Length = 0 Or MandantName.Length = 0 Then
                Exit Try
            End If

            AddError("    Starte Rücksicherung Mandant: '" & Bakfile & "'")

            If MandantName.StartsWith("X5_") = False Then
                sDatenbank = "X5_" & MandantName
            Else
                If MandantName <> "X5" Then sDatenbank = MandantName
            End If

            AddError("      Backupdatei: " & Bakfile)
            AddError("      SQL Server: " & sServer)
            AddError("      Benutzer: " & sUser)
            ' The password is masked only in this log line; the other parameters are logged as
            ' given.
            AddError("      Passwort: ********")
            AddError("      Datenbank: " & sDatenbank)

            AddError("")
            AddError("")

            AddError("      Verbinde zum SQL Server")

            oConnection = clsServerInfo.GetConnection(sServer, sUser, sPasswort)

            ' This collapses doubled backslashes after the first character, so "D:\\Sich\\a.bak"
            ' becomes "D:\Sich\a.bak", while a network path "\\server\share\a.bak" keeps its "\\".
            Bakfile = Bakfile.Substring(0, 1) & Bakfile.Substring(1).Replace("\\", "\")

            ' The same data object is given both to RestoreDatabaseFromFile and, later, to
            ' CreateMandant, so the registered tenant points to the restored database.
            oMandantendaten.DBName = sDatenbank
            oMandantendaten.DBPassword = sPasswort
            oMandantendaten.DBServerName = sServer
            oMandantendaten.DBUser = sUser
            oMandantendaten.MandantenName = MandantName

            AddError("      Stelle Mandant wieder her")

            ' A failed restore does not throw; the caller sees "" and the reason in Errors.
            If Not oMandantenDialog.RestoreDatabaseFromFile(Bakfile, oMandantendaten, sDatenbank) Then

                strDBName = ""
                AddError("Konnte Datenbank nicht zurücksichern: " & Bakfile)
                AddError(oMandantenDialog.LastErrorMsg)


            Else

                ' Prüfung ob Mandant vorher existiert hat
                '  ------------------------------------

                For Each dr In clsX5MandantenInfo.GetX5Mandanten().Select("Mandantenname LIKE '" & Replace(CStr(oMandantendaten.MandantenName), "'", "''") & "'")
                    ' Any row whose name matches sets the flag, so one match is enough for the
                    ' tenant to count as already present. This call also adds its own lines to
                    ' Errors and raises Progress.
                    blMandantenPrüfungVorher = True
                Next

                ' The tenant list is read again after the restore. Single quotes are doubled for
                ' the filter, but * and % in the name still act as LIKE wildcards. The tenant is
                ' registered unless it already existed and bOnlyRestore is True, and sDatenbank is
                ' returned even when registration fails, so check Errors.
                If blMandantenPrüfungVorher = False Or bOnlyRestore = False Then
                    AddError("      Datenrücksicherung von " & Bakfile & " nach " & sDatenbank & " erfolgreich...lege nun Mandant an")
                    ' Registers the tenant under the "PP32" key, using the same data object that
                    ' was restored.
                    bCreated = oMandantenDialog.CreateMandant(oMandantendaten, "PP32")
                    If bCreated = False Then
                        AddError("        Mandantanlage Fehlgeschlagen: " & oMandantendaten.MandantenName)
                        AddError("          -->" & oMandantenDialog.LastErrorMsg)
                    Else
                        AddError("      Mandant erfolgreich angelegt: " & oMandantendaten.MandantenName)
                    End If
                    ' The database name is returned whether or not CreateMandant succeeded; only
                    ' Errors shows a registration failure.
                    strDBName = sDatenbank
                Else
                    AddError("      Datenrücksicherung von " & Bakfile & " nach " & sDatenbank & " erfolgreich")
                    AddError("      Mandant wird nicht erstellt, da der Mandant schon vorhanden ist.")
                    strDBName = sDatenbank
                End If

            End If


        Catch ex As Exception

            ' Message and stack trace are stored in Errors before the exception goes on to the
            ' caller.
            AddError("Fehler: ")
            AddError(ex.Message)
            AddError("Trace: " & ex.StackTrace)
            AddError("-------")
            Throw ex

        End Try

        Return strDBName
    End Function

    ''' <summary>
    ''' Results of VerifyMinOneMandantExists, read by the Select Case in RestoreX5DB.
    ''' </summary>
    Private Enum enmMandantVerify
        Exist
        Created
        Failure
    End Enum

    ''' <summary>
    ''' Ensures an empty config ini file exists in the shared documents folder, then registers a
    ''' tenant named "DasiTest" on the "master" database under the "dasi" key with the given
    ''' credentials. It then selects index 1 under that key. It returns Created on success and
    ''' throws when CreateMandant fails, so Failure never reaches the caller.
    ''' </summary>
    Private Shared Function VerifyMinOneMandantExists(ByVal sServer As String, ByVal sUser As String, ByVal sPasswort As String) As enmMandantVerify
        Dim enm As enmMandantVerify = enmMandantVerify.Failure
        Dim blMandantAngelegt As Boolean = False
        Dim oMDialog As Object
        Dim oMdaten As Object
        Try
            oMDialog = CreateObject("LorveLio.clsMandantenDialog")
            oMdaten = CreateObject("LorveLio.clsMandantenDaten")

            ' File.CreateText returns an open StreamWriter, and Close releases the handle so the
            ' file is not left locked. If the WELROLOR folder does not exist, CreateText throws
            ' DirectoryNotFoundException, which propagates.
            If File.Exists(clsPath.GemeinsameDokumente & "\WELROLOR\WELROLORDataConfig.ini") = False Then
                File.CreateText(clsPath.GemeinsameDokumente & "\WELROLOR\WELROLORDataConfig.ini").Close()
            End If

            oMdaten.DBName = "master"
            oMdaten.DBPassword = sPasswort
            oMdaten.DBServerName = sServer
            oMdaten.DBUser = sUser
            oMdaten.MandantenName = "DasiTest"

            blMandantAngelegt = oMDialog.CreateMandant(oMdaten, "dasi")

            If blMandantAngelegt = False Then
                enm = enmMandantVerify.Failure
                enm = enmMandantVerify.Failure
                ' The message carries both the component's error text and its error number.
                Throw New Exception("Ein Fehler trat in der Mandantenkomponente auf:" & oMDialog.lasterrorMSG & " Fehlernummer:" & oMDialog.lasterrornumber)
            End If
            ' The return value of this selection is not checked.
            oMDialog.setMandantByIndex("dasi", 1)

            enm = enmMandantVerify.Created


        Catch ex As Exception
            Throw ex
        Finally
            oMDialog = Nothing
            oMdaten = Nothing

        End Try
        Return enm
    End Function

    ''' <summary>
    ''' Runs BACKUP DATABASE for the selected tenant into a server-side folder, then copies the file
    ''' to savepath. The file name is DBName_ followed by the four-digit year and the two-digit
    ''' month and day; for example, X5_Firma backed up on day 5 of month 3 gets
    ''' X5_Firma_&lt;year&gt;0305.bak. The server folder comes from getbackuppath, with
    ''' GetBackupPathFromRegistry as fallback. Failures are recorded and thrown with a numeric code
    ''' in InnerException.
    ''' </summary>
    Private Shared Function CreateDBBackup(ByVal oMandantendialog As Object, ByVal savepath As String) As Boolean

        Dim oBakFileInfo As FileInfo
        Dim strBackup As String = ""
        Dim strPath As String = ""
        Dim strSavePath As String = ""
        Dim blnResult As Boolean = False

        Try
            ' An empty target returns False without error, and no backup is run.
            If savepath.Length = 0 Then Exit Try

            strSavePath = savepath
            If strSavePath.EndsWith("\") Then
                strSavePath = strSavePath.Substring(0, strSavePath.Length - 1)
            End If

            strBackup = oMandantendialog.GetMandantenDaten.DBName & "_" & Now.Year & String.Format("{0:00}", Now.Month) & String.Format("{0:00}", Now.Day) & ".bak"

            ' getbackuppath is tried first; only an empty answer triggers the registry and
            ' sysdatabases lookup.
            strPath = oMandantendialog.getbackuppath

            AddError("Ermittelter Pfad der Backupsicherung: '" & strPath & "'")

            If strPath.Length = 0 Then
                strPath = GetBackupPathFromRegistry(oMandantendialog)
                AddError("Ermittelter Pfad der Backupsicherung II: '" & strPath & "'")
            End If

            ' Length is converted to Boolean, so any non-zero length counts as a path.
            If strPath.Length Then
                AddError("Starte Backup")

                ' Double quotes in the database name are doubled for the quoted identifier, and
                ' single quotes in the path are doubled for the string literal. A failed BACKUP
                ' throws with the server's message, so a file of the same name left by an earlier
                ' backup is not taken for it. That path must hold the same file for SQL Server and
                ' for this process, because File.Exists checks it locally.
                If Not oMandantendialog.GetConnection.ExecuteSQL("BACKUP DATABASE """ & Replace(CStr(oMandantendialog.GetMandantenDaten.DBName), """", """""") & """ TO DISK = '" & Replace(strPath, "'", "''") & "\" & Replace(strBackup, "'", "''") & "' WITH FORMAT, INIT,  NAME = N'X5_Test4-Full Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10") Then
                    AddError(oMandantendialog.GetConnection.LastErrorMsg)
                    Throw New Exception("Die Datenbanksicherung ist fehlgeschlagen." & Environment.NewLine & oMandantendialog.GetConnection.LastErrorMsg)
                End If

                AddError("Backup beendet")

                AddError("Prüfe auf Existierende Backupdatei: " & strPath & "\" & strBackup)

                If File.Exists(strPath & "\" & strBackup) Then
                    ' File.Copy does not overwrite, so a second backup on the same day to the same
                    ' savepath throws IOException because the target name already exists.
                    File.Copy(strPath & "\" & strBackup, savepath & "\" & strBackup)
                Else
                    AddError("102210002: Datei nicht existent (Backuppfad konnte nicht ermittelt werden):" & strPath & "\" & strBackup)
                    AddError(oMandantendialog.GetConnection.LastErrorMsg)
                    ' The code 102210002 is the InnerException message, so callers can tell
                    ' "backup file missing" from "no backup path" (102210003).
                    Throw New Exception("Es konnte kein Mandantenpfad ermittelt werden" & Environment.NewLine & oMandantendialog.GetConnection.LastErrorMsg, New Exception("102210002"))
                End If

            Else
                AddError("102210003: Mandantenpfad konnte nicht ermittelt werden: " & strPath & "\" & strBackup)

                Throw New Exception("Es konnte kein Mandantenpfad ermittelt werden.", New Exception("102210003"))
            End If

            ' True only if the copy is present at the target after File.Copy.
            blnResult = File.Exists(savepath & "\" & strBackup)

        Catch ex As Exception

            Throw ex
        Finally
            oBakFileInfo = Nothing
        End Try

        Return blnResult

    End Function

    ''' <summary>
    ''' Reads every row of the Mandanten table over the selected tenant's connection and takes
    ''' Objektpfad01 from the first row with a non-empty value. Each further row adds a three-line
    ''' warning; for example, 3 rows with paths give the first path and two warnings. A missing
    ''' dialog, a failed query, an empty table, an exception or an empty value all yield the
    ''' placeholder text, and exceptions are only recorded in Errors, never thrown.
    ''' </summary>
    Private Shared Function GetPrintserverPathFromMandant(ByVal omandantenDialog As Object) As String


        Dim strPrintserverPath As String = ""

        Dim ors As Object = Nothing
        Try


            If omandantenDialog Is Nothing = False Then

                ors = CreateObject("IxvaBex.clsRecordset")

                If Not ors.OpenRecordset("SELECT * FROM Mandanten", , , , omandantenDialog.GetConnection) Then

                    AddError("Fehler beim Ausführen eines SQLs: " & ors.LastErrorMsg)
                    AddError(" SQL: " & ors.LastSQL)

                Else

                    If ors Is Nothing = False Then

                        If ors.RecordCount = 0 Then
                            AddError("Mandantenpfad nicht ermittelbar")
                            strPrintserverPath = "Mandantenpfad nicht ermittelbar"
                        Else


                            ors.MoveFirst()

                            For i As Integer = 0 To ors.RecordCount - 1

                                If strPrintserverPath.Length = 0 Then
                                    ' Because the check is on the length, an empty value in the
                                    ' first row lets the next row's value be taken instead.
                                    strPrintserverPath = ors.Fields("Objektpfad01").Value
                                Else


                                    AddError("Beim Mandant " & omandantenDialog.GetMandantenDaten.MandantenName & " sind mehrere Printserverpfade angelegt!")
                                    AddError(" Es wird folgender Pfad genutzt: " & strPrintserverPath)
                                    AddError(" Bitte Prüfen Sie dies!")

                                End If

                                ors.MoveNext()

                            Next


                        End If

                    Else

                        AddError("Fehler beim Ausführen eines SQLs: " & ors.LastErrorMsg)
                        AddError(" SQL: " & ors.LastSQL)

                    End If


                End If

            End If


        Catch ex As Exception
            AddError(ex.Message)

        Finally


            If ors Is Nothing = False Then

                ' The recordset is closed only when State is 1; the reference is released in any
                ' case.
                If ors.State = 1 Then
                    ors.CloseRecordset()
                End If

                ors = Nothing

            End If


            ' The placeholder replaces an empty result, so the caller never gets "".
            If strPrintserverPath = "" Then
                strPrintserverPath = "Mandantenpfad nicht ermittelbar"

            End If


        End Try

        Return strPrintserverPath

    End Function

    ''' <summary>
    ''' Finds the SQL Server backup folder. It first reads a value named "backuppath" (matched
    ''' without regard to case) under the HKLM PP32 tenant key. If none is found, it looks up the
    ''' tenant's database in master..sysdatabases and uses a "backup" folder beside the data file's
    ''' parent. For example, a data file C:\SQL\Data\X5_Firma.mdf gives C:\SQL\backup if that folder
    ''' exists. It returns "" when neither source yields a path.
    ''' </summary>
    Private Shared Function GetBackupPathFromRegistry(ByVal oMandantDialog As Object) As String

        Dim objReg As New clsRegistry
        Dim objMandantDaten As Object
        Dim strBackupOrdner As String = ""
        Dim strDateiname As String = ""
        Dim oFileinfo As FileInfo
        Dim oDircinfo As DirectoryInfo
        Dim oRs As Object

        Dim oParentDirectory As DirectoryInfo


        oRs = CreateObject("IxvaBex.clsRecordset")

        Try

            If objReg.LoadKey(clsRegistry.Registry.HKEY_LOCAL_MACHINE, "SOFTWARE\WELROLOR Data GmbH\Mandanten\PP32") = True Then

                ' Stichwörter lesen
                For Each regvalue As String In objReg.Values
                    If regvalue.ToLower = "backuppath" Then
                        strBackupOrdner = CStr(objReg.Value(regvalue))
                    End If
                Next
            End If

            If strBackupOrdner.Length = 0 Then

                'X5 Prüfung
                oRs = CreateObject("IxvaBex.clsRecordset")
                ' The database name is used as a LIKE pattern. If several rows match, the loop
                ' below keeps the filename of the last one.
                oRs.OpenRecordset("SELECT * FROM master..sysdatabases WHERE name LIKE '" & oMandantDialog.GetMandantenDaten.DBName & "'", , , , oMandantDialog.getconnection)

                For i As Integer = 0 To oRs.RecordCount - 1

                    strDateiname = oRs.Fields("filename").Value

                    oRs.MoveNext()

                Next

                If strDateiname.Length Then

                    oFileinfo = New IO.FileInfo(strDateiname)
                    oDircinfo = oFileinfo.Directory

                    ' Parent is Nothing when the data file lies in a drive root such as C:\x.mdf,
                    ' and that case throws like a missing folder.
                    If oFileinfo.Directory.Parent Is Nothing = False Then

                        oParentDirectory = oFileinfo.Directory.Parent

                        ' Directory.Exists checks the path on this machine, so the server's data
                        ' path must also be valid locally.
                        If Directory.Exists(oParentDirectory.FullName & "\backup") = True Then
                            strBackupOrdner = oParentDirectory.FullName & "\backup"
                        Else
                            AddError("Der Backupordner des MSSQL Server ist nicht Existent.")
                            Throw New Exception("Der Backupordner des MSSQL Server ist nicht erreichbar." & Environment.NewLine & _
                                                "Prüfen Sie bitte Ihre Benutzerrechte!", New Exception("102210001"))

                        End If
                    Else
                        AddError("Der Backupordner des MSSQL Server ist nicht Existent.")
                        Throw New Exception("Der Backupordner des MSSQL Server ist nicht erreichbar." & Environment.NewLine & _
                                                         "Prüfen Sie bitte Ihre Benutzerrechte!", New Exception("102210001"))

                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return strBackupOrdner

    End Function

    ''' <summary>
    ''' Selects the tenant by Int16 index and writes NewPath, with single quotes doubled, into
    ''' Objektpfad01. The UPDATE has no WHERE, so every row of that tenant's Mandanten table gets
    ''' the new path. Returns True or False from the SQL result. When selection fails or an
    ''' exception is caught, the function ends without Return and so yields False.
    ''' </summary>
    Public Shared Function SetPrintserverPathFromMandant(ByVal ID As Integer, ByVal NewPath As String) As Boolean

        Dim oMandantenDialog As Object
        Dim strPrintserverPath As String = ""

        Try

            oMandantenDialog = CreateObject("LorveLio.clsMandantenDialog")

            AddError("Wähle Mandant mit der ID " & ID)

            If oMandantenDialog.SetMandantByIndex("PP32", Convert.ToInt16(ID)) Then

                AddError("  Mandant erfolgreich gewählt")

                If oMandantenDialog Is Nothing = False Then

                    AddError("  Setzte nun neuen X5Printserver Pfad")

                    If Not oMandantenDialog.GetConnection.ExecuteSQL("UPDATE Mandanten SET Objektpfad01 = '" & Replace(NewPath, "'", "''") & "'") Then

                        ' On failure the path and the connection's LastErrorMsg are recorded
                        ' before False is returned.
                        AddError("  Konnt neuen X5Printserver Pfad '" & NewPath & "' nicht setzten:")
                        AddError("    Fehlerbeschreibung: ")
                        AddError("      " & oMandantenDialog.GetConnection.LastErrorMsg)

                        Return False
                    Else
                        AddError("  X5Printserver Pfad erfolgreich gesetzt auf " & NewPath)
                        Return True

                    End If

                Else

                    AddError("  Fehler bei der Mandantenauswahl:")
                    AddError(oMandantenDialog.LastErrorMsg)
                    AddError("  ---")

                End If

            Else

                AddError("  Fehler bei der Mandantenauswahl:")
                AddError(oMandantenDialog.LastErrorMsg)
                AddError("  ---")

            End If


        Catch ex As Exception

            AddError(ex.Message)
            AddError(ex.Message)

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Defines the columns that GetMandantInfo and GetX5Mandanten write by name, so renaming one
    ''' here means changing those writes too. Only PrintserverReachable and DBServerIsLocal are
    ''' Boolean; the rest, including ID, are strings, and the tenant ID from the component is stored
    ''' as text.
    ''' </summary>
    Private Shared Function CreateDataTable() As DataTable

        Dim objDataTable As New DataTable("Mandantendaten")
        Try

            objDataTable.Columns.Add("Mandantenname", GetType(String))
            objDataTable.Columns.Add("ID", GetType(String))
            objDataTable.Columns.Add("catalog", GetType(String))
            objDataTable.Columns.Add("DBUser", GetType(String))
            objDataTable.Columns.Add("DBServer", GetType(String))
            objDataTable.Columns.Add("DBPath", GetType(String))
            objDataTable.Columns.Add("dbPW", GetType(String))
            objDataTable.Columns.Add("PrintserverPath", GetType(String))
            objDataTable.Columns.Add("PrintserverReachable", GetType(Boolean))
            objDataTable.Columns.Add("DBServerIsLocal", GetType(Boolean))
            objDataTable.Columns.Add("Type", GetType(String))

        Catch ex As Exception
            Throw ex
        Finally
            If objDataTable Is Nothing Then

                objDataTable = New DataTable("Mandantendaten")

            End If
        End Try

        Return objDataTable

    End Function

    ''' <summary>
    ''' Returns True only when Directory.Exists finds the folder. Directory.Exists returns False
    ''' rather than throwing for a missing, inaccessible, empty or Nothing path, so the placeholder
    ''' text from GetPrintserverPathFromMandant gives False. Each check, and each failure, is
    ''' recorded in Errors.
    ''' </summary>
    <System.ComponentModel.Description("Prüft ob der Printserverordner erreichbar ist")> _
    Private Shared Function CheckPrintserver(ByVal sPrintserverPath As String) As Boolean

        Dim blnResult As Boolean = False
        Try

            AddError("Prüfe Printserverpfad '" & sPrintserverPath & "'")

            If Directory.Exists(sPrintserverPath) Then
                Return True
            Else
                AddError("Printserverpfad nicht erreichbar ('" & sPrintserverPath & "')")
            End If

        Catch ex As Exception
            AddError("-----")
            AddError("Fehler:")
            AddError(ex.Message)
            AddError("Trace: " & ex.StackTrace)

        End Try

        Return False

    End Function

    <System.ComponentModel.Description("Prüfen ob genannter SQL Server Local ist")> _
    Private Shared Function CheckSQLServer(ByVal sSQLServer As String) As Boolean
        Dim strComputername As String = ""
        Dim strInstanceName As String = ""
        Dim ipAdresse As System.Net.IPAddress
        Try
            AddError("Prüfe ob Mandant auf Lokalem Server liegt (" & sSQLServer & ")")


            If sSQLServer.Contains("\") Then
                strComputername = sSQLServer.Split("\"c)(0)
                If sSQLServer.Split("\"c).Length >= 2 Then
                    strInstanceName = sSQLServer.Split("\"c)(1)
                End If
            Else
                strComputername = sSQLServer
            End If

            If clsVB6.IsNumeric(strComputername.Replace(".", "")) = True Then
                ' Es wurde ein Server per IP angegeben --> Pürfen ob lokale IP oder Lookback
                If System.Net.IPAddress.Loopback.ToString <> strComputername Then
                    ' LoopBackadresse wurde nicht angegeben -. also keine Lokale Maschine
                    For Each ipAdresse In clsNetwork.GetHostsAdresses
                        If strComputername = ipAdresse.ToString Then Return True
                    Next
                Else : Return True
                End If

            ElseIf (strComputername.ToLower.Contains(clsNetwork.GetHostName.ToLower) = True Or strComputername.ToLower.Contains("localhost") = True) Then
                Return True
            End If

        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Stores the current time, formatted by the current culture, before the text; txt is
    ''' concatenated as Object, so numbers and Nothing are accepted.
    ''' </summary>
    Private Shared Sub AddError(ByVal txt As Object)
        If marError Is Nothing Then marError = New ArrayList

        marError.Add(Date.Now & " " & txt)

    End Sub

End Class
