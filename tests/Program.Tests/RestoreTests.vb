' The restore (/restore): frmRestore driving 015's clsBackup, on the X5 stand-in (stubs/X5) and the
' stand-in for Windows' "net" command (stubs/net on PATH). Needs MONO_IOMAP=all and a display.
Imports WELROLOR.Datensicherungsassistent
Imports WELROLOR.Backup.X5Backup

Public Class RestoreTests

    Private ReadOnly mRoot As String = StandIn.X5Installation()
    Private mMeldung As String = ""

    ''' <summary>The backup of client 1 with its documents, unencrypted, made by 001's backup.</summary>
    Private Function Archiv() As String
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Dim oBackup As New WELROLOR.talvoFen.clsBackup(StandIn.NewFolder())
        oBackup.Config.Encrypt = False
        oBackup.Config.OnDisk = True
        oBackup.Config.BackupPath = sArchiv
        oBackup.Config.X5Catalogs.Add(1)
        oBackup.Config.AddPrintserver(1, Path.Combine(mRoot, "Belege", "Muster"), True, True, True, True)
        oBackup.BackItUp()
        Return sArchiv
    End Function

    ''' <summary>Opens frmRestore (its clsBackup reads default.buj: archives unencrypted) and gives
    ''' it the archive; returns the form after "Weiter".</summary>
    Private Function Oeffne(ByVal sArchiv As String) As frmRestore
        Dim oOption As New WELROLOR.talvoFen.clsOption
        oOption.Encrypt = False
        Assert.True(oOption.SaveOptions())
        Dim frm As New frmRestore
        frm.Show()
        Bediener.Finde(Of TextBox)(frm, "txtArchiv").Text = sArchiv
        Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()
        Return frm
    End Function

    Private Function Antworte(ByVal f As Form) As Boolean
        If TypeOf f Is brabeDex.frmError Then
            mMeldung = Bediener.Finde(Of TextBox)(f, "txtErr").Text
            Bediener.Klicke(f, DialogResult.OK, "OK")
            Return True
        ElseIf f.GetType.Name = "MessageBoxForm" Then
            mMeldung = "MsgBox"
            Bediener.Klicke(f, DialogResult.Yes, "Yes", "Ja", "OK")
            Return True
        End If
        Return False
    End Function

    <Fact>
    Public Sub RestoreBringsTheClientBackWithItsDocuments()
        Dim sArchiv As String = Archiv()
        ' The server lost the client: its registration and database are gone.
        Dim oState As XDocument = XDocument.Load(Path.Combine(mRoot, "X5.xml"))
        oState.Root.Elements("Mandant").Remove()
        oState.Save(Path.Combine(mRoot, "X5.xml"))
        File.Delete(Path.Combine(mRoot, "MSSQL", "DATA", "X5_Muster.mdf"))
        Dim dStart As Date = Now

        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(sArchiv)
            Dim cmdWeiter As Button = Bediener.Finde(Of Button)(frm, "cmdWeiter")
            Dim lstSaetze As CheckedListBox = Bediener.Finde(Of CheckedListBox)(frm, "lstSicherungssaetze")
            Assert.Equal("Mandant: Muster GmbH", Assert.Single(lstSaetze.CheckedItems.Cast(Of String)))
            cmdWeiter.PerformClick()
            Bediener.Finde(Of TextBox)(frm, "txtDBUser").Text = StandIn.Login
            Bediener.Finde(Of TextBox)(frm, "txtDBPasswort").Text = StandIn.Passwort
            cmdWeiter.PerformClick()
            Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpOptionen").Visible)
            cmdWeiter.PerformClick()

            Assert.True(Bediener.Warte(Function() Bediener.Finde(Of GroupBox)(frm, "gpLogfile").Visible))
            Assert.Equal("", mMeldung)
            Assert.False(oBediener.Abgelaufen)
        End Using

        Dim oMandant As DataRow = Assert.Single(clsX5MandantenInfo.GetX5Mandanten(Nothing).Rows.Cast(Of DataRow))
        Assert.Equal("Muster GmbH", oMandant("Mandantenname"))
        Dim sDokumente As String = Path.Combine(StandIn.Host(), "Welrolor", "X5PrintServer-Muster GmbH")
        Assert.Single(Directory.GetFiles(sDokumente, "Rechnung 1.lst", SearchOption.AllDirectories))
        Assert.EndsWith("X5PrintServer-Muster GmbH", CStr(oMandant("PrintserverPath")))
        Assert.Contains(StandIn.Logs(dStart), Function(s) s.Contains("Datenrücksicherung Mandant Muster GmbH erfolgreich"))
    End Sub

    <Fact>
    Public Sub WrongServerPasswordStopsAtTheServerStep()
        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(Archiv())
            Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()
            Bediener.Finde(Of TextBox)(frm, "txtDBUser").Text = StandIn.Login
            Bediener.Finde(Of TextBox)(frm, "txtDBPasswort").Text = "falsch"
            Bediener.Finde(Of Button)(frm, "cmdWeiter").PerformClick()

            Assert.Contains("Die Anmeldung am Datenbankserver 'localhost' ist fehlgeschlagen.", mMeldung)
            ' Closed, the error dialog gives the restore back its input.
            Assert.True(frm.Enabled)
            Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpServer").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatIsNoArchiveIsRefused()
        Dim sDatei As String = Path.Combine(StandIn.NewFolder(), "Notiz.zip")
        File.WriteAllText(sDatei, "keine Sicherung")
        Using oBediener As New Bediener(AddressOf Antworte), frm As frmRestore = Oeffne(sDatei)
            Assert.Contains("ist kein WELROLOR Datensicherungsarchiv", mMeldung)
            Assert.True(Bediener.Finde(Of GroupBox)(frm, "gpArchiv").Visible)
        End Using
    End Sub

End Class
