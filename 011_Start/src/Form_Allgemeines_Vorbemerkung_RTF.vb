' Dialog for editing the Vorbemerkung text and its print flag. Loading copies both from
' VB_Allgemein into the controls, OK writes them back and closes, and Abbrechen closes without
' saving. Errors in either step appear in a message box instead of propagating.
Namespace Start
Public Class Form_Allgemeines_Vorbemerkung_RTF

    Private Sub Form_Allgemeines_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            TabStyle(VB_Version.Optik, Me.TabControl)
            Me.Text = "Vorbemerkung"
            Me.listLabelRTFControl1.Content = VB_Allgemein.Vorbemerkung
            Me.Check_Ausdruck.Value = VB_Allgemein.Vorbemerkung_Ausdruck
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Values are stored only here, so closing the form any other way discards edits.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            VB_Allgemein.Vorbemerkung = Me.listLabelRTFControl1.Content
            VB_Allgemein.Vorbemerkung_Ausdruck = Me.Check_Ausdruck.Value
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
