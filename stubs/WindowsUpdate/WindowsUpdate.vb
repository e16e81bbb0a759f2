' STAND-IN for the Windows Update service (Windows Update Agent, wuapi.dll) and its COM objects
' Microsoft.Update.Session, Microsoft.Update.Searcher and Microsoft.Update.UpdateColl, with the
' session's downloader and installer. Only the members WELROLOR.WindowsUpdate calls are here.
' Instead of Microsoft's servers it works on a catalogue file named by the environment variable
' WINDOWSUPDATE_CATALOG: one update a line, tab separated:
'   Title <TAB> Software|Driver <TAB> IsInstalled 0|1 <TAB> IsDownloaded 0|1 <TAB> EulaAccepted 0|1 <TAB> EulaText
' Search reads it, Download marks updates downloaded, AcceptEula and Install write their changes back.
' CreateObject finds these classes by their ProgId when this dll lies in the program's folder.

Friend Module Catalogue

    Public Const ENV_NAME As String = "WINDOWSUPDATE_CATALOG"

    Private Function FilePath() As String
        Dim sPath As String = Environment.GetEnvironmentVariable(ENV_NAME)
        If String.IsNullOrEmpty(sPath) OrElse Not File.Exists(sPath) Then
            Throw New COMException("Windows Update catalogue not found (set " & ENV_NAME & ").", &H80240024)
        End If
        Return sPath
    End Function

    Public Function Load() As List(Of UpdateEntry)
        Dim lst As New List(Of UpdateEntry)
        For Each sLine As String In File.ReadAllLines(FilePath())
            If sLine.Trim.Length = 0 Then Continue For
            Dim f() As String = sLine.Split(ControlChars.Tab)
            lst.Add(New UpdateEntry With {.Title = f(0), .Type = f(1), .IsInstalled = f(2) = "1",
                .IsDownloaded = f(3) = "1", .EulaAccepted = f(4) = "1",
                .EulaText = If(f.Length > 5, f(5).Replace("\n", vbCrLf), "")})
        Next
        Return lst
    End Function

    ''' <summary>Changes the catalogue's line for the update of that title and saves the file.</summary>
    Public Sub Change(sTitle As String, act As Action(Of UpdateEntry))
        Dim lst As List(Of UpdateEntry) = Load()
        Dim e As UpdateEntry = lst.Find(Function(x) x.Title = sTitle)
        If e Is Nothing Then Throw New COMException("Update not in catalogue: " & sTitle, &H80240002)
        act(e)
        File.WriteAllLines(FilePath(), lst.Select(Function(x) String.Join(ControlChars.Tab,
            x.Title, x.Type, B(x.IsInstalled), B(x.IsDownloaded), B(x.EulaAccepted),
            x.EulaText.Replace(vbCrLf, "\n"))))
    End Sub

    Private Function B(v As Boolean) As String
        Return If(v, "1", "0")
    End Function

End Module

''' <summary>One update (IUpdate).</summary>
Public Class UpdateEntry
    Public Property Title As String
    Public Property Type As String
    Public Property IsInstalled As Boolean
    Public Property IsDownloaded As Boolean
    Public Property EulaAccepted As Boolean
    Public Property EulaText As String = ""

    Public Sub AcceptEula()
        Catalogue.Change(Title, Sub(x) x.EulaAccepted = True)
        EulaAccepted = True
    End Sub
End Class

''' <summary>Microsoft.Update.UpdateColl (IUpdateCollection).</summary>
<ComVisible(True), ProgId("Microsoft.Update.UpdateColl")>
Public Class UpdateCollection
    Private ReadOnly mlst As New List(Of Object)

    Public Function Add(value As Object) As Integer
        mlst.Add(value)
        Return mlst.Count - 1
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return mlst.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return mlst(index)
        End Get
    End Property

    Friend ReadOnly Property List As List(Of Object)
        Get
            Return mlst
        End Get
    End Property
End Class

''' <summary>ISearchResult.</summary>
Public Class SearchResult
    Public Property Updates As New UpdateCollection
End Class

''' <summary>Microsoft.Update.Searcher (IUpdateSearcher).</summary>
<ComVisible(True), ProgId("Microsoft.Update.Searcher")>
Public Class UpdateSearcher
    ''' <summary>Kept only; the catalogue file is the one source, online or not.</summary>
    Public Property Online As Boolean = True

    ''' <summary>Criteria as the agent writes them: terms "Name=value" joined by " and ";
    ''' names IsInstalled, IsDownloaded (0/1) and Type ('Software'/'Driver').</summary>
    Public Function Search(criteria As String) As SearchResult
        Dim lst As IEnumerable(Of UpdateEntry) = Catalogue.Load()
        For Each sTerm As String In criteria.Split({" and "}, StringSplitOptions.RemoveEmptyEntries)
            Dim p() As String = sTerm.Split("="c)
            If p.Length <> 2 Then Throw New COMException("Invalid search criteria: " & criteria, &H80240032)
            Dim sValue As String = p(1).Trim.Trim("'"c)
            Select Case p(0).Trim.ToLowerInvariant
                Case "isinstalled" : lst = lst.Where(Function(u) u.IsInstalled = (sValue = "1"))
                Case "isdownloaded" : lst = lst.Where(Function(u) u.IsDownloaded = (sValue = "1"))
                Case "type" : lst = lst.Where(Function(u) String.Equals(u.Type, sValue, StringComparison.OrdinalIgnoreCase))
                Case Else : Throw New COMException("Invalid search criteria: " & criteria, &H80240032)
            End Select
        Next
        Dim r As New SearchResult
        For Each u As UpdateEntry In lst
            r.Updates.Add(u)
        Next
        Return r
    End Function
End Class

''' <summary>IUpdateDownloader: marks the updates downloaded in the catalogue.</summary>
Public Class UpdateDownloader
    Public Property Updates As UpdateCollection

    Public Sub Download()
        If Updates Is Nothing OrElse Updates.Count = 0 Then Throw New COMException("No updates to download.", &H80240024)
        For Each u As UpdateEntry In Updates.List
            Catalogue.Change(u.Title, Sub(x) x.IsDownloaded = True)
            u.IsDownloaded = True
        Next
    End Sub
End Class

''' <summary>IUpdateInstaller: marks downloaded updates with accepted licence installed in the catalogue.</summary>
Public Class UpdateInstaller
    Public Property Updates As UpdateCollection

    Public Sub Install()
        If Updates Is Nothing OrElse Updates.Count = 0 Then Throw New COMException("No updates to install.", &H80240024)
        For Each u As UpdateEntry In Updates.List
            If Not u.IsDownloaded Then Throw New COMException("Update not downloaded: " & u.Title, &H80240FFF)
            If u.EulaText.Length <> 0 AndAlso Not u.EulaAccepted Then Throw New COMException("Licence not accepted: " & u.Title, &H80240FFF)
            Catalogue.Change(u.Title, Sub(x) x.IsInstalled = True)
            u.IsInstalled = True
        Next
    End Sub
End Class

''' <summary>Microsoft.Update.Session (IUpdateSession).</summary>
<ComVisible(True), ProgId("Microsoft.Update.Session")>
Public Class UpdateSession
    Public Function CreateUpdateDownloader() As UpdateDownloader
        Return New UpdateDownloader
    End Function

    Public Function CreateUpdateInstaller() As UpdateInstaller
        Return New UpdateInstaller
    End Function
End Class
