Namespace Start
''' <summary>
''' Shared definitions for the thermal bridges.
''' </summary>
Module Modul_Waermebruecken

    ''' <summary>
    ''' How the equivalence of a thermal bridge is shown (VarRandbedingungen.Gleichwertigkeit_Art; 0, the reset
    ''' value, means no proof).
    ''' </summary>
    Public Enum VerfahrenGleichwertigkeitArt
        keinGleichwertigkeitsnachweis = 0
        Warke_GWN = 1
        Warke_vereinfacht = 2
    End Enum

End Module
End Namespace
