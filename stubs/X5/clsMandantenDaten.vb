' Stand-in for the X5 component LorveLio.clsMandantenDaten: the data of one X5 client ("Mandant").
<ProgId("LorveLio.clsMandantenDaten")>
Public Class clsMandantenDaten
    Public Property MandantenName As String = ""
    Public Property MandantenID As Integer
    Public Property DBName As String = ""
    Public Property DBServerName As String = ""
    Public Property DBUser As String = ""
    Public Property DBPassword As String = ""
    Public Property DBPath As String = ""
End Class
