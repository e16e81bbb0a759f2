Imports BinaryMagic

Public Class clsBurner
    Private WithEvents moBurner As MCDBControl
    Private WithEvents moTimer As New System.Windows.Forms.Timer
    Private Const CS_IDLE As Integer = 0
    Private Const CS_WRITING As Integer = 1
    Private Const CS_ERASING As Integer = 2
    Private Const CS_BACKGROUNDFORMAT As Integer = 3
    Private Const CS_CLOSINGTRACK As Integer = 4
    Private Const CS_PREPARING As Integer = 5
    Private Const CS_ABORTING As Integer = 6
    Private Const CS_IMPORTINGSESSION As Integer = 7
    Private Const CS_BURNERROR_ABORTING As Integer = 8
    Private Const CS_VERIFYING As Integer = 9
    Private Const CS_CLOSINGDISC As Integer = 10
    Private Const CS_GEN_SM_REFERENCES As Integer = 11
    '===============================================================================
    '=====          Declaration of Events for this class
    Public Event Progressing(ByVal Percent As Double, ByVal State As Integer, ByVal txt As String, ByRef abort As Boolean)
    Public Event StartProgress()
    Public Event EndProgress(ByVal succeeded As Boolean, ByVal ErrMsg As String, ByVal ErrNr As Long)
    '===============================================================================
    '=====          Declaration of variables and objects
    Private marLog As ArrayList
    Private mblnShowError As Boolean
    Private mblnAbort As Boolean
    Private mintAktuaState As Integer
    Private moDtFilesToBurn As DataTable
    Private mintAktSpeed As Integer = 0
    Private mblnTestWrite As Boolean = False
    Private mblnISO As Boolean = False
    Private mstrISOFileName As String = ""
    Private mOldState As Integer = 0
    Private mblnFinalizeDisc As Boolean = True
    Private mintUsedRecorderIndex As Integer = 0

    Public Sub New()
        moBurner = New MCDBControl
        moBurner.AuthorizationName = "Example Company"
        moBurner.AuthorizationKey = "YOUR-AUTHORIZATION-KEY"
        ' The field initializer already creates the timer, so this line only covers the case where
        ' it is Nothing.
        If moTimer Is Nothing Then moTimer = New System.Windows.Forms.Timer
        moTimer.Interval = 10
        ' Polling starts at construction, before any burn. A Windows Forms timer ticks on the UI
        ' thread, so Progressing and EndProgress are raised there.
        moTimer.Start()
    End Sub

    '===============================================================================
    '=====          Declaration of Properties for this class
    ''' <summary>
    ''' CD as ISO Brennen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("CD as ISO Brennen")> _
    Public Property Burn2Iso() As Boolean
        Get
            Return mblnISO
        End Get
        Set(ByVal value As Boolean)
            mblnISO = value
        End Set
    End Property
    ''' <summary>
    ''' gibt alle Heinweise und Fehlermeldungen aus
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Erhalten aller vorhandenn Meldungen")> _
    Public ReadOnly Property Errors() As ArrayList
        Get
            If marLog Is Nothing Then marLog = New ArrayList
            Return marLog
        End Get
    End Property
    ''' <summary>
    ''' gibt die aktuell benötigte Speichergröße zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Gibt die vorraussichtliche Gesamtgröße aller zu brennenden Dateien heraus")> _
    Public ReadOnly Property ReqiredOnDisc() As Long
        Get
            Return mlngFilesLentgh
        End Get
    End Property
    Private mlngFilesLentgh As Long

    Public Property ISOFileName() As String
        Get
            Return mstrISOFileName
        End Get
        Set(ByVal value As String)
            mstrISOFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Setzen der Eigenschaft um eine CD nach dem Brennvorgang endgültig zu verschließen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Recorder Configuration"), _
    System.ComponentModel.Description("Geben Sie an, dass die CD abgeschlossen wird, nach dem Brennvorgang")> _
    Public Property FinalizeDisc() As Boolean
        Get
            Return mblnFinalizeDisc
        End Get
        Set(ByVal value As Boolean)
            mblnFinalizeDisc = value
        End Set
    End Property
    ''' <summary>
    ''' gibt die Liste der Dateien zurück die zur zeit zum brennen vorbereitet sind
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Dateien die gebrannt werden sollen")> _
    Public ReadOnly Property Files() As String()
        Get
            Dim Liste As New ArrayList
            If moDtFilesToBurn IsNot Nothing Then
                ' A nonzero Count converts to True. Column lookup falls back to a case-insensitive
                ' match, so "Filename" finds the "FileName" column.
                If moDtFilesToBurn.Rows.Count Then
                    ' Laufe alle Dateien durch und füge sie der Liste hinzu
                    Dim row As DataRow
                    For Each row In moDtFilesToBurn.Rows
                        Liste.Add(row("Filename"))
                    Next
                End If
            End If
            ' Gib die Dateliste als String Array zurück
            Return Liste.ToArray(GetType(String))
        End Get
    End Property
    ''' <summary>
    ''' gibt an ob sich ein Medium im Laufwerk befindet
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Gibt zurück ob sich ein Medium im Laufwerk befindet")> _
    Public ReadOnly Property DiscInserted() As Boolean
        Get
            Return moBurner.DiscIs
        End Get
    End Property
    ''' <summary>
    ''' Gibt die aktuell eingestellte Geschwindigkeit des Brenners zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("aktuelle Schreibgeschwindigkeit")> _
    Public ReadOnly Property WriteSpeed() As Integer
        Get
            Return mintAktSpeed
        End Get
    End Property
    ''' <summary>
    ''' Getzt fest ob Fehlermeldungen aufgezeichnet werden sollen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowError() As Boolean
        Get
            Return mblnShowError
        End Get
        Set(ByVal value As Boolean)
            mblnShowError = value
        End Set
    End Property
    ''' <summary>
    ''' Setzen der Abbruchvariablen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Abbrechen des Brennvorganges")> _
    Public Property Abort() As Boolean
        Get
            Return mblnAbort
        End Get
        Set(ByVal value As Boolean)
            mblnAbort = value
        End Set
    End Property
    ''' <summary>
    ''' Setzen einer Simulation des Brennvorgangs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Simulieren des Brennvorganges")> _
    Public Property TestWrite() As Boolean
        Get
            Return mblnTestWrite
        End Get
        Set(ByVal value As Boolean)
            mblnTestWrite = value
        End Set
    End Property
    ''' <summary>
    ''' erzeugt eine liste mit allen verfügbaren Brennern
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Recorders() As ArrayList
        Get
            Dim aryReturn As New ArrayList
            Try
                For i As Integer = 0 To moBurner.DeviceCount - 1
                    aryReturn.Add(moBurner.DeviceName(i))
                Next
                ' Gebe die Laufwerke zurück
                Return aryReturn
            Catch ex As Exception
                Throw ex
            End Try
        End Get
    End Property
    ''' <summary>
    ''' The default 0 selects the first device. Burn selects this index before every run.
    ''' </summary>
    Dim mintRecorder As Integer
    <System.ComponentModel.Description("erhalten oder setzten des Aktuellen recorders")> _
    Public Property Recorder() As String
        Get
            ' gebe den Namen des momentan gewählten brenners zurück
            Return moBurner.DeviceName(mintRecorder)
        End Get
        Set(ByVal value As String)
            ' aktualisiere die aktuell zu verwendenden Laufwerke
            For i As Integer = 0 To moBurner.DeviceCount - 1
                ' If several devices share a name, the last one wins. When no name matches, the
                ' previous index stays selected.
                If moBurner.DeviceName(i) = value Then
                    mintRecorder = i
                End If
            Next
        End Set
    End Property
    Public ReadOnly Property getFreeSpaceOnDisc() As Double
        Get
            If moBurner IsNot Nothing Then
                ' Returns the free blocks times 2048 bytes. It returns 0 only when moBurner is
                ' Nothing.
                Return CType(moBurner.FreeBlocksOnDisc, Double) * 2048
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' setzt den aktuellen Brenner als den zu verwendeten
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("setzten des Brenners")> _
    Public Function setRecorder(ByVal index As Integer) As Boolean
        Try
            ' Any exception leaves the function at its default, False.
            setRecorder = moBurner.SelectDevice(index)
        Catch ex As Exception
            ' Kein Laufwerk
        End Try
    End Function
    ''' <summary>
    ''' Medium auswerfen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenRecorder() As Boolean
        Try
            If moBurner IsNot Nothing Then
                ' Returns False when moBurner is Nothing.
                Return moBurner.EjectMedium()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Medium einziehen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseRecorder() As Boolean
        Try
            moBurner.LoadMedium()
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' fügt dem Backup eine Datei hinzu
    ''' </summary>
    ''' <param name="FullFileName">Dateinamensliste die gebrannt werden sollen</param>
    ''' <returns>gibt zurück ob das Hinzufügen erfolgreich war</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Hinzufügen von Dateien")> _
    Public Function AddFile(ByVal FullFileName As String, Optional ByVal Destination As String = "\") As Boolean
        Dim dRow As DataRow = Nothing
        AddFile = False
        Dim fiInfo As System.IO.FileInfo = Nothing
        Try
            ' Prüfe ob Dateiname übergeben wurde
            If FullFileName.Length Then
                ' Prüfe ob es die Datei gibt
                If System.IO.File.Exists(FullFileName) Then
                    ' Prüfe ob die Datentabelle schon initialisiert wurde
                    If moDtFilesToBurn Is Nothing Then moDtFilesToBurn = CreateDataTable()
                    ' Erstelle eine neue Zeile
                    dRow = moDtFilesToBurn.NewRow
                    ' Fülle die Zeile mit Informationen
                    dRow.Item("Destination") = Destination
                    dRow.Item("FileName") = FullFileName
                    dRow.Item("IsDirectory") = False
                    dRow.Item("FileSpec") = ""
                    dRow.Item("Recursive") = False
                    dRow.Item("BurnFullPath") = False
                    ' ermittle die größe der Datei
                    fiInfo = New System.IO.FileInfo(FullFileName)
                    ' The total only grows. Nothing in this class subtracts from it or resets it,
                    ' so it counts every earlier AddFile and AddDirectory call.
                    mlngFilesLentgh += fiInfo.Length
                    ' Füge die Zeile der Tabelle hinzu
                    moDtFilesToBurn.Rows.Add(dRow)
                    ' Signalisiere erfolg
                    AddFile = True
                Else
                    AddLog("101560000001" & " : " & FullFileName)
                End If
            Else
                ' Informiere Benutzer über den Fehler
                AddLog("101560000002")
                ' This exception is caught by the Catch below this method. With ShowError off, it
                ' only ends up in the log and AddFile returns False.
                Throw New Exception("Es wurde keine Datei angegeben!", New Exception("101560000002"))
            End If
        Catch ex As Exception
            If ex.InnerException IsNot Nothing Then
                ' Only a table-creation failure from CreateDataTable is always rethrown. Every
                ' other error is logged and then thrown or swallowed according to ShowError.
                If ex.InnerException.Message = "101560000008" Then
                    Throw ex
                End If
            End If
            AddLog("ERR: " & ex.Message)
            AddLog(" " & ex.StackTrace)
            If mblnShowError Then
                ' Wenn gewünscht werfe einen Ausnahmefehler
                Throw ex
            Else
                AddFile = False
            End If

        Finally
            If dRow IsNot Nothing Then dRow = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Dem Backup können auch ganze Ordner hinzugefügt werden
    ''' </summary>
    ''' <param name="Directory">Verzeichnispffad</param>
    ''' <param name="Destination">Zielpfad der sich aus beim Brennen ergibt</param>
    ''' <param name="recursive">Gibt an, ob auch unterverzeinisse mit gebrannt werden sollen</param>
    ''' <param name="Filter">Gibt einen Filter zum einschränkenden Lesen an.</param>
    ''' <param name="SaveFullPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Hinzufügen von ganzen Ordnern")> _
    Public Function AddDirectory(ByVal Directory As String, Optional ByVal Destination As String = "\", Optional ByVal recursive As Boolean = True, Optional ByVal Filter As String = "*.*", Optional ByVal SaveFullPath As Boolean = False) As Boolean
        Dim dRow As DataRow = Nothing
        AddDirectory = False
        Try
            ' Prüfe ob ein Verzeichruchname angegeben worden ist
            If Directory.Length Then
                ' prüfe ob das Verzeichnis vorhandne ist
                If System.IO.Directory.Exists(Directory) Then
                    ' Prüfe ob die Datentabelle schon initialisiert wurde
                    If moDtFilesToBurn Is Nothing Then moDtFilesToBurn = CreateDataTable()
                    ' Erstelle eine neue Zeile
                    dRow = moDtFilesToBurn.NewRow
                    ' Fülle die Zeile mit Informationen
                    dRow.Item("Destination") = Destination
                    dRow.Item("FileName") = Directory
                    dRow.Item("IsDirectory") = True
                    dRow.Item("FileSpec") = Filter
                    dRow.Item("Recursive") = recursive
                    dRow.Item("BurnFullPath") = False
                    ' The size is computed once, when the folder is added. Files changed later are
                    ' not counted again. Read errors inside getDirectorySize are swallowed, so an
                    ' unreadable folder adds only what was summed before the error.
                    mlngFilesLentgh += getDirectorySize(Directory, recursive)
                    ' Füge die Zeile der Tabelle hinzu
                    moDtFilesToBurn.Rows.Add(dRow)
                    ' Signalisiere erfolg
                    Return True
                Else
                    AddLog("101560000010" & " : " & Directory)
                    ' A missing folder is logged with one code but thrown with another.
                    Throw New Exception("Es wurde kein Ordner angegeben!", New Exception("101560000009"))
                End If
            Else
                AddLog("101560000009")
                Throw New Exception("Es wurde kein Ordner angegeben!", New Exception("101560000009"))
            End If
        Catch ex As Exception
            If ex.InnerException IsNot Nothing Then
                ' A table-creation failure is always rethrown, whatever ShowError says.
                If ex.InnerException.Message = "101560000008" Then
                    Throw ex
                End If
            End If
            AddLog("ERR: " & ex.Message)
            AddLog(" " & ex.StackTrace)
            If mblnShowError Then
                ' Wenn gewünscht werfe einen Ausnahmefehler
                Throw ex
            Else
                Return False
            End If
        Finally
            If dRow IsNot Nothing Then dRow = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gibt die größe des angebenen Ordners zurück
    ''' </summary>
    ''' <param name="sDirectory">Ordnername</param>
    ''' <param name="Recursive">Gibt an ob auch dessen Unterverzeichnisse beachtet werden sollen</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Erhalten der Speichergröße von Dateien innherlb eines Ordners")> _
    Private Function getDirectorySize(ByVal sDirectory As String, Optional ByVal Recursive As Boolean = True) As Long
        getDirectorySize = 0
        Dim oDirectory As System.IO.DirectoryInfo = Nothing
        Try
            ' prüfe ob ein Name an gegeben wurde
            If sDirectory.Length Then
                oDirectory = New System.IO.DirectoryInfo(sDirectory)
                ' Durchlaufe alle Dateien 
                Dim file As System.IO.FileInfo
                For Each file In oDirectory.GetFiles
                    getDirectorySize += file.Length
                Next
                ' Wenn es sich um Rekursionen handelt, iteriere die Ordner
                If Recursive Then
                    Dim dir As System.IO.DirectoryInfo
                    For Each dir In oDirectory.GetDirectories
                        ' The recursive call uses the default Recursive = True. This is correct
                        ' only because this branch runs only when Recursive is True.
                        getDirectorySize += getDirectorySize(dir.FullName)
                    Next
                End If
            End If
        Catch ex As Exception
        Finally
            If oDirectory IsNot Nothing Then
                oDirectory = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' startet dden Brennvorgang der in den angegebenen Feldern vorbereitet ist
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Brennvorgang starten")> _
    Public Sub Burn()
        Dim ok As Boolean = False
        Dim err As String = ""
        Try
            ' Wähle Laufwert 
            moBurner.SelectDevice(mintRecorder)
            ' Prüfe ob eine Disc eingelegt ist; ein ISO Image braucht keine
            If mblnISO OrElse moBurner.DiscIs Then
                ' Prüfe ob genügend Speicher auf dem zu brennendem Medium ist
                If mblnISO OrElse mlngFilesLentgh <= (CType(moBurner.FreeBlocksOnDisc, Double) * 2048) Then
                    AddLog("Benötigter Speicher: " & GetReadableSize(mlngFilesLentgh, 1024))
                    AddLog("Freier Speicher:" & GetReadableSize((CType(moBurner.FreeBlocksOnDisc, Double) * 2048), 1024))
                    ok = True
                Else
                    ' Benenen das Array nicht genügend Speicherplatz vorhanden ist
                    ok = False
                    err = "Benötigte Speicherkapazität: " & GetReadableSize(mlngFilesLentgh, 1024) & Environment.NewLine
                    err &= "Freier Speicherplatz auf den Datenträger: " & GetReadableSize((CType(moBurner.FreeBlocksOnDisc, Double) * 2048), 1024)
                    AddLog(err)
                End If
                ' Prüfe ob speicherplatz ausreicht
                If ok = True Then
                    RaiseEvent StartProgress()

                    ' Prepare and the write start only when every queued row was handed to the
                    ' control. When Addfiles returns False, nothing further happens in Burn.
                    If Addfiles() Then
                        ' Bereite Laufwerk auf das Medium vor
                        moBurner.Prepare()
                        ' Prüfe ob das Medium als ISO Image verwendet werden soll
                        If mblnISO Then
                            If mstrISOFileName.Length Then
                                ' An image is written only when the target file does not exist yet
                                ' and its folder does. An existing file, a missing folder or an
                                ' empty name throws instead.
                                If Not System.IO.File.Exists(mstrISOFileName) Then
                                    Dim fi As New System.IO.FileInfo(mstrISOFileName)
                                    If fi.Directory.Exists Then
                                        moBurner.BurnISOImage(mstrISOFileName)
                                    Else
                                        AddLog("101560000016")
                                        Throw New Exception("Der Ordner der ISO Datei existiert nicht.", New Exception("101560000016"))
                                    End If
                                Else
                                    AddLog("101560000014")
                                    Throw New Exception("Die angegebene ISO Datei existiert schon.", New Exception("101560000014"))
                                End If
                            Else
                                AddLog("101560000013")
                                Throw New Exception("Es wurde keine ISO Datei angegeben.", New Exception("101560000013"))
                            End If
                        Else
                            ' FinalizeDisc is applied only to disc burns, never to ISO output.
                            moBurner.FinalizeDisc = mblnFinalizeDisc
                            ' beginne den Brenn- oder Kopierverfahren
                            moBurner.Burn()
                        End If
                    End If
                Else
                    ' Auswurf durchführen
                    moBurner.EjectMedium()
                    AddLog("101560000011")
                    Throw New Exception("Der Speicherplatz auf der vorhandenen Disc reicht für die Datenmenge nicht aus." & Environment.NewLine & err, New Exception("101560000011"))
                End If
            Else
                ' Auswurf durchführen
                moBurner.EjectMedium()
                AddLog("101560000012")
                Throw New Exception("Es wurde keine Disc eingelegt, bitte legen Sie eine leere Disc in das Laufwerk." & Environment.NewLine & err, New Exception("101560000012"))
            End If
        Catch ex As Exception
            AddLog("ERR: " & ex.Message)
            AddLog(" " & ex.StackTrace)
            ' With ShowError off, Burn returns silently on every failure, including no disc and
            ' not enough space. The reason can then be read only from Errors.
            If mblnShowError Then
                ' Wenn gewünscht werfe einen Ausnahmefehler
                Throw ex
            End If

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Hinzufügen der Dateien zum Burnvorgang
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Hinzufügen von Dateien zum Brennen")> _
    Private Function Addfiles() As Boolean
        Addfiles = False
        Try
            ' Lösche alle Dateien aus der Warteschlange
            moBurner.ClearAll()
            ' TestWrite is copied into the control on every run, so changing the property affects
            ' only the next Burn.
            moBurner.UDFBridge = False
            moBurner.TestWrite = mblnTestWrite
            ' abort is passed ByRef, so a handler can cancel here before any file is queued. The
            ' state value 101 is not one of the CS_ constants.
            RaiseEvent Progressing(0, 101, "Füge Dateien zum Image hinzu", mblnAbort)
            If mblnAbort = False Then
                If moDtFilesToBurn IsNot Nothing Then
                    If moDtFilesToBurn.Rows.Count Then
                        Dim row As DataRow
                        For Each row In moDtFilesToBurn.Rows
                            ' The Object cell is converted to Boolean implicitly. This relies on
                            ' the column type set in CreateDataTable.
                            If row("IsDirectory") Then
                                moBurner.InsertDir(row("Destination"), row("FileName"), row("FileSpec"), row("Recursive"), row("BurnFullPath"))
                            Else
                                ' Doubled backslashes are collapsed before the path goes to the
                                ' control. Folder rows are passed unchanged.
                                moBurner.InsertFile(row("Destination"), row("FileName").ToString.Replace("\\", "\"))
                            End If
                        Next
                        Addfiles = True
                    Else
                        AddLog("101560000002")
                        ' With ShowError on, the Catch below passes this on to Burn; otherwise
                        ' Addfiles returns False whenever there is nothing to queue.
                        If mblnShowError Then
                            Throw New Exception("Keine Dateien zum Kopieren angegeben!", New Exception("101560000001"))
                        End If
                    End If
                Else
                    AddLog("101560000002")
                    If mblnShowError Then
                        Throw New Exception("Keine Dateien zum Kopieren angegeben!", New Exception("101560000001"))
                    End If
                End If
            End If

        Catch ex As Exception
            ' Burn logs and throws what is passed on.
            If mblnShowError Then Throw ex
            AddLog("ERR: " & ex.Message)
            AddLog(" " & ex.StackTrace)
        End Try
    End Function



    ''' <summary>
    ''' ermittel die von der Hardware des Brenners untersützen Geschwindigkeit
    ''' </summary>
    ''' <returns>Gibt alle unterstützen Geschwindigkeiten zurück</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Erhalten der unterstützen Geschwindigkeiten vom eingestellten Recorder")> _
    Public Function GetDriveSpeed() As ArrayList
        Dim spReturn As System.Collections.ArrayList = Nothing
        Dim DivHelp As Double
        Dim intBrennFaktor As Integer
        DivHelp = 0
        ' ermittle den Geschwindigkeitsfaktor => multiplikator bzw. 
        If moBurner.DiscIs >= 4 Then
            DivHelp = 1385
        Else
            DivHelp = 176.46
        End If
        'ermittel die aktuelle ungerechnete Geschwindigkeit
        intBrennFaktor = CInt(moBurner.MaxWriteSpeed / DivHelp)
        ' Wenn die Geschwindigkeit noch nicht ermittelt heisst dass das Gerät
        ' verwendet wird schreibe einen Enturator in die liste
        If mintAktSpeed = 0 Then
            ' Each pass sets read and write speed to j * DivHelp, counting down to 1.
            For j As Integer = intBrennFaktor + 1 To 1 Step -1
                ' Setze die Geschwindigkeit nach unten
                moBurner.DeviceSpeed(CInt(j * DivHelp), CInt(j * DivHelp))
            Next
            ' The speed the drive actually accepted after the downward loop is read back and
            ' stored as a factor, using the same divisor.
            Me.mintAktSpeed = CInt(moBurner.WriteSpeed / DivHelp)
        End If
        ' Create Sublists
        If spReturn Is Nothing Then spReturn = New System.Collections.ArrayList
        ' The list always holds exactly one entry, the current speed factor.
        If Not spReturn.Contains(mintAktSpeed) Then spReturn.Add(mintAktSpeed)
        Return spReturn
    End Function
    ''' <summary>
    ''' erzeugt eine neue Brenntabelle zur Aufnahme von Dateine die gebrannt werden sollen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Erstellen einer neuen Brenntabelle")> _
    Private Function CreateDataTable() As DataTable
        CreateDataTable = Nothing
        Try
            CreateDataTable = New DataTable("toBurn")
            ' These column names are the ones AddFile, AddDirectory and Addfiles read and write.
            ' Renaming one breaks all three.
            CreateDataTable.Columns.Add("Destination", GetType(String))
            CreateDataTable.Columns.Add("FileName", GetType(String))
            CreateDataTable.Columns.Add("IsDirectory", GetType(Boolean))
            CreateDataTable.Columns.Add("FileSpec", GetType(String))
            CreateDataTable.Columns.Add("Recursive", GetType(Boolean))
            CreateDataTable.Columns.Add("BurnFullPath", GetType(Boolean))
        Catch ex As Exception
            AddLog("101560000008")
            Throw New Exception("Fehler bei der Initialisierung der Dateiliste", New Exception("101560000008"))
        Finally
            ' The Throw above still propagates, so this fallback table never reaches a caller on
            ' failure.
            If CreateDataTable Is Nothing Then CreateDataTable = New DataTable
        End Try
    End Function
    ''' <summary>
    ''' fügt einen Eintrag in die Logdatei hinzu
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Hinzufügen eines Textes in der LogFile")> _
    Private Sub AddLog(ByVal txt As String)
        Try
            If marLog Is Nothing Then marLog = New ArrayList
            ' Each entry is prefixed with the time, formatted with the current culture.
            marLog.Add(Date.Now & " " & txt)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Aktuallisieren des Status
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("erhalten des Status des Recorders")> _
    Private Sub UpdateStatus(ByVal state As Integer)
        ' Errors are swallowed so that a failed poll does not stop the timer. The next tick polls
        ' again.
        Try
            ' Prüfe auf Status idle
            If state = CS_IDLE Then
                mintAktuaState = CS_IDLE
                RaiseEvent Progressing(0, mintAktuaState, "", False)
                ' Prüfe auf  Löschvorgang
            ElseIf state = CS_ERASING Then
                mintAktuaState = CS_ERASING
                RaiseEvent Progressing(0, mintAktuaState, "Löschen der Disc...", False)
                ' Prüfe auf Beendigung
            ElseIf state = CS_CLOSINGTRACK Then
                mintAktuaState = CS_CLOSINGTRACK
                ' Progress here is the device buffer fill in percent.
                RaiseEvent Progressing((moBurner.DeviceBufferPosition * 100) / moBurner.DeviceBufferSize, mintAktuaState, "Beende Track", mblnAbort)
                ' prüfe auf Vorbereitunbgen
            ElseIf state = CS_PREPARING Then
                mintAktuaState = CS_PREPARING
                RaiseEvent Progressing(0, mintAktuaState, "Initialisiere Brennvorgang...", mblnAbort)
                ' Prüfe auf Abbruchvorgang
            ElseIf state = CS_ABORTING Then
                mintAktuaState = CS_ABORTING
                RaiseEvent Progressing((0), mintAktuaState, "Abbrechen, bitte warten...", False)
                ' Prüfe auf Abbruchvorgang
            ElseIf state = CS_BURNERROR_ABORTING Then
                mintAktuaState = CS_BURNERROR_ABORTING
                RaiseEvent Progressing(0, mintAktuaState, "Abbrechen, bitte warten...", False)
            ElseIf state = CS_GEN_SM_REFERENCES Then
                mintAktuaState = CS_GEN_SM_REFERENCES
                RaiseEvent Progressing((moBurner.SmartReferencesProgress * 100) / moBurner.SmartReferencesSize, mintAktuaState, "setze Referenzen...", mblnAbort)
            ElseIf state = CS_WRITING Then
                mintAktuaState = CS_WRITING
                ' For example, 500 blocks written of an ImageSize of 2000 reports 25.
                RaiseEvent Progressing((moBurner.BlocksWritten * 100) / moBurner.ImageSize, mintAktuaState, "kopiere Daten...", mblnAbort)
            ElseIf state = CS_VERIFYING Then
                mintAktuaState = CS_VERIFYING
                RaiseEvent Progressing((moBurner.VerifyProgress * 100) / moBurner.VerifyDataSize, mintAktuaState, "prüfe Daten...", mblnAbort)
            End If
            ' Siehe ob es keinen Abbruch gibt
            If mblnAbort Then
                moBurner.AbortOperation()
                ' moBurner_OnWriteDone passes True as the first argument on success, so a user
                ' abort is reported as False in that position.
                RaiseEvent EndProgress(False, "Abbruch durch Benutzer", 101560000015)
                ' The abort is handled once; the next Burn starts without it.
                mblnAbort = False
            End If

            mOldState = mintAktuaState

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Event für Aktualisierung des Statuses
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Timer zur statusabfrage")> _
    Private Sub moTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moTimer.Tick
        ' Status is polled from the timer rather than pushed by the control. Every tick raises
        ' Progressing again, even when the state has not changed.
        UpdateStatus(moBurner.State)
    End Sub
    ''' <summary>
    ''' wird ausgelöst wenn der recorder meldet, dass er fertig ist
    ''' </summary>
    ''' <param name="DeviceId"></param>
    ''' <param name="Failed"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Recorder meldet, dass er den Schreibvorgang beendet hat.")> _
    Private Sub moBurner_OnWriteDone(ByVal DeviceId As Integer, ByVal Failed As Boolean) Handles moBurner.OnWriteDone
        ' The first argument is Not Failed, so it is True when the write succeeded.
        RaiseEvent EndProgress(Not Failed, moBurner.ErrorString, moBurner.ErrorNumber)
        ' The medium is ejected after every finished write, whether it failed or not.
        moBurner.EjectMedium()
    End Sub
    ''' <summary>
    ''' Erstellt ein String der als Benutzerlesbarer Wert vom Speicher transportiert
    ''' </summary>
    ''' <param name="size"></param>
    ''' <param name="Basis"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetReadableSize(ByVal size As Long, Optional ByVal Basis As Integer = 1024) As String
        Dim Einheit As Integer
        Dim StrEinheit As String = "N.A."
        Dim lngSize As Double = 0
        Einheit = 0
        lngSize = size
        If lngSize <> 0 Then
            ' Divides by Basis until the value drops below it. For example, 1536000 gives 1500 KB,
            ' then 1.46 MB. Zero and negative sizes skip the loop and are shown in Byte.
            Do While lngSize = 0 Or lngSize >= Basis
                lngSize /= Basis
                Einheit += 1
            Loop
        End If
        Select Case Einheit
            Case 0
                ' The rounding and ToString use the current culture's decimal separator.
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " Byte"
            Case 1
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " KB"
            Case 2
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " MB"
            Case 3
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " GB"
            Case 4
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " TB"
            Case 5
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " PB"
            Case 6
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " EB"
            Case 7
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " ZB"
            Case 8
                StrEinheit = System.Math.Round(CDec(lngSize), 2).ToString & " YB"
        End Select

        Return StrEinheit
    End Function
End Class
