' Splash-style form: loading puts the version number in the label and starts Timer1, and the first
' tick or a click on the form closes it.
Namespace Start
Public Class Form_Allgemeines_Start

    Private Sub Form_Start_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Label.Text = Modul_Variablen.VB_Version.Versionsnummer

        Timer1.Start()

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick, Me.Click
        Me.Close()
    End Sub

    Private Sub Form_Allgemeines_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case Asc(e.KeyChar)
            ' Enter (carriage return, code 13) stays unhandled; every other character is marked
            ' handled.
            Case 13
            Case Else
                e.Handled = True
        End Select
    End Sub
End Class
End Namespace
