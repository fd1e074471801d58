' Edits the project boundary conditions kept in the shared VB_Randbedingungen record through a
' dialog. The constructor applies the visual style, fills each combo with fixed entries that carry
' integer item data, and sets the localized captions through MySprache. Load then selects, in each
' combo, the entry whose item data equals the stored field, and copies the area and the variant
' flag into their controls. OK parses the area, writes every selection's item data back into
' VB_Randbedingungen and closes; Abbrechen closes without writing. The remaining handlers keep the
' variant count tied to the active flag and keep the area text numeric.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Public Class Form_Allgemeines_Randbedingungen_Projekt

#Region "--------- LFrmTestFunktionale Eigenschaften ---------"

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügt Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.
        Try
            ' The style calls run before any item or caption is set, so a failure here skips all
            ' of the setup below, because everything shares one Try.
            Me.BackColor = Modul_Version.FormHintergrundFarbe(Modul_Variablen.VB_Version.Optik)
            Call Modul_Version.TabStyle(Modul_Variablen.VB_Version.Optik, TabControl)
            Call Modul_Version.GroupBoxStyle(Modul_Variablen.VB_Version.Optik, Group_Allgemein)

            'Combos befüllen
            Combo_Was_Ausdruck.Items.Add(MySprache(My.Settings.Beschriftung_Ausdruck_Was_1))
            ' The item data, not the caption, is what Load matches and OK stores. Captions can
            ' change with the language while the saved codes 0, 1 and 2 stay the same.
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
            ' Index 1 is only a default. Load replaces it when some entry's item data equals
            ' Ausdruck_Wie, and keeps it when none matches.
            Combo_Wie_Ausdruck.SelectedIndex = 1

            ' The template captions are fixed text and do not pass through MySprache.
            Combo_Vorlage_Psi_Ausdruck.Items.Add("Druckvorlage 1")
            VB6.SetItemData(Combo_Vorlage_Psi_Ausdruck, 0, 0)
            Combo_Vorlage_Psi_Ausdruck.Items.Add("Druckvorlage 2")
            VB6.SetItemData(Combo_Vorlage_Psi_Ausdruck, 1, 1)
            Combo_Vorlage_Psi_Ausdruck.Items.Add("Druckvorlage 3")
            VB6.SetItemData(Combo_Vorlage_Psi_Ausdruck, 2, 2)

            Combo_Vorlage_fRSI_Ausdruck.Items.Add("Druckvorlage 1")
            VB6.SetItemData(Combo_Vorlage_fRSI_Ausdruck, 0, 0)
            Combo_Vorlage_fRSI_Ausdruck.Items.Add("Druckvorlage 2")
            VB6.SetItemData(Combo_Vorlage_fRSI_Ausdruck, 1, 1)
            Combo_Vorlage_fRSI_Ausdruck.Items.Add("Druckvorlage 3")
            VB6.SetItemData(Combo_Vorlage_fRSI_Ausdruck, 2, 2)

            Auswahl_Varianten_Anzahl.Items.Add("1")
            ' Here the item data is the count itself, one above the index. Index 0 stores 1, and
            ' index 3 stores 4.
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
            Group_Druckvorlage.Text = MySprache(My.Settings.Beschriftung_Auswahl_Druckvorlage)
            Group_Umfassungsflaeche.Text = MySprache(My.Settings.Beschriftung_Umfassungsflaeche)
            Group_Varianten.Text = MySprache(My.Settings.Beschriftung_Varianten)

            Label_Was_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Was)
            Label_Wie_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Ausdruck_Wie)

            Label_Vorlage_Psi_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Vorlage_Psi_Wert)
            Label_Vorlage_fRSI_Ausdruck.Text = MySprache(My.Settings.Beschriftung_Vorlage_fRSI_Wert)

            Label_Umfassungsflaeche.Text = MySprache(My.Settings.Beschriftung_Umfassungsflaeche)
            Label_Varianten_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Varianten_Anzahl.Text = MySprache(My.Settings.Beschriftung_Anzahl_Varianten)

            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            ' Any failure stops the remaining captions. The message box shows the text followed by
            ' the stack trace.
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "--------- Initialisierungs-Prozedur ---------"

    ''' <summary>
    ''' Runs after the constructor, so the combos already hold their entries when the stored codes
    ''' are matched against them.
    ''' </summary>
    Private Sub Form_Allgemeines_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim i As Single
            With VB_Randbedingungen
                ' Every entry is compared. If the stored code matches no entry, the combo keeps
                ' whatever selection the constructor left, which is index 1 for Wie and no
                ' selection for the others.
                For i = 0 To Combo_Wie_Ausdruck.Items.Count - 1
                    If VB6.GetItemData(Combo_Wie_Ausdruck, i) = .Ausdruck_Wie Then
                        Combo_Wie_Ausdruck.SelectedIndex = i
                    End If
                Next i
                For i = 0 To Combo_Was_Ausdruck.Items.Count - 1
                    If VB6.GetItemData(Combo_Was_Ausdruck, i) = .Ausdruck_Was Then
                        Combo_Was_Ausdruck.SelectedIndex = i
                    End If
                Next i

                For i = 0 To Combo_Vorlage_Psi_Ausdruck.Items.Count - 1
                    If VB6.GetItemData(Combo_Vorlage_Psi_Ausdruck, i) = .Vorlage_Psi_Ausdruck Then
                        Combo_Vorlage_Psi_Ausdruck.SelectedIndex = i
                    End If
                Next i

                For i = 0 To Combo_Vorlage_fRSI_Ausdruck.Items.Count - 1
                    If VB6.GetItemData(Combo_Vorlage_fRSI_Ausdruck, i) = .Vorlage_fRSI_Ausdruck Then
                        Combo_Vorlage_fRSI_Ausdruck.SelectedIndex = i
                    End If
                Next i

                ' The Single becomes text in the current culture. OK parses it back the same way.
                Text_Umfassungsflaeche.Text = .Umfassungsflaeche

                ' The flag is set before the count loop. If this assignment raises ValueChanged
                ' and the flag is off, the handler resets the count to index 0 first, and the loop
                ' below then restores the stored count.
                Check_Varianten_Aktiv.Value = .Varianten_Aktiv
                For i = 0 To Auswahl_Varianten_Anzahl.Items.Count - 1
                    If VB6.GetItemData(Auswahl_Varianten_Anzahl, i) = .Varianten_Anzahl Then
                        Auswahl_Varianten_Anzahl.SelectedIndex = i
                    End If
                Next i
            End With

        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "--------- Button-Events ---------"

    ' Button "Abbrechen" ------------------------------------------------>
    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abbrechen.Click
        ' Nothing is written back, so VB_Randbedingungen keeps the values it had when the dialog
        ' opened.
        Me.Close()
    End Sub

    ' Button "OK" ------------------------------------------------------->
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' CSng reads the text with the current culture, matching the culture used when
            ' Load wrote the value into Text. It is read first, so a failure changes nothing.
            Dim Flaeche As Single = CSng(Text_Umfassungsflaeche.Text)
            With VB_Randbedingungen
                ' A SelectedIndex of -1 means nothing is selected, and the field then keeps its
                ' previous code instead of being overwritten.
                If Combo_Was_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Was = VB6.GetItemData(Combo_Was_Ausdruck, Combo_Was_Ausdruck.SelectedIndex)
                If Combo_Wie_Ausdruck.SelectedIndex >= 0 Then .Ausdruck_Wie = VB6.GetItemData(Combo_Wie_Ausdruck, Combo_Wie_Ausdruck.SelectedIndex)
                If Combo_Vorlage_Psi_Ausdruck.SelectedIndex >= 0 Then .Vorlage_Psi_Ausdruck = VB6.GetItemData(Combo_Vorlage_Psi_Ausdruck, Combo_Vorlage_Psi_Ausdruck.SelectedIndex)
                If Combo_Vorlage_fRSI_Ausdruck.SelectedIndex >= 0 Then .Vorlage_fRSI_Ausdruck = VB6.GetItemData(Combo_Vorlage_fRSI_Ausdruck, Combo_Vorlage_fRSI_Ausdruck.SelectedIndex)
                .Umfassungsflaeche = Flaeche
                ' The checkbox value is stored as it is, with no check against the variant count.
                .Varianten_Aktiv = Check_Varianten_Aktiv.Value
                If Auswahl_Varianten_Anzahl.SelectedIndex >= 0 Then .Varianten_Anzahl = VB6.GetItemData(Auswahl_Varianten_Anzahl, Auswahl_Varianten_Anzahl.SelectedIndex)
            End With
            ' Close runs only after all values were read and stored, so the dialog stays open
            ' when reading fails and VB_Randbedingungen keeps its previous values.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & "-" & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "------------- Changed-Events  ------------------------------->"

    ''' <summary>
    ''' When the flag turns off, the count combo is disabled and set to index 0. Its item data is 1,
    ''' so pressing OK then stores Varianten_Anzahl = 1.
    ''' </summary>
    Private Sub Check_Varianten_Aktiv_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_Varianten_Aktiv.ValueChanged
        Const EIN As Boolean = True
        Const AUS As Boolean = False

        ' Value is compared with the Boolean constants, so only the two cases, off and on, are
        ' handled.
        Select Case Check_Varianten_Aktiv.Value
            Case AUS
                Label_Varianten_Anzahl.Enabled = False
                Auswahl_Varianten_Anzahl.Enabled = False
                Auswahl_Varianten_Anzahl.SelectedIndex = 0
            Case EIN
                Label_Varianten_Anzahl.Enabled = True
                Auswahl_Varianten_Anzahl.Enabled = True
        End Select


    End Sub

    '<----------------------------------------------------- Changed-Events ---------------->

#End Region

#Region "---------------------- LostFocus-Events -------------------------->"

    'Textfeld / Umfassungsfläche Lostfocus Event -------------------------->
    Private Sub Text_Flaeche_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text_Umfassungsflaeche.LostFocus
        Try
            ' sender is Object, so Text and Select resolve at run time. IsNumeric follows the
            ' current culture, the same rule the CSng in OK uses.
            If Not (IsNumeric(sender.Text)) Then
                ' The Integer 0 becomes the text "0". Select then puts the focus back in the
                ' field, so the user can correct the value.
                sender.text = 0
                sender.select()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "---------------------- Enter-Events -------------------------->"

    ''' <summary>
    ''' Selecting the whole text on entry means that typing replaces the old value instead of adding
    ''' to it.
    ''' </summary>
    Private Sub Text_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text_Umfassungsflaeche.Enter
        Try
            Text_Markieren(sender)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub Text_Markieren(ByVal sender As Object)
        Try
            With sender
                ' Select(0, length) marks the full text, and on empty text it marks nothing. The
                ' call binds at run time, so a sender without this method raises an error that the
                ' Catch shows.
                .Select(0, .Text.Length)
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
