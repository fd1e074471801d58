' A dialog edits the KfW form data kept in VB_Randbedingungen: the expert's address, the building
' project's name, year, address and issue date, and two coded choices. The constructor styles the
' window, sets localized captions through MySprache and fills both combo boxes, attaching to each
' item a data code equal to its position. On Load the stored values are copied into the controls,
' OK copies them back and closes, and Cancel only closes. Load depends on the constructor having
' already added the combo items, because it finds the selection by matching stored codes against
' the items' data.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Public Class Form_Formblatt_KfW_C
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Background colour and group box styling both follow the same VB_Version.Optik setting,
        ' so the form matches the rest of the program's appearance.
        Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)

        GroupBoxStyle(VB_Version.Optik, Group_Sachverstaendiger)
        GroupBoxStyle(VB_Version.Optik, Group_Bauvorhaben)
        GroupBoxStyle(VB_Version.Optik, Group_KfW_Effizienhaus)
        GroupBoxStyle(VB_Version.Optik, Group_KfW_Basis)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = MySprache(My.Settings.Beschriftung_KFW_Formblatt)
        Group_Sachverstaendiger.Text = MySprache(My.Settings.Beschriftung_Sachverstaendiger)
        Group_Bauvorhaben.Text = MySprache(My.Settings.Beschriftung_Bauvorhaben)
        Group_KfW_Effizienhaus.Text = MySprache(My.Settings.Beschriftung_KfW_Effizienhaus)
        Group_KfW_Basis.Text = MySprache(My.Settings.Beschriftung_KfW_Basis)
        Label_Sachverstaendiger_Name.Text = MySprache(My.Settings.Beschriftung_Name)
        Label_Sachverstaendiger_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
        Label_Sachverstaendiger_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
        Label_Sachverstaendiger_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)
        Label_Objekt_Name.Text = MySprache(My.Settings.Beschriftung_Name)
        Label_Objekt_Baujahr.Text = MySprache(My.Settings.Beschriftung_Baujahr)
        Label_Objekt_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
        Label_Objekt_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
        Label_Objekt_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)
        Label_Objekt_Ausstelldatum.Text = MySprache(My.Settings.Beschriftung_Ausstelldatum)
        Label_KfW_Effizienzstufe.Text = MySprache(My.Settings.Beschriftung_Energieeffizienzstufe)
        Label_KfW_Basis.Text = MySprache(My.Settings.Beschriftung_KfW_Basis)

        ' SetItemData addresses items by index, so each call must come right after its matching
        ' Add; the data code, not the caption, is what gets stored, e.g. choosing the 85 entry
        ' stores 3 in KFW_Energieeffizienzstufe.
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_Denkmal))
        VB6.SetItemData(Combo_Energieeffizienstufe, 0, 0)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_115))
        VB6.SetItemData(Combo_Energieeffizienstufe, 1, 1)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_100))
        VB6.SetItemData(Combo_Energieeffizienstufe, 2, 2)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_85))
        VB6.SetItemData(Combo_Energieeffizienstufe, 3, 3)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_70))
        VB6.SetItemData(Combo_Energieeffizienstufe, 4, 4)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_55))
        VB6.SetItemData(Combo_Energieeffizienstufe, 5, 5)
        Combo_Energieeffizienstufe.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_40))
        VB6.SetItemData(Combo_Energieeffizienstufe, 6, 6)

        ' The same pattern as above, with codes 0 and 1 stored in KFW_Basis.
        Combo_KfW_Basis.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_Basis_1))
        VB6.SetItemData(Combo_KfW_Basis, 0, 0)
        Combo_KfW_Basis.Items.Add(MySprache(My.Settings.Beschriftung_KfW_Effizienhaus_Basis_2))
        VB6.SetItemData(Combo_KfW_Basis, 1, 1)

        Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
        Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

    End Sub

    ''' <summary>
    ''' Copies the current values into the controls when the form opens, so the dialog always starts
    ''' from the stored state.
    ''' </summary>
    Private Sub Form_Formblatt_KfW_A_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim i As Single

            With VB_Randbedingungen
                Text_Sachverstaendiger_Name.Text = .KFW_Sachverstaendiger_Name
                Text_Sachverstaendiger_Strasse.Text = .KFW_Sachverstaendiger_Strasse
                Text_Sachverstaendiger_Nr.Text = .KFW_Sachverstaendiger_Strasse_Nr
                Text_Sachverstaendiger_PLZ.Text = .KFW_Sachverstaendiger_PLZ
                Text_Sachverstaendiger_Ort.Text = .KFW_Sachverstaendiger_Ort
                Text_Objekt_Name.Text = .KFW_Bauvorhaben_Objekt
                Text_Objekt_Baujahr.Text = .KFW_Bauvorhaben_Baujahr
                Text_Objekt_Strasse.Text = .KFW_Bauvorhaben_Strasse
                Text_Objekt_Nr.Text = .KFW_Bauvorhaben_Strasse_Nr
                Text_Objekt_PLZ.Text = .KFW_Bauvorhaben_PLZ
                Text_Objekt_Ort.Text = .KFW_Bauvorhaben_Ort
                ' If any assignment in this block throws, the Catch shows the message and every
                ' control after it, including both combos, stays at its designer default.
                Text_Objekt_Ausstelldatum.Value = .KFW_Ausstellungsdatum
                ' Each item's data code is compared with the stored code; the loop does not stop
                ' early, so if two items shared a code the last one would be selected. A stored
                ' code of 5 selects index 5, while an unknown code leaves the combo without a
                ' selection.
                For i = 0 To Combo_Energieeffizienstufe.Items.Count - 1
                    If VB6.GetItemData(Combo_Energieeffizienstufe, CInt(i)) = .KFW_Energieeffizienzstufe Then
                        Combo_Energieeffizienstufe.SelectedIndex = CInt(i)
                    End If
                Next i

                For i = 0 To Combo_KfW_Basis.Items.Count - 1
                    If VB6.GetItemData(Combo_KfW_Basis, CInt(i)) = .KFW_Basis Then
                        Combo_KfW_Basis.SelectedIndex = CInt(i)
                    End If
                Next i
            End With
        Catch ex As Exception
            ' The error text and stack trace are shown, and the form stays open with whatever was
            ' filled so far.
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything back, so all edits made in the dialog are discarded.
    ''' </summary>
    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes every control back into VB_Randbedingungen in the same order Load read them.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            With VB_Randbedingungen
                .KFW_Sachverstaendiger_Name = Text_Sachverstaendiger_Name.Text
                .KFW_Sachverstaendiger_Strasse = Text_Sachverstaendiger_Strasse.Text
                .KFW_Sachverstaendiger_Strasse_Nr = Text_Sachverstaendiger_Nr.Text
                .KFW_Sachverstaendiger_PLZ = Text_Sachverstaendiger_PLZ.Text
                .KFW_Sachverstaendiger_Ort = Text_Sachverstaendiger_Ort.Text
                .KFW_Bauvorhaben_Objekt = Text_Objekt_Name.Text
                .KFW_Bauvorhaben_Baujahr = Text_Objekt_Baujahr.Text
                .KFW_Bauvorhaben_Strasse = Text_Objekt_Strasse.Text
                .KFW_Bauvorhaben_Strasse_Nr = Text_Objekt_Nr.Text
                .KFW_Bauvorhaben_PLZ = Text_Objekt_PLZ.Text
                .KFW_Bauvorhaben_Ort = Text_Objekt_Ort.Text
                .KFW_Ausstellungsdatum = Text_Objekt_Ausstelldatum.Value
                ' The index check keeps the previously stored code when nothing is selected,
                ' instead of reading item data at -1.
                If Combo_Energieeffizienstufe.SelectedIndex >= 0 Then .KFW_Energieeffizienzstufe = VB6.GetItemData(Combo_Energieeffizienstufe, Combo_Energieeffizienstufe.SelectedIndex)
                If Combo_KfW_Basis.SelectedIndex >= 0 Then .KFW_Basis = VB6.GetItemData(Combo_KfW_Basis, Combo_KfW_Basis.SelectedIndex)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
        ' Close runs even after an exception, so fields assigned before the failure remain stored
        ' while the later ones keep their old values.
        Me.Close()
    End Sub
End Class
End Namespace
