' Edits the rich-text Vorbemerkung held in VB_Allgemein together with its print flag. Load copies
' both into the controls and localizes the captions. OK writes them back before closing, while
' Abbrechen closes without saving, so the shared values change only on OK.
Namespace Start
Public Class Form_Allgemeines_Vorbemerkung

    Private Sub Form_Allgemeines_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            '------------------------------------------------------------
            Me.BackColor = FormHintergrundFarbe((VB_Version.Optik))
            TabStyle(VB_Version.Optik, TabControl)

            Me.Text = "Vorbemerkung"
            TextBox_Vorbemerkung.Rtf = VB_Allgemein.Vorbemerkung
            Check_Ausdruck.Value = VB_Allgemein.Vorbemerkung_Ausdruck

            '6252
            Me.Text = MySprache(My.Settings.Beschriftung_Vorbemerkung)
            TabControl.Tabs("Vorbemerkung").Text = MySprache(My.Settings.Beschriftung_Vorbemerkung)
            Label_Vorbemerkung_drucken.Text = MySprache(My.Settings.Beschriftung_Vorbemerkung_drucken)



            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Try
            ' Stored as RTF, so formatting survives the round trip with Load.
            VB_Allgemein.Vorbemerkung = TextBox_Vorbemerkung.Rtf
            VB_Allgemein.Vorbemerkung_Ausdruck = Check_Ausdruck.Value
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
