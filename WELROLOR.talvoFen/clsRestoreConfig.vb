''' <summary>
''' Einstellungen der Rücksicherung: Zugang zum Datenbankserver und die zurückzusichernden Sicherungssätze
''' </summary>
Public Class clsRestoreConfig
    Public Property DBServer As String = ""
    Public Property DBUser As String = ""
    Public Property DBPasswort As String = ""
    Public ReadOnly Property FilesToRestore As New List(Of clsSicherungsSatzConfig)
End Class
