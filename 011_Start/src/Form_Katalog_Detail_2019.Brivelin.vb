Namespace Start
Partial Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

End Class
End Namespace
