' Drives the Windows Update Agent COM objects through late binding to search for, download and
' install updates. CheckForWindowsUpdates builds a criteria string from UpdateType and the
' installed flag, runs the search, and wraps each result as an Update in the shared list
' marUpdates. DownloadWindowsUpdates reads that list, so a search must come first, while
' InstallWindowsUpdates runs its own search and installs whatever is already downloaded. Each
' operation raises StartTransaction, then Progress, then EndTransaction with an error flag.
' Installing nests the search's own start and end events inside its own.
Imports System.ComponentModel

Public Class WindowsUpdateAgent


    Public Enum eUpdateType
        all
        Software
        Driver

    End Enum
    Public Enum eUpdateAction
        None
        Download
        Install
        Searching
    End Enum
    Public Delegate Sub StartTransactionEventHandler(Action As eUpdateAction)
    Public Event StartTransaction As StartTransactionEventHandler
    Public Delegate Sub ProgressEventHandler(action As eUpdateAction, sInfo As String, Percent As Double)
    Public Event Progress As ProgressEventHandler
    Public Delegate Sub EndTransactionEventHandler(WithError As Boolean)
    Public Event EndTransaction As EndTransactionEventHandler

    ''' <summary>
    ''' Flags lets values be combined, e.g. Reboot Or Force gives &amp;H2 Or &amp;H4 = &amp;H6.
    ''' </summary>
    <Flags>
    Public Enum ExitWindows As UInt32
        LogOff = 0
        ShutDown = &H1
        Reboot = &H2
        PowerOff = &H8
        RestartApps = &H40
        Force = &H4
        ForceIfHung = &H10
    End Enum
    ''' <summary>
    ''' ProgID that CheckForWindowsUpdates passes to CreateObject to get a new searcher on every
    ''' search.
    ''' </summary>
    Private Const LIBTOUSE As String = "Microsoft.Update.Searcher"


    Public Property UpdateType As eUpdateType
        Get
            Return meUpdateType
        End Get
        Set(value As eUpdateType)
            meUpdateType = value
        End Set
    End Property

    Public Property SearchOnlineForWindowsUpdates As Boolean
        Get
            Return mblnSearchOnline
        End Get
        Set(value As Boolean)
            mblnSearchOnline = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the flag that GetSearchSQL writes as the IsInstalled clause.
    ''' </summary>
    Private Property OnlyInstalledSoftware As Boolean
        Get
            Return mblnSearchInstalled
        End Get
        Set(value As Boolean)
            mblnSearchInstalled = value
        End Set
    End Property

    ''' <summary>
    ''' Creates an empty list on first read, so callers get an empty list instead of Nothing before
    ''' any search.
    ''' </summary>
    Public ReadOnly Property Updates As ArrayList
        Get
            If marUpdates Is Nothing Then
                marUpdates = New ArrayList
            End If
            If Not marUpdates Is Nothing Then
                Return marUpdates
            End If
            Return Nothing

        End Get

    End Property
    ''' <summary>
    ''' Re-searches, then installs only the found updates whose IsDownloaded is set. Any error,
    ''' including an empty result, sets the flag that EndTransaction reports and is thrown on.
    ''' </summary>
    Public Function InstallWindowsUpdates() As Boolean
        Dim blnError As Boolean = False
        Try
            Dim iCtr As Integer = 0
            Dim objUpdate, objInstaller, objUpdateList As Object


            objUpdateList = CreateObject("Microsoft.Update.UpdateColl")

            RaiseEvent StartTransaction(eUpdateAction.Install)
            ' The list of an earlier search is cleared before searching again.
            marUpdates = Nothing

            CheckForWindowsUpdates()
            If Not marUpdates Is Nothing Then

                If marUpdates.Count = 0 Then
                    Throw New System.Exception("Keine Updates zum installieren vorhanden.")
                End If
                ' iCtr counts every update, including ones that are skipped, so the percentage
                ' still reaches 100 on the last item.
                For Each Update As Update In marUpdates
                    iCtr = iCtr + 1
                    If Update.IsDownloaded Then


                        ' For 5 updates, the third one reports 3 * 100 / 5 = 60.
                        RaiseEvent Progress(eUpdateAction.Install, "Installiere " & Update.Title & "", iCtr * 100 / marUpdates.Count)

                        ' A fresh collection per update makes each installer call handle exactly
                        ' one update.
                        objUpdateList = CreateObject("Microsoft.Update.UpdateColl")
                        Dim WantsToReadEula As Boolean
                        WantsToReadEula = Update.EulaText.Length <> 0
                        ' A non-empty licence text that is not yet accepted is accepted
                        ' automatically, so the install is not blocked.
                        If WantsToReadEula = True And Update.EulaAccepted = False Then
                            Update.AcceptEula()
                        End If
                        objUpdateList.Add(Update.UpdateObject)

                        objInstaller = moUpdateSession.CreateUpdateInstaller()
                        objInstaller.Updates = objUpdateList
                        objUpdate = objInstaller.install()
                    End If
                Next
            Else
                Throw New System.Exception("Keine Updates zum installieren vorhanden.")
            End If
        Catch ex As Exception
            blnError = True
            Throw ex

        Finally
            RaiseEvent EndTransaction(blnError)

        End Try

    End Function
    ''' <summary>
    ''' Works on the list of the last search without searching again. It throws if no search has
    ''' filled marUpdates.
    ''' </summary>
    Public Function DownloadWindowsUpdates() As Boolean
        Dim iCtr As Integer = 0
        Dim objDownloader, objUpdateList As Object
        Dim blnError As Boolean = False



        RaiseEvent StartTransaction(eUpdateAction.Download)
        Try
            objUpdateList = CreateObject("Microsoft.Update.UpdateColl")
            If Not marUpdates Is Nothing Then
                If marUpdates.Count = 0 Then
                    Throw New System.Exception("Keine Updates zum Download Verfügbar")
                End If
                For iCtr = 0 To marUpdates.Count - 1
                    RaiseEvent Progress(eUpdateAction.Download, "Bereite Download vor...", 0)

                    ' Only updates marked InstallUpdate are queued. One with licence text is taken
                    ' only when its licence is already accepted, and one without licence text is
                    ' always taken. All queued updates go to one downloader call.
                    If CType(marUpdates(iCtr), Update).InstallUpdate = True Then
                        If CType(marUpdates(iCtr), Update).EulaText <> "" And CType(marUpdates(iCtr), Update).EulaAccepted = True Then
                            objUpdateList.add(CType(marUpdates(iCtr), Update).UpdateObject)
                        ElseIf CType(marUpdates(iCtr), Update).EulaText = "" Then
                            objUpdateList.add(CType(marUpdates(iCtr), Update).UpdateObject)
                        End If
                    End If

                Next

                objDownloader = moUpdateSession.CreateUpdateDownloader()
                objDownloader.Updates = objUpdateList
                ' The fixed percentages 0 and 1 signal phases rather than real download progress.
                RaiseEvent Progress(eUpdateAction.Download, "Lade Updates Herunter", 1)
                objDownloader.download()
            Else
                Throw New System.Exception("Keine Updates zum Download Verfügbar")
            End If

        Catch ex As Exception
            blnError = True
            Throw ex
        Finally
            RaiseEvent EndTransaction(blnError)
        End Try

    End Function

    Private marUpdates As ArrayList

    Private moUpdateSession As Object
    ''' <summary>
    ''' Copied to the searcher's online setting on each search.
    ''' </summary>
    Private mblnSearchOnline As Boolean = False
    ''' <summary>
    ''' False makes the criteria ask for updates that are not yet installed.
    ''' </summary>
    Private mblnSearchInstalled As Boolean = False
    ''' <summary>
    ''' Defaults the search to software updates only.
    ''' </summary>
    Private meUpdateType As eUpdateType = eUpdateType.Software

    ''' <summary>
    ''' Returns the index of the last found update, e.g. 2 for three updates, or -1 when none are
    ''' found.
    ''' </summary>
    Public Function CheckForWindowsUpdates() As Long
        Dim UpdateSearcher, SearchResult As Object
        Dim lngReturn As Long = 0
        Dim UpdateToSearch As String = ""


        UpdateSearcher = CreateObject(LIBTOUSE)

        RaiseEvent StartTransaction(eUpdateAction.Searching)

        UpdateSearcher.online = mblnSearchOnline
        UpdateToSearch = GetSearchSQL()
        Try
            SearchResult = UpdateSearcher.search(UpdateToSearch)
        Catch ex As Exception
            Throw ex
        End Try


        Try
            ' A nonzero Err.Number raises an exception that carries that number, and
            ' EndTransaction reports it as an error.
            If Err.Number = 0 Then
                ' AddUpdate appends, so the updates of an earlier search are dropped first.
                marUpdates = Nothing
                If SearchResult.Updates.Count > 0 Then
                    lngReturn = SearchResult.Updates.Count - 1
                    For intIndex = 0 To SearchResult.Updates.Count - 1
                        AddUpdate(SearchResult.Updates(intIndex))
                    Next
                Else
                    lngReturn = -1
                End If
            Else
                Throw New System.Exception("Fehler beim Ermitteln der Updates: ERR " & Err.Number)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            RaiseEvent EndTransaction(Err.Number <> 0)
        End Try
        Return lngReturn
    End Function

    Private Sub AddUpdate(o As Object)
        If o Is Nothing = False Then
            Dim newUpdate As New Update(o)
            If marUpdates Is Nothing Then
                marUpdates = New ArrayList
            End If

            marUpdates.Add(newUpdate)
        End If
    End Sub

    ''' <summary>
    ''' With the defaults this yields "IsInstalled=0 and Type='Software'". For eUpdateType.all no
    ''' type clause is added, giving "IsInstalled=0".
    ''' </summary>
    Private Function GetSearchSQL() As String
        Dim sSQL As String = ""
        ' Convert.ToInt16 turns the Boolean into 0 or 1 for the criteria text.
        Add2Search(sSQL, "IsInstalled=" & Convert.ToInt16(mblnSearchInstalled))

        Select Case meUpdateType
            Case eUpdateType.Driver
                Add2Search(sSQL, "Type='Driver'")
            Case eUpdateType.Software
                Add2Search(sSQL, "Type='Software'")
        End Select
        Return sSQL
    End Function

    ''' <summary>
    ''' The first clause is stored bare, and each later one is joined with spaces around sOperator.
    ''' For example, "A" plus "B" gives "A and B".
    ''' </summary>
    Private Sub Add2Search(ByRef SearchString As String, AddString As String, Optional sOperator As String = "and")
        If SearchString.Length = 0 Then
            SearchString = AddString
        Else
            SearchString = SearchString & " " & sOperator & " " & AddString
        End If

    End Sub

    ''' <summary>
    ''' The session is the source of the downloader and installer objects, so it must exist before
    ''' either transfer method runs.
    ''' </summary>
    Public Sub New()
        moUpdateSession = CreateObject("Microsoft.Update.Session")
    End Sub

End Class
