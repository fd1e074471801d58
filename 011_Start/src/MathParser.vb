' Declares an empty class whose parameterless constructor does nothing.
Namespace Start
Public Class MathParser

    Public Sub New()

    End Sub

End Class
End Namespace
