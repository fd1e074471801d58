' Shows and edits one thermal-bridge entry of the shared VB_Waermebruecke table in a catalog
' detail dialog. The constructor must run first: it finds the entry's slot by GUID into
' Form_Guid_Nr, fills the calculation-type combo and localizes captions through MySprache, and
' shows the variants tab according to VB_Randbedingungen. Form_Load then copies that slot's fields
' into the controls, selects the combo item matching its CalcType and finally calls Daten_Laden.
' Cancelling frees the slot when no length was entered. Errors in each step are caught and shown
' in a message box instead of propagating.
Imports Microsoft.VisualBasic.Compatibility

Namespace Start
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts False; nothing in this part of the class changes it.
    ''' </summary>
    Dim Korrektur_Aktiv As Boolean = False
    ''' <summary>
    ''' VB array bounds are upper bounds, so (2) holds three values, indexes 0 to 2, and each array
    ''' below has one more slot than its number.
    ''' </summary>
    Dim VB_UWert(2) As Single
    Dim XML_Bauteil_Name(10) As String
    Dim XML_Bauteil_Dichte(10) As Single
    Dim XML_Bauteil_Lambda(10) As Single
    Dim XML_Bauteil_Dicke(10) As Single
    ''' <summary>
    ''' The four variable groups keep parallel arrays of equal bounds, so one index addresses name,
    ''' short name, density, lambda, thickness and type together: 26 slots for group 1, 16 for group
    ''' 2, four each for groups 3 and 4.
    ''' </summary>
    Dim XML_Bauteil_Name_Variable_1(25) As String
    Dim XML_Bauteil_Kurzname_Variable_1(25) As String
    Dim XML_Bauteil_Dichte_Variable_1(25) As Single
    Dim XML_Bauteil_Lambda_Variable_1(25) As Single
    Dim XML_Bauteil_Dicke_Variable_1(25) As Single
    Dim XML_Bauteil_Typ_Variable_1(25) As Integer
    Dim XML_Bauteil_Name_Variable_2(15) As String
    Dim XML_Bauteil_Kurzname_Variable_2(15) As String
    Dim XML_Bauteil_Dichte_Variable_2(15) As Single
    Dim XML_Bauteil_Lambda_Variable_2(15) As Single
    Dim XML_Bauteil_Dicke_Variable_2(15) As Single
    Dim XML_Bauteil_Typ_Variable_2(15) As Integer
    Dim XML_Bauteil_Name_Variable_3(3) As String
    Dim XML_Bauteil_Kurzname_Variable_3(3) As String
    Dim XML_Bauteil_Dichte_Variable_3(3) As Single
    Dim XML_Bauteil_Lambda_Variable_3(3) As Single
    Dim XML_Bauteil_Dicke_Variable_3(3) As Single
    Dim XML_Bauteil_Typ_Variable_3(3) As Integer
    Dim XML_Bauteil_Name_Variable_4(3) As String
    Dim XML_Bauteil_Kurzname_Variable_4(3) As String
    Dim XML_Bauteil_Dichte_Variable_4(3) As Single
    Dim XML_Bauteil_Lambda_Variable_4(3) As Single
    Dim XML_Bauteil_Dicke_Variable_4(3) As Single
    Dim XML_Bauteil_Typ_Variable_4(3) As Integer
    Dim XML_UWert_Rsi(3) As Single
    Dim XML_UWert_Rse(3) As Single
    ''' <summary>
    ''' One row per surface-resistance index 0 to 3, each with 11 layer slots.
    ''' </summary>
    Dim XML_UWert_Schicht(3, 10) As Integer
    ''' <summary>
    ''' Bounds match the four variable groups (25, 15, 3, 3), giving 26 x 16 x 4 x 4 = 6656 values,
    ''' one per combination of their indexes.
    ''' </summary>
    Dim XML_Bauteil_Psi_Wert(25, 15, 3, 3) As Single

    Public Sub New(ByVal GUID As String)
        InitializeComponent()

        Try
            Dim i As Integer
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            Me.Text = MySprache(My.Settings.Beschriftung_Katalogdetail)
            Form_Guid = GUID

            ' Scans all 201 slots; if several carry this GUID the last match wins, and with no
            ' match Form_Guid_Nr keeps whatever value it already had.
            For i = 0 To 200
                With VB_Waermebruecke(i)
                    If .GUID = Form_Guid Then Form_Guid_Nr = i
                End With
            Next

            ' Each item's data equals its position, 0 to 7; Load and Cancel look items up by this
            ' data value rather than by index.
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_0))                                                 'Eingabe
            VB6.SetItemData(Combo_Berechnungsart, 0, 0)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_1))                                                 'Modell
            VB6.SetItemData(Combo_Berechnungsart, 1, 1)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_2))                                                 'Abstand von außen
            VB6.SetItemData(Combo_Berechnungsart, 2, 2)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_3))                                                 'Außenabmessungen
            VB6.SetItemData(Combo_Berechnungsart, 3, 3)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_4))                                                 'Abstand von innen
            VB6.SetItemData(Combo_Berechnungsart, 4, 4)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_5))                                                 'Lichtmaße
            VB6.SetItemData(Combo_Berechnungsart, 5, 5)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_6))                                                 'Katalog
            VB6.SetItemData(Combo_Berechnungsart, 6, 6)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_7))                                                 'Formel
            VB6.SetItemData(Combo_Berechnungsart, 7, 7)

            Label_Bauteil_1.Text = MySprache(My.Settings.Beschriftung_Auswahl) & " d1"
            Label_Bauteil_2.Text = MySprache(My.Settings.Beschriftung_Auswahl) & " d2"
            Label_Bauteil_3.Text = MySprache(My.Settings.Beschriftung_Auswahl) & " d3"
            Label_Bauteil_4.Text = MySprache(My.Settings.Beschriftung_Auswahl) & " d4"

            Label_Berechnungsart.Text = MySprache(My.Settings.Beschriftung_Berechnungsart)
            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Position.Text = MySprache(My.Settings.Beschriftung_Position)
            Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsbezeichnung)
            Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)
            Check_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Check_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)

            Label_Psi_Manuell.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Label_Psi_Referenz.Text = MySprache(My.Settings.Beschriftung_Psi_Referenzwert)
            Label_Kategorie.Text = MySprache(My.Settings.Beschriftung_Kategorie)
            Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)

            ' With Varianten_Anzahl = 3, switches 2 and 3 are enabled while switch 4 is disabled
            ' and set False. Form_Load later assigns the stored variant values to all five
            ' switches, so a disabled switch can still show True.
            If VB_Randbedingungen.Varianten_Aktiv = True Then
                TabControl.Tabs("Varianten").Visible = True
                If VB_Randbedingungen.Varianten_Anzahl >= 2 Then
                    Label_Varianten_2.Enabled = True
                    Switch_Variante_2.Enabled = True
                Else
                    Label_Varianten_2.Enabled = False
                    Switch_Variante_2.Enabled = False
                    Switch_Variante_2.Value = False
                End If
                If VB_Randbedingungen.Varianten_Anzahl >= 3 Then
                    Label_Varianten_3.Enabled = True
                    Switch_Variante_3.Enabled = True
                Else
                    Label_Varianten_3.Enabled = False
                    Switch_Variante_3.Enabled = False
                    Switch_Variante_3.Value = False
                End If
                If VB_Randbedingungen.Varianten_Anzahl >= 4 Then
                    Label_Varianten_4.Enabled = True
                    Switch_Variante_4.Enabled = True
                Else
                    Label_Varianten_4.Enabled = False
                    Switch_Variante_4.Enabled = False
                    Switch_Variante_4.Value = False
                End If

            Else
                TabControl.Tabs("Varianten").Visible = False
            End If

            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim j, i As Integer
            ' Reads the slot that the constructor located, so Form_Guid_Nr must already be set.
            With VB_Waermebruecke(Form_Guid_Nr)
                Text_Bezeichnung.Text = .Bezeichnung
                Check_Aktiv.Value = .Aktiv
                Text_Laenge.Text = .Laenge
                Text_Formel.Text = .Laenge_Formel
                ' Runs only after the stored formula has been placed in Text_Formel.
                Text_Formel_Berechnen()

                Switch_Variante_0.Value = .Variante_0
                Switch_Variante_1.Value = .Variante_1
                Switch_Variante_2.Value = .Variante_2
                Switch_Variante_3.Value = .Variante_3
                Switch_Variante_4.Value = .Variante_4

                ' j starts at 0, so any CalcType other than "Katalog2019" selects the item whose
                ' data is 0, the first one.
                Select Case .CalcType
                    Case "Katalog2019" : j = 6
                End Select

                ' Every item is compared; because the data values are unique, at most one item
                ' matches.
                For i = 0 To Combo_Berechnungsart.Items.Count - 1
                    If VB6.GetItemData(Combo_Berechnungsart, i) = j Then
                        Combo_Berechnungsart.SelectedIndex = i
                    End If
                Next

                With .Generell
                    Text_Position.Text = .PositionNum
                    Text_Positionsbezeichnung.Text = .PositionName
                    Text_Bemerkung_1.Text = .Remark1
                    Text_Bemerkung_2.Text = .Remark2
                    Text_Bemerkung_3.Text = .Remark3
                    Text_Bemerkung_4.Text = .Remark4
                End With
            End With

            ' Puts the focus in the name box before the remaining data is loaded.
            Text_Bezeichnung.Select()

            ' Runs last, once the general fields and the combo selection are in place.
            Daten_Laden()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
        Try
            Dim i As Integer
            Dim Laenge As Single
            ' A zero length marks the entry as never completed, so cancelling frees its slot
            ' instead of keeping an empty bridge. Empty text counts as zero; other non-numeric
            ' text keeps the slot and the dialog still closes.
            If String.IsNullOrWhiteSpace(Text_Laenge.Text) OrElse (Single.TryParse(Text_Laenge.Text, Laenge) AndAlso Laenge = 0) Then
                ' Matches by GUID over all 201 slots rather than using Form_Guid_Nr, so every slot
                ' carrying this GUID is cleared.
                For i = 0 To 200
                    With VB_Waermebruecke(i)
                        If .GUID = Form_Guid Then
                            .GUID = ""
                            .Aktiv = False
                            ' Only for the catalog type, data value 6, is CalcType also reset;
                            ' other types leave it unchanged.
                            Select Case VB6.GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                                Case 6 : .CalcType = ""
                            End Select
                        End If
                    End With
                Next
            End If
            ' Reached whether or not the slot was freed.
            Me.Close()
        Catch ex As Exception
            ' The message combines the localized error text, the VB error number and description,
            ' and the stack trace.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbCrLf & vbCrLf & "Fehlernummer: " & CStr(Err.Number) & vbCrLf & Err.Description & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "Fehler")
        End Try
    End Sub
End Class
End Namespace
