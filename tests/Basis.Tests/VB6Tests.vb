Imports WELROLOR.Tools

Public Class VB6Tests
    <Fact>
    Public Sub IsNumericFolgtDenRegelnSeinesKommentars()
        ' Accepted are digits with at most one comma and an optional leading minus; a trailing
        ' comma or minus, a lone minus, letters, an empty string and Nothing fail.
        Assert.True(clsVB6.IsNumeric("123"))
        Assert.True(clsVB6.IsNumeric("1,5"))
        Assert.True(clsVB6.IsNumeric("-5"))
        Assert.False(clsVB6.IsNumeric("1,"))
        Assert.False(clsVB6.IsNumeric("5-"))
        Assert.False(clsVB6.IsNumeric("-"))
        Assert.False(clsVB6.IsNumeric("12a"))
        Assert.False(clsVB6.IsNumeric("1-2"))
        Assert.False(clsVB6.IsNumeric("1,2,3"))
        Assert.False(clsVB6.IsNumeric(""))
        Assert.False(clsVB6.IsNumeric(Nothing))
    End Sub
End Class
