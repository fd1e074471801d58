Namespace Start
Partial Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

End Class
End Namespace
