Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

End Class
End Namespace
