' Computes and shows the results of a catalogue entry's formula and opens the entry's PDF from the
' catalogue folder. The formula routine substitutes bracketed variable names with results held in
' VB_Berechnungen, then hands the text to Formel_Berechnen. Mouse-move handlers keep exactly one
' of three arrow pictures visible at a time.
Imports combit.ListLabel27
Imports Infragistics.Win

Namespace Start
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form


#Region "Texte_Berechnung"
    Private Sub Text_Formel_Berechnen()
        If IsNumeric(Text_Formel.Text) = False Then
            Dim Z0 As String
            Dim Startwert As Integer
            Dim Variable_Tausch As String
            Z0 = Text_Formel.Text
            Startwert = 1
            ' Walks entries 1 through 500 in order, so a formula "[a]*2" with Variable "a" and
            ' Ergebnis "3" becomes "3*2" before evaluation.
            Do
                Variable_Tausch = Replace(Z0, "[" + VB_Berechnungen(Startwert).Variable + "]", VB_Berechnungen(Startwert).Ergebnis)
                Startwert = Startwert + 1
                Z0 = Variable_Tausch
            Loop Until Startwert > 500

            Text_Formel_Werte.Text = Variable_Tausch
            Text_Laenge.Text = Formel_Berechnen(Variable_Tausch)
        Else
            Text_Formel_Werte.Text = Text_Formel.Text
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If

        ' IsNumeric("") is False, so an empty formula first takes the substitution branch and is
        ' then reset here to "0".
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
    End Sub

#End Region

#Region "Bilder_Pfeile"

    ''' <summary>
    ''' Hovering over a symbol shows only its matching picture and hides the other two.
    ''' </summary>
    Private Sub Symbol_1_MouseMove(sender As Object, e As MouseEventArgs) Handles Symbol_1.MouseMove
        UltraPictureBox1.Visible = True
        UltraPictureBox2.Visible = False
        UltraPictureBox3.Visible = False
    End Sub

    Private Sub Symbol_2_MouseMove(sender As Object, e As MouseEventArgs) Handles Symbol_2.MouseMove
        UltraPictureBox1.Visible = False
        UltraPictureBox2.Visible = True
        UltraPictureBox3.Visible = False
    End Sub

    Private Sub Symbol_3_MouseMove(sender As Object, e As MouseEventArgs) Handles Symbol_3.MouseMove
        UltraPictureBox1.Visible = False
        UltraPictureBox2.Visible = False
        UltraPictureBox3.Visible = True
    End Sub
#End Region

    Private Sub PDFSymbol_Click(sender As System.Object, e As System.EventArgs) Handles PDFSymbol.Click
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim Text_Pfad As String
            ' For Verzeichnis "X" this resolves to the application directory plus
            ' \Katalog2019\DIN\X\X.pdf.
            Text_Pfad = My.Application.Info.DirectoryPath & "\Katalog2019\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & ".pdf"

            If System.IO.File.Exists(Text_Pfad) Then
                Using DatenausgabeForm As New Form_PDF(Text_Pfad)
                    DatenausgabeForm.ShowDialog()
                End Using
            Else
                MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), MsgBoxStyle.OkOnly, MySprache(My.Settings.Beschriftung_Dokumentenfehler))
            End If
        Catch ex As Exception
            ' Any failure while building the path or showing the viewer reports the same
            ' missing-PDF message.
            MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), MsgBoxStyle.OkOnly, MySprache(My.Settings.Beschriftung_Dokumentenfehler))
        End Try

        ' Sits after the Try block, so the wait cursor is reset on every path.
        Me.Cursor = Cursors.Default
    End Sub

End Class

End Namespace
