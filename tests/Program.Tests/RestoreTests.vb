' The restore (/restore): frmRestore driving WELROLOR.Backup.clsBackup, on the X5 stand-in (stubs/X5) and the
' stand-in for Windows' "net" command (stubs/net on PATH). Needs MONO_IOMAP=all and a display.
Imports WELROLOR.Datensicherungsassistent
Imports WELROLOR.Backup.X5Backup

Public Class RestoreTests

    Private ReadOnly mRoot As String = StandIn.X5Installation()
    ''' <summary>
    ''' The last dialog that Antworte answered: the error text of frmError, or "MsgBox" for a
    ''' message box. It stays "" when no dialog came up, which the tests assert.
    ''' </summary>
    Private mMeldung As String = ""

    Private ReadOnly mWeitere As String = StandIn.NewFolder()
    ''' <summary>
    ''' This is the button Antworte presses on a message box. It is Yes unless a test sets it before
    ''' the Bediener starts answering.
    ''' </summary>
    Private mAntwort As DialogResult = DialogResult.Yes

    ''' <summary>The backup of both clients with their documents and of one other folder, unencrypted,
    ''' made by WELROLOR.talvoFen's backup.</summary>
    Private Function Archiv() As String
        ' Client 2's print server folder gets a document of its own, so the restore test can find
        ' it again under the client's restored documents.
        Directory.CreateDirectory(Path.Combine(mRoot, "Belege", "Nord"))
        File.WriteAllText(Path.Combine(mRoot, "Belege", "Nord", "Auftrag 2.lst"), "Beleg")
        File.WriteAllText(Path.Combine(mWeitere, "Notiz.txt"), "weitere Datei")
        ' The archive lies in a new folder outside mRoot, so removing clients or databases from
        ' the installation leaves it untouched.
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oBackup.Config.Encrypt = False
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = sArchiv
        ' Clients 1 and 2 are backed up, and each is paired with its own documents folder below.
        oBackup.Config.X5Catalogs.AddRange({1, 2})
        oBackup.Config.AddPrintserver(1, Path.Combine(mRoot, "Belege", "Muster"), True, True, True, True)
        oBackup.Config.AddPrintserver(2, Path.Combine(mRoot, "Belege", "Nord"), True, True, True, True)
        oBackup.Config.OtherFolders.Add(mWeitere)
        oBackup.BackItUp()
        Return sArchiv
    End Function

    ''' <summary>Opens frmRestore (its clsBackup reads default.buj: archives unencrypted) and gives
    ''' it the archive; returns the form after "Weiter".</summary>
    Private Function Oeffne(ByVal sArchiv As String) As frmRestore
        ' The options are saved before frmRestore is created, so the backup object the form builds
        ' reads the unencrypted setting.
        Dim oOption As New WELROLOR.talvoFen.clsOption
        oOption.Encrypt = False
        Assert.True(oOption.SaveOptions())
        Dim frm As New frmRestore
        frm.Show()
        ' PerformClick runs on the test thread. A modal dialog raised by Weiter keeps it blocked
        ' until the Bediener's timer, ticking inside that dialog's message loop, answers it. So
        ' mMeldung is already set when Oeffne returns.
        Bediener.Finde(Of TextBox)(frm, "txtArchiv").Text = sArchiv
        Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()
        Return frm
    End Function

    Private Function Antworte(ByVal f As Form) As Boolean
        ' An error dialog: its text is kept for the assertions, then it is closed with its OK
        ' button.
        If TypeOf f Is brabeDex.frmError Then
            mMeldung = Bediener.Finde(Of TextBox)(f, "txtErr").Text
            Bediener.Klicke(f, DialogResult.OK, "OK")
            Return True
        ElseIf f.GetType.Name = "MessageBoxForm" Then
            mMeldung = "MsgBox"
            Bediener.Klicke(f, mAntwort, mAntwort.ToString, "OK")
            Return True
        End If
        ' False leaves every other form, frmRestore included, unanswered, so the Bediener checks
        ' it again on each tick.
        Return False
    End Function

    ''' <summary>Walks the restore: the sets as ticked, the other folders into the target when one is
    ''' given, the server login, the options, then the start; waits for the log.</summary>
    Private Sub Stelle(ByVal frm As frmRestore, ByVal sZiel As String)
        Dim cmdWeiter As Button = Bediener.Finde(Of Button)(frm, "cmdWeiter")
        ' An empty target skips the other folders, so only the ticked sets are restored.
        If sZiel <> "" Then
            Bediener.Finde(Of CheckBox)(frm, "chkWeitereOrdner").Checked = True
            Bediener.Finde(Of TextBox)(frm, "txtZielOrdner").Text = sZiel
        End If
        ' The first Weiter leaves the set list, and the second submits the server login.
        cmdWeiter.PerformClick()
        Bediener.Finde(Of TextBox)(frm, "txtDBUser").Text = StandIn.Login
        Bediener.Finde(Of TextBox)(frm, "txtDBPasswort").Text = StandIn.Passwort
        cmdWeiter.PerformClick()
        ' The options step only shows when the login succeeded. A failed login keeps the form on
        ' the server step.
        Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpOptionen").Visible)
        cmdWeiter.PerformClick()
        ' The third Weiter starts the restore. Warte pumps messages for up to 30 seconds until the
        ' log group shows, and it returns False on timeout, which fails the test.
        Assert.True(Bediener.Warte(Function() Bediener.Finde(Of GroupBox)(frm, "gpLogfile").Visible))
    End Sub

    <Fact>
    Public Sub RestoreBringsBothClientsTheirDocumentsAndTheOtherFolderBack()
        ' The archive is made while both clients are still registered and have their databases.
        Dim sArchiv As String = Archiv()
        ' The server lost the clients: their registrations and databases are gone.
        Dim oState As XDocument = XDocument.Load(Path.Combine(mRoot, "X5.xml"))
        ' Removing the client registrations and deleting their database files means the restore
        ' has to recreate both.
        oState.Root.Elements("Mandant").Remove()
        oState.Save(Path.Combine(mRoot, "X5.xml"))
        For Each sDB As String In Directory.GetFiles(Path.Combine(mRoot, "MSSQL", "DATA"), "X5_*.mdf")
            File.Delete(sDB)
        Next
        Dim sZiel As String = StandIn.NewFolder()
        Dim dStart As Date = Now
        Dim sLaufwerk As String

        ' The Bediener is created before the form, so dialogs raised inside Oeffne are answered
        ' too. The Using statement disposes the form first and the Bediener last.
        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(sArchiv)
            ' Both sets are ticked from the start. The items are sorted because their order in the
            ' list is not asserted.
            Assert.Equal({"Mandant: Filiale Nord", "Mandant: Muster GmbH"}, Bediener.Finde(Of CheckedListBox)(frm, "lstSicherungssaetze").CheckedItems.Cast(Of String).OrderBy(Function(t) t))
            ' The drive letter the form proposes is read before the restore. The assertions on the
            ' mapping and on the print server paths depend on it.
            sLaufwerk = Bediener.Finde(Of TextBox)(frm, "txtNetzlaufwerk").Text
            Stelle(frm, sZiel)
            ' An empty mMeldung means no error dialog or message box came up during the whole
            ' walk.
            Assert.Equal("", mMeldung)
            Assert.False(oBediener.Abgelaufen)
        End Using

        Dim oMandanten As DataRow() = clsX5MandantenInfo.GetX5Mandanten(Nothing).Rows.Cast(Of DataRow).ToArray()
        Assert.Equal({"Filiale Nord", "Muster GmbH"}, oMandanten.Select(Function(r) CStr(r("Mandantenname"))).OrderBy(Function(t) t))
        For Each oMandant As DataRow In oMandanten
            ' For example, the drive letter Z gives "Z:\X5PrintServer-Muster GmbH" for that
            ' client.
            Assert.Equal(sLaufwerk & ":\X5PrintServer-" & CStr(oMandant("Mandantenname")), CStr(oMandant("PrintserverPath")))
        Next
        ' The documents come back under the host's Welrolor folder, in one folder per client named
        ' after it.
        Dim sDokumente As String = Path.Combine(StandIn.Host(), "Welrolor")
        Assert.Single(Directory.GetFiles(Path.Combine(sDokumente, "X5PrintServer-Muster GmbH"), "Rechnung 1.lst", SearchOption.AllDirectories))
        Assert.Single(Directory.GetFiles(Path.Combine(sDokumente, "X5PrintServer-Filiale Nord"), "Auftrag 2.lst", SearchOption.AllDirectories))
        ' One share of the documents' folder and one drive mapping to it.
        Dim sNetz As String() = File.ReadAllLines(Environment.GetEnvironmentVariable("NET_STUB_STATE"))
        Assert.StartsWith("share" & vbTab & "X5Database" & vbTab & sDokumente, Assert.Single(sNetz, Function(z) z.StartsWith("share")))
        Assert.Equal("use" & vbTab & sLaufwerk & ":" & vbTab & "\\" & WELROLOR.Network.clsNetwork.GetHostName & "\X5database", Assert.Single(sNetz, Function(z) z.StartsWith("use")))
        ' The other folder's file is restored somewhere below the target that was given.
        Assert.Single(Directory.GetFiles(sZiel, "Notiz.txt", SearchOption.AllDirectories))
        Assert.Contains(StandIn.Logs(dStart), Function(s) s.Contains("Datenrücksicherung Mandant Filiale Nord erfolgreich"))
    End Sub

    <Fact>
    Public Sub NeinOverwritesTheExistingClientsDatabase()
        ' The archive is made before the database changes, so it still holds the old content.
        Dim sArchiv As String = Archiv()
        ' After the backup the client's database changes.
        Dim sDB As String = Path.Combine(mRoot, "MSSQL", "DATA", "X5_Muster GmbH.mdf")
        Dim oDB As XDocument = XDocument.Load(sDB)
        oDB.Root.Add(New XElement("Table", New XAttribute("Name", "Neu")))
        oDB.Save(sDB)
        ' The message box about the existing client is answered No, and the name and assertions of
        ' this test require that answer to overwrite the database.
        mAntwort = DialogResult.No

        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(sArchiv)
            Dim lstSaetze As CheckedListBox = Bediener.Finde(Of CheckedListBox)(frm, "lstSicherungssaetze")
            ' Only Muster GmbH stays ticked. Its database exists, so the overwrite question is
            ' asked.
            lstSaetze.SetItemChecked(lstSaetze.Items.IndexOf("Mandant: Filiale Nord"), False)
            Stelle(frm, "")
            ' "MsgBox" proves that the question was asked and answered.
            Assert.Equal("MsgBox", mMeldung)
        End Using

        ' Both clients are still registered, in their earlier order, after only one was restored.
        Assert.Equal({"Muster GmbH", "Filiale Nord"}, clsX5MandantenInfo.GetX5Mandanten(Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Mandantenname"))))
        ' The table added after the backup is gone, so the database was replaced by the archive's
        ' copy.
        Assert.Empty(XDocument.Load(sDB).Root.Elements("Table").Where(Function(t) CStr(t.Attribute("Name")) = "Neu"))
    End Sub

    <Fact>
    Public Sub WrongServerPasswordStopsAtTheServerStep()
        ' Archiv() runs before the form opens, so the backup is complete before any restore step.
        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(Archiv())
            Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()
            Bediener.Finde(Of TextBox)(frm, "txtDBUser").Text = StandIn.Login
            Bediener.Finde(Of TextBox)(frm, "txtDBPasswort").Text = "falsch"
            ' The wrong password raises the error dialog while this click blocks, and the Bediener
            ' answers it.
            Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()

            Assert.Contains("Die Anmeldung am Datenbankserver 'localhost' ist fehlgeschlagen.", mMeldung)
            ' Closed, the error dialog gives the restore back its input.
            Assert.True(frm.Enabled)
            Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpServer").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatIsNoArchiveIsRefused()
        ' The file has a .zip name but only text content.
        Dim sDatei As String = Path.Combine(StandIn.NewFolder(), "Notiz.zip")
        File.WriteAllText(sDatei, "keine Sicherung")
        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(sDatei)
            ' The refusal happens during Oeffne's Weiter click, so the message is already recorded
            ' here.
            Assert.Contains("ist kein WELROLOR Datensicherungsarchiv", mMeldung)
            ' The form stays on the archive step, where a different file can be chosen.
            Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpArchiv").Visible)
        End Using
    End Sub

End Class
