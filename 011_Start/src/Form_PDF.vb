Imports System.IO

Namespace Start
''' <summary>
''' Shows a PDF file (the manual, a print result): its name, size and pages, and opens it in the PDF viewer of the
''' desktop, the program having no viewer of its own.
''' </summary>
Public Class Form_PDF
    Inherits System.Windows.Forms.Form

    Private ReadOnly Datei As String
    Private ReadOnly Label_Datei As New Label
    Private ReadOnly Button_Oeffnen As New Button
    Private ReadOnly Button_Schliessen As New Button

    Public Sub New(ByVal Dateiname As String)
        Datei = Dateiname
        Text = Path.GetFileName(Dateiname)
        ClientSize = New Size(520, 140)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        BackColor = FormHintergrundFarbe(VB_Version.Optik)

        Label_Datei.SetBounds(12, 12, 496, 70)
        Button_Oeffnen.SetBounds(296, 96, 100, 28)
        Button_Schliessen.SetBounds(408, 96, 100, 28)
        Button_Oeffnen.Text = "Öffnen"
        Button_Schliessen.Text = "OK"
        Button_Schliessen.DialogResult = DialogResult.OK
        AcceptButton = Button_Schliessen
        Controls.AddRange(New Control() {Label_Datei, Button_Oeffnen, Button_Schliessen})

        If File.Exists(Dateiname) Then
            Label_Datei.Text = Dateiname & vbNewLine & Format(New FileInfo(Dateiname).Length / 1024, "0.0") & " KB, " & Seitenzahl(Dateiname) & " Seite(n)"
        Else
            Label_Datei.Text = Dateiname & vbNewLine & "Die Datei ist nicht vorhanden."
            Button_Oeffnen.Enabled = False
        End If
        AddHandler Button_Oeffnen.Click, AddressOf Oeffnen
    End Sub

    ''' <summary>
    ''' Counts the page objects of the file ("/Type /Page", not "/Pages").
    ''' </summary>
    Private Shared Function Seitenzahl(ByVal Dateiname As String) As Integer
        Try
            Dim Inhalt As String = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Dateiname))
            Return System.Text.RegularExpressions.Regex.Matches(Inhalt, "/Type\s*/Page(?![s\w])").Count
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Sub Oeffnen(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Process.Start(New ProcessStartInfo(Datei) With {.UseShellExecute = True})
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
        End Try
    End Sub

End Class
End Namespace
