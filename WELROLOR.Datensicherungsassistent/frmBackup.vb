' Runs a step-by-step backup wizard. A hidden TabControl1 holds one page per step, and ShowContent
' moves the current page's controls into gpContent. Weiter validates the page in CheckEingaben,
' which writes the input into moBackup.Config and may jump ahead to the page for the chosen
' medium. DoEventOnAssist then fills the new page, and Zurück walks back using iLastAdditional,
' the size of the last jump. Step 9 calls moBackup.BackItUp, whose StartBackup, Progress, Zip and
' EndBackup events lock the form, drive the backup bars and finally show the log. The FTP and
' vault pages share the same credential fields in Config, and several pages write BackupPath.
Imports WELROLOR.Backup.clsBackup
Imports Microsoft.Win32
Imports WELROLOR
Imports WELROLOR.Backup
Imports WELROLOR.Network.FTP
Imports WELROLOR.Zip.clsZip

Public Class frmBackup


    ''' <summary>
    ''' Index of the wizard step shown, equal to the tab page index in TabControl1. Steps 3 to 6 can
    ''' add extra pages to it inside CheckEingaben, and iLastAdditional keeps that extra so Zurück
    ''' lands on the page it came from.
    ''' </summary>
    Dim miSchritt As Integer = 0
    ''' <summary>
    ''' speichert den letzten Schritt vor dem Tab Wechsel
    ''' </summary>
    ''' <remarks></remarks>
    Dim ischrittbefore As Integer = 0
    ''' <summary>
    ''' wird verwendet
    ''' </summary>
    ''' <remarks></remarks>
    Dim iLastAdditional As Integer = 0

    ''' <summary>
    ''' Holds the backup engine and its Config. It is created in frmBackup_Load, so handlers that
    ''' read it must run after Load. Its events drive the progress bars and the end-of-backup view.
    ''' </summary>
    WithEvents moBackup As clsBackup
    ''' <summary>
    ''' True between StartBackup and EndBackup. moBackup_Progress uses it to choose between the wait
    ''' panel and the backup progress bar.
    ''' </summary>
    Dim mblnbackupping As Boolean = False
    ''' <summary>
    ''' Set by Verbose for unattended runs and checked at step 9 in DoEventOnAssist.
    ''' </summary>
    Dim mblnVerbose As Boolean = False

    Private Sub frmBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' TabControl1 is only a store for the step pages. Their controls are shown by moving them
        ' into gpContent.
        TabControl1.Visible = False
        ' Runs before moBackup exists. This works because DoEventOnAssist returns at step 0 before
        ' touching moBackup.
        ShowContent(0)
        moBackup = New clsBackup(Application.StartupPath)
        ' A non-empty 'config' command value is taken as the path of a saved options file, whose
        ' settings prefill the pages.
        If Not GetCommand("config") = "" Then
            LoadConfig(GetCommand("config"))
        End If
        ' Emptied so that step 1 rebuilds the client tree. This also matters when Verbose reruns
        ' this handler.
        trView.Nodes.Clear()
        ' The log panel only appears once moBackup_EndBackup has run.
        gpLogfile.Visible = False

    End Sub

    ''' <summary>
    ''' Runs the wizard without clicks. It reloads as on form load, then presses Weiter until step
    ''' 9, where the backup starts. A step whose check fails leaves miSchritt unchanged and ends the
    ''' run there.
    ''' </summary>
    Sub Verbose()
        Me.frmBackup_Load(Nothing, Nothing)
        mblnVerbose = True
        Do While miSchritt < 9
            Dim iSchritt As Integer = miSchritt
            cmdWeiter_Click(Nothing, Nothing)
            If miSchritt = iSchritt Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Loads options from sFile if it exists, then copies Config into the page controls either way.
    ''' A missing file therefore leaves the controls showing Config as it currently stands.
    ''' </summary>
    Private Sub LoadConfig(ByVal sFile As String)
        Try
            Dim File As New IO.FileInfo(sFile)
            If File.Exists Then
                If Not moBackup.Config.LoadOptions(File.Directory.ToString, File.Name) Then
                End If
            End If
            ' The FTP page and the vault page show the same FTPUser and FTPPasswort values,
            ' because both media keep their login in those Config fields.
            txtFTPPW.Text = moBackup.Config.FTPPasswort
            txtFTPServer.Text = moBackup.Config.FTPServer
            txtFTPUser.Text = moBackup.Config.FTPUser
            txtPfad.Text = moBackup.Config.BackupPath
            txtWELROLORTresorBenutzer.Text = moBackup.Config.FTPUser
            txtWELROLORTresorPW.Text = moBackup.Config.FTPPasswort

            ' Setting a radio button's Checked to True unchecks its siblings in the same
            ' container. If several flags are set, the last one assigned here stays checked.
            rbLaufwerk.Checked = moBackup.Config.OnDisk
            rbFTP.Checked = moBackup.Config.FTP
            rbOptical.Checked = moBackup.Config.CD
            rbWELROLOR.Checked = moBackup.Config.WELROLORTresor

        Catch ex As Exception
            ' Any failure while loading or filling the controls is shown to the user instead of
            ' stopping the form load.
            Dim otherError As New brabeDex.clsErrorHandler
            otherError.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Shows wizard step iSchritt by moving that tab page's controls into gpContent. TabControl1
    ''' stays hidden and only holds the pages. Controls now in gpContent go back to the page shown
    ''' until now (ischrittbefore), also when the step jumps over pages.
    ''' </summary>
    Private Sub ShowContent(ByVal iSchritt As Integer)
        If TabControl1.TabCount >= iSchritt Then
            gpContent.Text = TabControl1.TabPages(iSchritt).Text
            Dim index As Integer
            ' The loops run backwards because setting Parent removes the control from the
            ' collection being walked. Going forward would skip every other control.
            For index = gpContent.Controls.Count - 1 To 0 Step -1
                gpContent.Controls(index).Visible = False
                ' Controls return to the page recorded in ischrittbefore, not to iSchritt - 1. A
                ' jump such as 3 to 5 therefore still puts them back on the right page.
                gpContent.Controls(index).Parent = TabControl1.TabPages(ischrittbefore)
            Next
            For index = TabControl1.TabPages(iSchritt).Controls.Count - 1 To 0 Step -1
                TabControl1.TabPages(iSchritt).Controls(index).Visible = True
                TabControl1.TabPages(iSchritt).Controls(index).Parent = gpContent
            Next
            ' Updated only after both moves, because the next call sends gpContent's controls back
            ' to this page.
            ischrittbefore = iSchritt
            ' Weiter is off on the last page and Zurück on the first. DoEventOnAssist can still
            ' change Weiter afterwards, as it does at the vault step.
            If iSchritt >= TabControl1.TabPages.Count - 1 Then
                cmdWeiter.Enabled = False
            Else
                cmdWeiter.Enabled = True
            End If
            If iSchritt <= 0 Then
                cmdzurueck.Enabled = False
            Else
                cmdzurueck.Enabled = True
            End If
            ' Runs after the buttons are set, so a step's setup can switch Weiter off again.
            DoEventOnAssist(iSchritt)
        End If
    End Sub

    Private Sub cmdzurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdzurueck.Click
        ' At step 0 nothing changes, but ShowContent still redraws step 0.
        If miSchritt = 0 Then

        Else

            ' Steps back over the pages the last Weiter skipped. Example: choosing FTP left
            ' iLastAdditional at 2 from step 5, so from summary step 8 this gives 8 - (1 + 2) = 5,
            ' the FTP page.
            miSchritt -= 1 + iLastAdditional
            ' Back on a target page (4 to 7), the next Zurück undoes step 3's jump to it.
            If miSchritt > 3 And miSchritt < 8 Then
                iLastAdditional = miSchritt - 4
            Else
                iLastAdditional = 0
            End If

        End If
        ShowContent(miSchritt)


    End Sub

    Private Sub cmdWeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeiter.Click


        ' CheckEingaben validates the page and writes its values into moBackup.Config. It may
        ' already have moved miSchritt forward to skip pages, and the increment below adds the
        ' normal single step. If the check fails the page stays, which is how Verbose knows to
        ' stop.
        If CheckEingaben(miSchritt) Then
            'EingabeOK

            If miSchritt < TabControl1.TabPages.Count Then

                miSchritt += 1
            End If

            ShowContent(miSchritt)

        End If


    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        ' Asks for confirmation with No as the default button and exits the whole application only
        ' on Yes.
        If MessageBox.Show("Möchten Sie das Programm wirklich beenden?", "WELROLOR X5.Datensicherungsassistenten beenden", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly, False) = Windows.Forms.DialogResult.Yes Then
            Application.Exit()
        End If
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer notwendig.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

