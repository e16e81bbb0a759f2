Imports System.io
Imports System.ComponentModel
Imports WELROLOR.Backup.X5Backup
''' <summary>
''' Holds one backup configuration in memory and moves it to and from disk as an XML DataSet.
''' WriteOptions and the current-format branch of ReadOptions use the same table and column names,
''' so a saved file loads back into the same fields. Files ending in bjb or job are instead imported
''' from an older layout that stores one setting per table.
''' </summary>
Public Class clsOption
    ''' <summary>
    ''' Every legacy-format error in ReadOptions starts with this text. Some throws append a more
    ''' specific sentence to it, and others throw it alone.
    ''' </summary>
    Private TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT As String = "Bei der angegebenen Backupconfigurationsdatei handelt es sich um eine alte Backupdatei!" & Environment.NewLine & "Bitte Konfigurieren Sie das Backupprogramm erneut!" & Environment.NewLine & "" & Environment.NewLine & "Es wurde versucht die Konfiguration zu Importieren, allerdings nutzen Sie eine nicht mehr unterstütze Version der Konfigurationsdatei." & Environment.NewLine
    ''' <summary>
    ''' WriteOptions and the current-format read use these backing fields directly, so the property
    ''' setters are bypassed there. Only the legacy import assigns through properties such as
    ''' FTPServer and BackupPath.
    ''' </summary>
    Private mblnX5Calatog As Boolean
    Private mblnX5Printserver As Boolean
    Private mblnOtherFiles As Boolean
    ''' <summary>
    ''' Holds folder paths as untyped items. Ordner copies them into a String array, so any item
    ''' that is not a String makes that getter throw.
    ''' </summary>
    Private marOtherFolders As ArrayList
    Private marX5Catalogs As ArrayList
    ''' <summary>
    ''' Uses the seven-column schema from CreatePrintserverTable. AddPrintserver and ReadOptions add
    ''' one row per mandant and form path.
    ''' </summary>
    Private mdtX5Printserver As DataTable
    ''' <summary>
    ''' Encryption starts on and the constructor leaves it that way. Only a caller or a loaded
    ''' encrypt column turns it off.
    ''' </summary>
    Private mblnEncrypt As Boolean = True
    Private mblnSaveFTP As Boolean
    Private mblnSaveTresor As Boolean
    ''' <summary>
    ''' The constructor never sets this field, so it stays False until a caller or a loaded
    ''' SaveWELROLORIntern column changes it.
    ''' </summary>
    Private mblnTresorIntern As Boolean
    Private mblnSaveOnCD As Boolean
    ''' <summary>
    ''' Written to and read from the OpticalRecorder column. Nothing here checks that the index is
    ''' in range.
    ''' </summary>
    Private mintCDRecorder As Integer
    Private mblnSaveOnDisk As Boolean
    Private mstrDisk As String
    Private mstrFTPServer As String
    Private mstrFTPUser As String
    Private mstrFTPPasswort As String
    Private mblnAutokonfig As Boolean
    ''' <summary>
    ''' The drive letter and the autoconfig path are never written by WriteOptions or read by
    ''' ReadOptions. They keep their values only for the life of this instance.
    ''' </summary>
    Private mcNetzlaufwerkBuchstabe As Char = "T"c
    Private mstrPathForAutokonfig As String = ""
    ''' <summary>
    ''' Sets the defaults that SaveOptions writes when ReadOptions finds no file: catalogs,
    ''' printserver and local-disk target on, and FTP, tresor, CD and other files off.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mblnX5Calatog = True
        mblnX5Printserver = True
        mblnOtherFiles = False
        marOtherFolders = New ArrayList
        marX5Catalogs = New ArrayList
        mdtX5Printserver = Me.CreatePrintserverTable()
        mblnSaveFTP = False
        mblnSaveTresor = False
        mblnSaveOnCD = False
        mblnSaveOnDisk = True
        marOtherFolders = New ArrayList
        marX5Catalogs = New ArrayList
        mblnAutokonfig = False
        mstrFTPServer = ""
        mstrFTPUser = ""
        mstrFTPPasswort = ""
        ' The default target is a zip file on the desktop with a timestamp built from
        ' DateTime.Now.ToString. Dots become dashes, and colons and spaces are removed. For
        ' example, a time text in the form dd.MM.yyyy HH:mm:ss becomes dd-MM-yyyyHHmmss. The exact
        ' text therefore depends on the current culture.
        mstrDisk = Tools.clsPath.Desktop & "\" & "WELROLOR Sicherung" & DateTime.Now.ToString.Replace(".", "-").Replace(":", "").Replace(" ", "") & ".zip"
        mintCDRecorder = 0

    End Sub


    <Category("Backupeinstellung"), Description("X5 Datenbank Sichern")> Public Property SaveX5Catalog() As Boolean
        Get
            Return mblnX5Calatog
        End Get
        Set(ByVal Value As Boolean)
            mblnX5Calatog = Value
        End Set
    End Property

    <Category("Backupeinstellung"), Description("X5 Printserver sichern")> Public Property SaveX5PrintServer() As Boolean
        Get
            Return mblnX5Printserver
        End Get
        Set(ByVal Value As Boolean)
            mblnX5Printserver = Value
        End Set
    End Property
    <Description("Bestimmt ob das Archive verschlüsselt wird")> Public Property Encrypt() As Boolean
        Get
            Return mblnEncrypt
        End Get
        Set(ByVal Value As Boolean)
            mblnEncrypt = Value
        End Set
    End Property

    <Category("Backupeinstellung"), Description("Andere Dateien zusätzlich sichern")> Public Property SaveOtherFiles() As Boolean
        Get
            Return mblnOtherFiles
        End Get
        Set(ByVal Value As Boolean)
            mblnOtherFiles = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns a new String array copied from marOtherFolders. Changing this array does not change
    ''' the stored folders; use OtherFolders for that.
    ''' </summary>
    <Category("Backupeinstellung"), Description("Ordner die noch zu sichern sind")> Public ReadOnly Property Ordner() As String()
        Get
            Return CType(Me.marOtherFolders.ToArray(GetType(String)), String())
        End Get
    End Property
    <Category("Sicherungsoptionen"), Description("Speichern auf einem FTP Server")> Public Property FTP() As Boolean
        Get
            Return mblnSaveFTP
        End Get
        Set(ByVal Value As Boolean)
            mblnSaveFTP = Value
        End Set
    End Property
    <Category("Sicherungsoptionen"), Description("WELROLOR Tresor nutzen")> Public Property WELROLORTresor() As Boolean
        Get
            Return (mblnSaveTresor)
        End Get
        Set(ByVal Value As Boolean)
            mblnSaveTresor = Value
        End Set
    End Property
    <Category("Sicherungsoptionen"), Description("WELROLOR Tresor intern (ohne Benutzerordner)")> Public Property WELROLORTresorIntern() As Boolean
        Get
            Return mblnTresorIntern
        End Get
        Set(ByVal Value As Boolean)
            mblnTresorIntern = Value
        End Set
    End Property
    <Category("Sicherungsoptionen"), Description("Auf CD,DVD oder anderen Optischen Datenträger sichern")> Public Property CD() As Boolean
        Get
            Return mblnSaveOnCD
        End Get
        Set(ByVal Value As Boolean)
            mblnSaveOnCD = Value
        End Set
    End Property
    <Category("Sicherungsoptionen"), Description("Sicherung auf einem lokalen Laufwerk ablegen (USB Stick, USB Festplatte, 2te Festplatte)")> Public Property OnDisk() As Boolean
        Get
            Return mblnSaveOnDisk
        End Get
        Set(ByVal Value As Boolean)
            mblnSaveOnDisk = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list, so items that callers add here are what WriteOptions saves. If the
    ''' field is Nothing, it is recreated empty first.
    ''' </summary>
    <Description("Datenbanken die zu sichern sind")> Public ReadOnly Property X5Catalogs() As ArrayList
        Get
            If marX5Catalogs Is Nothing Then
                marX5Catalogs = New ArrayList
            End If
            Return marX5Catalogs
        End Get
    End Property
    ''' <summary>
    ''' Returns the live table, so rows added here are written by WriteOptions. It is rebuilt with
    ''' the standard schema if it is Nothing.
    ''' </summary>
    <Description("Printserverdaten die gesichert werden sollen")> Public ReadOnly Property Printserver() As DataTable
        Get
            If mdtX5Printserver Is Nothing Then
                mdtX5Printserver = Me.CreatePrintserverTable()
            End If
            Return mdtX5Printserver
        End Get
    End Property
    ''' <summary>
    ''' Unlike Ordner, this returns the stored list itself, so Add and Remove change what
    ''' SaveDirectorys writes.
    ''' </summary>
    Public ReadOnly Property OtherFolders() As ArrayList
        Get
            If marOtherFolders Is Nothing Then
                marOtherFolders = New ArrayList
            End If
            Return marOtherFolders
        End Get
    End Property
    <Description("Setzten oder Erhalten des Sicherungspfades")> Public Property BackupPath() As String
        Get
            Return mstrDisk
        End Get
        Set(ByVal Value As String)
            mstrDisk = Value
        End Set
    End Property
    Public Property CDRecorder() As Integer
        Get
            Return mintCDRecorder
        End Get
        Set(ByVal Value As Integer)
            mintCDRecorder = Value
        End Set
    End Property
    Public Property FTPServer() As String
        Get
            Return mstrFTPServer
        End Get
        Set(ByVal Value As String)
            If Value.StartsWith("ftp", StringComparison.OrdinalIgnoreCase) Then
                mstrFTPServer = Value
            Else
                mstrFTPServer = "FTP://" & Value
            End If
        End Set
    End Property
    Public Property FTPUser() As String
        Get
            Return mstrFTPUser
        End Get
        Set(ByVal Value As String)
            mstrFTPUser = Value
        End Set
    End Property
    Public Property FTPPasswort() As String
        Get
            Return mstrFTPPasswort
        End Get
        Set(ByVal Value As String)
            mstrFTPPasswort = Value
        End Set
    End Property
    <Description("Nur bei der Restorefunction zu beachten, gibt den Netzlaufwerksbuchstaben an oder setzt ihn")> Public Property NetzlaufwerkBuchstabe() As Char
        Get
            Return mcNetzlaufwerkBuchstabe
        End Get
        Set(ByVal Value As Char)
            mcNetzlaufwerkBuchstabe = Value
        End Set
    End Property
    <Description("Nur bei der Restorefunction zu beachten, gibt an ob die Restorefunktion eine automatische Clientkonfigurationsdatei erstellt")> Public Property AutoClientKonfiguration() As Boolean
        Get
            Return mblnAutokonfig
        End Get
        Set(ByVal Value As Boolean)
            mblnAutokonfig = Value
        End Set
    End Property

    <Description("Nur bei der Restorefunction zu beachten, gibt an ob die Restorefunktion eine automatische Clientkonfigurationsdatei erstellt")> Public Property AutoConfigPath() As String
        Get
            ' The getter normalizes and stores the value. "C:\Cfg" is returned, and kept, as
            ' "C:\Cfg\". An empty path stays empty, and a path that already ends in a backslash is
            ' unchanged.
            If mstrPathForAutokonfig.Length <> 0 AndAlso Not mstrPathForAutokonfig.EndsWith("\") Then
                mstrPathForAutokonfig = mstrPathForAutokonfig & "\"
            End If
            Return mstrPathForAutokonfig
        End Get
        Set(ByVal Value As String)
            mstrPathForAutokonfig = Value
        End Set
    End Property

#Region "Function"
    ''' <summary>
    ''' An empty Path falls back to the shared config folder. The file name is joined with exactly
    ''' one backslash between folder and file. If the resolved folder is still empty, the method
    ''' returns False and writes nothing. Otherwise WriteOptions writes the file and returns its
    ''' result.
    ''' </summary>
    Public Function SaveOptions(Optional ByVal Path As String = "", Optional ByVal Filename As String = "default.buj") As Boolean
        Dim tmppath As String = ""
        Dim tmpFileName As String = ""
        If Path.Length = 0 Then
            tmppath = Tools.clsPath.WELROLORGemeinsamConfigFolder
        Else
            tmppath = Path
        End If

        tmpFileName = Filename
        If tmppath.EndsWith("\") = True Then
            tmpFileName = tmppath & Filename
        Else
            tmpFileName = tmppath & "\" & Filename
        End If

        ' This check runs after the join. It only catches the case where the fallback config
        ' folder itself is empty.
        If tmppath.Length = 0 Then
            Return False
        End If

        Return Me.WriteOptions(tmpFileName)
    End Function
    ''' <summary>
    ''' Replaces an empty Path with the shared config folder and an empty Filename with default.buj.
    ''' ReadOptions then joins them and loads the file. Returns False when no folder can be
    ''' resolved.
    ''' </summary>
    Public Function LoadOptions(ByVal Path As String, ByVal Filename As String) As Boolean
        Dim tmppath As String = ""
        Dim tmpFileName As String = ""
        If Path.Length = 0 Then
            tmppath = Tools.clsPath.WELROLORGemeinsamConfigFolder
        Else
            tmppath = Path
        End If
        If Filename.Length = 0 Then
            Filename = "default.buj"
        End If
        tmpFileName = Filename
        If tmppath.Length = 0 Then
            Return False
        Else
            Return Me.ReadOptions(tmppath, tmpFileName)

        End If
    End Function

    ''' <summary>
    ''' Splits a full path into folder and name for ReadOptions. An empty name returns False. A path
    ''' that does not exist falls through without a Return, so the function returns the Boolean
    ''' default, False, and nothing is loaded or written.
    ''' </summary>
    Public Function LoadOptions(ByVal sFilename As String) As Boolean
        Dim fiFileLocation As FileInfo
        If sFilename.Length <> 0 Then
            fiFileLocation = New FileInfo(sFilename)
            If fiFileLocation.Exists Then
                Return Me.ReadOptions(fiFileLocation.Directory.ToString, fiFileLocation.Name)
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Appends one printserver row and returns True. Any exception from the table or from the
    ''' mandant-name lookup is rethrown, so this method never returns False by itself.
    ''' </summary>
    Public Function AddPrintserver(ByVal mandantID As Integer, ByVal formularpfad As String, ByVal artikelbilder As Boolean, ByVal Dokumente As Boolean, ByVal Grabbilder As Boolean, ByVal formulare As Boolean) As Boolean
        Dim rwAddFormularPath As DataRow
        Dim mblnReturn As Boolean = False
        Try
            If mdtX5Printserver Is Nothing Then
                mdtX5Printserver = Me.CreatePrintserverTable()
            End If
            rwAddFormularPath = mdtX5Printserver.NewRow
            rwAddFormularPath("MandantID") = mandantID
            rwAddFormularPath("FormularPfad") = formularpfad
            rwAddFormularPath("Artikelbilder") = artikelbilder
            rwAddFormularPath("Dokumente") = Dokumente
            rwAddFormularPath("Grabbilder") = Grabbilder
            rwAddFormularPath("Formulare") = formulare
            ' The name is looked up from the ID at add time and saved with the row. It is not
            ' refreshed later.
            rwAddFormularPath("mandantname") = clsX5MandantenInfo.GetMandantenName(mandantID)
            mdtX5Printserver.Rows.Add(rwAddFormularPath)
            mblnReturn = True
        Catch ex As Exception
            Throw ex
        End Try
        Return mblnReturn
    End Function

    ''' <summary>
    ''' Builds a DataSet with four tables and writes it as XML with an embedded schema.
    ''' BackupConfiguration holds a single row of scalar settings. X5Catalogs and Directory come
    ''' from the two lists. X5Printserver is a copy of the printserver rows. ReadOptions matches
    ''' these exact table and column names.
    ''' </summary>
    Private Function WriteOptions(ByVal Filename As String) As Boolean
        Dim dsOptions As New DataSet("X5.Backup")
        Dim dtTemp As DataTable = Nothing
        Dim rwOptions As DataRow = Nothing
        Dim dtTempDirectories As DataTable = Nothing
        Dim dtTempCatalogs As DataTable = Nothing
        Dim mblnReturn As Boolean = False
        With dsOptions
            Try
                ' dtTemp is always Nothing at this point, so a fresh settings table is built on
                ' every call.
                If dtTemp Is Nothing Then
                    dtTemp = Me.CreateAllgemeinTable()
                End If
                rwOptions = dtTemp.NewRow
                rwOptions("SaveCatalogs") = mblnX5Calatog
                rwOptions("savePrintserver") = mblnX5Printserver
                rwOptions("OtherFiles") = mblnOtherFiles
                rwOptions("saveFTP") = mblnSaveFTP
                rwOptions("SaveWELROLOR") = mblnSaveTresor
                rwOptions("SaveWELROLORIntern") = mblnTresorIntern
                rwOptions("SaveOptical") = mblnSaveOnCD
                rwOptions("SaveDisk") = mblnSaveOnDisk
                rwOptions("DiskPath") = mstrDisk

                rwOptions("encrypt") = mblnEncrypt
                rwOptions("OpticalRecorder") = mintCDRecorder

                rwOptions("FTPServer") = mstrFTPServer
                rwOptions("FTPUser") = mstrFTPUser
                rwOptions("FTPPassword") = mstrFTPPasswort

                ' Exactly one row is written. ReadOptions loops over all rows, and with several
                ' rows the last one would win.
                dtTemp.Rows.Add(rwOptions)

                ' Both helpers produce tables named X5Catalogs and Directory, matching the names
                ' ReadOptions looks for.
                dtTempCatalogs = Me.SaveCatalogs(Me.marX5Catalogs)
                dtTempDirectories = Me.SaveDirectorys(Me.marOtherFolders)
                If mdtX5Printserver Is Nothing Then
                    Me.CreatePrintserverTable()
                End If

                .Tables.Add(dtTemp)
                .Tables.Add(dtTempCatalogs)
                .Tables.Add(dtTempDirectories)

                ' A DataTable can belong to only one DataSet. Copying the rows into a new table
                ' keeps mdtX5Printserver detached from dsOptions, so later saves and
                ' AddPrintserver calls keep working on it.
                Dim dtTempPrintserver As DataTable = Me.CreatePrintserverTable()
                Dim dco As DataColumn
                Dim dro As DataRow
                For Each dro In Me.mdtX5Printserver.Rows
                    rwOptions = dtTempPrintserver.NewRow
                    ' Values are copied by column name. Both tables come from
                    ' CreatePrintserverTable, so every source column exists in the target.
                    For Each dco In Me.mdtX5Printserver.Columns
                        rwOptions(dco.ColumnName) = dro(dco)
                    Next
                    dtTempPrintserver.Rows.Add(rwOptions)
                Next

                .Tables.Add(dtTempPrintserver)
                ' A name without the .buj ending gets it appended. "backup" is written as
                ' "backup.buj", and "x.bjb" as "x.bjb.buj".
                If Filename.EndsWith(".buj") = False Then
                    Filename &= ".buj"
                End If
                .WriteXml(Filename, XmlWriteMode.WriteSchema) ' mit Schema: sonst liest ReadXml die Tabelle "Directory" (Spalte "Directory") verschachtelt zurück
                mblnReturn = True
            Catch ex As Exception
                Throw ex
            End Try
        End With
        Return mblnReturn
    End Function

    ''' <summary>
    ''' Loads settings from Path joined with filename. If the file exists, it is read either as the
    ''' current layout or as the legacy bjb/job layout, and the method returns True. If it does not
    ''' exist, the current settings are written there through SaveOptions and the method returns
    ''' False. All errors are rethrown to the caller.
    ''' </summary>
    Private Function ReadOptions(ByVal Path As String, ByVal filename As String) As Boolean
        Dim rwOptions As DataRow = Nothing
        Dim dstemp As New DataSet

        Dim mblnReturn As Boolean

        Dim filetocheck As String = ""
        Dim dttemp As DataTable
        If Path.EndsWith("\") = True Then
            filetocheck = Path & filename
        Else
            filetocheck = Path & "\" & filename
        End If
        Try
            If File.Exists(filetocheck) = True Then
                dstemp.ReadXml(filetocheck)
                ' The format is chosen only by the last characters of the joined path. "cfg.bjb"
                ' and "cfg.job" take the legacy branch, and every other name, such as
                ' "default.buj", is read as the current layout.
                If Not (filetocheck.EndsWith("bjb") Or filetocheck.EndsWith("job")) Then

                    ' Tables are matched by name, and unknown tables are ignored. A table missing
                    ' from the file leaves the matching field at its previous value instead of
                    ' resetting it.
                    For Each dttemp In dstemp.Tables
                        If dttemp.TableName = "BackupConfiguration" Then
                            If dttemp.Rows.Count <> 0 Then
                                ' Each row overwrites the same fields, so with several rows the
                                ' last one wins.
                                For Each rwOptions In dttemp.Rows
                                    mblnX5Calatog = CType(rwOptions("SaveCatalogs"), Boolean)
                                    mblnX5Printserver = CType(rwOptions("savePrintserver"), Boolean)
                                    mblnOtherFiles = CType(rwOptions("OtherFiles"), Boolean)
                                    mblnSaveFTP = CType(rwOptions("saveFTP"), Boolean)
                                    mblnSaveTresor = CType(rwOptions("SaveWELROLOR"), Boolean)
                                    mblnSaveOnCD = CType(rwOptions("SaveOptical"), Boolean)
                                    mblnSaveOnDisk = CType(rwOptions("SaveDisk"), Boolean)
                                    mstrDisk = CType(rwOptions("DiskPath"), String)
                                    ' These columns may be absent from older files. Reading a
                                    ' missing column throws, and the exception is dropped, so the
                                    ' remaining assignments in this block are skipped. If
                                    ' OpticalRecorder is missing, for example, the FTP, encrypt
                                    ' and tresor-intern values also keep their previous values.
                                    Try
                                        mintCDRecorder = CType(rwOptions("OpticalRecorder"), Integer)

                                        mstrFTPServer = CType(rwOptions("FTPServer"), String)
                                        mstrFTPUser = CType(rwOptions("FTPUser"), String)
                                        mstrFTPPasswort = CType(rwOptions("FTPPassword"), String)
                                        mblnEncrypt = CType(rwOptions("encrypt"), Boolean)
                                        mblnTresorIntern = CType(rwOptions("SaveWELROLORIntern"), Boolean)
                                    Catch ex As Exception

                                    End Try
                                Next
                            Else
                                ' A BackupConfiguration table with no rows is treated as a broken
                                ' file and stops the load.
                                Throw New Exception("Es ist ein Fehler in der Konfigurationsdatei festgelstellt worden: Allgemeine Konfiguration", New Exception(CStr(101600000001L)))
                            End If
                        ElseIf dttemp.TableName = "X5Catalogs" Then
                            If dttemp.Rows.Count <> 0 Then
                                ' The list is replaced, not appended to. Catalogs from an earlier
                                ' load or call do not survive a file that contains this table.
                                marX5Catalogs = New ArrayList
                                For Each rwOptions In dttemp.Rows
                                    If Me.marX5Catalogs Is Nothing Then marX5Catalogs = New ArrayList
                                    marX5Catalogs.Add(rwOptions("X5Catalog"))
                                Next
                            Else
                                marX5Catalogs = New ArrayList
                            End If
                        ElseIf dttemp.TableName = "X5Printserver" Then
                            ' Rebuilds the printserver table and copies values by column position.
                            ' The file's columns must be in the same order as those of
                            ' CreatePrintserverTable, and a file table with more than seven
                            ' columns throws.
                            mdtX5Printserver = Me.CreatePrintserverTable()
                            For Each rwOptions In dttemp.Rows
                                Dim rwLocal As DataRow = mdtX5Printserver.NewRow
                                For iWert As Integer = 0 To rwOptions.Table.Columns.Count - 1
                                    rwLocal(iWert) = rwOptions(iWert)
                                Next
                                mdtX5Printserver.Rows.Add(rwLocal)
                            Next
                        ElseIf dttemp.TableName = "Directory" Then
                            ' Replaces the folder list with the Directory column of each row.
                            marOtherFolders = New ArrayList
                            For Each rwOptions In dttemp.Rows
                                If Me.marOtherFolders Is Nothing Then marOtherFolders = New ArrayList
                                marOtherFolders.Add(rwOptions("Directory"))
                            Next
                        End If
                    Next
                Else
                    ' Legacy import: each setting lives in its own table, which must have exactly
                    ' two columns, and its value is taken from the second column. A missing table
                    ' or a wrong column count throws with the shared prefix message. Settings are
                    ' applied in the order the tables are checked.
                    Dim lngVersion As Long = 0
                    Dim mblnError As Boolean = False
                    Dim mblnTablePresent As Boolean = False
                    Dim firstdb As String = ""
                    Dim mandantenname As String = ""
                    Dim mandantid As Integer = 0

                    mblnTablePresent = False
                    ' Every row of the Version table overwrites lngVersion, so the last row
                    ' decides the version.
                    If dstemp.Tables.Contains("Version") Then
                        For Each rwOptions In dstemp.Tables("Version").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                lngVersion = CType(rwOptions.Item(1), Long)
                                mblnError = False
                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Die Version, die Sie nutzen ist inkompatibel!", New Exception(CStr(101600001000L)))
                    ' Only version 2 is accepted. Any other number, including 0 from an empty but
                    ' present table, stops the import.
                    If lngVersion <> 2 Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT, New Exception(CStr(101600001000L)))


                    ' Each block below first resets the presence flag, so the check after its loop
                    ' sees only that table. mblnError is never reset, but any block that sets it
                    ' throws straight afterwards.
                    mblnTablePresent = False
                    If dstemp.Tables.Contains("sFTPPasswort") Then
                        For Each rwOptions In dstemp.Tables("sFTPPasswort").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                Me.FTPPasswort = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True

                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der FTP Konfiguration", New Exception(CStr(101600001001L)))

                    mblnTablePresent = False
                    If dstemp.Tables.Contains("sFTPPath") Then
                        For Each rwOptions In dstemp.Tables("sFTPPath").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                ' BackupPath is also set from sTargetPath further down. Because
                                ' that block runs later, sTargetPath wins when both tables are
                                ' present.
                                Me.BackupPath = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True

                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der FTP Konfiguration", New Exception(CStr(101600001001L)))

                    mblnTablePresent = False
                    If dstemp.Tables.Contains("sFTPServer") Then
                        For Each rwOptions In dstemp.Tables("sFTPServer").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                Me.FTPServer = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True

                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der FTP Konfiguration", New Exception(CStr(101600001001L)))


                    mblnTablePresent = False
                    If dstemp.Tables.Contains("sFTPUserName") Then
                        For Each rwOptions In dstemp.Tables("sFTPUserName").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                Me.FTPUser = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True

                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der FTP Konfiguration", New Exception(CStr(101600001001L)))

                    mblnTablePresent = False
                    If dstemp.Tables.Contains("buseCDR") Then
                        For Each rwOptions In dstemp.Tables("buseCDR").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                ' Only the exact text "Wahr" sets the flag. Any other value,
                                ' "True" included, sets it to False.
                                If rwOptions.Item(1).ToString = "Wahr" Then
                                    Me.CD = True
                                Else
                                    Me.CD = False

                                End If
                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der Konfiguration des CD/DVD Brenners", New Exception(CStr(101600001002L)))

                    mblnTablePresent = False
                    If dstemp.Tables.Contains("lDeviceIndex") Then
                        For Each rwOptions In dstemp.Tables("lDeviceIndex").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                Me.CDRecorder = CType(rwOptions.Item(1), Integer)

                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der Konfiguration des CD/DVD Brenners", New Exception(CStr(101600001002L)))

                    mblnTablePresent = False
                    If dstemp.Tables.Contains("buseFTPAccount") Then
                        For Each rwOptions In dstemp.Tables("buseFTPAccount").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                If rwOptions.Item(1).ToString = "Wahr" Then
                                    Me.FTP = True
                                Else
                                    Me.FTP = False
                                End If
                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim Einlesen der FTP Konfiguration.", New Exception(CStr(101600001001L)))


                    mblnTablePresent = False
                    If dstemp.Tables.Contains("sTargetPath") Then
                        For Each rwOptions In dstemp.Tables("sTargetPath").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                BackupPath = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Fehler beim einlesen des Sicherungszieles.", New Exception(CStr(101600001003L)))

                    mblnTablePresent = False
                    ' When databases are flagged with "Wahr", the DBName table becomes mandatory.
                    ' The presence flag is reset, so a missing DBName makes the check below throw.
                    ' When the flag is anything else, the flag stays True from this loop and no
                    ' DBName is needed.
                    If dstemp.Tables.Contains("bBackupDatabases") Then
                        For Each rwOptions In dstemp.Tables("bBackupDatabases").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                If rwOptions.Item(1).ToString = "Wahr" Then
                                    SaveX5Catalog = True
                                    mblnTablePresent = False
                                    If dstemp.Tables.Contains("DBName") Then
                                        For Each rwDBName As DataRow In dstemp.Tables("DBName").Rows
                                            mblnTablePresent = True
                                            If rwDBName.Table.Columns.Count = 2 Then
                                                mandantenname = CType(rwDBName.Item(1), String)
                                                ' The same value serves both as the mandant name for
                                                ' the printserver lookup and as the catalog added at
                                                ' the end. With several DBName rows, the last row
                                                ' supplies both.
                                                firstdb = CType(rwDBName.Item(1), String)
                                            Else
                                                mblnError = True
                                            End If
                                        Next
                                    End If
                                Else
                                    SaveX5Catalog = False
                                End If
                            Else
                                mblnError = True
                            End If
                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Konnte angegebenen Mandant nicht ermitteln.", New Exception(CStr(101600001004L)))


                    mblnTablePresent = False
                    ' ClientName is optional. When it is present it overrides the name taken from
                    ' DBName, but it does not change firstdb.
                    If dstemp.Tables.Contains("ClientName") Then
                        For Each rwOptions In dstemp.Tables("ClientName").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                mandantenname = CType(rwOptions.Item(1), String)
                            Else
                                mblnError = True

                            End If
                        Next
                    End If
                    ' By this point a mandant name must have come from either DBName or
                    ' ClientName, or the import stops.
                    If mandantenname.Length = 0 Then Throw New Exception("Der Mandant ist nicht aus der Konfiguration des Datensicherungsassistenten 1.0 ermittelbar!", New Exception(CStr(101600001006L)))

                    ' The presence flag is not reset before this table. If bbackupOtherData is
                    ' missing, the check at the end sees the value left by the earlier blocks.
                    If dstemp.Tables.Contains("bbackupOtherData") Then

                        For Each rwOptions In dstemp.Tables("bbackupOtherData").Rows
                            mblnTablePresent = True
                            If rwOptions.Table.Columns.Count = 2 Then
                                If rwOptions.Item(1).ToString = "Wahr" Then
                                    SaveX5PrintServer = True
                                    If mandantenname.Length <> 0 Then
                                        ' Finds the mandant whose name equals the imported name
                                        ' and takes its ID. If no mandant matches, mandantid stays
                                        ' 0.
                                        For Each rwXmandant As DataRow In clsX5MandantenInfo.GetX5Mandanten.Rows
                                            If rwXmandant("Mandantenname") = mandantenname Then
                                                mandantid = CType(rwXmandant("ID"), Integer)
                                                Exit For
                                            End If
                                        Next
                                        If mblnError = False Then
                                            ' With mandantid 0, no printserver rows are added, but
                                            ' SaveX5PrintServer stays True.
                                            If mandantid > 0 Then
                                                If dstemp.Tables.Contains("DocumentPath") Then

                                                    For Each drw As DataRow In dstemp.Tables("DocumentPath").Rows
                                                        mblnTablePresent = True
                                                        If drw.Table.Columns.Count = 2 Then
                                                            ' Each DocumentPath row becomes one printserver
                                                            ' entry with all four content flags set to True,
                                                            ' using the matched mandant ID.
                                                            mblnError = Not (Me.AddPrintserver(mandantid, CType(drw.Item(1), String), True, True, True, True))
                                                        Else
                                                            mblnError = True
                                                            Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Die Version, die Sie nutzen ist inkompatibel!", New Exception(CStr(101600001000L)))
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Else
                                        Throw New Exception("Der Mandant der laut Backupdatei gesichert / zurückgesichert werden soll, ist nicht vorhanden.", New Exception(CStr(101600001005L)))
                                    End If
                                Else
                                    SaveX5PrintServer = False
                                End If
                            Else
                                mblnError = True
                                Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT & "Die Version, die Sie nutzen ist inkompatibel!", New Exception(CStr(101600001000L)))
                            End If

                        Next
                    End If
                    If mblnTablePresent = False Or mblnError = True Then Throw New Exception(TALVOFEN_ERR_NICHT_UNTERSTUETZTE_BJB_DATEI_TXT, New Exception(CStr(101600001000L)))
                    ' firstdb is appended to the existing catalog list rather than replacing it,
                    ' so catalogs already in memory remain.
                    If firstdb.Length <> 0 Then
                        X5Catalogs.Add(firstdb)
                    End If
                End If
            Else
                ' A missing file is created from the in-memory settings, which are the defaults on
                ' a new instance. Because WriteOptions appends .buj, a missing "x.bjb" is created
                ' as "x.bjb.buj" and not under the name that was requested.
                SaveOptions(Path, filename)
                Return False
            End If
            mblnReturn = True
        Catch ex As Exception
            Throw ex
        End Try
        Return mblnReturn
    End Function

    ''' <summary>
    ''' Defines the settings table. The column names here must match the keys used in WriteOptions
    ''' and ReadOptions, or the reads and writes there throw.
    ''' </summary>
    Private Function CreateAllgemeinTable() As DataTable
        Dim dtReturn As DataTable = Nothing
        Try

            dtReturn = New DataTable("BackupConfiguration")
            dtReturn.Columns.Add("SaveCatalogs", GetType(Boolean))
            dtReturn.Columns.Add("savePrintserver", GetType(Boolean))
            dtReturn.Columns.Add("OtherFiles", GetType(Boolean))
            dtReturn.Columns.Add("encrypt", GetType(Boolean))

            dtReturn.Columns.Add("saveFTP", GetType(Boolean))
            dtReturn.Columns.Add("SaveWELROLOR", GetType(Boolean))
            dtReturn.Columns.Add("SaveWELROLORIntern", GetType(Boolean))
            dtReturn.Columns.Add("SaveOptical", GetType(Boolean))
            dtReturn.Columns.Add("SaveDisk", GetType(Boolean))
            dtReturn.Columns.Add("DiskPath", GetType(String))
            dtReturn.Columns.Add("OpticalRecorder", GetType(Integer))
            dtReturn.Columns.Add("FTPServer", GetType(String))
            dtReturn.Columns.Add("FTPUser", GetType(String))
            dtReturn.Columns.Add("FTPPassword", GetType(String))
        Catch ex As Exception
            Throw ex
        Finally
            If dtReturn Is Nothing Then
                dtReturn = New DataTable("BackupConfiguration")
            End If
        End Try
        Return dtReturn
    End Function
    ''' <summary>
    ''' Defines the printserver schema used for the in-memory table, the saved copy and the loaded
    ''' rebuild. Changing the column order breaks the by-position copy in ReadOptions.
    ''' </summary>
    Private Function CreatePrintserverTable() As DataTable
        Dim dtReturn As DataTable = Nothing
        Try
            dtReturn = New DataTable("X5Printserver")
            dtReturn.Columns.Add("MandantID", GetType(Integer))
            dtReturn.Columns.Add("FormularPfad", GetType(String))
            dtReturn.Columns.Add("Artikelbilder", GetType(Boolean))
            dtReturn.Columns.Add("Dokumente", GetType(Boolean))
            dtReturn.Columns.Add("Grabbilder", GetType(Boolean))
            dtReturn.Columns.Add("Formulare", GetType(Boolean))
            dtReturn.Columns.Add("Mandantname", GetType(String))
        Catch ex As Exception
            Throw ex
        Finally
            If dtReturn Is Nothing Then
                dtReturn = New DataTable("X5Printserver")
            End If

        End Try
        Return dtReturn
    End Function
    ''' <summary>
    ''' Turns each list item into one row of a single-column X5Catalogs table. A Nothing list gives
    ''' a table with the column but no rows.
    ''' </summary>
    Private Function SaveCatalogs(ByVal ar As ArrayList) As DataTable
        Dim cat As Object
        Dim rwAddCatalogPath As DataRow
        Dim dtReturn As New DataTable("X5Catalogs")
        Try
            dtReturn.Columns.Add("X5Catalog", GetType(String))
            If ar Is Nothing = False Then
                For Each cat In ar
                    rwAddCatalogPath = dtReturn.NewRow
                    rwAddCatalogPath("X5Catalog") = cat
                    dtReturn.Rows.Add(rwAddCatalogPath)
                Next
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If dtReturn Is Nothing Then
                dtReturn = New DataTable("X5Catalogs")
            End If
        End Try
        Return dtReturn
    End Function
    ''' <summary>
    ''' Same conversion as SaveCatalogs, for the Directory table. Any exception here is dropped, and
    ''' the rows added so far are returned.
    ''' </summary>
    Private Function SaveDirectorys(ByVal ar As ArrayList) As DataTable
        Dim cat As Object
        Dim rwAddCatalogPath As DataRow
        Dim dtReturn As New DataTable("Directory")
        Try
            dtReturn.Columns.Add("Directory", GetType(String))
            If ar Is Nothing = False Then
                For Each cat In ar
                    rwAddCatalogPath = dtReturn.NewRow
                    rwAddCatalogPath("Directory") = cat
                    dtReturn.Rows.Add(rwAddCatalogPath)
                Next
            End If
        Catch ex As Exception
        Finally
            If dtReturn Is Nothing Then
                dtReturn = New DataTable("Directory")
            End If
        End Try
        Return dtReturn
    End Function
#End Region
End Class
