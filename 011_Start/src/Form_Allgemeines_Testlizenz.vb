' Edits the code stored under key Testlizenz in section Daten of the INI data file: loading shows
' it, and the button saves the text box, runs the central form's registration check, then closes.
Namespace Start
Public Class Form_Allgemeines_Testlizenz

    Private Sub Form_Testlizenz_Load(sender As Object, e As EventArgs) Handles Me.Load
        Modul_Version.GroupBoxStyle(Modul_Variablen.VB_Version.Optik, Group_Testlizenz)

        Group_Testlizenz.Text = "Testlizenz"
        Label_Lizenzcode.Text = "Lizenzcode"
        Button_OK.Text = "Speichern"

        Dim INI As New Modul_INI(Modul_Variablen.VB_Version.Datendatei)

        ' A missing key gives an empty string, so the box then starts empty.
        Dim Testlizenz As String = INI.ReadString("Daten", "Testlizenz", "")
        Text_Lizenzcode.Text = Testlizenz
    End Sub
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click

        Dim INI As New Modul_INI(Modul_Variablen.VB_Version.Datendatei)

        Dim Testlizenz As String = Text_Lizenzcode.Text
        INI.Write("Daten", "Testlizenz", Testlizenz)

        ' Called after the write, so the new value is already in the file.
        My.Forms.Form_Zentrale.Registrierung_Pruefen_2022()

        Me.Close()
    End Sub
End Class
End Namespace
