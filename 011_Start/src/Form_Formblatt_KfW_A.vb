' Adds no members; size, title and disposal come from the designer partial class.
Namespace Start
    Public Class Form_Formblatt_KfW_A

    End Class
End Namespace
