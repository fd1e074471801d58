' Declares an empty class in the Start namespace.
Namespace Start
Public Class CalcData

End Class
End Namespace
