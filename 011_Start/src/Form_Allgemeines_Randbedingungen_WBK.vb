' A settings dialog that shows the values held in VB_Randbedingungen and writes the edited values
' back into it. The constructor fills the combo boxes and sets the localized captions, and each
' item's item data holds the code stored in VB_Randbedingungen. Load then selects the item whose
' item data matches each stored value, and OK copies the selections back.
' VB_Version.HerstellerNummer picks the layout: 16 locks both expression combos to one disabled
' entry, 17 to 19 hide the second combo and the variants group, and every other number shows all
' three choices.
Option Explicit On
Imports Start.Modul_Sprache
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Public Class Form_Allgemeines_Randbedingungen_WBK

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            TabStyle(VB_Version.Optik, TabControl)
            GroupBoxStyle(VB_Version.Optik, Group_Allgemein)
            ' For every item added here the item data equals its index, so an index and its stored
            ' code are the same number. For 16 the Wie combo has one entry, and for 17 to 19 it
            ' has none because it is hidden further down.
            Select Case VB_Version.HerstellerNummer
                Case 16
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_1))
                    VB6.SetItemData(Combo_Was_Ausdruck, 0, 0)
                    Combo_Wie_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Wie_1))
                    VB6.SetItemData(Combo_Wie_Ausdruck, 0, 0)
                Case 17, 18, 19
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_4))
                    VB6.SetItemData(Combo_Was_Ausdruck, 0, 0)
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_5))
                    VB6.SetItemData(Combo_Was_Ausdruck, 1, 1)
                Case Else
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_1))
                    VB6.SetItemData(Combo_Was_Ausdruck, 0, 0)
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_2))
                    VB6.SetItemData(Combo_Was_Ausdruck, 1, 1)
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_3))
                    VB6.SetItemData(Combo_Was_Ausdruck, 2, 2)

                    Combo_Wie_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Wie_1))
                    VB6.SetItemData(Combo_Wie_Ausdruck, 0, 0)
                    Combo_Wie_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Wie_2))
                    VB6.SetItemData(Combo_Wie_Ausdruck, 1, 1)
                    Combo_Wie_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Wie_3))
                    VB6.SetItemData(Combo_Wie_Ausdruck, 2, 2)
                    ' This selection is only a fallback. Load replaces it when a Wie item matches
                    ' the stored Ausdruck_Wie.
                    Combo_Wie_Ausdruck.SelectedIndex = 1
            End Select

            ' Here the item data is the count itself, not the index, so a stored Varianten_Anzahl
            ' of 3 selects index 2.
            Auswahl_Varianten_Anzahl.Items.Add("1")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 0, 1)
            Auswahl_Varianten_Anzahl.Items.Add("2")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 1, 2)
            Auswahl_Varianten_Anzahl.Items.Add("3")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 2, 3)
            Auswahl_Varianten_Anzahl.Items.Add("4")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 3, 4)

            'Beschriftung
            Me.Text = MySprache(My.Settings.Beschriftung_Firmendaten)

            TabControl.Tabs("Allgemein").Text = MySprache(My.Settings.Beschriftung_Allgemein)

            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Allgemein)
            Group_Varianten.Text = MySprache(My.Settings.Beschriftung_Varianten)

            Label_Umfassungsflaeche.Text = MySprache(My.Settings.Beschriftung_Umfassungsflaeche)
            Label_Varianten_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Varianten_Anzahl.Text = MySprache(My.Settings.Beschriftung_Anzahl_Varianten)

            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

            ' The cases here must match the first Select Case. For 17 to 19 the area fields move
            ' up 30 to fill the space of the hidden Wie row.
            Select Case VB_Version.HerstellerNummer
                Case 17, 18, 19
                    Group_Varianten.Visible = False
                    Label_Was_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Art_Berechnung)
                    Label_Wie_Ausdruck.Visible = False
                    Combo_Wie_Ausdruck.Visible = False
                    Label_Umfassungsflaeche.Top -= 30
                    Text_Umfassungsflaeche.Top -= 30
                    Label_Umfassungsflaeche_Einheit.Top -= 30
                    Group_Allgemein.Height += 110
                Case Else
                    Group_Varianten.Visible = True
                    Label_Was_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Was)
                    Label_Wie_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Wie)
            End Select

        Catch ex As Exception
            ' An exception skips the rest of the setup, so the captions and layout after the
            ' failing line stay as the designer left them.
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try

    End Sub

    Private Sub Form_Allgemeines_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim i As Single

            With VB_Randbedingungen

                ' Case 16 ignores the stored expression values and always shows the first entry.
                Select Case VB_Version.HerstellerNummer
                    Case 16
                        Combo_Wie_Ausdruck.SelectedIndex = 0
                        Combo_Wie_Ausdruck.Enabled = False
                        Combo_Was_Ausdruck.SelectedIndex = 0
                        Combo_Was_Ausdruck.Enabled = False
                    Case 17, 18, 19
                        ' A linear search by item data. If no item matches, the selection stays as
                        ' the constructor left it, which is -1 for the Was combo.
                        For i = 0 To Combo_Was_Ausdruck.Items.Count - 1
                            If VB6.GetItemData(Combo_Was_Ausdruck, i) = .Gleichwertigkeit_Art Then
                                Combo_Was_Ausdruck.SelectedIndex = i
                            End If
                        Next

                    Case Else
                        For i = 0 To Combo_Wie_Ausdruck.Items.Count - 1
                            If VB6.GetItemData(Combo_Wie_Ausdruck, i) = .Ausdruck_Wie Then
                                Combo_Wie_Ausdruck.SelectedIndex = i
                            End If
                        Next
                        For i = 0 To Combo_Was_Ausdruck.Items.Count - 1
                            If VB6.GetItemData(Combo_Was_Ausdruck, i) = .Ausdruck_Was Then
                                Combo_Was_Ausdruck.SelectedIndex = i
                            End If
                        Next

                End Select

                Text_Umfassungsflaeche.Text = CStr(.Umfassungsflaeche)

                ' Setting Value raises Check_Varianten_Aktiv_ValueChanged, which resets the count
                ' selection to index 0 when the value is False. The loop below must run after this
                ' line so that the stored count replaces that reset.
                Check_Varianten_Aktiv.Value = .Varianten_Aktiv


                For i = 0 To Auswahl_Varianten_Anzahl.Items.Count - 1
                    If VB6.GetItemData(Auswahl_Varianten_Anzahl, i) = .Varianten_Anzahl Then
                        Auswahl_Varianten_Anzahl.SelectedIndex = i
                    End If
                Next

            End With

        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the dialog without writing anything back to VB_Randbedingungen.
    ''' </summary>
    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button_Abbrechen.Click

        Me.Close()

    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click

        Try

            With VB_Randbedingungen
                Select Case VB_Version.HerstellerNummer
                    ' In this branch only Gleichwertigkeit_Art is taken from the Was combo, and
                    ' both expression codes are cleared to 0.
                    Case 17, 18, 19
                        If Combo_Was_Ausdruck.SelectedIndex >= 0 Then .Gleichwertigkeit_Art = VB6.GetItemData(Combo_Was_Ausdruck, Combo_Was_Ausdruck.SelectedIndex)
                        .Ausdruck_Was = 0
                        .Ausdruck_Wie = 0

                    Case Else
                        ' A combo with no selection (index -1) leaves the stored value unchanged.
                        If Combo_Was_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Was = VB6.GetItemData(Combo_Was_Ausdruck, Combo_Was_Ausdruck.SelectedIndex)
                        If Combo_Wie_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Wie = VB6.GetItemData(Combo_Wie_Ausdruck, Combo_Wie_Ausdruck.SelectedIndex)

                End Select

                ' CSng throws on text it cannot convert. The Catch then skips the variant fields,
                ' while the values already assigned above stay written.
                .Umfassungsflaeche = CSng(Text_Umfassungsflaeche.Text)
                .Varianten_Aktiv = Check_Varianten_Aktiv.Value
                If Auswahl_Varianten_Anzahl.SelectedIndex >= 0 Then .Varianten_Anzahl = VB6.GetItemData(Auswahl_Varianten_Anzahl, Auswahl_Varianten_Anzahl.SelectedIndex)

            End With

        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try

        ' The dialog closes even after an error, so a failed save is only reported by the message
        ' box.
        Me.Close()

    End Sub

    Private Sub Check_Varianten_Aktiv_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_Varianten_Aktiv.ValueChanged

        ' Turning variants off disables the count choice and sets it back to the first entry, a
        ' count of 1.
        Select Case Check_Varianten_Aktiv.Value

            Case True

                Label_Varianten_Anzahl.Enabled = True
                Auswahl_Varianten_Anzahl.Enabled = True

            Case Else

                Label_Varianten_Anzahl.Enabled = False
                Auswahl_Varianten_Anzahl.Enabled = False
                Auswahl_Varianten_Anzahl.SelectedIndex = 0

        End Select

    End Sub

    ''' <summary>
    ''' sender is used late bound, so it works for any control with Text and Select. Non-numeric
    ''' text is replaced by 0 and the field is reselected.
    ''' </summary>
    Private Sub Text_Flaeche_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Umfassungsflaeche.LostFocus

        Try

            If Not IsNumeric(sender.Text) Then
                sender.text = 0
                sender.select()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Text_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Umfassungsflaeche.Enter

        Try
            Text_Markieren(sender)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the whole text so that typing replaces the old value. If sender has no Select or
    ''' Text member, the late-bound call throws and the message box shows the error.
    ''' </summary>
    Private Sub Text_Markieren(ByVal sender As Object)

        Try

            With sender
                .Select(0, .Text.Length)
            End With


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
End Namespace
