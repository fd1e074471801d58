Namespace My.Resources

    ''' <summary>
    ''' The resource manager of My.Resources. The project's resx with its pictures is not in the sources: a picture
    ''' the set lacks is given as a blank placeholder (so image-only buttons keep their size); other kinds stay Nothing.
    ''' </summary>
    Friend Class Platzhalter_Ressourcen
        Inherits Global.System.Resources.ResourceManager

        Public Sub New(Name As String, Assembly As Global.System.Reflection.Assembly)
            MyBase.New(Name, Assembly)
        End Sub

        Public Overrides Function GetObject(name As String, culture As Global.System.Globalization.CultureInfo) As Object
            Dim Wert As Object = MyBase.GetObject(name, culture)
            If Wert IsNot Nothing Then Return Wert
            Dim Eigenschaft = GetType(Resources).GetProperty(name, Global.System.Reflection.BindingFlags.Static Or Global.System.Reflection.BindingFlags.NonPublic Or Global.System.Reflection.BindingFlags.Public)
            If Eigenschaft Is Nothing OrElse Eigenschaft.PropertyType IsNot GetType(Global.System.Drawing.Bitmap) Then Return Nothing
            Dim Bild As New Global.System.Drawing.Bitmap(32, 32)
            Using g As Global.System.Drawing.Graphics = Global.System.Drawing.Graphics.FromImage(Bild)
                g.Clear(Global.System.Drawing.Color.White)
                g.DrawRectangle(Global.System.Drawing.Pens.Gray, 0, 0, 31, 31)
            End Using
            Return Bild
        End Function

    End Class

End Namespace
