Namespace Start
Partial Public Class Form_Drucken

    ''' <summary>
    ''' The licence text handed to the report engine. This build carries no licence for it, so the engine runs
    ''' unlicensed.
    ''' </summary>
    Private Function LicensingInfo() As String
        Return ""
    End Function

End Class
End Namespace
