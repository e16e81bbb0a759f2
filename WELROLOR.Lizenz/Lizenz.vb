Imports System.IO
Imports WELROLOR.Tools

Public Class Lizenz
#Region " Class Declarations "


    ''' <summary>
    ''' Each member's numeric value is the index stored in a license row, and lookups build the key
    ''' as "KEY" plus that number. Within a product group the program entry ends in 00, the serial
    ''' number is +1 and maintenance is +2, which HasWartung relies on.
    ''' </summary>
    Public Enum enmLiz

        'Allgemeine Kundendaten
        CDNr = 9999
        KdName1 = 50
        KdName2 = 51
        KdStrasse = 52
        KdPlz = 53
        KdOrt = 54
        KdKundenNr = 55

        DatumLizenzdatei = 60
        LaenderID = 61

        'Sicher Assi
        SicherAssiProgramm = 900
        SicherAssiSerienNr = 901
        SicherAssiWartung = 902

        'Grabgestalter
        GrabgestalterProgramm = 1100
        GrabgestalterSerienNr = 1101
        GrabgestalterWartung = 1102


        'Proplus Client und Server
        SchleifeXPProgramm = 5700
        SchleifeXPSerienNr = 5701
        SchleifeXPWartung = 5702
        SchleifeXPNetzlizenzen = 5703
        SchleifeXPArbeitsplatzlizenzen = 5704
        SXPModul = 5705


        'Protext X5
        ProtextX5Programm = 5800
        ProtextX5SerienNr = 5801
        ProtextX5Wartung = 5802

        'Prokasse X5
    ProKasseX5Programm = 5900
    ProkasseX5SerienNr = 5901
    ProkasseX5Wartung = 5902
    ProkasseX5Arbeitsplatzlizenzen = 5904
    ProkasseX5ModulRechnungLieferschein = 5910
    ProkasseX5ModulECLastschrift = 5911
    ProkasseX5ModulFingerPrint = 5912
    ProkasseX5ModulSchnittkasse = 5913
        ProkasseX5Light = 5914

        'ProEtika
        ProEtikaX5Programm = 6000
        ProEtikaX5SerienNr = 6001
        ProEtikaX5Wartung = 6002

        'ProOrder
        X5Programm = 5600
        X5SerienNr = 5601
        X5Wartung = 5602
        X5AnzahlNetzlizenzen = 5603
        X5AnzahlArbeitsplatzlizenzen = 5604
        X5WartungBis = 5605
        X5Hotlinevertragbesteht = 5606
        X5HotlinevertragBis = 5607
        X5LizenzartID = 5608

        X5ModulStatistik = 5610
        X5ModulUeberweisungstraeger = 5611
        X5ModulLieferscheineZuRechnungWandeln = 5612
        X5ModulRedup = 5613
        X5ModulBenutzerverwaltung = 5614
        X5ModulPflanzUndTerminlistenAssi = 5615
        X5ModulDTAUSBankeinzug = 5616
        X5ModulStueckliste = 5617
        X5ModulTerminverwaltung = 5618
        X5ModulFibuuebergabe = 5619
        X5ModulEGESAArtikelImport = 5620
        X5ModulGraeber = 5621
        X5ModulHydro = 5622
        X5ModulFriedhofsverwaltung = 5623
        X5ModulGrableistungskatalog = 5624
        X5ModulProWizzard = 5625
        X5ModulGIS = 5626
        X5ModulKassenbuch = 5627
        X5ModulAktionspreisAssi = 5628
        X5ModulRabattAssi = 5629
        X5ModulTreuhandimport = 5630
        X5ModulKiss = 5631
        X5ModulTauschgrab = 5632
        X5ModulTreuhandangebote = 5633
        X5ModulZeppoX5 = 5634
        X5ModulMandantenfaehigkeit = 5635

        X5ModulProtext = 5636
        X5ModulEtika = 5637
        X5ModulMaxanzahlGraeber = 5638
        X5ModulStaffelpreisAssi = 5639
        X5ModulWareneingang = 5640
        X5ModulPocketBasis = 5641
        X5ModulPocketFried = 5642
        X5ModulWebshop = 5643
        X5ModulGALABau = 5644
        X5Betauser = 5645
        X5ModulDGV = 5646
        X5ModulDatanorm = 5647
        X5ModulBonussystem = 5648
        X5ModulBestattungen = 5649
        X5ModulSicherassi = 5650
        X5ModulTrauerkartendruck = 5651
        X5ModulEMVEtikettendruck = 5652
    X5ModulTierbestattung = 5653
    X5ModulGrosshandelkasse = 5654
    X5PocketArtikelerfassung = 5655
    X5ModulEinlagerung = 5656
        X5ModulSeriennummern = 5657
        X5ModulNovisServer = 5658
        X5ModulNovisClient = 5659
        X5ModulPersonalManagement = 5660
        X5ModulGutscheinAssistent = 5661
        X5ModulElektronischePflanzliste = 5662
        X5ModulContainerverwaltung = 5663


    X5ShadowDatenbank = 5668


        'ProPlus
        ProplusModulZeppo16 = 135


    End Enum
#End Region

#Region " Enums "


#End Region

#Region " Properties "

    ''' <summary>
    ''' Set to True as soon as the file exists and its length is a multiple of 83, even if no row
    ''' decodes.
    ''' </summary>
    Private mblLizensExists As Boolean
    ''' <summary>
    ''' Set by any row whose checksum fails. Only LoadLizenz clears it, so it covers every row read
    ''' since the last load.
    ''' </summary>
    Private mblFileManipulated As Boolean


    ''' <summary>
    ''' Counts fully read row pairs, including those stored as corrupt or skipped for index 0.
    ''' LoadLizenz never resets it, so reloading through LizenzFile adds to the earlier count.
    ''' </summary>
    Private miRowCount As Integer
    Private mstrLizenzFile As String = ""



    ''' <summary>
    ''' Maps "KEY" plus row index to the decoded text. It stays Nothing when the parameterless
    ''' constructor is used, because only LoadLizenz creates it.
    ''' </summary>
    Private moArrayList As Hashtable

    ''' <summary>
    ''' Loads nothing, so the indexer returns "-", GetLizenzStringByKey returns "", and LizensExists
    ''' stays False until LizenzFile is set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The per-program file under the shared documents folder takes precedence. The system-folder
    ''' file is used only if it exists, and with neither the path stays empty and LoadLizenz exits
    ''' with no license.
    ''' </summary>
    Public Sub New(ByVal Programmname As String)
        'Prüfen im Programmverzeichnis


        If File.Exists(clsPath.GemeinsameDokumente & "\WELROLOR Data\" & Programmname & "\tdcnvdrv.sys") Then

            mstrLizenzFile = clsPath.GemeinsameDokumente & "\WELROLOR Data\" & Programmname & "\tdcnvdrv.sys"

        End If

        'prüfen im Systemverzeichnis (wird dir Datei überladen)
        If mstrLizenzFile.Length = 0 Then
            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\tdcnvdrv.sys") Then
                'überschreiben bei proplus
                'gelöscht, damit der override bei proplus funktioniert ( Begründung -> zeppoproplus userverstanden)
                mstrLizenzFile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\tdcnvdrv.sys"
            End If
        End If


        LoadLizenz(mstrLizenzFile)
    End Sub

    ''' <summary>
    ''' Unlike the one-argument constructor, the fallback to the system folder is taken without
    ''' checking that the file exists.
    ''' </summary>
    Public Sub New(ByVal sLizenzFile As String, ByVal Programmname As String)
        'Prüfen im Programmverzeichnis
        If File.Exists(clsPath.GemeinsameDokumente & "\WELROLOR Data\" & Programmname & "\tdcnvdrv.sys") Then
            mstrLizenzFile = clsPath.GemeinsameDokumente & "\WELROLOR Data\" & Programmname & "\tdcnvdrv.sys"
        End If

        'prüfen im Systemverzeichnis (wird dir Datei überladen)
        If mstrLizenzFile.Length = 0 Then
            mstrLizenzFile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\tdcnvdrv.sys"
        End If

        ' The explicit file replaces the chosen path only when the system-folder file exists.
        ' Otherwise the per-program or system path stays, even though a name was passed.
        If sLizenzFile.Length <> 0 Then
            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\tdcnvdrv.sys") Then
                mstrLizenzFile = sLizenzFile
            End If
        End If

        LoadLizenz(mstrLizenzFile)
    End Sub

    'Property
    'Andere Lizenzdatei ( nicht nur tdcnvdrv.sys verwenden, sondern beliebige Datei. zb XX.lic)
    Public Property LizenzFile() As String
        Get
            Return mstrLizenzFile
        End Get
        Set(ByVal value As String)
            ' Setting the path reloads immediately and discards all earlier entries and flags.
            mstrLizenzFile = value
            LoadLizenz(mstrLizenzFile)
        End Set
    End Property

    'Loadmethode (kann auch mit anderem Lizenzfile aufgerufen werden falls man die tdcnvdrv.sys überbrücken will. )

    Private Sub LoadLizenz(ByVal sFile As String)
        Dim aryRowData1() As Byte
        Dim aryRowData2() As Byte
        Dim bytReadCount As Integer
        Dim oLicInfo As clsLizenzInfoRecord

        Dim byte1Value As Short
        Dim byte2Value As Short

        Dim myFileInfo As FileInfo = Nothing
        Dim FileReadStream As FileStream = Nothing
        Dim br1 As BinaryReader = Nothing


        Try
            ' Each load starts with a new table and cleared flags, so no entries carry over from a
            ' previous file.
            moArrayList = New Hashtable
            moArrayList.Clear()
            mblLizensExists = False
            mblFileManipulated = False

            'wenn es keine Datei ist, gibt es keine Lizenz
            If Not File.Exists(sFile) Then Exit Sub

            '1. Es gibt eine Datei => Lizenz wurde irgendwie hergestellt
            myFileInfo = My.Computer.FileSystem.GetFileInfo(sFile)
            'wenn die Datei keine Lizenz-Datei ist
            If (myFileInfo.Length Mod 83) <> 0 Then Exit Sub


            ' A whole record is two halves of 83 bytes each: a 2-byte Int16 followed by 81 data
            ' bytes.
            FileReadStream = New FileStream(sFile, FileMode.Open)
            br1 = New BinaryReader(FileReadStream)

            mblLizensExists = True

            ' ReDim with upper bound 80 gives 81 bytes, which matches the data part of each half.
            ReDim aryRowData1(80)
            ReDim aryRowData2(80)


            ' Each pass consumes 166 bytes. Any read past the end or any exception ends loading in
            ' the empty Catch, keeping the rows added so far.
            Do Until br1.BaseStream.Position >= br1.BaseStream.Length
                byte1Value = br1.ReadInt16()
                'Array 1 einlesen
                bytReadCount = br1.BaseStream.Read(aryRowData1, 0, aryRowData1.Length)
                ' A short final block stops the loop before miRowCount is incremented.
                If bytReadCount < 81 Then Exit Do


                byte2Value = br1.ReadInt16()
                bytReadCount = br1.BaseStream.Read(aryRowData2, 0, aryRowData2.Length)
                If bytReadCount < 81 Then Exit Do
                miRowCount += 1



                oLicInfo = GetDecryptedRow(byte1Value, aryRowData1, byte2Value, aryRowData2)
                ' Rows with index 0 are dropped. A repeated index makes Hashtable.Add throw, which
                ' ends the load at that row.
                If oLicInfo.Idx <> 0 Then moArrayList.Add("KEY" & oLicInfo.Idx.ToString, oLicInfo.Content.ToString)

            Loop

        Catch ex As Exception
        Finally
            ' The stream is closed before the reader, and both are guarded because either may
            ' never have been created if an earlier step failed.
            If Not FileReadStream Is Nothing Then
                FileReadStream.Close()
                FileReadStream = Nothing
            End If

            If Not br1 Is Nothing Then
                br1.Close()
                br1 = Nothing
            End If

            If Not myFileInfo Is Nothing Then
                myFileInfo = Nothing
            End If
        End Try

    End Sub


    Private Class clsLizenzInfoRecord
        Private mIdx As Short
        Private msContent As String

        Public Property Idx() As Short
            Get
                Return mIdx
            End Get
            Set(ByVal value As Short)
                mIdx = value
            End Set
        End Property

        Public Property Content() As String
            Get
                Return msContent
            End Get
            Set(ByVal value As String)
                msContent = value
            End Set
        End Property

    End Class


#End Region

#Region "Methods"

    Private Function GetDecryptedRow(ByVal byte1Value As Short, ByVal sRow1Content() As Byte, ByVal byte2Value As Short, ByVal sRow2Content() As Byte) As clsLizenzInfoRecord
        Dim decryptChar As Integer
        Dim parKey As Integer

        Dim retInfo As New clsLizenzInfoRecord


        Try

            ' Even bits of the index come from the first Int16 and odd bits from the second; And
            ' binds tighter than Or. For example, first &H0001 and second &H0002 give &H0001 Or
            ' &H0002 = 3.
            byte1Value = (byte1Value And &H5555 Or byte2Value And &HAAAAI)
            'nur benötigt, wenn innerhalbs des Files
            parKey = 0

            retInfo.Content = ""
            retInfo.Idx = byte1Value


            For i As Integer = 0 To (sRow1Content.Length - 1)

                ' Each plain byte takes its even bits from the first row (after Xor &HF0) and its
                ' odd bits from the second (after Xor &HF). For example, &HF4 and &H8F give &H04
                ' Or &H80 = &H84.
                decryptChar = ((sRow1Content(i) Xor &HF0) And &H55 Or ((sRow2Content(i) Xor &HF) And &HAA))
                retInfo.Content += Chr(decryptChar)
                ' The decoded bytes of all 81 positions must sum to 0 modulo 256 for the row to be
                ' accepted.
                parKey = (parKey + decryptChar) And 255

            Next

            ' On a valid row the first decoded character is the text length, so a first byte of 3
            ' keeps characters 1 to 3. A length above 80 makes Substring throw, and that exception
            ' is rewrapped below.
            If parKey = 0 Then
                'Parity stimmt
                retInfo.Content = retInfo.Content.Substring(1, Asc(retInfo.Content(0)))
            Else
                'Content nur zurücksetzen
                retInfo.Content = "<Value corrupt>"
                ' The row is still stored under its index with the placeholder text, so lookups
                ' see "<Value corrupt>" rather than a missing key.
                mblFileManipulated = True
            End If

        Catch ex As Exception
            Throw New Exception("Bug in clsLizenz.GetDecryptedRow " & ex.Message)
        End Try

        Return retInfo
    End Function

#End Region

#Region "Methods Ext"



    Public ReadOnly Property PropertiesCount() As Integer
        Get
            Return miRowCount
        End Get
    End Property

    'Alle Inhalte
    Public ReadOnly Property Inhalt() As Hashtable
        Get
            ' Returns the table instance itself, which is replaced on every load.
            Return moArrayList
        End Get
    End Property

    'Zugriff auf die einzelnen Lizenzen (gewöhnlicher Indexer
    Default Public ReadOnly Property GetLizenzStringByIndex(ByVal index As Integer) As String
        Get
            ' "-" distinguishes "no entry" here, whereas GetLizenzStringByKey returns "" for the
            ' same case.
            GetLizenzStringByIndex = "-"
            If moArrayList Is Nothing Then Exit Property
            If moArrayList("KEY" & index) Is Nothing Then Exit Property
            GetLizenzStringByIndex = moArrayList("KEY" & index).ToString
        End Get
    End Property

    'Zugriff auf die einzelnen Lizenzen (Index enum)
    Public ReadOnly Property GetLizenzStringByKey(ByVal index As enmLiz) As String
        Get
            Try
                ' A missing key or an unloaded table throws on ToString, and the Catch turns both
                ' into "".
                GetLizenzStringByKey = moArrayList("KEY" & index).ToString
            Catch
                GetLizenzStringByKey = ""
            End Try

        End Get
    End Property


    Public ReadOnly Property isLizenzCorrupted() As Boolean
        Get
            isLizenzCorrupted = mblFileManipulated
        End Get
    End Property

    Public ReadOnly Property LizensExists() As Boolean
        Get
            LizensExists = mblLizensExists
        End Get
    End Property

    Public ReadOnly Property HasWartung(ByVal KeyIDX As Integer) As Boolean
        Get
            Dim strWartung As String = ""
            HasWartung = False

            Try
                ' Only indices above 1000 that end in 00 are shifted to their maintenance entry,
                ' for example 5600 to 5602. The entry 900 is read unchanged as itself.
                If KeyIDX > 1000 Then
                    If Convert.ToString(KeyIDX).EndsWith("00") Then KeyIDX += 2
                End If

                Try
                    ' A missing key leaves strWartung empty, which yields False.
                    strWartung = moArrayList("KEY" & KeyIDX).ToString
                Catch ex As Exception

                End Try

                If strWartung.Length Then
                    ' Only a value of "j", in either case, counts as having maintenance.
                    If strWartung.ToLower = "j" Then
                        HasWartung = True
                    End If

                End If
            Catch ex As Exception

            End Try


        End Get
    End Property

    Public ReadOnly Property WartungBis(ByVal KeyIDX As Integer) As Date
        Get
            Dim strWartung As String = ""

            ' Every index above 1000 is shifted by 5, for example 5600 to 5605. Indices up to 1000
            ' are read unchanged.
            If KeyIDX > 1000 Then KeyIDX += 5

            ' Without a loaded table, no assignment is made, so the default Date value is
            ' returned.
            If moArrayList Is Nothing Then
            Else
                If moArrayList("KEY" & KeyIDX) Is Nothing Then
                    ' A missing entry, "~" and an empty value all map to the same fixed far-future
                    ' date.
                    WartungBis = #12/30/2050#
                Else
                    strWartung = moArrayList("KEY" & KeyIDX).ToString
                    If strWartung.Length Then
                        If strWartung.ToLower = "~" Then
                            'Immer gültig
                            WartungBis = #12/30/2050#
                        Else
                            Try
                                ' The string is converted implicitly to Date. If the conversion
                                ' fails, the empty Catch leaves the default Date value.
                                WartungBis = moArrayList("KEY" & KeyIDX).ToString
                            Catch ex As Exception

                            End Try

                        End If
                    Else
                        'Leer bedeutet auch immer gültig (nur Diese enthalten)
                        'Kann aber auch einfach deswegen so sein, weil eine spätere Wartung nicht vorhanden ist.
                        'ist aber kein Problem, weil HasWartung vorher schon abfragt, ob die Wartung noch vorhanden ist.
                        WartungBis = #12/30/2050#
                    End If
                End If
            End If


        End Get
    End Property


    Public ReadOnly Property isDemoversion(ByVal index As enmLiz) As Boolean
        Get
            ' Any corrupt row makes every product count as a demo version.
            If mblFileManipulated Then Return True
            'Kundennummer 22072
            If moArrayList("KEY55").ToString = "22072" Then Return True

            ' CStr of the enum gives its number, so program entries such as 5600 are tested by
            ' their last two digits. The requested key must also exist, or ToString throws.
            If Right$(CStr(index), 2) = "00" Then
                'Wartungsvariante
                Return (moArrayList("KEY" & index).ToString.ToUpper <> "J")
            End If

            ' For entries that are not program entries, only an empty value means demo.
            Return (moArrayList("KEY" & index).ToString.ToUpper = "")

        End Get
    End Property


    Public ReadOnly Property GetAllFields() As ArrayList
        Get
            Dim moAList As New ArrayList
            ' Enum.GetNames returns the names sorted by value rather than in declaration order, so
            ' ProplusModulZeppo16 (135) comes first.
            For Each myEnum As String In System.Enum.GetNames(GetType(Lizenz.enmLiz))
                moAList.Add(myEnum)
            Next

            Return moAList
        End Get
    End Property

    Public ReadOnly Property GetIDFromField(ByVal Fieldname As String)
        Get
            Try
                ' Parsing is case-sensitive. Unknown names throw ArgumentException, which is
                ' rethrown to the caller.
                Return System.Enum.Parse(GetType(Lizenz.enmLiz), Fieldname)
            Catch ex As Exception
                Throw ex
            End Try
        End Get
    End Property

    Public ReadOnly Property GetValueFromField(ByVal Fieldname As String)
        Get
            Try
                ' An unknown field name throws from GetIDFromField. A known name with no stored
                ' row yields "".
                Return GetLizenzStringByKey(GetIDFromField(Fieldname))
            Catch ex As Exception
                Throw ex
            End Try
        End Get
    End Property

#End Region


End Class
