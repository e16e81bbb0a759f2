' Stand-in for the X5 component LorveLio.clsHMandantenDaten (the client data handler). The program
' only creates it, so it has no members.
<ProgId("LorveLio.clsHMandantenDaten")>
Public Class clsHMandantenDaten
End Class
