' Stand-in for the HTML engine behind System.Windows.Forms.WebBrowser, which Mono does not have (its WebBrowser
' gives Document as Nothing). It keeps the HTML given to Document.Body.InnerHtml, gives it back unchanged and
' shows it as plain text, one table row a line.
Imports System.Text.RegularExpressions

Namespace Start
Public Class WebBrowser
    Inherits Label

    Public Property Url As Uri
    Public Property ScrollBarsEnabled As Boolean
    Public ReadOnly Property Document As New HtmlDokument(Me)

    ''' <summary>Only about:blank is asked for: it empties the page.</summary>
    Public Sub Navigate(ByVal Adresse As String)
        Url = New Uri(Adresse)
        Document.Body.InnerHtml = ""
    End Sub

    Public Class HtmlDokument
        Public ReadOnly Property Body As HtmlKoerper

        Public Sub New(ByVal Anzeige As WebBrowser)
            Body = New HtmlKoerper(Anzeige)
        End Sub
    End Class

    Public Class HtmlKoerper
        Private ReadOnly Anzeige As WebBrowser
        Private Html As String = ""

        Public Sub New(ByVal Anzeige As WebBrowser)
            Me.Anzeige = Anzeige
        End Sub

        Public Property InnerHtml As String
            Get
                Return Html
            End Get
            Set(ByVal Wert As String)
                Html = Wert
                Dim Text As String = Regex.Replace(Regex.Replace(Wert, "\s+", " "), "</tr>", vbCrLf, RegexOptions.IgnoreCase)
                Anzeige.Text = Regex.Replace(Net.WebUtility.HtmlDecode(Regex.Replace(Text, "<[^>]+>", " ")), " {2,}", " ")
            End Set
        End Property
    End Class
End Class
End Namespace
