' Part of a Windows form class that holds one page slider control.
Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods of this class handle its events through Handles clauses.
    ''' </summary>
    Private WithEvents PageSlider1 As DevComponents.DotNetBar.Controls.PageSlider
End Class
End Namespace
