' Builds the detail window for the one VB_Waermebruecke entry whose GUID is passed in, after the
' designer has created the controls. It sizes and styles the form, finds the entry's array index
' by GUID, and fills the two fixed choice lists and all captions through MySprache. It then lists
' the entry's used L2D psi slots in Auswahl_L2D_Psi_Wert and fills the category list. The slot
' number is stored as item data, so later code can map a selection back to its slot. Any exception
' stops the remaining steps and is only shown in a message box, so the form can still open partly
' set up.
Option Strict Off

Imports System.Windows.Forms
Imports System.Math

Namespace Start
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

#Region "Initialisierung"

    ''' <summary>
    ''' GUID is expected to match one of entries 0 to 200; if none matches, Form_Guid_Nr is not
    ''' assigned here and keeps whatever value it already had.
    ''' </summary>
    Public Sub New(ByVal GUID As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            'Formulargröße
            Me.Width = 1024
            ' A fixed size is set here, so later layout or window-state code may still change it.
            Me.Height = 720

            ' This and the style calls below need the controls that InitializeComponent has just
            ' created.
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            TabStyle(VB_Version.Optik, TabControl)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Allgemein)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Kategorie)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Bauteillaenge)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Psi_1)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Psi_2)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Psi_Wert_Auswahl)
            GroupBoxStyle(VB_Version.Optik, Me.Group_f_RSI_Berechnung)
            GroupBoxStyle(VB_Version.Optik, Me.Group_UWert)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Material)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Randbedingungen)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Variante)
            GroupBoxStyle(VB_Version.Optik, Me.Group_Datei)

            Me.Text = MySprache(My.Settings.Text_Waermebruecke)
            ' Form_Guid must be set before the loop because the loop compares each entry against
            ' it.
            Form_Guid = GUID
            ' The loop checks all 201 indices and has no early exit, so if several entries share
            ' the GUID, the last match wins.
            For Zaehler_Guid = 0 To 200
                With VB_Waermebruecke(Zaehler_Guid)
                    If .GUID = Form_Guid Then Form_Guid_Nr = Zaehler_Guid
                End With
            Next Zaehler_Guid
            ' Counts the items added to Auswahl_L2D_Psi_Wert and serves as the index of the next
            ' item.
            Dim Zaehler_Auswahl As Integer
            'Namen der Berechnungsarten auslesen
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_0))
            ' Each SetItemData call follows its Add, so the index names the item just added; here
            ' the stored value equals that index (0 to 7).
            SetItemData(Combo_Berechnungsart, 0, 0)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_1))
            SetItemData(Combo_Berechnungsart, 1, 1)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_2))
            SetItemData(Combo_Berechnungsart, 2, 2)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_3))
            SetItemData(Combo_Berechnungsart, 3, 3)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_4))
            SetItemData(Combo_Berechnungsart, 4, 4)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_5))
            SetItemData(Combo_Berechnungsart, 5, 5)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_6))
            SetItemData(Combo_Berechnungsart, 6, 6)
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_7))
            SetItemData(Combo_Berechnungsart, 7, 7)
            'Namen der Quellen auslesen
            Combo_Quelle.Items.Add(MySprache(My.Settings.Beschriftung_Quelle_0))
            ' Same index-equals-value pairing for the three source entries (0 to 2).
            SetItemData(Combo_Quelle, 0, 0)
            Combo_Quelle.Items.Add(MySprache(My.Settings.Beschriftung_Quelle_1))
            SetItemData(Combo_Quelle, 1, 1)
            Combo_Quelle.Items.Add(MySprache(My.Settings.Beschriftung_Quelle_2))
            SetItemData(Combo_Quelle, 2, 2)
            With TabControl
                'Beschriftung TabControl
                .Tabs("allgemein").Text = MySprache(My.Settings.Beschriftung_Allgemein)
                ' The Psi-1, Psi-2 and fRSI tabs reuse the names of calculation types 0 to 2,
                ' matching Combo_Berechnungsart entries 0 to 2 and the group boxes set below.
                .Tabs("Psi-1").Text = MySprache(My.Settings.Berechnungsart_0)
                .Tabs("Psi-2").Text = MySprache(My.Settings.Berechnungsart_1)
                .Tabs("fRSI").Text = MySprache(My.Settings.Berechnungsart_2)
                .Tabs("uwert").Text = MySprache(My.Settings.Beschriftung_ungestoerter_UWert)
                .Tabs("material").Text = MySprache(My.Settings.Beschriftung_Material)
                ' These two captions are fixed strings and do not pass through MySprache, so they
                ' stay the same in every language.
                .Tabs("randbedingungen").Text = "Randb. (Eingabe)"
                .Tabs("randbedingungen2").Text = "Randb. (Auswertung)"
                .Tabs("varianten").Text = MySprache(My.Settings.Beschriftung_Varianten)
                .Tabs("datei").Text = MySprache(My.Settings.Beschriftung_Datei)
            End With
            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Allgemein)
            ' The category caption always gets the same standard reference appended.
            Group_Kategorie.Text = MySprache(My.Settings.Beschriftung_Kategorie) & " (DIN 4108 Bbl. 2)"
            Group_Bauteillaenge.Text = MySprache(My.Settings.Beschriftung_Bauteillaenge)
            Group_Psi_1.Text = MySprache(My.Settings.Berechnungsart_0)
            Group_Psi_2.Text = MySprache(My.Settings.Berechnungsart_1)
            Group_Psi_Wert_Auswahl.Text = MySprache(My.Settings.Beschriftung_Psi_Wert_Auswahl)
            Group_f_RSI_Berechnung.Text = MySprache(My.Settings.Berechnungsart_2)
            Group_UWert.Text = MySprache(My.Settings.Beschriftung_ungestoerter_UWert)
            Group_Material.Text = MySprache(My.Settings.Beschriftung_Material)
            Group_Randbedingungen.Text = MySprache(My.Settings.Beschriftung_Randbedingungen)
            Group_Variante.Text = MySprache(My.Settings.Beschriftung_Varianten)
            Group_Datei.Text = MySprache(My.Settings.Beschriftung_Datei)
            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Berechnungsart.Text = MySprache(My.Settings.Beschriftung_Berechnungsart)
            Label_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Position.Text = MySprache(My.Settings.Beschriftung_Position)
            Label_Lage.Text = MySprache(My.Settings.Beschriftung_Lage)
            Label_Quelle.Text = MySprache(My.Settings.Beschriftung_Quelle)
            Label_Kennung.Text = MySprache(My.Settings.Beschriftung_Kennung)
            Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsbezeichnung)
            Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)
            Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)
            Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Label_Kategorie.Text = MySprache(My.Settings.Beschriftung_Kategorie)
            ' All three psi labels show the same text.
            Label_Psi_Manuell.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Label_Psi_Wert.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Label_Psi_Wert_2.Text = MySprache(My.Settings.Beschriftung_Psi_Wert)
            Label_L2D.Text = MySprache(My.Settings.Beschriftung_Leitwert_L2D)
            Label_CriticalTemperature.Text = MySprache(My.Settings.Beschriftung_kritische_Oberflaechentemperatur)
            Label_f_Rsi.Text = MySprache(My.Settings.Beschriftung_f_RSI)
            ' All four menu entries share one caption.
            Menu_UWert_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)
            Menu_Material_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)
            Menu_Randbedingungen_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)
            Menu_Randbedingungen2_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)
            ' Sets the texts the switch shows for its on and off states.
            Check_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Check_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)
            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)
            ' Must start at 0 so the first L2D item gets index 0.
            Zaehler_Auswahl = 0
            With VB_Waermebruecke(Form_Guid_Nr)
                'L2DPsi (Combobox füllen)
                For counter = 1 To 10
                    With .L2dCalculation.l2dPsiCalcList(counter)
                        If .GUID <> "" Then
                            Auswahl_L2D_Psi_Wert.Items.Add(MySprache(My.Settings.Text_Psi_Wert) & " " & .Number)
                            ' The list index and the stored slot number can differ: if only slots
                            ' 1 and 3 are used, the items get indices 0 and 1 with data 1 and 3.
                            SetItemData(Auswahl_L2D_Psi_Wert, Zaehler_Auswahl, counter)
                            Zaehler_Auswahl = Zaehler_Auswahl + 1
                        End If
                    End With
                Next counter
                ' The first item is selected only if at least one exists; otherwise SelectedIndex
                ' is left untouched.
                If Zaehler_Auswahl > 0 Then Auswahl_L2D_Psi_Wert.SelectedIndex = 0
            End With
            Label_Ueberschrift_Varianten.Text = MySprache(My.Settings.Beschriftung_Ueberschrift_Varianten)
            Label_Hauptvariante.Text = MySprache(My.Settings.Beschriftung_Hauptvariante)
            ' The four variant labels differ only in their number and trailing colon.
            Label_Varianten_1.Text = MySprache(My.Settings.Beschriftung_Variante) & " 1:"
            Label_Varianten_2.Text = MySprache(My.Settings.Beschriftung_Variante) & " 2:"
            Label_Varianten_3.Text = MySprache(My.Settings.Beschriftung_Variante) & " 3:"
            Label_Varianten_4.Text = MySprache(My.Settings.Beschriftung_Variante) & " 4:"

            ' Inhalt Panel 7 'Abschnitt_Beiblatt_2
            Auswahl_Kategorie_fuellen(Me.Combo_Abschnitt_Beiblatt_2, 1)

        Catch ex As Exception
            ' The message is the only handling: the constructor still returns normally, so any
            ' captions or lists after the failing step stay unset.
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
