' Provides a dialog that edits the boundary-condition settings held in VB_Randbedingungen, with a
' different set of choices depending on VB_Version.HerstellerNummer. The constructor fills the
' combo boxes, sets the localized captions and adjusts the layout. The Load handler then copies
' the stored values into the controls by matching each combo item's item data, so the constructor
' has to fill the items before Load runs. Button_OK writes the control values back into
' VB_Randbedingungen and closes the form, while Button_Abbrechen closes it without writing
' anything.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Namespace Start
Public Class Form_Allgemeines_Randbedingungen_Beiblatt_2

    Public Sub New()
        InitializeComponent()
        Try
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            TabStyle(VB_Version.Optik, TabControl)
            GroupBoxStyle(VB_Version.Optik, Group_Allgemein)
            ' The item lists depend on the number: 16 gets one entry per combo, 17 to 19 get two
            ' "Was" entries and no "Wie" entries, and every other number gets three entries in
            ' each combo. In all of these lists the item data equals the list index, so index 2
            ' stores 2.
            Select Case VB_Version.HerstellerNummer
                Case 16
                    Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_1))
                    VB6.SetItemData(Combo_Was_Ausdruck, 0, 0)

                    Combo_Wie_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Wie_1))
                    VB6.SetItemData(Combo_Wie_Ausdruck, 0, 0)
                Case 17 To 19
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

                    ' This default stays in place when Load finds no stored Ausdruck_Wie among the
                    ' item data 0 to 2.
                    Combo_Wie_Ausdruck.SelectedIndex = 1
            End Select

            ' Here the item data is the variant count, not the index: index 0 holds 1 and index 3
            ' holds 4. Load and Button_OK both work through this item data.
            Auswahl_Varianten_Anzahl.Items.Add("1")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 0, 1)
            Auswahl_Varianten_Anzahl.Items.Add("2")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 1, 2)
            Auswahl_Varianten_Anzahl.Items.Add("3")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 2, 3)
            Auswahl_Varianten_Anzahl.Items.Add("4")
            VB6.SetItemData(Auswahl_Varianten_Anzahl, 3, 4)

            Me.Text = MySprache(My.Settings.Beschriftung_Firmendaten)
            TabControl.Tabs("Allgemein").Text = MySprache(My.Settings.Beschriftung_Allgemein)

            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Allgemein)
            Group_Varianten.Text = MySprache(My.Settings.Beschriftung_Varianten)
            Label_Umfassungsflaeche.Text = MySprache(My.Settings.Beschriftung_Umfassungsflaeche)
            Label_Varianten_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Varianten_Anzahl.Text = MySprache(My.Settings.Beschriftung_Anzahl_Varianten)

            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

            ' For 17 to 19 the variant group and the "Wie" row are hidden and the "Was" label gets
            ' a calculation-type caption. The area row moves up by 30, and the general group grows
            ' by 110.
            Select Case VB_Version.HerstellerNummer
                Case 17 To 19
                    Group_Varianten.Visible = False
                    Label_Was_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Art_Berechnung)
                    Label_Wie_Ausdruck.Visible = False
                    Combo_Wie_Ausdruck.Visible = False
                    With Label_Umfassungsflaeche
                        .Top -= 30
                    End With
                    With Text_Umfassungsflaeche
                        .Top -= 30
                    End With
                    With Label_Umfassungsflaeche_Einheit
                        .Top -= 30
                    End With
                    With Group_Allgemein
                        .Height += 110
                    End With
                Case Else
                    Group_Varianten.Visible = True
                    Label_Was_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Was)
                    Label_Wie_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Wie)
            End Select


        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the stored settings into the controls. Each combo is searched for the item whose item
    ''' data equals the stored value. If no item matches, the selection set in the constructor stays
    ''' as it is.
    ''' </summary>
    Private Sub Form_Allgemeines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With VB_Randbedingungen
                Select Case VB_Version.HerstellerNummer
                    ' For 16 both combos are locked to their single entry, so Button_OK always
                    ' writes 0 for Ausdruck_Was and Ausdruck_Wie.
                    Case 16
                        Combo_Wie_Ausdruck.SelectedIndex = 0
                        Combo_Wie_Ausdruck.Enabled = False

                        Combo_Was_Ausdruck.SelectedIndex = 0
                        Combo_Was_Ausdruck.Enabled = False
                    Case 17 To 19
                        Dim i As Single
                        For i = 0 To Combo_Was_Ausdruck.Items.Count - 1
                            ' For 17 to 19 the "Was" combo shows Gleichwertigkeit_Art rather than
                            ' Ausdruck_Was.
                            If VB6.GetItemData(Combo_Was_Ausdruck, i) = .Gleichwertigkeit_Art Then
                                Combo_Was_Ausdruck.SelectedIndex = i
                            End If
                        Next i
                    Case Else
                        Dim i As Single
                        For i = 0 To Combo_Wie_Ausdruck.Items.Count - 1
                            If VB6.GetItemData(Combo_Wie_Ausdruck, i) = .Ausdruck_Wie Then
                                Combo_Wie_Ausdruck.SelectedIndex = i
                            End If
                        Next i
                        Dim u As Single
                        For u = 0 To Combo_Was_Ausdruck.Items.Count - 1
                            If VB6.GetItemData(Combo_Was_Ausdruck, u) = .Ausdruck_Was Then
                                Combo_Was_Ausdruck.SelectedIndex = u
                            End If
                        Next u
                End Select

                ' The numeric area value is implicitly converted to text for display.
                Text_Umfassungsflaeche.Text = .Umfassungsflaeche

                ' Setting the check value here can raise ValueChanged, which enables or disables
                ' the variant controls to match. When the box is unchecked, that handler also
                ' selects index 0 before the loop below runs.
                Check_Varianten_Aktiv.Value = .Varianten_Aktiv
                Dim k As Single
                ' For example, a stored Varianten_Anzahl of 3 matches the item data at index 2, so
                ' that item is selected.
                For k = 0 To Auswahl_Varianten_Anzahl.Items.Count - 1
                    If VB6.GetItemData(Auswahl_Varianten_Anzahl, k) = .Varianten_Anzahl Then
                        Auswahl_Varianten_Anzahl.SelectedIndex = k
                    End If
                Next k
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub

    Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the controls back into VB_Randbedingungen. A combo with no selection (SelectedIndex
    ''' -1) leaves its stored value unchanged.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Try
            With VB_Randbedingungen
                Select Case VB_Version.HerstellerNummer
                    ' For 17 to 19 the "Was" choice is stored in Gleichwertigkeit_Art, and
                    ' Ausdruck_Was and Ausdruck_Wie are reset to 0.
                    Case 17 To 19
                        If Combo_Was_Ausdruck.SelectedIndex >= 0 Then .Gleichwertigkeit_Art = VB6.GetItemData(Combo_Was_Ausdruck, Combo_Was_Ausdruck.SelectedIndex)
                        .Ausdruck_Was = 0
                        .Ausdruck_Wie = 0
                    Case Else
                        If Combo_Was_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Was = VB6.GetItemData(Combo_Was_Ausdruck, Combo_Was_Ausdruck.SelectedIndex)
                        If Combo_Wie_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Wie = VB6.GetItemData(Combo_Wie_Ausdruck, Combo_Wie_Ausdruck.SelectedIndex)
                End Select

                ' This conversion throws if the text is not a number. The "Was" and "Wie" values
                ' above are already written by then, the catch shows the message, and the fields
                ' below are not written. Text_Flaeche_LostFocus replaces non-numeric text with 0
                ' when focus leaves the box.
                .Umfassungsflaeche = CType(Text_Umfassungsflaeche.Text, Single)

                .Varianten_Aktiv = Check_Varianten_Aktiv.Value
                If Auswahl_Varianten_Anzahl.SelectedIndex >= 0 Then .Varianten_Anzahl = VB6.GetItemData(Auswahl_Varianten_Anzahl, Auswahl_Varianten_Anzahl.SelectedIndex)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
        ' The form closes in every case, including after an exception has been reported.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Enables the variant count only while variants are active.
    ''' </summary>
    Private Sub Check_Varianten_Aktiv_ValueChanged(sender As Object, e As EventArgs) Handles Check_Varianten_Aktiv.ValueChanged
        Select Case Check_Varianten_Aktiv.Value
            Case True
                Label_Varianten_Anzahl.Enabled = True
                Auswahl_Varianten_Anzahl.Enabled = True
            Case False
                Label_Varianten_Anzahl.Enabled = False
                Auswahl_Varianten_Anzahl.Enabled = False
                ' When variants are turned off, the count falls back to index 0, whose item data
                ' is 1, so Button_OK then stores Varianten_Anzahl = 1.
                Auswahl_Varianten_Anzahl.SelectedIndex = 0
        End Select
    End Sub
    ''' <summary>
    ''' If the text is not numeric, it is replaced with 0 and the box is selected again, so the
    ''' value Button_OK later converts is normally numeric.
    ''' </summary>
    Private Sub Text_Flaeche_LostFocus(sender As Object, e As EventArgs) Handles Text_Umfassungsflaeche.LostFocus
        Try
            If Not (IsNumeric(sender.Text)) Then
                sender.text = 0
                sender.select()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the whole content on entry, so typing replaces the old value.
    ''' </summary>
    Private Sub Text_Enter(sender As Object, e As EventArgs) Handles Text_Umfassungsflaeche.Enter
        Try
            Text_Markieren(sender)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the text from position 0 through its full length through late binding on sender. Any
    ''' control without Select or Text raises an error, which is shown in a message box.
    ''' </summary>
    Private Sub Text_Markieren(sender As Object)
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