#Region "Eigentliche Funktionen"
    ''' <summary>
    ''' Prepares the page that ShowContent has just brought up, loading data from moBackup or
    ''' filling controls from Config, and starts the backup at step 9. Any exception is shown and
    ''' then handled as a failed backup through moBackup_EndBackup(False), which replaces the wizard
    ''' with the log view. The wait panel is hidden in every case.
    ''' </summary>
    Private Sub DoEventOnAssist(ByVal iSchritt As Integer)

        Dim bolDBFound As Boolean
        Dim bolFTP As Boolean = False
        Dim bolDocs As Boolean = False
        Try

            Select Case iSchritt
                Case 0
                    'Es geht los
                    Exit Sub
                Case 1
                    'Mandantenwahl
                    setProgressing(10, 100, "Sammel Mandanteninformationen...", True)
                    ' The tree is built only once per load, so ticks made on this page survive
                    ' going back and forth. frmBackup_Load empties it to force a rebuild.
                    If Me.trView.Nodes.Count = 0 Then
                        ' Each row describes one client, with the columns id, Mandantenname,
                        ' DBServerIsLocal, PrintserverReachable and PrintserverPath read below.
                        Dim DT As DataTable = moBackup.GetX5Mandanten

                        ' Rows.Count converts to Boolean, so any row count above zero takes this
                        ' branch.
                        If DT.Rows.Count Then


                            Dim Row As DataRow
                            For Each Row In DT.Rows
                                bolFTP = False
                                bolDocs = False
                                Dim MandantNode As New TreeNode("Mandant: " & Row("Mandantenname"), 0, 0)
                                MandantNode.Tag = Row("id")
                                ' Only clients whose database server is local get a node. If none
                                ' qualifies, the message below tells the user to run the wizard on
                                ' the server.
                                If CBool(Row("DBServerIsLocal")) Then
                                    Dim DBNode As New TreeNode("Datenbank", 2, 2)
                                    DBNode.Tag = Row("ID")
                                    Dim CatalogID As String
                                    ' Pre-ticks the database node when the saved catalog list
                                    ' already holds this client's id. Both sides are converted to
                                    ' Int16, so '7' and 7 match.
                                    For Each CatalogID In moBackup.Config.X5Catalogs
                                        If Convert.ToInt16(CatalogID) = Convert.ToInt16(Row("id")) Then
                                            DBNode.Checked = True
                                            bolFTP = True
                                        End If
                                    Next
                                    MandantNode.Nodes.Add(DBNode)
                                    Dim PrintserverNode As TreeNode
                                    ' CheckEingaben matches the node text chosen here. Only a node
                                    ' titled exactly 'X5 Dokumente' becomes a printserver entry,
                                    ' so ticking the unavailable variant changes nothing in
                                    ' Config.
                                    If CBool(Row("PrintserverReachable")) Then

                                        PrintserverNode = New TreeNode("X5 Dokumente", 1, 1)
                                        PrintserverNode.Tag = Row("PrintserverPath")
                                    Else
                                        PrintserverNode = New TreeNode("X5 Dokumente nicht verfügbar", 1, 1)
                                        PrintserverNode.Tag = Row("PrintserverPath")
                                    End If
                                    Dim Printserverrow As DataRow
                                    ' Any existing Printserver row for this client pre-ticks the
                                    ' documents node.
                                    For Each Printserverrow In moBackup.Config.Printserver.Select("MandantID=" & Row("ID"))
                                        bolDocs = True
                                        PrintserverNode.Checked = True
                                    Next
                                    MandantNode.Nodes.Add(PrintserverNode)

                                    ' The client node is ticked only when both its database and
                                    ' its documents were already selected.
                                    MandantNode.Checked = bolFTP And bolDocs


                                    Me.trView.Nodes.Add(MandantNode)
                                    bolDBFound = True
                                End If
                            Next
                            If Not bolDBFound Then
                                Dim Errorhandler As New brabeDex.clsErrorHandler
                                Errorhandler.ShowError(Me, New Exception("Sie haben den Backup nicht vom Server gestartet, es wurden keine Datenbanken gefunden!" & Environment.NewLine & "" & _
                                                     "Um Ihre X5 Daten zu sichern, starten Sie bitte den Backupassistenten auf Ihrem Server"), 0, 0, MsgBoxStyle.OkOnly)
                            End If
                        Else

                            Dim Errorhandler As New brabeDex.clsErrorHandler
                            Dim Errortext As String = ""
                            Dim errloop As String
                            ' With no clients found, the engine's log lines are appended to the
                            ' message to show why.
                            For Each errloop In moBackup.Log
                                Errortext &= Environment.NewLine & errloop
                            Next
                            Errorhandler.ShowError(Me, New Exception("Es konnten keine angelegten Mandanten auf Ihrem System gefunden werden." & Environment.NewLine & Errortext), 0, 0, MsgBoxStyle.OkOnly)
                        End If
                    End If

                Case 2
                    'Laufwerke anzeigen
                    Dim strDrive As String
                    ' Drive roots become top-level nodes whose Tag holds the path. Their
                    ' subfolders are loaded on click by tvFolder_MouseUp.
                    For Each strDrive In moBackup.BrowseDrive
                        Dim DriveNode As New TreeNode(strDrive, 4, 4)
                        DriveNode.Tag = strDrive
                        Me.tvFolder.Nodes.Add(DriveNode)
                    Next

                Case 3
                    'Eingabe Speicherort
                Case 4
                    'Speicherort Browsen
                    Me.txtPfad.Text = moBackup.Config.BackupPath
                Case 5
                    'Letzte Abfrage
                Case 6
                    'FTP Abfraqge
                    Me.cmdWeiter.Enabled = False

                ' Step 6 is the vault page. Weiter stays off until cmdCheckWELROLORTresor_Click
                ' gets a successful login check.
                Case 7
                    'CD Recorder suchen
                    setProgressing(10, 100, "Suche nach Rekorder für Optische Medien", True)
                    ' The recorder list is refilled on every visit. The saved CDRecorder index is
                    ' selected only when it lies within the list; for example, index 2 with two
                    ' recorders leaves nothing selected.
                    Me.cmbRecorder.Items.Clear()
                    Dim strRecorder As String
                    For Each strRecorder In moBackup.CDREcorders
                        Me.cmbRecorder.Items.Add(strRecorder)
                    Next
                    If Me.cmbRecorder.Items.Count > moBackup.Config.CDRecorder Then
                        'alles anzeigen
                        Me.cmbRecorder.SelectedIndex = moBackup.Config.CDRecorder
                    End If

                Case 8
                    'Zusammenfassung
                    lstZusammenfassung.Items.Clear()
                    lstZusammenfassung.Items.Add("Zusammenfassung der Datensicherung")
                    lstZusammenfassung.Items.Add("")
                    ' Only one medium line appears. CheckEingaben at step 3 sets exactly one of
                    ' these flags, and if a loaded config had several, the order here decides
                    ' which line is shown.
                    If moBackup.Config.CD Then
                        lstZusammenfassung.Items.Add("Sichern auf einem Optischen Laufwerk")
                    ElseIf moBackup.Config.FTP Then
                        lstZusammenfassung.Items.Add("Sichern auf einem FTP Server")
                    ElseIf moBackup.Config.OnDisk Then
                        lstZusammenfassung.Items.Add("Sichern auf Laufwerk")
                    ElseIf moBackup.Config.WELROLORTresor Then
                        lstZusammenfassung.Items.Add("Sichern im WELROLOR Tresor")
                    End If
                    lstZusammenfassung.Items.Add("Sicherungspfad: " & moBackup.Config.BackupPath)
                    lstZusammenfassung.Items.Add("")
                    lstZusammenfassung.Items.Add("Sicherungsoptionen")
                    Dim CatalogID As String
                    ' Writes one block per selected client catalog, followed by the document kinds
                    ' from each of its Printserver rows, read by column positions 2 to 5.
                    For Each CatalogID In moBackup.Config.X5Catalogs
                        lstZusammenfassung.Items.Add("Datenbank von Mandant: " & CatalogID)
                        Dim bolHasDocs As Boolean = False
                        Dim aktRow As DataRow
                        For Each aktRow In moBackup.Config.Printserver.Select("MandantID= " & CatalogID)
                            If CBool(aktRow(2)) Then
                                lstZusammenfassung.Items.Add(" Sichern von Artikelbilder")

                            End If
                            If CBool(aktRow(3)) Then
                                lstZusammenfassung.Items.Add(" Sichern von Dokumente")

                            End If
                            If CBool(aktRow(3)) Then
                                lstZusammenfassung.Items.Add(" Sichern von Dokumente")

                            End If

                            If CBool(aktRow(4)) Then
                                lstZusammenfassung.Items.Add(" Sichern von Grabbilder")

                            End If

                            If CBool(aktRow(5)) Then
                                lstZusammenfassung.Items.Add(" Sichern von X5 Formularen")
                            End If
                            ' Any Printserver row for the client, even one with every flag off,
                            ' suppresses the 'no files' line.
                            bolHasDocs = True
                        Next aktRow
                        If Not bolHasDocs Then
                            lstZusammenfassung.Items.Add(" Keine Printserver Dateien werden zu diesen Mandanten gesichert")
                        End If


                    Next
                    lstZusammenfassung.Items.Add("")
                    ' Count converts to Boolean, so the folder block is listed only when at least
                    ' one extra folder was chosen.
                    If moBackup.Config.OtherFolders.Count Then
                        lstZusammenfassung.Items.Add("Sichern von weiteren Ordnern:")
                        Dim Folder As String
                        For Each Folder In moBackup.Config.OtherFolders
                            lstZusammenfassung.Items.Add(" " & Folder)

                        Next
                    End If
                    lstZusammenfassung.Items.Add("")
                Case 9
                    'letzte Abfrage
                    'denke es kann losgehen.
                    If mblnVerbose Then
                        'loggen
                    Else
                        'nix loggen
                    End If
                    Dim sText As String = ""
                    Dim item As Object
                    ' The summary list is joined line by line into the event log entry, so step 8
                    ' must already have filled it.
                    For Each item In lstZusammenfassung.Items
                        sText &= item & Environment.NewLine
                    Next
                    If sText.Length > 0 Then
                        AddToEventLog("Starte nun das Backup." & Environment.NewLine & sText, EventLogEntryType.Information)
                    End If
                    ' Exceptions from BackItUp land in the catch below and are reported as a
                    ' failed backup.
                    moBackup.BackItUp()
                Case 10
                    'Gleich ist es Fertig'
            End Select

        Catch ex As Exception
            Dim Errorhandler As New brabeDex.clsErrorHandler
            Errorhandler.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
            ' Shows the log view and writes a failure to the event log. This also happens when the
            ' error came from another step's page setup.
            moBackup_EndBackup(False)
        Finally
            gpWait.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Validates the current step and stores its input in moBackup.Config, returning True to let
    ''' Weiter continue. Steps 3 to 6 also move miSchritt themselves to skip pages and record the
    ''' skip in iLastAdditional for Zurück. Steps 9 and 10 return False, so Weiter never advances
    ''' from them.
    ''' </summary>
    Private Function CheckEingaben(ByVal iSchritt As Integer) As Boolean
        CheckEingaben = False
        Dim blnOK As Boolean = True
        Select Case iSchritt
            Case 0
                'Beginn
                CheckEingaben = True
                iLastAdditional = 0
            Case 1


                Dim node As TreeNode
                Dim MandantenNode As TreeNode
                ' The catalog list is rebuilt from the ticked database nodes. Printserver rows are
                ' instead added or removed one at a time, so rows for clients that are not in the
                ' tree are kept.
                moBackup.Config.X5Catalogs.Clear()
                For Each node In trView.Nodes
                    For Each MandantenNode In node.Nodes
                        If MandantenNode.Checked Then
                            ' Child nodes are told apart only by their text, which DoEventOnAssist
                            ' set when it built the tree.
                            If MandantenNode.Text = "Datenbank" Then
                                If Not moBackup.Config.X5Catalogs.Contains(MandantenNode.Parent.Tag) Then
                                    ' The client id is taken from the parent node. The database
                                    ' node carries the same id in its own Tag.
                                    moBackup.Config.X5Catalogs.Add(MandantenNode.Parent.Tag)
                                    moBackup.Config.SaveX5Catalog = True
                                End If
                            ElseIf MandantenNode.Text = "X5 Dokumente" Then

                                ' A row is added only when none exists yet, so ticking again never
                                ' duplicates it. New rows get True for all four flag arguments.
                                If moBackup.Config.Printserver.Select("MandantID=" & MandantenNode.Parent.Tag).Length = 0 Then
                                    moBackup.Config.AddPrintserver(MandantenNode.Parent.Tag, MandantenNode.Tag, True, True, True, True)
                                End If
                            End If
                        Else


                            If MandantenNode.Text = "Datenbank" Then
                                'Datenbank
                                If moBackup.Config.X5Catalogs.Contains(MandantenNode.Tag) Then
                                    moBackup.Config.X5Catalogs.Remove(MandantenNode.Tag)
                                End If
                            ElseIf MandantenNode.Text = "X5 Dokumente" Then

                                ' Only the first matching row is removed.
                                If moBackup.Config.Printserver.Select("MandantID=" & MandantenNode.Parent.Tag).Length Then
                                    moBackup.Config.Printserver.Rows.Remove(moBackup.Config.Printserver.Select("MandantID=" & MandantenNode.Parent.Tag)(0))
                                End If
                            End If
                        End If
                    Next
                Next
                ' The step passes when at least one database or one documents entry is selected,
                ' so documents alone are enough. Count converts to Boolean here.
                If moBackup.Config.X5Catalogs.Count Then
                    CheckEingaben = True
                Else
                    If moBackup.Config.Printserver.Rows.Count Then
                        CheckEingaben = True
                    End If
                End If
                iLastAdditional = 0

            Case 2
                ' Rebuilt from scratch on each Weiter, so folders unticked since the last visit
                ' are dropped.
                moBackup.Config.OtherFolders.Clear()
                Dim item As Object
                For Each item In GetFolderstoSave()
                    moBackup.Config.OtherFolders.Add(item)
                Next
                CheckEingaben = True
                iLastAdditional = 0
            Case 3
                Dim iTag As Integer

                If rbFTP.Checked Then
                    ' Tag holds the page offset as an object and is converted to Integer here.
                    iTag = rbFTP.Tag
                    ' Exactly one medium flag is set True and the other three False. The summary
                    ' page reads these flags.
                    moBackup.Config.FTP = True
                    moBackup.Config.CD = False
                    moBackup.Config.OnDisk = False
                    moBackup.Config.WELROLORTresor = False
                    CheckEingaben = True
                ElseIf rbLaufwerk.Checked Then
                    iTag = rbLaufwerk.Tag
                    moBackup.Config.FTP = False
                    moBackup.Config.CD = False
                    moBackup.Config.OnDisk = True
                    moBackup.Config.WELROLORTresor = False
                    CheckEingaben = True
                ElseIf rbOptical.Checked Then
                    iTag = rbOptical.Tag
                    moBackup.Config.FTP = False
                    moBackup.Config.CD = True
                    moBackup.Config.OnDisk = False
                    moBackup.Config.WELROLORTresor = False
                    CheckEingaben = True
                ElseIf rbWELROLOR.Checked Then
                    iTag = rbWELROLOR.Tag
                    moBackup.Config.FTP = False
                    moBackup.Config.CD = False
                    moBackup.Config.OnDisk = False
                    moBackup.Config.WELROLORTresor = True
                    CheckEingaben = True
                Else
                    MessageBox.Show("Bitte treffen Sie eine Auswahl!", "Wählen des Sicherungsmediums", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
                End If
                ' Tags 1 to 4 pick the target page, and cmdWeiter_Click adds one more. From step 3:
                ' drive (1) gives 3 + 0 + 1 = 4, FTP (2) gives 5, vault (3) gives 6, optical (4)
                ' gives 7. Without a choice the step stays.
                If CheckEingaben Then
                    miSchritt = miSchritt + iTag - 1
                    iLastAdditional = iTag - 1
                End If
            Case 4
                'Speicherort Browsen
                If moBackup.Config.BackupPath.Length = 0 Then
                    MessageBox.Show("Bitte geben Sie den Pfad und Dateiname des Sicherungssatzes an!", "Wählen des Sicherungspfades", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
                Else
                    ' Jumps from the disk page straight to the summary: 4 + 3 + 1 = 8 after the
                    ' increment in cmdWeiter_Click.
                    miSchritt = miSchritt + 3
                    iLastAdditional = 3
                    CheckEingaben = True
                End If
            Case 5
                'Letzte eingaben testsen
                CheckEingaben = moBackup.CheckFTP
                If CheckEingaben Then
                    miSchritt = miSchritt + 2
                    iLastAdditional = 2
                End If

            Case 6
                'letzte Abfrage Tresor
                CheckEingaben = moBackup.CheckWELROLORTresor
                If CheckEingaben Then
                    miSchritt = miSchritt + 1
                    iLastAdditional = 1
                End If
                ' Pressing Weiter here always sets BackupPath to a single backslash, whether the
                ' check passed or not. This replaces any disk or FTP path entered earlier.
                moBackup.Config.BackupPath = "\"
            Case 7
                'CD
                moBackup.Config.CDRecorder = Me.cmbRecorder.SelectedIndex
                CheckEingaben = True
                ' No jump from here, so Zurück from the summary returns to this page.
                iLastAdditional = 0
            Case 8
                'Zusammenfassung
                CheckEingaben = True
            Case 9
                'letzte Abfrage
                'denke es kann losgehen.
                Debugger.Break()
            Case 10
                'Gleich ist es Fertig'
                Debugger.Break()

        End Select
    End Function

    ''' <summary>
    ''' Ermittelt welche Ordner mit Ihren Dateien gesichert werden sollen
    ''' </summary>
    ''' <param name="ParentNode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFolderstoSave(Optional ByVal ParentNode As TreeNode = Nothing) As ArrayList
        ' Walks tvFolder depth first and collects the Tag path of every ticked node. It recurses
        ' into each node's children whether the node itself is ticked or not. Example: with C:\
        ' and its loaded child C:\Daten both ticked, the list is C:\ then C:\Daten. Only folders
        ' already loaded by clicks can be found.
        Try
            If ParentNode Is Nothing Then

                For Each Node As TreeNode In Me.tvFolder.Nodes


                    If Node.Checked Then
                        ' The return value starts as Nothing, so the list is created on first use.
                        If GetFolderstoSave Is Nothing Then GetFolderstoSave = New ArrayList
                        GetFolderstoSave.Add(Node.Tag)

                    End If
                    ' Calling the function name with an argument is a recursive call, not a use of
                    ' the return variable. It always yields a list, possibly an empty one.
                    For Each folder As String In GetFolderstoSave(Node)
                        If GetFolderstoSave Is Nothing Then GetFolderstoSave = New ArrayList
                        GetFolderstoSave.Add(folder)
                    Next

                Next
            Else

                For Each Node As TreeNode In ParentNode.Nodes


                    If Node.Checked Then
                        If GetFolderstoSave Is Nothing Then GetFolderstoSave = New ArrayList
                        GetFolderstoSave.Add(Node.Tag)

                    End If
                    For Each folder As String In GetFolderstoSave(Node)
                        If GetFolderstoSave Is Nothing Then GetFolderstoSave = New ArrayList
                        GetFolderstoSave.Add(folder)
                    Next

                Next
            End If
        Catch ex As System.Exception
            Throw ex
        Finally
            ' Returns an empty list instead of Nothing, which the For Each loops over the result
            ' rely on.
            If GetFolderstoSave Is Nothing Then GetFolderstoSave = New ArrayList
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Passes an empty text so that setProgressing keeps the current wait label.
    ''' </summary>
    Private Sub HandleMandant(ByVal value As Integer, ByVal max As Integer)

        setProgressing(value, max, "")

    End Sub

    ''' <summary>
    ''' Shows the wait panel with either a determinate bar (value out of max) or, when nostate is
    ''' True, a marquee bar. It then repaints and pumps messages so the panel is drawn while the
    ''' caller keeps working on the UI thread. Errors are ignored so the progress display never
    ''' interrupts the caller.
    ''' </summary>
    Private Sub setProgressing(ByVal value As Integer, ByVal max As Integer, ByVal txt As String, Optional ByVal nostate As Boolean = False)
        Try

            ' Length converts to Boolean, so an empty text keeps the previous label.
            If txt.Length Then
                lblWait.Text = txt

            End If
            If nostate = False Then
                prgWait.Style = ProgressBarStyle.Continuous
                prgWait.Maximum = max
                ' A value above max is skipped, because ProgressBar.Value rejects values outside
                ' its range.
                If value <= max Then
                    prgWait.Value = value
                End If
                ' The continuous branch makes the panel visible here, so the centering block below
                ' only runs when the marquee branch shows the panel for the first time.
                If gpWait.Visible = False Then
                    gpWait.Visible = True
                    gpWait.BringToFront()
                End If

            Else
                prgWait.Style = ProgressBarStyle.Marquee
                prgWait.MarqueeAnimationSpeed = 10
                prgWait.Maximum = 100
                prgWait.Value = 10
                prgWait.Step = 5


            End If
            If gpWait.Visible = False Then
                ' Centers the panel in the client area. The Double result is rounded when assigned
                ' to Top and Left.
                gpWait.Top = ClientSize.Height / 2 - gpWait.Height / 2
                gpWait.Left = ClientSize.Width / 2 - gpWait.Width / 2

                gpWait.Visible = True
                gpWait.BringToFront()
            End If
            Me.Refresh()
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Ends a backup run: unlocks the form, shows the summary and the engine log in place of the
    ''' wizard, and records the outcome. DoEventOnAssist also calls it when a step fails.
    ''' </summary>
    Private Sub moBackup_EndBackup(ByVal Succefull As Boolean) Handles moBackup.EndBackup
        Dim Cont As Control
        Dim loopstring As String
        ' Undoes moBackup_StartBackup, which disabled the same top-level controls.
        For Each Cont In Controls
            Cont.Enabled = True
        Next Cont
        mblnbackupping = False
        For Each loopstring In lstZusammenfassung.Items
            lstLog.Items.Add(loopstring)
        Next loopstring
        lstLog.Items.Add("")
        For Each loopstring In moBackup.Log
            lstLog.Items.Add(loopstring)
        Next
        ' The log panel takes gpContent's bounds so that it sits exactly where the wizard page
        ' was.
        gpLogfile.Visible = True
        gpLogfile.Top = gpContent.Top
        gpLogfile.Left = gpContent.Left
        gpLogfile.Width = gpContent.Width
        gpLogfile.Height = gpContent.Height
        gpContent.Visible = False

        ' Both navigation buttons stay off, so the wizard cannot continue after this.
        cmdWeiter.Enabled = False
        cmdzurueck.Enabled = False
        WriteLog(moBackup.Log)
        If Succefull Then
            AddToEventLog("Backup wurde erfolgreich Beendet", EventLogEntryType.Information)
        Else

            AddToEventLog("Backup wurde nicht erfolgreich beendet." & Environment.NewLine & _
                          "Bitte prüfen Sie den gesamtlog unter: " & Tools.clsPath.WELROLORLog & Environment.NewLine & Environment.NewLine & _
                          "Oder wenden Sie sich an der WELROLOR Data GmbH!", EventLogEntryType.Error)
        End If
        If Succefull Then

            ' Only a successful run saves its options, as default.buj in the shared config folder.
            moBackup.Config.SaveOptions(Tools.clsPath.WELROLORGemeinsamConfigFolder, "default.buj")
        End If
    End Sub

    ''' <summary>
    ''' Lets the engine ask the user a question. The message is shown with Abort, Retry and Ignore,
    ''' and the dialog result goes back through the ByRef Answer.
    ''' </summary>
    Private Sub moBackup_Message(ByVal txt As String, ByRef Answer As Object) Handles moBackup.Message
        Dim Errorhandler As New brabeDex.clsErrorHandler
        Answer = Errorhandler.ShowError(Me, New Exception(txt), 0, 0, MsgBoxStyle.AbortRetryIgnore)


    End Sub

    ''' <summary>
    ''' Outside a backup, progress goes to the wait panel. During a backup it goes to prgBackup,
    ''' where value must lie between 0 and Maximum because ProgressBar.Value rejects other values.
    ''' </summary>
    Private Sub moBackup_Progress(ByVal value As Integer, ByVal Maximum As Integer, ByVal statustext As String) Handles moBackup.Progress
        If mblnbackupping = False Then
            setProgressing(value, Maximum, statustext)
        Else
            prgBackup.Maximum = Maximum
            prgBackup.Value = value
            lblStateBackup.Text = statustext
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' fügt alle Untergeordneten Knoten Haken und entfernt diese
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub trView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trView.MouseUp
        ' Starts False. The loop below sets it True only while every child seen so far is ticked.
        Dim blnAllChecked As Boolean = False
        Try


            ' Keeps parent and child ticks in line after a click. Ticking a client ticks all its
            ' children, and unticking a child unticks the client. With the client unticked, it
            ' becomes ticked once all its children are. Unticking a client leaves its children as
            ' they are. A click on empty space leaves Node as Nothing, and the resulting exception
            ' ends in the Catch with nothing changed.
            If trView.HitTest(e.X, e.Y) IsNot Nothing Then
                'rechte Seite
                If trView.HitTest(e.X, e.Y).Node.Nodes.Count > 0 Then
                    'es gibt unterer Ebene
                    If trView.HitTest(e.X, e.Y).Node.Checked Then
                        Dim nd As TreeNode
                        For Each nd In trView.HitTest(e.X, e.Y).Node.Nodes
                            nd.Checked = True
                        Next
                    End If
                ElseIf Not trView.HitTest(e.X, e.Y).Node.Parent Is Nothing Then
                    'Ein darunter liegender node
                    If Not trView.HitTest(e.X, e.Y).Node.Checked And trView.HitTest(e.X, e.Y).Node.Parent.Checked Then

                        trView.HitTest(e.X, e.Y).Node.Parent.Checked = False
                    ElseIf Not trView.HitTest(e.X, e.Y).Node.Parent.Checked Then
                        Dim node As TreeNode
                        ' Example: with two children both ticked, blnAllChecked ends True. If the
                        ' first one is unticked, the loop exits at once with False.
                        For Each node In trView.HitTest(e.X, e.Y).Node.Parent.Nodes
                            If Not node.Checked Then

                                blnAllChecked = False
                                Exit For
                            End If
                            blnAllChecked = True
                        Next
                        trView.HitTest(e.X, e.Y).Node.Parent.Checked = blnAllChecked
                    End If
                End If
            End If


        Catch ex As System.Exception
            'rien ne vas plus
        End Try
    End Sub

    Private Sub tvFolder_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvFolder.MouseUp
        Try
            ' Loads subfolders lazily: clicking a node with no children asks BrowseFolders for the
            ' folders under its Tag path. A folder without subfolders is asked again on every
            ' click. Errors, such as from a click beside any node, are ignored.
            If tvFolder.HitTest(e.X, e.Y).Node IsNot Nothing AndAlso tvFolder.HitTest(e.X, e.Y).Node.Nodes.Count = 0 Then
                addDirectoryNodes(tvFolder.HitTest(e.X, e.Y).Node, moBackup.BrowseFolders(tvFolder.HitTest(e.X, e.Y).Node.Tag))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub addDirectoryNodes(ByVal parentnode As TreeNode, ByVal Directorys As ArrayList)
        Dim CurrentDirectory As String = ""
        Dim folder As String
        Try

            If Not parentnode Is Nothing AndAlso Not Directorys Is Nothing Then
                For Each folder In Directorys

                    ' FileInfo is used only to split each path into its last name, for the node
                    ' text, and its full path, for the Tag.
                    Dim FI As New IO.FileInfo(folder)

                    Dim FolderNode As New TreeNode(FI.Name, 3, 3)
                    FolderNode.Tag = FI.FullName
                    ' New folders inherit the parent's tick, so a ticked drive's loaded subfolders
                    ' start ticked and GetFolderstoSave collects them all.
                    FolderNode.Checked = parentnode.Checked
                    parentnode.Nodes.Add(FolderNode)


                Next

            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdSearchSavePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchSavePath.Click
        ' Lets the user pick the backup file. The dialog opens in the folder of the current path
        ' if that folder exists, otherwise on the desktop, and proposes a time-based default name.
        Try
            If Not txtPfad.Text.Length = 0 Then

                Dim File As New IO.FileInfo(txtPfad.Text)
                If File.Directory IsNot Nothing Then
                    If File.Directory.Exists Then
                        SFD.InitialDirectory = File.Directory.ToString
                    Else
                        SFD.InitialDirectory = WELROLOR.Tools.clsPath.Desktop
                    End If
                Else

                    SFD.InitialDirectory = WELROLOR.Tools.clsPath.Desktop

                End If
            Else
                SFD.InitialDirectory = WELROLOR.Tools.clsPath.Desktop
            End If
            ' The default name is the current time with spaces and colons removed and dots and slashes
            ' turned into hyphens, so a date written with dots adds no extra extension and one with
            ' slashes no folders.
            SFD.FileName = "DatensicherungX5" & Date.Now.ToString.Replace(" ", "").Replace(":", "").Replace(".", "-").Replace("/", "-")


            If SFD.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If SFD.FileName <> "" Then


                Dim File As New IO.FileInfo(SFD.FileName)
                ' Declining to overwrite reopens the dialog by calling this handler again. Exit
                ' Sub stops this outer call from storing the path.
                If File.Exists Then
                    If MessageBox.Show("Die Datei '" & File.Name & "' Existiert schon, soll die Existierende Datei überschrieben werden?", "Sicherungssatz ist schon vorhanden", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly, False) = Windows.Forms.DialogResult.No Then
                        cmdSearchSavePath_Click(sender, e)
                        Exit Sub
                    End If
                End If
                txtPfad.Text = SFD.FileName


            Else
                ' Retry reopens the dialog. Cancel clears the path, which the line below then
                ' stores as an empty BackupPath that step 4 rejects.
                If MessageBox.Show("Sie haben kein Namen für den Sicherungssatz angegeben!", "Name des Sicherungssatzes fehlt", MessageBoxButtons.RetryCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False) = Windows.Forms.DialogResult.Retry Then
                    cmdSearchSavePath_Click(sender, e)
                Else
                    txtPfad.Text = ""
                End If

            End If
            ' After a Retry, the nested call has already stored its own result, and this repeats
            ' it with the same text.
            moBackup.Config.BackupPath = txtPfad.Text
        Catch ex As Exception
            Dim otherError As New brabeDex.clsErrorHandler
            otherError.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub cmdSaveConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveConfig.Click
        ' Saves the current Config to a file the user picks, with the same overwrite and
        ' empty-name prompts as the backup path dialog. Config.SaveOptions receives the directory
        ' and the file name separately.
        SFD.InitialDirectory = WELROLOR.Tools.clsPath.Desktop
        SFD.FileName = "WELROLOR X5 Datensicherung"
        If SFD.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SFD.FileName <> "" Then

            Dim file As New IO.FileInfo(SFD.FileName)
            If file.Exists Then
                If MessageBox.Show("Die Datei '" & file.Name & "' Existiert schon, soll die existierende Datei überschrieben werden?", "Konfiguration ist schon vorhanden", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    cmdSaveConfig_Click(sender, e)
                    Exit Sub
                Else

                End If
            End If

            moBackup.Config.SaveOptions(New IO.FileInfo(SFD.FileName).DirectoryName, New IO.FileInfo(SFD.FileName).Name)


        Else
            If MessageBox.Show("Sie haben kein Namen für die Konfiguration angegeben!", "Name der Konfiguration fehlt", MessageBoxButtons.RetryCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Retry Then
                cmdSaveConfig_Click(sender, e)
            Else
                txtPfad.Text = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' Hides or shows the form according to the clicked item's Tag, 'close' or 'open'. It has no
    ''' Handles clause, so it reacts only to items it is attached to with AddHandler.
    ''' </summary>
    Private Sub ContextMenueClick(ByVal sender As Object, ByVal e As EventArgs)

        If TypeOf sender Is ToolStripItem Then
            If CType(sender, ToolStripItem).Tag = "close" Then
                Me.Visible = False

            ElseIf CType(sender, ToolStripItem).Tag = "open" Then
                Me.Visible = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Locks every top-level control for the run and routes later Progress events to the backup
    ''' bar. moBackup_EndBackup reverses both.
    ''' </summary>
    Private Sub moBackup_StartBackup() Handles moBackup.StartBackup
        Dim cont As Control
        For Each cont In Me.Controls
            cont.Enabled = False
        Next
        mblnbackupping = True

    End Sub

    Private Sub moBackup_ZipFileProgress(ByVal percent As Double, ByVal speed As Integer) Handles moBackup.ZipFileProgress
        prgDBZip.Maximum = 100
        ' percent is a Double and is converted to Integer on assignment. ProgressBar.Value would
        ' reject a value outside 0 to 100.
        prgDBZip.Value = percent
        lblDBZip.Text = "Blöcke : " & speed & "Kbit"
        Application.DoEvents()

    End Sub

    Private Sub moBackup_ZipProgress(ByVal percent As Double, ByVal FileToCompress As String, ByVal CompressedFile As String, ByVal FileSize As Long, ByVal CompressedFileSize As Long, ByVal Method As eZipMethod, ByRef Abort As Boolean) Handles moBackup.ZipProgress
        prgDBCopy.Maximum = 100
        prgDBCopy.Value = percent
        lbldbCopy.Text = "Archiviere " & FileToCompress
        ' Abort is ByRef but is left as passed, so this form never asks the archiver to stop.
        Application.DoEvents()

    End Sub

    Private Sub cmdCheckFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckFTP.Click


        Try


            Dim connected As Boolean = False
            Dim Cont As Control
            ' Locks the page's controls while CheckFTP runs and unlocks them afterwards. Only
            ' controls inside gpContent are affected.
            For Each Cont In gpContent.Controls
                Cont.Enabled = False
            Next Cont
            connected = moBackup.CheckFTP

            For Each Cont In gpContent.Controls
                Cont.Enabled = True
            Next Cont

            ' On failure, the path field, the folder browser and Weiter stay off until a check
            ' succeeds.
            If Not connected Then

                txtFTPPath.Enabled = False
                cmdGetFTPFolders.Enabled = False
                cmdWeiter.Enabled = False
                Dim ftpError As New Exception("FTP Verbindung konnte nicht hergestellt werden." & Environment.NewLine & "Prüfen Sie bitte Ihre Eingaben!")
                Dim Errorhandler As New brabeDex.clsErrorHandler
                Errorhandler.ShowError(Me, ftpError, 0, 0, MsgBoxStyle.OkOnly)
            Else
                txtFTPPath.Enabled = True
                ' An empty path becomes '/', which txtFTPPath_TextChanged writes into
                ' Config.BackupPath.
                If txtFTPPath.Text.Length = 0 Then
                    'wenn noch garnix angegeben, root angeben
                    txtFTPPath.Text = "/"
                End If
                cmdGetFTPFolders.Enabled = True
                cmdWeiter.Enabled = True
            End If
        Catch ex As Exception
            Dim otherError As New brabeDex.clsErrorHandler
            otherError.ShowError(Me, ex, 0, 0, MsgBoxStyle.OkOnly)
        Finally
            ' Hides the wait panel that progress events may have shown during the check.
            gpWait.Visible = False
        End Try
    End Sub

    Private Sub txtFTPServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFTPServer.TextChanged
        ' The FTP fields write straight into Config on every change, so CheckFTP always sees the
        ' current text.
        moBackup.Config.FTPServer = txtFTPServer.Text
    End Sub

    Private Sub txtFTPUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFTPUser.TextChanged
        moBackup.Config.FTPUser = txtFTPUser.Text
    End Sub

    Private Sub txtFTPPW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFTPPW.TextChanged
        moBackup.Config.FTPPasswort = txtFTPPW.Text
    End Sub

    Private Sub cmdGetFTPFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetFTPFolders.Click

        Dim frmftpdlg As New frmftpBrowser
        Dim sPath As String = ""

        ' frmftpBrowser.ShowDialog here takes the engine and returns the chosen path as text. An
        ' empty result keeps the current path.
        sPath = frmftpdlg.ShowDialog(Me, moBackup, False)
        If sPath <> "" Then

            txtFTPPath.Text = sPath

        End If

    End Sub

    Private Sub txtFTPPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFTPPath.TextChanged
        ' The FTP path becomes BackupPath, the same setting that the disk page and the vault step
        ' write.
        moBackup.Config.BackupPath = txtFTPPath.Text
    End Sub

    Private Sub cmdCheckWELROLORTresor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckWELROLORTresor.Click

        ' Weiter on the vault page depends only on this check. DoEventOnAssist turned it off when
        ' the page opened.
        If moBackup.CheckWELROLORTresor Then
            cmdWeiter.Enabled = True
        Else
            cmdWeiter.Enabled = False
        End If
        gpWait.Visible = False


    End Sub

    Private Sub txtWELROLORTresorBenutzer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWELROLORTresorBenutzer.TextChanged
        ' The vault login uses the FTP user and password settings, so typing here also changes
        ' what the FTP page uses. The check button is enabled only when both are non-empty.
        moBackup.Config.FTPUser = txtWELROLORTresorBenutzer.Text
        cmdCheckWELROLORTresor.Enabled = Not moBackup.Config.FTPUser.Length = 0 And Not moBackup.Config.FTPPasswort.Length = 0
    End Sub

    Private Sub txtWELROLORTresorPW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWELROLORTresorPW.TextChanged
        moBackup.Config.FTPPasswort = txtWELROLORTresorPW.Text
        cmdCheckWELROLORTresor.Enabled = Not moBackup.Config.FTPUser.Length = 0 And Not moBackup.Config.FTPPasswort.Length = 0
    End Sub

    Private Sub gpProcessDB_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gpProcessDB.Enter

    End Sub

    Private Sub txtPfad_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPfad.TextChanged
        ' The text can change before frmBackup_Load has created moBackup, and this check skips
        ' those changes.
        If moBackup IsNot Nothing AndAlso moBackup.Config IsNot Nothing Then
            moBackup.Config.BackupPath = txtPfad.Text
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

End Class
