' Declares the partial application class with a parameterless constructor that does nothing.
Namespace My
    Partial Friend Class MyApplication

        Public Sub New()
        End Sub
    End Class
End Namespace
