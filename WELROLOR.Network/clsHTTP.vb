Imports System.IO
Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.InteropServices

''' <summary>
''' Downloads files, reads web pages and converts text to simple entities; every step reports
''' through the progress event.
''' </summary>
Public Class clsHTTP
    ''' <summary>
    ''' Sendet eine Information, dass eine Datei herruntergeladen wurde
    ''' </summary>
    ''' <param name="value">Der momentane Wert</param>
    ''' <param name="maximum">Der Maximekwert</param>
    ''' <param name="Percent">Der Wert in Prozent</param>
    Public Event progress(ByVal value As Integer, ByVal maximum As Integer, ByVal Percent As Double, ByVal text As String)


    ''' <summary>
    ''' Läd Daten per HTTP Protokoll herunter
    ''' </summary>
    ''' <param name="sUrl">Die Adresse im Netzwerk/Internett</param>
    ''' <param name="localFile">Die Datei im lokalen Netz</param>
    ''' <param name="LocalFolder">Der Dateipfad</param>
    ''' <returns>Der vollständige Pfad zu der Datei</returns>
    <Category("HTTP"), Description("Herunterladen von Daten aus dem Internet oder Netzwerk per HTTP Protokoll")>
    Public Function DownloadviaHTTP(ByVal sUrl As String, ByVal localFile As String, ByVal LocalFolder As String) As String
        ' Declares 1025 bytes (indices 0 to 1024), but each read fills at most 1024.
        Dim Buffer(1024) As Byte
        sendProgress(0, 100, "Download Datei " & localFile)
        Dim size As Integer
        Dim sum As Integer
        Dim stream As BinaryReader
        Dim Fs As FileStream
        Dim httpReq As HttpWebRequest
        Dim HttpResp As HttpWebResponse
        Dim Writes As BinaryWriter
        Try
            sendProgress(0, 100, "Bereite Download vor... " & localFile)
            httpReq = CType(HttpWebRequest.Create(sUrl), HttpWebRequest)
            HttpResp = CType(httpReq.GetResponse(), HttpWebResponse)

            ' ContentLength is -1 when the server sends no length, so maximum and percent are then
            ' negative.
            sendProgress(0, CInt(HttpResp.ContentLength), "Download Datei " & localFile)
            ' The folder is checked only after the response arrived. DirectoryNotFoundException is
            ' an IOException, so it surfaces as "IO Fehler".
            If Directory.Exists(LocalFolder) = False Then Throw New System.IO.DirectoryNotFoundException("Pfad " & LocalFolder & " nicht gefunden!")
            ' FileMode.Create overwrites an existing file of the same name.
            Fs = New FileStream(LocalFolder & "\" & localFile, FileMode.Create)
            stream = New System.IO.BinaryReader(HttpResp.GetResponseStream)
            Writes = New BinaryWriter(Fs)
            sum = 0
            Do
                ' The last Read returns 0. Writing 0 bytes is harmless and ends the loop.
                size = stream.Read(Buffer, 0, 1024)
                Writes.Write(Buffer, 0, size)
                sum += size
                sendProgress(sum, CInt(HttpResp.ContentLength), "Download Datei " & localFile)
            Loop Until size = 0
            Fs.Close()
            stream.Close()
            Writes.Close()
            Return LocalFolder & "\" & localFile

        Catch ex As System.Net.HttpListenerException
            Throw New Exception("HTTP Fehler: " & ex.Message, ex)
        Catch ex As System.IO.IOException
            Throw New Exception("IO Fehler: " & ex.Message, ex)
        Catch ex As Exception
            Throw ex
        Finally
            If Fs IsNot Nothing Then Fs.Close()
            If HttpResp IsNot Nothing Then HttpResp.Close()
            httpReq = Nothing
            HttpResp = Nothing
            stream = Nothing
            Writes = Nothing
            Fs = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Läd eine Site aus dem Internet herunter
    ''' </summary>
    ''' <param name="sUrl">Die Adresse im Internet oder Netzwerk</param>
    ''' <param name="parameter">Die Parameter als Collection 
    ''' <para>Name = Wert</para></param>
    ''' <param name="Readable">Wenn True, wird der Inhalt lesbar gemacht. Beim Anzeigen im Browser entspricht dies dem Penat: Anzeigen -> Quelltext </param>
    ''' <returns>Eine Collection mit Zeilen an Daten. Sollte Readable TRUE sein, stellt jede Zeile eine Zeile im HTML Code da</returns>
    <Category("HTTP"), Description("Auslesen einer Website")>
    Public Function GetHTTPSite(ByVal sUrl As String, ByVal parameter As ArrayList, ByVal Readable As Boolean) As ArrayList
        Dim paras As String = ""
        Dim webclient As New WebClient
        Dim size As Integer
        Dim readfrom As Integer = 0
        Dim Buffer(1024) As Byte
        Dim code As ArrayList = Nothing
        Dim elements As Integer = 0
        Dim readStream As Stream
        Dim result As ArrayList = Nothing
        Dim temp As String = ""
        Try
            If parameter IsNot Nothing Then
                ' Entries are appended as given, with no encoding. {"id=5", "q=x"} gives
                ' "?id=5&q=x", so sUrl must not already hold a query.
                For Each p As String In parameter
                    If paras = "" Then
                        paras = "?" & p
                    Else
                        paras &= "&" & p
                    End If
                Next
            End If
            sendProgress(0, 100, "Verbinden mit" & sUrl)
            readStream = webclient.OpenRead(sUrl & paras)
            sendProgress(0, 100, "ermittel Daten....")
            Do
                size = readStream.Read(Buffer, 0, 1024)
                If code Is Nothing Then code = New ArrayList
                ' byteToString returns 1025 characters. Substring keeps only the size bytes filled
                ' by this read.
                code.Add(byteToString(Buffer).Substring(0, size))
                readfrom += size
                ' Most network streams cannot report Length. elements then keeps its last value, 0
                ' at first.
                Try
                    elements = CInt(readStream.Length)
                Catch ex As Exception
                End Try
                sendProgress(readfrom, elements, "empfange Daten ...")
            Loop Until size = 0
            If Readable Then
                ' The chunks are walked in order, so a line that spans two reads is still joined
                ' into one entry. Lines end at carriage return.
                For Each line As String In code
                    For Each c As Char In line
                        If c <> ControlChars.Lf Then
                            If result Is Nothing Then result = New ArrayList
                            If c = Environment.NewLine Or c = ControlChars.Cr Then
                                result.Add(temp)
                                temp = ""
                            Else
                                temp &= c
                            End If
                        End If
                    Next
                Next
                If temp.Length <> 0 Then
                    result.Add(temp)
                    temp = ""
                End If
            Else
                result = code
            End If

        Catch ex As System.Net.WebException
            Throw New Exception(ex.Message, ex)
        Catch ex As Exception
            Return New ArrayList
        Finally
            If readStream IsNot Nothing Then readStream.Close()
            webclient.Dispose()
            webclient = Nothing
            readStream = Nothing
            ' Unless a web error was thrown, the caller gets a list, even when nothing was read.
            If result Is Nothing Then result = New ArrayList
        End Try


        Return result
    End Function
    ''' <summary>
    ''' Läd eine Site aus dem Internet herunter
    ''' </summary>
    ''' <param name="sUrl">Die Adresse im Internet oder Netzwerk</param>
    ''' <param name="parameter">Die Parameter als Collection 
    ''' <para>Name = Wert</para></param>
    ''' <returns>Der HTML Code bzw. der Inhalt der Seite</returns>
    <Category("HTTP"), Description("Auslesen einer Website")>
    Public Function GetHTTPSite(ByVal sUrl As String, ByVal parameter As ArrayList) As String
        Dim paras As String = ""
        Dim stream As Stream
        Dim sr As StreamReader
        Dim result As String = ""
        Dim request As System.Net.WebRequest
        Dim response As System.Net.WebResponse
        Try
            sendProgress(0, 100, "Bereite Verbindung vor.. " & sUrl)
            If parameter IsNot Nothing Then
                For Each p As String In parameter
                    If paras = "" Then
                        paras = "?" & p
                    Else
                        paras &= "&" & p
                    End If
                Next
            End If
            ' The progress steps are fixed milestones, not bytes received.
            sendProgress(25, 100, "Aufrufen der Seite " & sUrl)
            request = System.Net.WebRequest.Create(sUrl & paras)
            response = request.GetResponse
            stream = response.GetResponseStream()
            ' With no byte order mark, StreamReader decodes as UTF-8.
            sr = New StreamReader(stream)
            sendProgress(50, 100, "Laden der Seite " & sUrl)
            result = sr.ReadToEnd()
            sendProgress(100, 100, "Laden der Seite " & sUrl)
        Catch ex As System.Net.WebException
            Throw New Exception(ex.Message, ex)
        Catch ex As Exception
            Throw ex
        Finally
            If sr IsNot Nothing Then sr.Close()
            If response IsNot Nothing Then response.Close()
            request = Nothing
            response = Nothing
            stream = Nothing
            sr = Nothing
        End Try


        Return result
    End Function
    ''' <summary>
    ''' Wandelt ein Reellen Text in einen HTML Text
    ''' </summary>
    ''' <param name="str">Der Text</param>
    ''' <returns>Der HTML fähige Text</returns>
    <Category("HTTP"), Description("Wandelt ein reelen Text in HTML um"), ComVisible(False)>
    Public Shared Function ReplaceNonHTML2HTML(ByVal str As String) As String
        Try
            ' The ampersand goes first, so the ampersands added by later entities are not escaped
            ' again.
            str = str.Replace("&", "&amp")
            str = str.Replace(">", "&gt")
            str = str.Replace("<", "&lt")
            str = str.Replace("#", "%23")
            str = str.Replace(" ", "%20")
            ' This runs after "<" is escaped, so the inserted "<br />" stays intact.
            str = str.Replace(Environment.NewLine, "<br />")
            str = str.Replace(ControlChars.Quote, "&quot")
            ' Entities are written without a trailing semicolon. ReplaceHTML2NonHTML expects
            ' exactly this form.
            str = str.Replace("ä", "&auml")
            str = str.Replace("ü", "&uuml")
            str = str.Replace("ö", "&ouml")
            str = str.Replace("Ä", "&Auml")
            str = str.Replace("Ü", "&Uuml")
            str = str.Replace("Ö", "&Ouml")

        Catch ex As Exception
        Finally

        End Try
        Return str
    End Function
    ''' <summary>
    ''' Wandelt ein HTML Text in einen reellen Text
    ''' </summary>
    ''' <param name="str">Der Text</param>
    ''' <returns>Der reelle Text</returns>
    <Category("HTTP"), Description("Wandelt einen HTML text in rellen text um"), ComVisible(False)>
    Public Shared Function ReplaceHTML2NonHTML(ByVal str As String) As String
        Try
            str = str.Replace("&amp", "&")
            str = str.Replace("&gt", ">")
            str = str.Replace("&lt", "<")
            str = str.Replace("%23", "#")
            str = str.Replace("%20", " ")
            ' This runs after "&lt" is decoded, so only literal "<br />" tags become line breaks.
            str = str.Replace("<br />", Environment.NewLine)
            str = str.Replace("&quot", ControlChars.Quote)
            str = str.Replace("&auml", "ä")
            str = str.Replace("&uuml", "ü")
            str = str.Replace("&ouml", "ö")
            str = str.Replace("&Auml", "Ä")
            str = str.Replace("&Uuml", "Ü")
            str = str.Replace("&Ouml", "Ö")
        Catch ex As Exception

        Finally

        End Try
        Return str
    End Function
    ''' <summary>
    ''' Wandelt ein Bytearray in einen String
    ''' </summary>
    ''' <param name="buffer">Das Byte Array</param>
    ''' <returns>Der als String zurunkgelieferte Wert</returns>
    <Category("HTTP"), Description("Wandelt ein Bytearray in ein String um")>
    Private Function byteToString(ByVal buffer() As Byte) As String
        Dim result As String = ""
        ' Each byte becomes the character with the same code (0 to 255), so multi-byte text such
        ' as UTF-8 is not decoded.
        For i As Integer = buffer.GetLowerBound(0) To buffer.GetUpperBound(0)
            result &= Convert.ToChar(buffer(i))
        Next
        Return result
    End Function
    ''' <summary>
    ''' Versendet Fortschritte
    ''' </summary>
    ''' <param name="value">Der aktuelle Wert</param>
    ''' <param name="maximum">Der Maximalwert</param>
    ''' <param name="text">Der Zusatztext</param>
    <Category("HTTP"), Description("Wirft ein Event an der Parentklasse/Form um den Benutzer zu Informieren")>
    Private Sub sendProgress(ByVal value As Integer, ByVal maximum As Integer, ByVal text As String)
        ' An exception thrown by a handler of progress is skipped here and never reaches the
        ' download or read that raised it.
        On Error Resume Next
        ' Example: value 512 and maximum 2048 give 25.0. The division is floating-point, so a
        ' maximum of 0 gives Infinity or NaN rather than an error.
        Dim percent As Double = value * 100 / maximum
        RaiseEvent progress(value, maximum, percent, text)
    End Sub
End Class
