
''' <summary>
''' Rechenhelfer: lesbare Größenangaben (z. B. "1,5 MB").
''' </summary>
<CategoryAttribute("Allgemeine Berechnungen")> _
<DescriptionAttribute("Helfer für Berechnungen")> _
Public Class clsMath
    ''' <summary>
    ''' Welcher Einheitenvorsatz verwendet wird; Automatisch wählt den größten, bei dem der Wert noch mindestens 1 ist.
    ''' </summary>
    Public Enum eUmwandlungspraefix
        Automatisch = 0
    End Enum

    ''' <summary>
    ''' Erstellt aus einer Byte-Anzahl einen lesbaren Wert mit Einheit (Byte, KB, MB, ...), auf 2 Stellen gerundet.
    ''' </summary>
    ''' <param name="size">Anzahl Bytes</param>
    ''' <param name="Basis">Teiler je Einheit (1024 oder 1000)</param>
    ''' <param name="Praefix">Einheitenvorsatz</param>
    Public Shared Function GetReadableSize(ByVal size As Double, Optional ByVal Basis As Integer = 1024, Optional ByVal Praefix As eUmwandlungspraefix = eUmwandlungspraefix.Automatisch) As String
        Dim Einheiten() As String = {"Byte", "KB", "MB", "GB", "TB", "PB", "EB"}
        Dim Einheit As Integer = 0
        Dim dblSize As Double = size
        Do While Math.Abs(dblSize) >= Basis AndAlso Einheit < Einheiten.Length - 1
            dblSize /= Basis
            Einheit += 1
        Loop
        Return Math.Round(dblSize, 2).ToString & " " & Einheiten(Einheit)
    End Function
End Class
