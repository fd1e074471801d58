Namespace Start
Partial Public Class Form_Zentrale

    ''' <summary>
    ''' The languages of My.Settings.Sprache.
    ''' </summary>
    Public Enum Sprachen
        Sprache_Deutsch = 1
        Sprache_Englisch = 2
        Sprache_Polnisch = 3
    End Enum

End Class
End Namespace
