' Loads Version.txt from the application directory into a text box, using the system default
' encoding, after applying the VB_Version.Optik background. Errors are swallowed silently, and OK
' closes the form.
Namespace Start
Public Class Form_Allgemeines_Versionsinfo

    Private Sub Form_Versionsinfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try


            FormHintergrundFarbe(VB_Version.Optik, Me)

            Dim sReader As New IO.StreamReader(My.Application.Info.DirectoryPath + "\Version.txt", System.Text.Encoding.Default)
            TextBox_Version.Text = sReader.ReadToEnd()
            sReader.Close()


        Catch ex As Exception
        End Try

    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub


End Class
End Namespace
