
''' <summary>
''' Ein Sicherungssatz (ein Mandant) im Archiv; wird als &lt;Mandant&gt;.conf in das Archiv gelegt
''' und bei der Rücksicherung wieder gelesen.
''' </summary>
Public Class clsSicherungsSatzConfig
    ''' <summary>
    ''' Table name shared by save and Load: save writes one row under this name, and Load reads only
    ''' the first row of it.
    ''' </summary>
    Private Const TABELLE As String = "Sicherungssatz"

    Public Property MandantID As Integer
    Public Property Mandantenname As String = ""
    Public Property Backupname As String = ""
    Public Property Printserver As String = ""
    Public Property OldArchive As Boolean

    ''' <summary>
    ''' Returns False if the file is not well-formed XML or holds no row of the table; properties
    ''' whose column is missing keep their current values.
    ''' </summary>
    Public Function Load(ByVal Path As String) As Boolean
        Dim ds As New DataSet
        Try
            ds.ReadXml(Path)
        Catch ex As System.Xml.XmlException
            Return False
        End Try
        If Not ds.Tables.Contains(TABELLE) OrElse ds.Tables(TABELLE).Rows.Count = 0 Then Return False
        Dim rw As DataRow = ds.Tables(TABELLE).Rows(0)
        ' The file carries no schema, so values arrive as text and are converted here, e.g. "7"
        ' becomes 7 and "true" becomes True.
        If rw.Table.Columns.Contains("MandantID") Then MandantID = CInt(rw("MandantID"))
        If rw.Table.Columns.Contains("Mandantenname") Then Mandantenname = rw("Mandantenname").ToString
        If rw.Table.Columns.Contains("Backupname") Then Backupname = rw("Backupname").ToString
        If rw.Table.Columns.Contains("Printserver") Then Printserver = rw("Printserver").ToString
        If rw.Table.Columns.Contains("OldArchive") Then OldArchive = CBool(rw("OldArchive"))
        Return True
    End Function

    Public Function save(ByVal Path As String) As Boolean
        ' The DataSet name becomes the root element of the written XML; the method returns True
        ' whenever WriteXml does not throw.
        Dim ds As New DataSet("X5.Backup")
        Dim dt As New DataTable(TABELLE)
        dt.Columns.Add("MandantID", GetType(Integer))
        dt.Columns.Add("Mandantenname", GetType(String))
        dt.Columns.Add("Backupname", GetType(String))
        dt.Columns.Add("Printserver", GetType(String))
        dt.Columns.Add("OldArchive", GetType(Boolean))
        dt.Rows.Add(MandantID, Mandantenname, Backupname, Printserver, OldArchive)
        ds.Tables.Add(dt)
        ds.WriteXml(Path)
        Return True
    End Function
End Class
