' The backup wizard (frmBackup) as modMain opens it, walked with the disk, FTP and vault targets. Needs
' MONO_IOMAP=all, a display (xvfb-run), xdotool, the X5 stand-in (stubs/X5) and the FTP server of
' .ci/ftp/start.sh (user x5ftp).
Imports WELROLOR.Datensicherungsassistent

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AssistentTests

    Private ReadOnly mRoot As String = StandIn.X5Installation()

    <Fact>
    Public Sub WizardWalksTheDiskTargetAndSavesItsConfiguration()
        Dim sWeitere As String = StandIn.NewFolder()
        File.WriteAllText(Path.Combine(sWeitere, "Notiz.txt"), "weitere Datei")
        Dim sZiel As String = StandIn.NewFolder()
        Dim sArchiv As String = Path.Combine(sZiel, "Sicherung.zip")
        Dim sKonfiguration As String = Path.Combine(sZiel, "Auftrag.buj")
        Dim dStart As Date = Now
        Dim sMeldung As String = ""

        Using frm As New frmBackup, oBediener As New Bediener(
            Function(f)
                If TypeOf f Is brabeDex.frmError Then
                    sMeldung = Bediener.Finde(Of TextBox)(f, "txtErr").Text
                    Bediener.Klicke(f, DialogResult.Ignore, "Ignorieren")
                    Return True
                ElseIf f.GetType.Name = "DialogForm" Then
                    Bediener.Dateiname(f, sKonfiguration)
                    Return True
                End If
                Return False
            End Function)
            frm.Show()
            Dim cmdWeiter As Button = Bediener.Finde(Of Button)(frm, "cmdWeiter")

            ' 1: the clients of the X5 installation whose database is local.
            cmdWeiter.PerformClick()
            Dim oMandant As TreeNode = Assert.Single(Bediener.Finde(Of TreeView)(frm, "trView").Nodes.Cast(Of TreeNode))
            Assert.Equal("Mandant: Muster GmbH", oMandant.Text)
            Assert.Equal({"Datenbank", "X5 Dokumente"}, oMandant.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            oMandant.Checked = True
            For Each n As TreeNode In oMandant.Nodes
                n.Checked = True
            Next

            ' 2: the drives; the user opens folder after folder and ticks the extra one.
            cmdWeiter.PerformClick()
            Dim tvFolder As TreeView = Bediener.Finde(Of TreeView)(frm, "tvFolder")
            Dim oKnoten As TreeNode = tvFolder.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "/")
            For Each sTeil As String In sWeitere.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Bediener.KlickeKnoten(tvFolder, oKnoten)
                oKnoten = oKnoten.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = sTeil)
            Next
            oKnoten.Checked = True

            ' 3: target drive (preset), 4: archive path, 8: summary.
            cmdWeiter.PerformClick()
            Assert.True(Bediener.Finde(Of RadioButton)(frm, "rbLaufwerk").Checked)
            cmdWeiter.PerformClick()
            Bediener.Finde(Of TextBox)(frm, "txtPfad").Text = sArchiv
            cmdWeiter.PerformClick()
            Dim lstZusammenfassung As ListBox = Bediener.Finde(Of ListBox)(frm, "lstZusammenfassung")
            Assert.Contains("Sichern auf Laufwerk", lstZusammenfassung.Items.Cast(Of String))
            Assert.Contains("Sicherungspfad: " & sArchiv, lstZusammenfassung.Items.Cast(Of String))
            Assert.Contains(" " & sWeitere, lstZusammenfassung.Items.Cast(Of String))

            ' "Speichern" writes the configuration where the user tells it to.
            Bediener.Finde(Of Button)(frm, "cmdSaveConfig").PerformClick()
            Dim oKonfiguration As New WELROLOR.talvoFen.clsOption
            Assert.True(oKonfiguration.LoadOptions(sKonfiguration))
            Assert.True(oKonfiguration.OnDisk)
            Assert.Equal(sArchiv, oKonfiguration.BackupPath)
            Assert.Equal(1, CInt(Assert.Single(oKonfiguration.X5Catalogs)))
            Assert.Equal(sWeitere, Assert.Single(oKonfiguration.OtherFolders))

            ' 9: the backup starts and, without a licence, ends in the licence message; the log shows.
            cmdWeiter.PerformClick()
            Assert.True(Bediener.Warte(Function() Bediener.Finde(Of GroupBox)(frm, "gpLogfile").Visible))
            Assert.False(oBediener.Abgelaufen)
            Assert.Contains("nicht über die erforderliche Lizenz verfügen", sMeldung)
            Assert.Contains(Bediener.Finde(Of ListBox)(frm, "lstLog").Items.Cast(Of String), Function(s) s.Contains("nicht über die erforderliche Lizenz verfügen"))
            Assert.Contains(StandIn.Logs(dStart), Function(s) s.Contains("nicht über die erforderliche Lizenz verfügen"))
            Assert.False(File.Exists(sArchiv))
        End Using
    End Sub

    <Fact>
    Public Sub WizardWalksTheFtpTargetThroughTheFolderBrowser()
        Dim sMeldung As String = ""
        Using frm As New frmBackup, oBediener As New Bediener(
            Function(f)
                If TypeOf f Is brabeDex.frmError Then
                    sMeldung = Bediener.Finde(Of TextBox)(f, "txtErr").Text
                    Bediener.Klicke(f, DialogResult.Ignore, "Ignorieren")
                    Return True
                ElseIf TypeOf f Is frmftpBrowser Then
                    ' The user opens users, then x5ftp, and presses OK.
                    Bediener.Finde(Of ListBox)(f, "lstDirectorys").SelectedItem = "users"
                    Bediener.Finde(Of ListBox)(f, "lstDirectorys").SelectedItem = "x5ftp"
                    Bediener.Finde(Of Button)(f, "cmdOK").PerformClick()
                    Return True
                End If
                Return False
            End Function)
            frm.Show()
            Dim cmdWeiter As Button = Bediener.Finde(Of Button)(frm, "cmdWeiter")
            cmdWeiter.PerformClick()
            Bediener.Finde(Of TreeView)(frm, "trView").Nodes(0).Nodes(0).Checked = True
            cmdWeiter.PerformClick()
            cmdWeiter.PerformClick()
            Bediener.Finde(Of RadioButton)(frm, "rbFTP").Checked = True

            ' 5: server and login, "Verbindung prüfen", then the folder from the FTP browser.
            cmdWeiter.PerformClick()
            Bediener.Finde(Of TextBox)(frm, "txtFTPServer").Text = "127.0.0.1"
            Bediener.Finde(Of TextBox)(frm, "txtFTPUser").Text = "x5ftp"
            Bediener.Finde(Of TextBox)(frm, "txtFTPPW").Text = "x5ftp-Test1"
            Bediener.Finde(Of Button)(frm, "cmdCheckFTP").PerformClick()
            Bediener.Finde(Of Button)(frm, "cmdGetFTPFolders").PerformClick()
            Assert.Equal("/users/x5ftp", Bediener.Finde(Of TextBox)(frm, "txtFTPPath").Text)

            ' The wizard answers again after the browser: 8, the summary, and 9, the start.
            cmdWeiter.PerformClick()
            Dim lstZusammenfassung As ListBox = Bediener.Finde(Of ListBox)(frm, "lstZusammenfassung")
            Assert.Contains("Sichern auf einem FTP Server", lstZusammenfassung.Items.Cast(Of String))
            Assert.Contains("Sicherungspfad: /users/x5ftp", lstZusammenfassung.Items.Cast(Of String))
            cmdWeiter.PerformClick()
            Assert.True(Bediener.Warte(Function() Bediener.Finde(Of GroupBox)(frm, "gpLogfile").Visible))
            Assert.False(oBediener.Abgelaufen)
            Assert.Contains("nicht über die erforderliche Lizenz verfügen", sMeldung)
        End Using
    End Sub

    ''' <summary>The page the wizard shows: its title and the names of the controls in it.</summary>
    Private Shared Function Inhalt(ByVal c As Control) As String
        Return c.Text & ": " & String.Join(" ", c.Controls.Cast(Of Control).Select(Function(k) k.Name).OrderBy(Function(s) s))
    End Function

    <Fact>
    Public Sub WizardShowsEachTargetPageWithItsOwnControlsAndStaysWhereAStepFails()
        Dim sArchiv As String = Path.Combine(StandIn.NewFolder(), "Sicherung.zip")
        Dim sKonfiguration As String = Path.Combine(Environment.CurrentDirectory, "WELROLOR X5 Datensicherung.buj")
        File.Delete(sKonfiguration)
        Using frm As New frmBackup, oBediener As New Bediener(
            Function(f)
                If f.GetType.Name = "MessageBoxForm" Then
                    Bediener.Klicke(f, DialogResult.OK, "OK")
                    Return True
                ElseIf f.GetType.Name = "DialogForm" Then
                    ' The user cancels the file dialog; it is the same form each time it opens.
                    Bediener.Klicke(f, DialogResult.Cancel, "Cancel")
                End If
                Return False
            End Function)
            Dim aSeiten As String() = Bediener.Finde(Of TabControl)(frm, "TabControl1").TabPages.Cast(Of TabPage).Select(Function(p) Inhalt(p)).ToArray()
            frm.Show()
            Dim gpContent As GroupBox = Bediener.Finde(Of GroupBox)(frm, "gpContent")
            Dim cmdWeiter As Button = Bediener.Finde(Of Button)(frm, "cmdWeiter")
            Dim cmdzurueck As Button = Bediener.Finde(Of Button)(frm, "cmdzurueck")
            Dim txtPfad As TextBox = Bediener.Finde(Of TextBox)(frm, "txtPfad")
            cmdWeiter.PerformClick()
            Bediener.Finde(Of TreeView)(frm, "trView").Nodes(0).Nodes(0).Checked = True
            cmdWeiter.PerformClick()
            cmdWeiter.PerformClick()

            ' 3 without a target (as a job with none leaves it): the message, and step 3 stays.
            Bediener.Finde(Of RadioButton)(frm, "rbLaufwerk").Checked = False
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(3), Inhalt(gpContent))
            Bediener.Finde(Of RadioButton)(frm, "rbFTP").Checked = True
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(5), Inhalt(gpContent))

            ' 5 with a wrong password stays, however often Weiter is pressed; the right one leads on.
            Bediener.Finde(Of TextBox)(frm, "txtFTPServer").Text = "127.0.0.1"
            Bediener.Finde(Of TextBox)(frm, "txtFTPUser").Text = "x5ftp"
            Bediener.Finde(Of TextBox)(frm, "txtFTPPW").Text = "falsch"
            cmdWeiter.PerformClick()
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(5), Inhalt(gpContent))
            Bediener.Finde(Of TextBox)(frm, "txtFTPPW").Text = "x5ftp-Test1"
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(8), Inhalt(gpContent))

            ' Zurück goes the way back: the FTP page, then the choice of target.
            cmdzurueck.PerformClick()
            Assert.Equal(aSeiten(5), Inhalt(gpContent))
            cmdzurueck.PerformClick()
            Assert.Equal(aSeiten(3), Inhalt(gpContent))

            ' 6: a login that has passed its check, then a wrong password: Weiter fails and the step stays.
            Bediener.Finde(Of RadioButton)(frm, "rbWELROLOR").Checked = True
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(6), Inhalt(gpContent))
            Bediener.Finde(Of TextBox)(frm, "txtWELROLORTresorBenutzer").Text = "x5ftp"
            Bediener.Finde(Of TextBox)(frm, "txtWELROLORTresorPW").Text = "x5ftp-Test1"
            Bediener.Finde(Of Button)(frm, "cmdCheckWELROLORTresor").PerformClick()
            Assert.True(cmdWeiter.Enabled)
            Bediener.Finde(Of TextBox)(frm, "txtWELROLORTresorPW").Text = "falsch"
            Assert.ThrowsAny(Of Exception)(Sub() cmdWeiter.PerformClick())
            cmdzurueck.PerformClick()
            Assert.Equal(aSeiten(3), Inhalt(gpContent))

            ' 4: the drive page with its own controls; an empty path stays, a cancelled search keeps the path.
            Bediener.Finde(Of RadioButton)(frm, "rbLaufwerk").Checked = True
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(4), Inhalt(gpContent))
            txtPfad.Text = ""
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(4), Inhalt(gpContent))
            txtPfad.Text = sArchiv
            Bediener.Finde(Of Button)(frm, "cmdSearchSavePath").PerformClick()
            Assert.Equal(sArchiv, txtPfad.Text)
            cmdWeiter.PerformClick()
            Assert.Equal(aSeiten(8), Inhalt(gpContent))
            ' The summary tells of this target alone, not of the FTP server chosen before.
            Assert.Contains("Sicherungspfad: " & sArchiv, Bediener.Finde(Of ListBox)(frm, "lstZusammenfassung").Items.Cast(Of String))
            Assert.DoesNotContain("Sichern auf einem FTP Server", Bediener.Finde(Of ListBox)(frm, "lstZusammenfassung").Items.Cast(Of String))

            ' "Speichern", then cancelled: no configuration is written.
            Bediener.Finde(Of Button)(frm, "cmdSaveConfig").PerformClick()
            Assert.False(File.Exists(sKonfiguration))
            Assert.False(oBediener.Abgelaufen)
        End Using
    End Sub

    ''' <summary>The unattended walk (frmBackup.Verbose) whose step 1 finds no client selected, on a
    ''' thread of its own so that a walk that never ends fails the test.</summary>
    <Fact>
    Public Sub UnattendedWalkEndsAtAStepWhoseCheckFails()
        Assert.True(New WELROLOR.talvoFen.clsOption().SaveOptions())
        Dim oWalk As New Threading.Thread(
            Sub()
                Using frm As New frmBackup
                    frm.Verbose()
                End Using
            End Sub) With {.IsBackground = True}
        oWalk.SetApartmentState(Threading.ApartmentState.STA)
        oWalk.Start()
        Assert.True(oWalk.Join(60000), "Der Assistent wiederholt den Schritt ohne Ende.")
    End Sub

    <Fact>
    Public Sub WrongVaultPasswordIsShownAndTheWizardStaysOnItsStep()
        Dim sMeldung As String = ""
        Dim blnGeklickt As Boolean = False
        Dim blnOffen As Boolean = False
        Using oBediener As New Bediener(
            Function(f)
                If TypeOf f Is brabeDex.frmError Then
                    sMeldung = Bediener.Finde(Of TextBox)(f, "txtErr").Text
                    Bediener.Klicke(f, DialogResult.OK, "OK")
                    Return True
                ElseIf TypeOf f Is frmBackup AndAlso Not blnGeklickt Then
                    ' 1: a client, 2: no folders, 3: the vault, 6: user and a wrong password.
                    Dim cmdWeiter As Button = Bediener.Finde(Of Button)(f, "cmdWeiter")
                    cmdWeiter.PerformClick()
                    Bediener.Finde(Of TreeView)(f, "trView").Nodes(0).Nodes(0).Checked = True
                    cmdWeiter.PerformClick()
                    cmdWeiter.PerformClick()
                    Bediener.Finde(Of RadioButton)(f, "rbWELROLOR").Checked = True
                    cmdWeiter.PerformClick()
                    Bediener.Finde(Of TextBox)(f, "txtWELROLORTresorBenutzer").Text = "x5ftp"
                    Bediener.Finde(Of TextBox)(f, "txtWELROLORTresorPW").Text = "falsch"
                    ' The user's click, through the message loop.
                    Bediener.KlickeMaus(Bediener.Finde(Of Button)(f, "cmdCheckWELROLORTresor"))
                    blnGeklickt = True
                ElseIf TypeOf f Is frmBackup AndAlso sMeldung <> "" Then
                    blnOffen = f.Enabled AndAlso Bediener.Finde(Of TextBox)(f, "txtWELROLORTresorPW").Visible
                    f.Close()
                    Return True
                End If
                Return False
            End Function)
            ' The wizard as modMain starts it.
            GetType(frmBackup).Assembly.GetType("WELROLOR.Datensicherungsassistent.modMain").GetMethod("Main").Invoke(Nothing, Nothing)
            Assert.False(oBediener.Abgelaufen)
        End Using
        Assert.Contains("Der angegebene Benutzername oder das Passwort konnte nicht verifiziert werden!", sMeldung)
        Assert.True(blnOffen)
    End Sub

    <Fact>
    Public Sub StateImagesOfTheTreesAreVisibleAndDiffer()
        Using frm As New frmBackup
            Dim Punkte As Func(Of Image, Integer()) = Function(i) Enumerable.Range(0, 256).Select(Function(k) CType(i, Bitmap).GetPixel(k Mod 16, k \ 16).ToArgb).ToArray()
            Dim oBilder As ImageList = Bediener.Finde(Of TreeView)(frm, "trView").StateImageList
            Dim aAus As Integer() = Punkte(oBilder.Images(0)), aAn As Integer() = Punkte(oBilder.Images(1))
            Assert.Contains(aAus, Function(p) Color.FromArgb(p).A = 255 AndAlso p <> Color.White.ToArgb)
            Assert.Contains(aAn, Function(p) Color.FromArgb(p).A = 255 AndAlso p <> Color.White.ToArgb)
            Assert.NotEqual(aAus, aAn)
            Assert.Same(oBilder, Bediener.Finde(Of TreeView)(frm, "tvFolder").StateImageList)
        End Using
    End Sub

End Class
