' Edits one psi-value entry from a thermal bridge's 2D calculation list. The constructor turns the
' two GUIDs into array indices, and Load copies that entry's name, psi value, length and length
' formula into the text boxes. Saving writes them back into the shared VB_Waermebruecke array and
' closes the form. The length box is always recomputed from the formula box, and closing without
' saving leaves the stored entry unchanged.
Namespace Start
Public Class Form_Waermebruecke_L2D_Detail

    Dim Form_Guid As String
    Dim Form_Guid_Nr As Integer

    Dim Form_Guid_L2D As String
    Dim Form_Guid_L2D_Nr As Integer

    Sub New(GUID As String, GUID_L2D As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Try
            FormHintergrundFarbe(VB_Version.Optik, Me)
            GroupBoxStyle(VB_Version.Optik, Group_Psi_Wert)

            Form_Guid = GUID
            Form_Guid_L2D = GUID_L2D

            ' Ermitteln der aktuellen Nummer

            For i = 0 To 200
                With VB_Waermebruecke(i)
                    If .GUID = Form_Guid Then
                        Form_Guid_Nr = i
                    End If
                End With
            Next

            ' Uses the same lookup inside the bridge just found, over slots 0 to 10, with the same
            ' last-match and default-0 behaviour.
            For i = 0 To 10
                With VB_Waermebruecke(Form_Guid_Nr).L2dCalculation.l2dPsiCalcList(i)
                    If .GUID = Form_Guid_L2D Then
                        Form_Guid_L2D_Nr = i
                    End If
                End With
            Next

            Me.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Group_Psi_Wert.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)

            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Psi_Wert.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            With VB_Waermebruecke(Form_Guid_Nr).L2dCalculation.l2dPsiCalcList(Form_Guid_L2D_Nr)

                Text_Name.Text = .Name
                Text_Psi_Wert.Text = .PsiValue
                Text_Laenge.Text = .Laenge
                Text_Formel.Text = .Laenge_Formel

                Text_Formel_Berechnen()

                Text_Name.Select()
                ' The timer stops itself on its first tick and does nothing else.
                Timer1.Start()

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Try
            Timer1.Stop()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click

        Try
            ' An empty name blocks saving, puts focus back on the name box and writes nothing.
            If Text_Name.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Bezeichnung))
                Text_Name.Select()
                Exit Sub
            End If

            With VB_Waermebruecke(Form_Guid_Nr).L2dCalculation.l2dPsiCalcList(Form_Guid_L2D_Nr)

                .Name = Text_Name.Text
                .PsiValue = Text_Psi_Wert.Text
                .Laenge = Text_Laenge.Text
                .Laenge_Formel = Text_Formel.Text

                Me.Close()

            End With

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputing when focus leaves keeps the length and the substituted formula in step with what
    ''' was typed.
    ''' </summary>
    Private Sub Text_Formel_LostFocus(sender As Object, e As EventArgs) Handles Text_Formel.LostFocus
        Call Text_Formel_Berechnen()
    End Sub

    Private Sub Text_Formel_Berechnen()

        ' Non-numeric text is treated as a formula, and each placeholder [Variable] from
        ' calculation entries 1 to 500 is replaced by that entry's result. For example, "[A]*2"
        ' with A's result 3 becomes "3*2", which Formel_Berechnen evaluates into the length.
        If IsNumeric(Text_Formel.Text) = False Then
            Dim Berechnung_Formel As String = Text_Formel.Text
            For i = 1 To 500
                Berechnung_Formel = Replace(Berechnung_Formel, "[" + VB_Berechnungen(i).Variable + "]", VB_Berechnungen(i).Ergebnis)
            Next
            Text_Formel_Werte.Text = Berechnung_Formel
            Text_Laenge.Text = Formel_Berechnen(Berechnung_Formel)
        Else
            Text_Formel_Werte.Text = Text_Formel.Text
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If

        ' Empty text first goes through the formula branch and is then reset here, so both formula
        ' boxes show 0 and the length shows 0 to two decimals.
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If

    End Sub

End Class
End Namespace
