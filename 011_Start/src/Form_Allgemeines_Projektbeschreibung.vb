' A dialog for viewing and editing the shared project address record VB_Allgemein.Projektadressen,
' covering the project itself, the owner (Bauherr), the architect and one specialist planner. The
' constructor applies the visual style and sets every caption through MySprache. Load copies the
' record into the controls. OK copies the controls back and closes the form. Cancel closes without
' writing, so the record keeps its earlier values. Entering any of the listed text boxes selects
' its whole text, so typing replaces the old value.
Namespace Start
Public Class Form_Allgemeines_Projektbeschreibung
  ''' <summary>
  ''' Styling and captions must follow InitializeComponent, because the designer-created controls do
  ''' not exist before it. Every caption is looked up by passing a My.Settings value to MySprache,
  ''' so changing a label's wording means changing that setting, not this code.
  ''' </summary>
  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)

    ' TabStyle and GroupBoxStyle get the same VB_Version.Optik value as the form background, so
    ' the tab control and all four group boxes share one look.
    Call TabStyle(VB_Version.Optik, TabControl)
    Call GroupBoxStyle(VB_Version.Optik, Group_Projekt)

    Call GroupBoxStyle(VB_Version.Optik, Group_Bauherr)
    Call GroupBoxStyle(VB_Version.Optik, Group_Architekt)
    Call GroupBoxStyle(VB_Version.Optik, Group_Fachplaner)

    Me.Text = MySprache(My.Settings.Beschriftung_Projektbeschreibung)

    ' Tabs are looked up by key string, so these four strings must match the keys given to the
    ' tabs in the designer.
    TabControl.Tabs("Projekt").Text = MySprache(My.Settings.Beschriftung_Projekt)
    TabControl.Tabs("Bauherr").Text = MySprache(My.Settings.Beschriftung_Bauherr)
    TabControl.Tabs("Architekt").Text = MySprache(My.Settings.Beschriftung_Architekt)
    TabControl.Tabs("Fachplaner").Text = MySprache(My.Settings.Beschriftung_Fachplaner)

    ' Each group box reuses the caption key of the tab it sits on.
    Group_Projekt.Text = MySprache(My.Settings.Beschriftung_Projekt)
    Group_Bauherr.Text = MySprache(My.Settings.Beschriftung_Bauherr)
    Group_Architekt.Text = MySprache(My.Settings.Beschriftung_Architekt)
    Group_Fachplaner.Text = MySprache(My.Settings.Beschriftung_Fachplaner)

    Label_Bezeichnung.Text = MySprache(My.Settings.Beschriftung_Bezeichnung)

    Label_Bauvorhaben.Text = MySprache(My.Settings.Beschriftung_Bauvorhaben)
    Label_Kurzbezeichnung.Text = MySprache(My.Settings.Beschriftung_Kurzbezeichnung)
    Label_ProjektNr.Text = MySprache(My.Settings.Beschriftung_Projektnummer)
    Label_Datum_Erstellt.Text = MySprache(My.Settings.Beschriftung_Datum_Erstellt)
    Label_Datum_Bearbeitet.Text = MySprache(My.Settings.Beschriftung_Datum_Bearbeitet)
    Label_Ausstelldatum.Text = MySprache(My.Settings.Beschriftung_Ausstelldatum)
    Label_Bearbeiter.Text = MySprache(My.Settings.Beschriftung_Bearbeiter)

    Label_Gemarkung.Text = MySprache(My.Settings.Beschriftung_Gemarkung)
    Label_Flurstueck.Text = MySprache(My.Settings.Beschriftung_Flurstueck)

    Label_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
    Label_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
    Label_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)

    Label_Gebaeudeteil.Text = MySprache(My.Settings.Beschriftung_Gebaeudeteil)
    Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)

    ' The Bauherr, Architekt and Fachplaner tabs use the same caption keys for matching labels.
    ' Only the record fields bound in Load and OK differ between them.
    Label_BH_Name_1.Text = MySprache(My.Settings.Beschriftung_Firma_Buero)
    Label_BH_Name_2.Text = MySprache(My.Settings.Beschriftung_Aussteller)

    Label_BH_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
    Label_BH_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
    Label_BH_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)

    Label_BH_Telefon.Text = MySprache(My.Settings.Beschriftung_Telefon)
    Label_BH_Fax.Text = MySprache(My.Settings.Beschriftung_Fax)
    Label_BH_EMail.Text = MySprache(My.Settings.Beschriftung_EMail)

    Label_A_Name_1.Text = MySprache(My.Settings.Beschriftung_Firma_Buero)
    Label_A_Name_2.Text = MySprache(My.Settings.Beschriftung_Aussteller)

    Label_A_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
    Label_A_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
    Label_A_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)

    Label_A_Telefon.Text = MySprache(My.Settings.Beschriftung_Telefon)
    Label_A_Fax.Text = MySprache(My.Settings.Beschriftung_Fax)
    Label_A_EMail.Text = MySprache(My.Settings.Beschriftung_EMail)

    Label_F_Name_1.Text = MySprache(My.Settings.Beschriftung_Firma_Buero)
    Label_F_Name_2.Text = MySprache(My.Settings.Beschriftung_Aussteller)

    Label_F_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
    Label_F_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
    Label_F_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)

    Label_F_Telefon.Text = MySprache(My.Settings.Beschriftung_Telefon)
    Label_F_Fax.Text = MySprache(My.Settings.Beschriftung_Fax)
    Label_F_EMail.Text = MySprache(My.Settings.Beschriftung_EMail)

    Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
    Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

  End Sub
  ''' <summary>
  ''' All assignments share one outer Try. If one throws, its message is shown and every later field
  ''' keeps its designer default. The date picker is the only exception, because it has its own
  ''' inner Try.
  ''' </summary>
  Private Sub Form_Allgemeines_Load(sender As Object, e As EventArgs) Handles Me.Load
    Try
      Text_Bezeichnung.Text = VB_Allgemein.Projektadressen.Bezeichnung

      Text_Bauvorhaben.Text = VB_Allgemein.Projektadressen.Bauvorhaben
      Text_Kurzbezeichnung.Text = VB_Allgemein.Projektadressen.Kurzbezeichnung
      Text_ProjektNr.Text = VB_Allgemein.Projektadressen.ProjektNr
      Text_Bearbeiter.Text = VB_Allgemein.Projektadressen.Bearbeiter

      ' Both dates go into plain text boxes, so no range check applies to them, unlike
      ' Ausstellungsdatum, which goes through the date picker below.
      Text_Datum_Erstellt.Text = VB_Allgemein.Projektadressen.Datum_Erstellt
      Text_Datum_Bearbeitet.Text = VB_Allgemein.Projektadressen.Datum_Bearbeitet

      Text_Strasse.Text = VB_Allgemein.Projektadressen.Objekt_Strasse
      Text_PLZ.Text = VB_Allgemein.Projektadressen.Objekt_PLZ
      Text_Ort.Text = VB_Allgemein.Projektadressen.Objekt_Ort

      Text_Gebaeudeteil.Text = VB_Allgemein.Projektadressen.Objekt_Gebaeudeteil

      Text_Gemarkung.Text = VB_Allgemein.Projektadressen.Objekt_Gemarkung
      Text_Flurstueck.Text = VB_Allgemein.Projektadressen.Objekt_Flurstueck

      Text_Bemerkung.Text = VB_Allgemein.Projektadressen.Objekt_Bemerkung

      ' If Ausstellungsdatum lies outside the picker's MinDate..MaxDate range, this setter throws.
      ' The error is shown here and loading continues, so the Bauherr, Architekt and Fachplaner
      ' tabs are still filled.
      Try
        DateAktuell.Value = VB_Allgemein.Projektadressen.Ausstellungsdatum
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try

      ' The Bauherr tab is bound to the Eigentuemer_* fields, and the Fachplaner tab is bound only
      ' to the Fachplaner_1_* fields.
      Text_BH_Name_1.Text = VB_Allgemein.Projektadressen.Eigentuemer_Name_1
      Text_BH_Name_2.Text = VB_Allgemein.Projektadressen.Eigentuemer_Name_2

      Text_BH_Strasse.Text = VB_Allgemein.Projektadressen.Eigentuemer_Strasse
      Text_BH_PLZ.Text = VB_Allgemein.Projektadressen.Eigentuemer_PLZ
      Text_BH_Ort.Text = VB_Allgemein.Projektadressen.Eigentuemer_Ort

      Text_BH_Telefon.Text = VB_Allgemein.Projektadressen.Eigentuemer_Telefon
      Text_BH_Fax.Text = VB_Allgemein.Projektadressen.Eigentuemer_Fax
      Text_BH_EMail.Text = VB_Allgemein.Projektadressen.Eigentuemer_Email

      Text_A_Name_1.Text = VB_Allgemein.Projektadressen.Architekt_Name_1
      Text_A_Name_2.Text = VB_Allgemein.Projektadressen.Architekt_Name_2

      Text_A_Strasse.Text = VB_Allgemein.Projektadressen.Architekt_Strasse
      Text_A_PLZ.Text = VB_Allgemein.Projektadressen.Architekt_PLZ
      Text_A_Ort.Text = VB_Allgemein.Projektadressen.Architekt_Ort

      Text_A_Telefon.Text = VB_Allgemein.Projektadressen.Architekt_Telefon
      Text_A_Fax.Text = VB_Allgemein.Projektadressen.Architekt_Fax
      Text_A_EMail.Text = VB_Allgemein.Projektadressen.Architekt_Email

      Text_F_Name_1.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Name_1
      Text_F_Name_2.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Name_2

      Text_F_Strasse.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Strasse
      Text_F_PLZ.Text = VB_Allgemein.Projektadressen.Fachplaner_1_PLZ
      Text_F_Ort.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Ort

      Text_F_Telefon.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Telefon
      Text_F_Fax.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Fax
      Text_F_EMail.Text = VB_Allgemein.Projektadressen.Fachplaner_1_Email

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Closes without touching VB_Allgemein.Projektadressen, so all edits made since Load are
  ''' dropped.
  ''' </summary>
  Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Writes back in nearly the same order as Load. If an assignment throws, its message is shown
  ''' and the form stays open, but every field assigned before it is already stored in the shared
  ''' record.
  ''' </summary>
  Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
    Try
      VB_Allgemein.Projektadressen.Bezeichnung = Text_Bezeichnung.Text

      VB_Allgemein.Projektadressen.Bauvorhaben = Text_Bauvorhaben.Text
      VB_Allgemein.Projektadressen.Kurzbezeichnung = Text_Kurzbezeichnung.Text
      VB_Allgemein.Projektadressen.Bearbeiter = Text_Bearbeiter.Text
      VB_Allgemein.Projektadressen.ProjektNr = Text_ProjektNr.Text

      VB_Allgemein.Projektadressen.Datum_Erstellt = Text_Datum_Erstellt.Text
      VB_Allgemein.Projektadressen.Datum_Bearbeitet = Text_Datum_Bearbeitet.Text

      VB_Allgemein.Projektadressen.Objekt_Strasse = Text_Strasse.Text
      VB_Allgemein.Projektadressen.Objekt_PLZ = Text_PLZ.Text
      VB_Allgemein.Projektadressen.Objekt_Ort = Text_Ort.Text

      VB_Allgemein.Projektadressen.Objekt_Gebaeudeteil = Text_Gebaeudeteil.Text

      VB_Allgemein.Projektadressen.Objekt_Gemarkung = Text_Gemarkung.Text
      VB_Allgemein.Projektadressen.Objekt_Flurstueck = Text_Flurstueck.Text

      VB_Allgemein.Projektadressen.Objekt_Bemerkung = Text_Bemerkung.Text

      ' The picker's current value is stored even if Load could not set it. In that case the
      ' picker's earlier value replaces the date held in the record.
      VB_Allgemein.Projektadressen.Ausstellungsdatum = DateAktuell.Value

      VB_Allgemein.Projektadressen.Eigentuemer_Name_1 = Text_BH_Name_1.Text
      VB_Allgemein.Projektadressen.Eigentuemer_Name_2 = Text_BH_Name_2.Text

      VB_Allgemein.Projektadressen.Eigentuemer_Strasse = Text_BH_Strasse.Text
      VB_Allgemein.Projektadressen.Eigentuemer_PLZ = Text_BH_PLZ.Text
      VB_Allgemein.Projektadressen.Eigentuemer_Ort = Text_BH_Ort.Text

      VB_Allgemein.Projektadressen.Eigentuemer_Telefon = Text_BH_Telefon.Text
      VB_Allgemein.Projektadressen.Eigentuemer_Fax = Text_BH_Fax.Text
      VB_Allgemein.Projektadressen.Eigentuemer_Email = Text_BH_EMail.Text

      VB_Allgemein.Projektadressen.Architekt_Name_1 = Text_A_Name_1.Text
      VB_Allgemein.Projektadressen.Architekt_Name_2 = Text_A_Name_2.Text

      VB_Allgemein.Projektadressen.Architekt_Strasse = Text_A_Strasse.Text
      VB_Allgemein.Projektadressen.Architekt_PLZ = Text_A_PLZ.Text
      VB_Allgemein.Projektadressen.Architekt_Ort = Text_A_Ort.Text

      VB_Allgemein.Projektadressen.Architekt_Telefon = Text_A_Telefon.Text
      VB_Allgemein.Projektadressen.Architekt_Fax = Text_A_Fax.Text
      VB_Allgemein.Projektadressen.Architekt_Email = Text_A_EMail.Text

      VB_Allgemein.Projektadressen.Fachplaner_1_Name_1 = Text_F_Name_1.Text
      VB_Allgemein.Projektadressen.Fachplaner_1_Name_2 = Text_F_Name_2.Text

      VB_Allgemein.Projektadressen.Fachplaner_1_Strasse = Text_F_Strasse.Text
      VB_Allgemein.Projektadressen.Fachplaner_1_PLZ = Text_F_PLZ.Text
      VB_Allgemein.Projektadressen.Fachplaner_1_Ort = Text_F_Ort.Text

      VB_Allgemein.Projektadressen.Fachplaner_1_Telefon = Text_F_Telefon.Text
      VB_Allgemein.Projektadressen.Fachplaner_1_Fax = Text_F_Fax.Text
      VB_Allgemein.Projektadressen.Fachplaner_1_Email = Text_F_EMail.Text

      ' Closing is the last step, so the form closes only after every field has been copied
      ' without an exception.
      Me.Close()

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Both sender and its members are resolved at run time, so this works for any control that has
  ''' Text and Select. For an entry like "abc", IsNumeric is False, the text becomes "0" and focus
  ''' returns to the box. The user therefore cannot leave it holding non-numeric text. A numeric
  ''' entry is left unchanged.
  ''' </summary>
  Private Sub Text_Flaeche_LostFocus(sender As Object, e As EventArgs)
    Try
      If Not IsNumeric(sender.Text) Then
        sender.text = 0
        sender.select()
        Exit Sub
      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' One handler serves every text box listed in the Handles clause. A new text box gets
  ''' select-on-enter only if it is added to this list.
  ''' </summary>
  Private Sub Text_Enter(sender As Object, e As EventArgs) Handles Text_Strasse.Enter, Text_PLZ.Enter, Text_Bauvorhaben.Enter, Text_Kurzbezeichnung.Enter, Text_Bearbeiter.Enter, Text_Ort.Enter, Text_Flurstueck.Enter, Text_Gemarkung.Enter, Text_Datum_Erstellt.Enter, Text_Datum_Bearbeitet.Enter, Text_Gebaeudeteil.Enter, Text_Bemerkung.Enter, Text_F_Strasse.Enter, Text_F_PLZ.Enter, Text_F_Ort.Enter, Text_F_Name_1.Enter, Text_F_Name_2.Enter, Text_F_Fax.Enter, Text_F_EMail.Enter, Text_F_Telefon.Enter, Text_BH_Ort.Enter, Text_BH_Strasse.Enter, Text_BH_PLZ.Enter, Text_BH_Name_1.Enter, Text_BH_Name_2.Enter, Text_BH_Fax.Enter, Text_BH_EMail.Enter, Text_BH_Telefon.Enter, Text_A_Strasse.Enter, Text_A_PLZ.Enter, Text_A_Ort.Enter, Text_A_Name_1.Enter, Text_A_Name_2.Enter, Text_A_Fax.Enter, Text_A_EMail.Enter, Text_A_Telefon.Enter, Text_ProjektNr.Enter, Text_Bezeichnung.Enter
    Try
      Text_Markieren(sender)
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Select(0, Text.Length) selects from the first character to the end; for a 12-character text
  ''' that is Select(0, 12). An empty text gives Select(0, 0), which only places the cursor. Because
  ''' sender is late-bound, an object lacking Select or Text fails at run time, and the Catch shows
  ''' that failure as a message.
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
