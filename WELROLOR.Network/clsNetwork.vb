
''' <summary>
''' Rechnername, IP-Adressen, Freigaben und Netzlaufwerke dieses Rechners.
''' Freigaben und Laufwerke laufen über den Windows-Befehl net (net share, net use).
''' </summary>
<Category("Netzwerk"), Description("Helfer für Rechnername, Freigaben und Netzlaufwerke")>
Public Class clsNetwork

    <Description("Name dieses Rechners")>
    Public Shared Function GetHostName() As String
        Return Dns.GetHostName()
    End Function

    <Description("IP-Adressen dieses Rechners")>
    Public Shared Function GetHostsAdresses() As IPAddress()
        Return Dns.GetHostAddresses(Dns.GetHostName())
    End Function

    ''' <summary>
    ''' Freigaben eines Rechners als Tabelle mit den Spalten Name und Path.
    ''' net share kennt nur die Freigaben (mit Pfad) des eigenen Rechners.
    ''' </summary>
    <Description("Freigegebene Ordner (Name, Path) dieses Rechners")>
    Public Shared Function GetShared(ByVal host As String) As DataTable
        If Not (host = "" OrElse host = "." OrElse String.Compare(host, "localhost", True) = 0 OrElse String.Compare(host, GetHostName, True) = 0) Then
            Throw New NotSupportedException("Freigaben mit Pfad können nur für den eigenen Rechner gelesen werden, nicht für " & host)
        End If
        Dim dt As New DataTable("Shares")
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Path", GetType(String))
        Dim strOut As String = ""
        If RunNet("share", strOut) <> 0 Then Throw New Exception("net share: " & strOut)
        ' Tabelle nach der Strichlinie: Name steht vorn bis zu zwei Leerzeichen; eingerückte Zeilen sind Fortsetzungen.
        ' Den Pfad liefert net share <Name> in der zweiten Zeile; die Abschlussmeldung ist keine Freigabe und scheitert dort.
        Dim blnRows As Boolean = False
        For Each strLine As String In strOut.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If strLine.StartsWith("---") Then
                blnRows = True
            ElseIf blnRows AndAlso Not Char.IsWhiteSpace(strLine(0)) Then
                Dim strName As String = Regex.Split(strLine.Trim, "\s{2,}")(0)
                Dim strDetail As String = ""
                If RunNet("share " & Quote(strName), strDetail) = 0 Then
                    Dim arDetail() As String = strDetail.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim arPath() As String = New Regex("\s{2,}").Split(arDetail(1).TrimEnd, 2)
                    dt.Rows.Add(strName, If(arPath.Length > 1, arPath(1), ""))
                End If
            End If
        Next
        Return dt
    End Function

    <Description("Gibt einen Ordner im Netzwerk frei")>
    Public Shared Sub ShareFolder(ByVal path As String, ByVal name As String, Optional ByVal remark As String = "")
        Dim strOut As String = ""
        If RunNet("share " & name & "=" & Quote(path) & If(remark = "", "", " /remark:" & Quote(remark)), strOut) <> 0 Then
            ' Eine Freigabe, die schon genau so besteht (Name und Pfad), ist erledigt.
            If Not GetShared("").Rows.Cast(Of DataRow).Any(Function(r) String.Equals(CStr(r("Name")), name, StringComparison.OrdinalIgnoreCase) AndAlso CStr(r("Path")) = path) Then
                Throw New Exception("net share " & name & ": " & strOut)
            End If
        End If
    End Sub

    <Description("Entfernt eine Freigabe")>
    Public Shared Sub DeleteShare(ByVal name As String)
        Dim strOut As String = ""
        If RunNet("share " & Quote(name) & " /delete /y", strOut) <> 0 Then Throw New Exception("net share " & name & " /delete: " & strOut)
    End Sub

    <Description("Verbindet einen Laufwerksbuchstaben mit einer Freigabe")>
    Public Shared Sub MapNetworkDevice(ByVal letter As String, ByVal unc As String)
        Dim strOut As String = ""
        Dim strDevice As String = letter.TrimEnd(":"c, "\"c) & ":"
        If RunNet("use " & strDevice & " " & Quote(unc), strOut) <> 0 Then
            ' Ist der Buchstabe schon genau mit dieser Freigabe verbunden (net use listet es), ist das erledigt.
            Dim strList As String = ""
            RunNet("use", strList)
            If Not Regex.IsMatch(strList, "(^|\s)" & Regex.Escape(strDevice) & "\s+" & Regex.Escape(unc) & "(\s|$)", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then
                Throw New Exception("net use " & letter & ": " & strOut)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setzt ein Argument in Anführungszeichen. Unter Mono/Unix wird die Befehlszeile wie von einer Shell zerlegt
    ''' (\ in "..." ist dort ein Escape, UNC-Pfade verlören Backslashes), daher dort einfache Anführungszeichen.
    ''' </summary>
    Private Shared Function Quote(ByVal arg As String) As String
        If Environment.OSVersion.Platform = PlatformID.Unix Then Return "'" & arg.Replace("'", "'\''") & "'"
        Return """" & arg & """"
    End Function

    ''' <summary>
    ''' Führt net mit den Argumenten aus; gibt den Exitcode zurück, output erhält Aus- und Fehlerausgabe.
    ''' </summary>
    Private Shared Function RunNet(ByVal arguments As String, ByRef output As String) As Integer
        Dim psi As New ProcessStartInfo("net", arguments)
        psi.UseShellExecute = False
        psi.CreateNoWindow = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p As Process = Process.Start(psi)
            Dim tErr As Task(Of String) = p.StandardError.ReadToEndAsync()
            output = p.StandardOutput.ReadToEnd() & tErr.Result
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function
End Class
