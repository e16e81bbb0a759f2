' Runs clsBackup as the program joins it: WELROLOR.Backup.clsBackup, and WELROLOR.talvoFen's
' WELROLOR.talvoFen.clsBackup for the archive itself (WELROLOR.Backup stops at its licence check, key 5650).
' Needs MONO_IOMAP=all (the code joins paths with "\") and the X5 stand-in (stubs/X5).
Imports WELROLOR.Zip

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests share the X5 installation from StandIn and the process environment, and the assembly
''' attribute above runs them one after another.
''' </summary>
Public Class BackupTests

    Private ReadOnly mRoot As String = StandIn.X5Installation()
    Private mMeldung As String = ""

    ''' <summary>
    ''' Message handler that keeps only the last text and leaves Answer untouched, so the raising
    ''' code gets back the value it passed in.
    ''' </summary>
    Private Sub Meldung(ByVal txt As String, ByRef Answer As Object)
        mMeldung = txt
    End Sub

    <Fact>
    Public Sub OptionsSavedToBujLoadBack()
        Dim sDir As String = StandIn.NewFolder()
        Dim sBelege As String = Path.Combine(mRoot, "Belege", "Muster")
        ' Every option set here is checked again after loading, except FTPServer and FTPUser.
        With New WELROLOR.Backup.clsBackup(sDir).Config
            .OnDisk = False
            .WELROLORTresor = True
            .WELROLORTresorIntern = True
            .Encrypt = False
            .FTPServer = "ftp://vault1.example"
            .FTPUser = "kunde"
            .FTPPasswort = "geheim"
            .X5Catalogs.Add(1)
            .OtherFolders.Add(sDir)
            ' Client 1's print-server folder with four flags; the saved row comes back with these
            ' flags in this order plus a seventh value, the client's name, which this call is not
            ' given.
            .AddPrintserver(1, sBelege, True, False, True, False)
            Assert.True(.SaveOptions(sDir, "Auftrag.buj"))
        End With

        ' This file holds only client 2, so the single-client assertion below fails if its clients
        ' survived the next load.
        Dim oAnders As New WELROLOR.talvoFen.clsOption
        oAnders.X5Catalogs.Add(2)
        Assert.True(oAnders.SaveOptions(sDir, "Anders.buj"))

        Dim oConfig As WELROLOR.talvoFen.clsOption = New WELROLOR.Backup.clsBackup(sDir).Config
        ' The bytes of default.buj are read after both constructors have run, so the last
        ' assertion compares against that state.
        Dim sDefault As String = Path.Combine(StandIn.Host(), "WELROLOR", "default.buj")
        Dim abDefault As Byte() = File.ReadAllBytes(sDefault)
        ' A file loaded before (as every clsBackup loads default.buj) leaves none of its clients.
        Assert.True(oConfig.LoadOptions(Path.Combine(sDir, "Anders.buj")))
        Assert.True(oConfig.LoadOptions(Path.Combine(sDir, "Auftrag.buj")))
        Assert.False(oConfig.OnDisk)
        Assert.True(oConfig.WELROLORTresor)
        Assert.True(oConfig.WELROLORTresorIntern)
        Assert.False(oConfig.Encrypt)
        Assert.Equal("geheim", oConfig.FTPPasswort)
        ' Assert.Single fails if the 2 from Anders.buj is still in the list; CInt accepts whatever
        ' numeric type the list holds.
        Assert.Equal(1, CInt(Assert.Single(oConfig.X5Catalogs)))
        Assert.Equal(sDir, Assert.Single(oConfig.OtherFolders))
        Dim oRow As DataRow = Assert.Single(oConfig.Printserver.Rows.Cast(Of DataRow))
        ' Each value is compared as text: client number, folder, the four flags as True/False,
        ' then the client's name.
        Assert.Equal({"1", sBelege, "True", "False", "True", "False", "Muster GmbH"}, oRow.ItemArray.Select(Function(v) CStr(v)))

        ' A missing file loads nothing and leaves default.buj as it was.
        Assert.False(oConfig.LoadOptions(sDir, "Fehlt.buj"))
        Assert.Equal(abDefault, File.ReadAllBytes(sDefault))
    End Sub

    <Fact>
    Public Sub BackupWithoutLicenceEndsWithTheLicenceMessage()
        Dim sZiel As String = StandIn.NewFolder()
        ' The outcome is read from the Message event and the log; the return value of BackItUp is
        ' not checked.
        Dim oBackup As New WELROLOR.Backup.clsBackup(sZiel)
        AddHandler oBackup.Message, AddressOf Meldung
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = Path.Combine(sZiel, "Sicherung.zip")
        oBackup.Config.X5Catalogs.Add(1)

        oBackup.BackItUp()

        Assert.Contains("nicht über die erforderliche Lizenz verfügen", mMeldung)
        Assert.Contains(oBackup.Log, Function(s) s.Contains("nicht über die erforderliche Lizenz verfügen"))
        ' Nothing at all, not even a partial archive, was written to the target folder.
        Assert.Empty(Directory.GetFiles(sZiel))
    End Sub

    <Fact>
    Public Sub BackupToDiskWritesTheArchiveThatReadsBack()
        Dim sBelege As String = Path.Combine(mRoot, "Belege", "Muster")
        ' One list file in client 1's Belege folder gives the print-server part some content.
        File.WriteAllText(Path.Combine(sBelege, "Rechnung 1.lst"), "Beleg")
        Dim sWeitere As String = StandIn.NewFolder()
        File.WriteAllText(Path.Combine(sWeitere, "Notiz.txt"), "weitere Datei")
        Dim sZiel As String = StandIn.NewFolder()
        Dim sArchiv As String = Path.Combine(sZiel, "Sicherung.zip")
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(sZiel)
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = sArchiv
        oBackup.Config.X5Catalogs.Add(1)
        oBackup.Config.AddPrintserver(1, sBelege, True, True, True, True)
        oBackup.Config.OtherFolders.Add(sWeitere)

        Assert.True(oBackup.BackItUp())

        ' Names are sorted ordinally, so uppercase initials come first: D (68), M (77), O (79), P
        ' (80), then the lowercase o (111) of of.conf.
        Dim oInhalt As List(Of String) = New clsZip().Browse(sArchiv).Cast(Of String).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
        ' Per client a database zip, a conf and a print-server zip named after the client; OF.zip
        ' and of.conf belong to the other folders, as the last assertion reads sWeitere back.
        Assert.Equal({"DBMuster GmbH.zip", "Muster GmbH.conf", "OF.zip", "PSMuster GmbH.zip", "of.conf"}, oInhalt)
        Assert.True(oBackup.CheckBackupFile(sArchiv))
        ' GetConfigFromFile is given a fresh empty folder and must yield exactly one set, the one
        ' for client 1.
        Dim oSatz As WELROLOR.talvoFen.clsSicherungsSatzConfig = Assert.Single(oBackup.GetConfigFromFile(StandIn.NewFolder()))
        Assert.Equal(1, oSatz.MandantID)
        Assert.Equal("Muster GmbH", oSatz.Mandantenname)
        ' The expected name is built from X5_, the client's name and today's date in yyyyMMdd
        ' form, ending in .zip.
        Assert.Equal("X5_Muster GmbH_" & Now.ToString("yyyyMMdd") & ".zip", oSatz.Backupname)
        Assert.Equal("PSMuster GmbH.zip", oSatz.Printserver)
        Assert.False(oSatz.OldArchive)
        Assert.Equal(sWeitere, Assert.Single(oBackup.GetConfigOFFromFile(StandIn.NewFolder()).Rows.Cast(Of DataRow))("Directory"))
    End Sub

    <Fact>
    Public Sub BackupToDiskCopiesTheWholeArchiveWhenTheCopyGetsFaster()
        Dim sWeitere As String = StandIn.NewFolder()
        ' abDaten(65535) makes 65536 bytes, and seed 1 gives the same bytes on every run.
        Dim abDaten(65535) As Byte
        Call New Random(1).NextBytes(abDaten)
        File.WriteAllBytes(Path.Combine(sWeitere, "Daten.bin"), abDaten)
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = sArchiv
        oBackup.Config.X5Catalogs.Add(1)
        oBackup.Config.OtherFolders.Add(sWeitere)
        ' Each block of the copy (its progress has no text) takes half as long as the one before.
        Dim iBlock As Integer = 0
        AddHandler oBackup.Progress, Sub(v As Integer, m As Integer, t As String)
                                         If t.Length = 0 Then
                                             iBlock += 1
                                             ' Block 1 sleeps 3200 >> 1 = 1600 ms, block 2 800 ms,
                                             ' block 3 400 ms, and from block 12 on 3200 >> 12 =
                                             ' 0. The cap at 31 matters because VB masks an
                                             ' Integer shift count to five bits, so 3200 >> 32
                                             ' would give 3200 again.
                                             Threading.Thread.Sleep(3200 >> Math.Min(iBlock, 31))
                                         End If
                                     End Sub

        Assert.True(oBackup.BackItUp())

        ' Only the presence of OF.zip is checked, which needs a complete archive that can be
        ' browsed.
        Assert.Contains("OF.zip", New clsZip().Browse(sArchiv).Cast(Of String))
    End Sub

    <Fact>
    Public Sub BackupOnDiscBurnsTheArchiveOrFailsWhenTheUserGivesNoDisc()
        Dim sRecorder As String = Path.Combine(StandIn.NewFolder(), "Recorder A")
        Directory.CreateDirectory(sRecorder)
        ' MCDB_RECORDERS names the folder that holds the recorder folder Recorder A.
        Environment.SetEnvironmentVariable("MCDB_RECORDERS", Path.GetDirectoryName(sRecorder))
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oBackup.Config.OnDisk = False
        oBackup.Config.CD = True
        oBackup.Config.BackupPath = "\"
        oBackup.Config.X5Catalogs.Add(1)
        Dim oErfolg As New List(Of Boolean)
        AddHandler oBackup.EndBackup, Sub(b) oErfolg.Add(b)
        ' Every Message is answered with Cancel, which is the user giving no disc.
        AddHandler oBackup.Message, Sub(t As String, ByRef a As Object) a = MsgBoxResult.Cancel

        ' No disc, and the user cancels instead of inserting one.
        Assert.False(oBackup.BackItUp())
        ' EndBackup was raised exactly once, with False.
        Assert.Equal({False}, oErfolg)

        ' With a disc subfolder in the recorder folder the second run succeeds.
        Directory.CreateDirectory(Path.Combine(sRecorder, "disc"))
        oErfolg.Clear()
        ' EndBackup may arrive after BackItUp returns, so the loop pumps Windows Forms messages
        ' for up to 30 seconds until it has come.
        Assert.True(oBackup.BackItUp())
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While oErfolg.Count = 0 AndAlso sw.Elapsed.TotalSeconds < 30
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Assert.Equal({True}, oErfolg)
        ' clsBurner ejects the disc after the write.
        Assert.Contains("DBMuster GmbH.zip", New clsZip().Browse(Path.Combine(sRecorder, "disc.ejected", "dasi.zip")).Cast(Of String))
    End Sub

    <Fact>
    Public Sub RestoreOfTheBackupSucceeds()
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = sArchiv
        oBackup.Config.X5Catalogs.Add(1)
        Assert.True(oBackup.BackItUp())

        Dim oRestore As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oRestore.Config.BackupPath = sArchiv
        oRestore.RestoreConfig.DBServer = StandIn.LocalServer
        oRestore.RestoreConfig.DBUser = StandIn.Login
        oRestore.RestoreConfig.DBPasswort = StandIn.Passwort
        ' Every set found in the archive is restored; GetConfigFromFile is given a fresh folder.
        oRestore.RestoreConfig.FilesToRestore.AddRange(oRestore.GetConfigFromFile(StandIn.NewFolder()))
        ' The client exists: overwrite it.
        AddHandler oRestore.Message, Sub(t As String, ByRef a As Object) a = MsgBoxResult.No

        ' On failure the assertion shows the restore log, one entry per line.
        Assert.True(oRestore.RestoreIt(), String.Join(Environment.NewLine, oRestore.Log))
    End Sub

    <Theory>
    <InlineData("", True, "Es wurde kein Speicherpfad angegeben!")>
    <InlineData("Sicherung.zip", False, "Es wurde keine Art der Sicherung ausgewählt!")>
    Public Sub BackupWithoutPathOrTargetFails(ByVal sPfad As String, ByVal blnDisk As Boolean, ByVal sFehler As String)
        Dim oBackup As New WELROLOR.Backup.clsBackup(StandIn.NewFolder())
        oBackup.Config.BackupPath = sPfad
        oBackup.Config.OnDisk = blnDisk

        ' Empty path with OnDisk on gives the missing-path message, a path with OnDisk off the
        ' no-type message; both come as thrown exceptions, and ThrowsAny also accepts derived
        ' types.
        Assert.Equal(sFehler, Assert.ThrowsAny(Of Exception)(Function() oBackup.BackItUp()).Message)
    End Sub

    ''' <summary>
    ''' Packs the whole folder into sZip and fails the test if Compress reports failure.
    ''' </summary>
    Private Shared Sub Packe(ByVal sOrdner As String, ByVal sZip As String)
        Dim oZip As New clsZip
        oZip.AddDirectory(sOrdner, True)
        oZip.ZipFile = sZip
        Assert.True(oZip.Compress())
    End Sub

    <Fact>
    Public Sub RestoreOfAnOldArchiveFindsTheFormsFolderBesideAFolderWithoutLists()
        ' The old archive holds X5_Backup.zip (the client's database backup) and X5_Formulare.zip
        ' (its forms folder). The lists lie in the subfolder listed first; the one listed after it
        ' holds none.
        Dim sInhalt As String = StandIn.NewFolder()
        Dim sBak As String = StandIn.NewFolder()
        ' Client 1's database is written into sBak, which then becomes X5_Backup.zip.
        Assert.True(WELROLOR.Backup.X5Backup.clsX5MandantenInfo.SaveX5DB(1, sBak))
        Packe(sBak, Path.Combine(sInhalt, "X5_Backup.zip"))
        Dim sFormulare As String = StandIn.NewFolder()
        Directory.CreateDirectory(Path.Combine(sFormulare, "A"))
        Directory.CreateDirectory(Path.Combine(sFormulare, "B"))
        ' The files below go by listing order, not by name, into sOrdner(0) and sOrdner(1).
        Dim sOrdner As String() = Directory.GetDirectories(sFormulare)
        For i As Integer = 1 To 5
            File.WriteAllText(Path.Combine(sOrdner(0), "Liste " & i & ".lst"), "Liste")
        Next
        File.WriteAllText(Path.Combine(sOrdner(1), "Logo.bmp"), "Bild")
        Packe(sFormulare, Path.Combine(sInhalt, "X5_Formulare.zip"))
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Packe(sInhalt, sArchiv)
        Dim oBackup As New WELROLOR.Backup.clsBackup(StandIn.NewFolder())
        oBackup.Config.Encrypt = False
        oBackup.Config.BackupPath = sArchiv
        oBackup.RestoreConfig.DBServer = StandIn.LocalServer
        oBackup.RestoreConfig.DBUser = StandIn.Login
        oBackup.RestoreConfig.DBPasswort = StandIn.Passwort
        ' OldArchive selects the old layout; Printserver names the inner forms zip and Backupname
        ' the outer archive itself.
        oBackup.RestoreConfig.FilesToRestore.Add(New WELROLOR.talvoFen.clsSicherungsSatzConfig With {
            .Mandantenname = "Altbestand", .Backupname = sArchiv, .Printserver = "X5_Formulare.zip", .OldArchive = True})

        ' The return value is not checked; only the restored forms folder is.
        oBackup.RestoreIt()

        ' Five .lst files show that the folder with the lists, not the one holding only Logo.bmp,
        ' went to X5PrintServer-Altbestand under the host's Welrolor folder.
        Assert.Equal(5, Directory.GetFiles(Path.Combine(StandIn.Host(), "Welrolor", "X5PrintServer-Altbestand"), "*.lst").Length)
    End Sub

End Class
