' Adds a list box field to the form's partial class.
Namespace Start
Partial Class Form_Zentrale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses on listBox1 receive its events.
    ''' </summary>
    Private WithEvents listBox1 As ListBox
End Class
End Namespace
