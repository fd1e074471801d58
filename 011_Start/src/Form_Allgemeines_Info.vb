' Shows the program name and version number from VB_Version when loading, then closes on the first
' Timer1 tick or a click on the form.
Namespace Start
Public Class Form_Allgemeines_Info
    Private Sub Form_Start_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label.Text = VB_Version.Versionsnummer
        Label_Programm.Text = VB_Version.Programmname
        Timer1.Start() 'starte den Timer
    End Sub


    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick, Me.Click
        Timer1.Stop()
        Close()
    End Sub
End Class
End Namespace
