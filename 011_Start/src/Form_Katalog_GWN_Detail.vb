' Edits one entry of the global VB_Waermebruecke array, chosen by the GUID passed to the
' constructor, and shows catalog data for it from a folder named by the entry's Verzeichnis. The
' constructor styles and localizes the controls and finds the array index. Load copies the entry
' into the controls and starts Timer1, whose first tick runs Daten_Laden once: it parses
' BauteilDaten.xml into the XML_ fields, renders them as an HTML table, lists up to ten layers and
' loads four GIF pictures. Button_Speichern writes the controls and the XML_ fields back to the
' entry, gives it a new GUID, saves the pictures as PNG files in TempPfad under that GUID and
' closes. The XML_ fields are the state shared between parsing, display and saving, so a save
' before the timer tick stores whatever defaults they hold at that point.
Imports Start.Modul_Version
Imports Start.Modul_Sprache
Imports Start.Modul_Variablen
Imports Start.Modul_Formel_Berechnen
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Xml

Namespace Start
Public Class Form_Katalog_GWN_Detail

    ' Speicherung Formularübergabewerte
    Private Form_Guid As String
    ''' <summary>
    ''' Index into VB_Waermebruecke set by the constructor; Load reads this slot, while the save
    ''' handler searches by GUID again instead of using it.
    ''' </summary>
    Private Form_Guid_Nr As Integer
    ''' <summary>
    ''' Catalog subfolder taken from the entry in Load; it builds both the BauteilDaten.xml path and
    ''' the four Bild-n.gif paths, and is written back unchanged on save.
    ''' </summary>
    Private Verzeichnis As String

    ' Variablen für XML
    Private XML_Allgemein_Gliederung_1 As String
    ''' <summary>
    ''' Like the other XML_ fields, filled only by Datensatz_Lesen while parsing, read by
    ''' Daten_Laden and Ergebnisse_eintragen for display, and copied into the entry's
    ''' Gleichwertigkeit on save; nothing clears them, so a tag missing from the file leaves the
    ''' field at its default.
    ''' </summary>
    Private XML_Allgemein_Gliederung_2 As String
    Private XML_Allgemein_Gliederung_3 As String
    Private XML_Allgemein_Bauteilname_1 As String
    Private XML_Allgemein_Bauteilname_2 As String
    Private XML_Allgemein_Bauteilname_3 As String
    Private XML_Allgemein_Bauteilname_4 As String
    Private XML_Allgemein_Abschnitt_0 As String
    Private XML_Allgemein_Abschnitt_1 As String
    Private XML_Allgemein_Abschnitt_2 As String
    Private XML_Allgemein_Abschnitt_3 As String
    Private XML_Allgemein_Ausfuehrung_1 As String
    Private XML_Allgemein_Ausfuehrung_2 As String
    Private XML_Allgemein_Ausfuehrung_3 As String
    Private XML_Allgemein_Bemerkung As String
    ''' <summary>
    ''' Set from the file value divided by 1000 and rounded into an Integer, e.g. 1000 gives 1; the
    ''' HTML table adds extra rows only for 1 and treats 0 and 1 differently for category A.
    ''' </summary>
    Private XML_Allgemein_Bauelement_Typ As Integer
    ''' <summary>
    ''' The Single reference values are stored as the file value divided by 1000, e.g. 45 in the
    ''' file becomes 0.045 here.
    ''' </summary>
    Private XML_Allgemein_Bauelement_Referenzwert_Ersatz As Single
    Private XML_Allgemein_Bauelement_Referenzwert_Detailliert As Single
    Private XML_Allgemein_Bauelement_Referenzwert_Korrekturwert As Single
    Private XML_Allgemein_Kategorie_Beiblatt As String
    Private XML_Allgemein_Kategorie_B As String
    Private XML_Allgemein_Kategorie_B_Referenzwert_Ersatz As Single
    Private XML_Allgemein_Kategorie_B_Referenzwert_Detailliert As Single
    ''' <summary>
    ''' Stored without scaling and shown with zero decimals.
    ''' </summary>
    Private XML_Allgemein_Randbedingung As Integer
    Private XML_Bauteil_Anzahl_Schichten As Integer
    ''' <summary>
    ''' Indexed 1 to 10 by the Schicht-n tags, so index 0 stays empty; an empty string marks a slot
    ''' without a layer, which both the list view and the save handler test.
    ''' </summary>
    Private XML_Bauteil_Material(10) As String
    Private XML_Bauteil_BB2Nummer(10) As String

    Private p As Process

    ''' <summary>
    ''' Applies styling, localized captions and combo items and resolves the GUID to an array index;
    ''' any exception is only reported in a message box, so the form still opens with whatever was
    ''' set up before it.
    ''' </summary>
    Public Sub New(GUID As String)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügt Initialisierungen nach dem Aufruf der InitializeComponent() hinzu.
        Try
            ' Farben und Sprache setzen
            BackColor = FormHintergrundFarbe(VB_Version.Optik)

            ' Optik
            TabStyle(VB_Version.Optik, TabControl)
            GroupBoxStyle(VB_Version.Optik, Group_Allgemein)
            GroupBoxStyle(VB_Version.Optik, Group_Bauteillaenge)
            GroupBoxStyle(VB_Version.Optik, Group_Detail)
            GroupBoxStyle(VB_Version.Optik, Group_Variante)

            Text = MySprache(My.Settings.Text_Waermebruecke)

            ' Global speichern
            Form_Guid = GUID

            ' -------------------------------------------
            ' Suchen um welche Guid es sich handelt
            ' -------------------------------------------
            For Fehler As Integer = 0 To 200
                ' Scans indexes 0 to 200, so the array must have at least 201 entries; with no
                ' match the index stays 0 and Load shows the first entry, and with duplicate GUIDs
                ' the last match wins.
                If VB_Waermebruecke(Fehler).GUID = Form_Guid Then
                    Form_Guid_Nr = Fehler
                End If
            Next


            ' Item data equals the position 0 to 8; Load and the save handler recognise only item
            ' data 8.
            With Combo_Berechnungsart
                ' Warmebrückenziffer
                .Items.Add(MySprache(My.Settings.Berechnungsart_0))
                SetItemData(Combo_Berechnungsart, 0, 0)
                .Items.Add(MySprache(My.Settings.Berechnungsart_1))
                SetItemData(Combo_Berechnungsart, 1, 1)
                .Items.Add(MySprache(My.Settings.Berechnungsart_2))
                SetItemData(Combo_Berechnungsart, 2, 2)
                .Items.Add(MySprache(My.Settings.Berechnungsart_3))
                SetItemData(Combo_Berechnungsart, 3, 3)
                .Items.Add(MySprache(My.Settings.Berechnungsart_4))
                SetItemData(Combo_Berechnungsart, 4, 4)
                .Items.Add(MySprache(My.Settings.Berechnungsart_5))
                SetItemData(Combo_Berechnungsart, 5, 5)
                .Items.Add(MySprache(My.Settings.Berechnungsart_6))
                SetItemData(Combo_Berechnungsart, 6, 6)
                .Items.Add(MySprache(My.Settings.Berechnungsart_7))
                SetItemData(Combo_Berechnungsart, 7, 7)
                .Items.Add(MySprache(My.Settings.Berechnungsart_8))
                SetItemData(Combo_Berechnungsart, 8, 8)
            End With

            ' ----------------------------------------------------------
            ' Tabcontrol aufbereiten
            ' ----------------------------------------------------------
            TabControl.Tabs("allgemein").Text = MySprache(My.Settings.Beschriftung_Allgemein)
            TabControl.Tabs("details").Text = MySprache(My.Settings.Beschriftung_Details)
            TabControl.Tabs("varianten").Text = MySprache(My.Settings.Beschriftung_Varianten)

            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Allgemein)
            Group_Bauteillaenge.Text = MySprache(My.Settings.Beschriftung_Bauteillaenge)
            Group_Detail.Text = MySprache(My.Settings.Beschriftung_Details)
            Group_Variante.Text = MySprache(My.Settings.Beschriftung_Varianten)

            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Berechnungsart.Text = MySprache(My.Settings.Beschriftung_Berechnungsart)
            Label_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Label_Position.Text = MySprache(My.Settings.Beschriftung_Position)
            Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsnummer)
            Label_Beiblatt_2.Text = MySprache(My.Settings.Beschriftung_Beiblatt_2)
            Label_Abschnitt.Text = MySprache(My.Settings.Beschriftung_Abschnitt)
            Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)

            ' Gleichwertigkeitsart
            Label_Gleichwertigkeit.Text = MySprache(My.Settings.Beschriftung_Gleichwertigkeit_erfolgte)
            ' Only Art values 0 and 1 have items, which is why Load maps the values 2 and 3 to 0
            ' before selecting.
            With Combo_Gleichwertigkeit
                .Items.Add(MySprache(My.Settings.Gleichwertigkeit_0))
                SetItemData(Combo_Gleichwertigkeit, 0, 0)
                .Items.Add(MySprache(My.Settings.Gleichwertigkeit_1))
                SetItemData(Combo_Gleichwertigkeit, 1, 1)
            End With

            Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)
            Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Check_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Check_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)
            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)

            Label_Ueberschrift_Varianten.Text = MySprache(My.Settings.Beschriftung_Ueberschrift_Varianten)
            Label_Hauptvariante.Text = MySprache(My.Settings.Beschriftung_Hauptvariante)
            Label_Varianten_1.Text = MySprache(My.Settings.Beschriftung_Variante) & " 1:"
            Label_Varianten_2.Text = MySprache(My.Settings.Beschriftung_Variante) & " 2:"
            Label_Varianten_3.Text = MySprache(My.Settings.Beschriftung_Variante) & " 3:"
            Label_Varianten_4.Text = MySprache(My.Settings.Beschriftung_Variante) & " 4:"

            ' The variants tab is hidden, yet Load and the save handler still copy the five
            ' variant switches, so their stored values are written back as they were loaded unless
            ' changed elsewhere.
            TabControl.Tabs("varianten").Visible = False
            ' ----------------------------------------------------------

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the entry at Form_Guid_Nr into the controls, then starts Timer1 instead of reading
    ''' the XML here, so catalog data is loaded when the message loop handles the first tick after
    ''' Load returns.
    ''' </summary>
    Private Sub Form_Bauelemente_Detail_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try

            With VB_Waermebruecke(Form_Guid_Nr)
                Text_Bezeichnung.Text = .Bezeichnung
                Check_Aktiv.Value = .Aktiv
                Text_Laenge.Text = .Laenge
                Text_Formel.Text = .Laenge_Formel

                ' Recomputes Text_Laenge from the stored formula, overwriting the Laenge value
                ' assigned just before, so the formula result is what appears.
                Text_Formel_Berechnen()

                Dim CalcType As Integer
                ' Only the string GWN maps to item data 8; any other type shows a message and
                ' leaves CalcType at 0, so the combo item with data 0 is selected instead.
                Select Case .CalcType
                    Case "GWN"
                        CalcType = 8
                    Case Else
                        MsgBox("Diesen Typ gibt es hier nicht")
                End Select

                ' Berechnungstype auswählen
                For i = 0 To Combo_Berechnungsart.Items.Count - 1
                    If GetItemData(Combo_Berechnungsart, i) = CalcType Then
                        Combo_Berechnungsart.SelectedIndex = i
                    End If
                Next

                ' Variablen Allgemein
                With .Generell
                    Text_Position.Text = .PositionNum
                    Text_Positionsbezeichnung.Text = .PositionName
                    Text_Bemerkung_1.Text = .Remark1
                    Text_Bemerkung_2.Text = .Remark2
                    Text_Bemerkung_3.Text = .Remark3
                    Text_Bemerkung_4.Text = .Remark4
                End With

                ' Gleichwertigkeit
                Verzeichnis = .Gleichwertigkeit.Verzeichnis
                Text_Bild_BB2.Text = .Gleichwertigkeit.Verzeichnis


                ' Kompatibilitätsänderung zu alten Werten
                If .Gleichwertigkeit.Art = 2 Then .Gleichwertigkeit.Art = 0
                ' Art 2 and 3 have no combo item; mapping them to 0 lets the selection loop find
                ' one, and the change is written into the array entry right away, not only on
                ' save.
                If .Gleichwertigkeit.Art = 3 Then .Gleichwertigkeit.Art = 0

                For i = 0 To Combo_Gleichwertigkeit.Items.Count - 1
                    If GetItemData(Combo_Gleichwertigkeit, i) = .Gleichwertigkeit.Art Then
                        Combo_Gleichwertigkeit.SelectedIndex = i
                    End If
                Next

                ' Variante
                Switch_Variante_0.Value = .Variante_0
                Switch_Variante_1.Value = .Variante_1
                Switch_Variante_2.Value = .Variante_2
                Switch_Variante_3.Value = .Variante_3
                Switch_Variante_4.Value = .Variante_4

            End With

            ' Loading of XML, pictures and HTML is deferred to Timer1_Tick rather than done inside
            ' Load.
            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.Message & " / " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The tick handler runs Daten_Laden, which stops the timer as its first step, so the loading
    ''' happens once per form.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Daten_Laden()
    End Sub

    ''' <summary>
    ''' Refuses an empty name; otherwise writes all control values and parsed catalog values into
    ''' the matching entry, stores the pictures under a new GUID and closes.
    ''' </summary>
    Private Sub Button_Speichern_Click(sender As System.Object, e As System.EventArgs) Handles Button_Speichern.Click
        Try
            If Text_Bezeichnung.Text = "" Then
                MsgBox("Bitte geben Sie eine Bezeichnung ein.")
                Text_Bezeichnung.Select()
            Else
                ' Werte übergeben
                For i = 0 To 200
                    ' Matches by GUID rather than Form_Guid_Nr; because the GUID is replaced
                    ' inside this block, the same entry cannot match a second time later in the
                    ' loop.
                    With VB_Waermebruecke(i)
                        If .GUID = Form_Guid Then
                            ' Werte
                            .Bezeichnung = Text_Bezeichnung.Text
                            .Aktiv = Check_Aktiv.Value
                            .Laenge = Text_Laenge.Text
                            .Laenge_Formel = Text_Formel.Text

                            ' Only item data 8 sets the type; any other selection shows a message
                            ' and leaves CalcType and CalcWithMultiTemp as they were.
                            Select Case GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                                Case 8 ' GWN
                                    .CalcType = "GWN"
                                    .CalcWithMultiTemp = False
                                Case Else
                                    MsgBox("Diesen Typ gibt es nicht")
                            End Select

                            With .Generell
                                .PositionNum = Text_Position.Text
                                .PositionName = Text_Positionsbezeichnung.Text
                                .Remark1 = Text_Bemerkung_1.Text
                                .Remark2 = Text_Bemerkung_2.Text
                                .Remark3 = Text_Bemerkung_3.Text
                                .Remark4 = Text_Bemerkung_4.Text
                            End With

                            ' Gleichwertigkeit
                            .Gleichwertigkeit.Verzeichnis = Verzeichnis
                            .Gleichwertigkeit.Art = GetItemData(Combo_Gleichwertigkeit, Combo_Gleichwertigkeit.SelectedIndex)
                            ' These come from the XML fields, not from controls, so they hold
                            ' whatever XML_Laden last read, or their defaults if the timer has not
                            ' fired yet.
                            .Gleichwertigkeit.Gliederung_1 = XML_Allgemein_Gliederung_1
                            .Gleichwertigkeit.Gliederung_2 = XML_Allgemein_Gliederung_2
                            .Gleichwertigkeit.Gliederung_3 = XML_Allgemein_Gliederung_3
                            .Gleichwertigkeit.Bauteilname_1 = XML_Allgemein_Bauteilname_1
                            .Gleichwertigkeit.Bauteilname_2 = XML_Allgemein_Bauteilname_2
                            .Gleichwertigkeit.Bauteilname_3 = XML_Allgemein_Bauteilname_3
                            .Gleichwertigkeit.Bauteilname_4 = XML_Allgemein_Bauteilname_4
                            ' The entry's Abschnitt_1 to _4 take text boxes 0 to 3, shifted by
                            ' one, and come from the editable boxes, so edits to the sections are
                            ' kept while the other catalog values are taken as parsed.
                            .Gleichwertigkeit.Abschnitt_1 = Text_Abschnitt_0.Text
                            .Gleichwertigkeit.Abschnitt_2 = Text_Abschnitt_1.Text
                            .Gleichwertigkeit.Abschnitt_3 = Text_Abschnitt_2.Text

                            .Gleichwertigkeit.Abschnitt_4 = Text_Abschnitt_3.Text
                            .Gleichwertigkeit.Ausfuehrung_1 = XML_Allgemein_Ausfuehrung_1
                            .Gleichwertigkeit.Ausfuehrung_2 = XML_Allgemein_Ausfuehrung_2
                            .Gleichwertigkeit.Ausfuehrung_3 = XML_Allgemein_Ausfuehrung_3
                            .Gleichwertigkeit.Bemerkung = XML_Allgemein_Bemerkung
                            .Gleichwertigkeit.Bauelement_Typ = XML_Allgemein_Bauelement_Typ
                            .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz = XML_Allgemein_Bauelement_Referenzwert_Ersatz
                            .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert = XML_Allgemein_Bauelement_Referenzwert_Detailliert
                            .Gleichwertigkeit.Bauelement_Referenzwert_Korrekturwert = XML_Allgemein_Bauelement_Referenzwert_Korrekturwert
                            .Gleichwertigkeit.Kategorie_Beiblatt = XML_Allgemein_Kategorie_Beiblatt
                            .Gleichwertigkeit.Kategorie_B = XML_Allgemein_Kategorie_B
                            .Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz = XML_Allgemein_Kategorie_B_Referenzwert_Ersatz
                            .Gleichwertigkeit.Kategorie_B_Referenzwert_Detailliert = XML_Allgemein_Kategorie_B_Referenzwert_Detailliert
                            .Gleichwertigkeit.Randbedingung = XML_Allgemein_Randbedingung
                            ' Stores the HTML table as the browser returns it from the body, so
                            ' the entry keeps the rendered catalog summary alongside the raw
                            ' values.
                            .Gleichwertigkeit.Gleichwertigkeit = HTMLKatalogwerte.Document.Body.InnerHtml

                            ' Variante
                            .Variante_0 = Switch_Variante_0.Value
                            .Variante_1 = Switch_Variante_1.Value
                            .Variante_2 = Switch_Variante_2.Value
                            .Variante_3 = Switch_Variante_3.Value
                            .Variante_4 = Switch_Variante_4.Value

                            ' neue GUID für Baustoff-Bilder generieren
                            .GUID = Guid.NewGuid.ToString

                            ' Bilder des Bauteils anhand der GUID speichern, so dass diese unabhängig bereits geladener Konstruktionsbilder 
                            ' werden gespeichert werden können.
                            Dim bmPictureBoundary As Bitmap
                            Dim bmPictureGradient As Bitmap
                            Dim bmPictureHatched As Bitmap
                            Dim bmPictureIsotherm As Bitmap

                            ' Box to picture mapping: box 3 (Bild-3) becomes Boundary, box 1
                            ' (Bild-1) Gradient, box 2 (Bild-2) Hatched and box 4 (Bild-0)
                            ' Isotherm.
                            bmPictureBoundary = UltraPictureBox3.Image
                            bmPictureGradient = UltraPictureBox1.Image
                            bmPictureHatched = UltraPictureBox2.Image
                            bmPictureIsotherm = UltraPictureBox4.Image


                            ' Writes PNG copies into TempPfad named after the new GUID, e.g.
                            ' GUID.PictureBoundary.Png; if a box has no image or a write fails,
                            ' the exception reaches the outer handler, fields already assigned
                            ' stay changed and the form stays open.
                            bmPictureBoundary.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureBoundary.Png"), System.Drawing.Imaging.ImageFormat.Png)
                            bmPictureGradient.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureGradient.Png"), System.Drawing.Imaging.ImageFormat.Png)
                            bmPictureHatched.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHatched.Png"), System.Drawing.Imaging.ImageFormat.Png)
                            bmPictureIsotherm.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureIsotherm.Png"), System.Drawing.Imaging.ImageFormat.Png)

                            ' Wärmebrückenbildebehandlung nach Wertängerung entsprechend ändern
                            .SystemPictures.PictureBoundary = .GUID & ".PictureBoundary.Png"
                            .SystemPictures.PictureGradient = .GUID & ".PictureGradient.Png"
                            .SystemPictures.PictureHatched = .GUID & ".PictureHatched.Png"
                            .SystemPictures.PictureIsotherm = .GUID & ".PictureIsotherm.Png"

                            ' Materialien
                            For m = 0 To 9
                                With .Katalog_MaterialList(m)
                                    If XML_Bauteil_Material(m + 1) <> "" Then
                                        .GUID = System.Guid.NewGuid.ToString
                                    Else
                                        .GUID = ""
                                    End If

                                    .ShortName = (m + 1).ToString
                                    .Name = XML_Bauteil_Material(m + 1)
                                    .BB2Nummer = XML_Bauteil_BB2Nummer(m + 1)
                                End With
                            Next

                        End If
                    End With
                Next
                ' Reached only when no exception occurred; Close runs even when no entry matched
                ' the GUID.
                Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Order matters here: XML_Laden must fill the XML fields before the HTML table, the text boxes
    ''' and the layer list read them.
    ''' </summary>
    Private Sub Daten_Laden()
        Try
            ' Stopped first so this runs only once; an exception later in the method still leaves
            ' the timer stopped.
            Timer1.Stop()

            ' Xml auswerten
            XML_Laden()

            ' HTML-Anzeigen füllen
            Ergebnisse_eintragen()
            ' The sections go into editable boxes; whatever they contain on save becomes
            ' Abschnitt_1 to _4.
            Text_Abschnitt_0.Text = XML_Allgemein_Abschnitt_0
            Text_Abschnitt_1.Text = XML_Allgemein_Abschnitt_1
            Text_Abschnitt_2.Text = XML_Allgemein_Abschnitt_2
            Text_Abschnitt_3.Text = XML_Allgemein_Abschnitt_3


            ' Baulemente füllen
            Datenbanklabel_0.Text = XML_Allgemein_Bauteilname_1
            Datenbanklabel_1.Text = XML_Allgemein_Bauteilname_2
            Datenbanklabel_2.Text = XML_Allgemein_Bauteilname_3
            Datenbanklabel_3.Text = XML_Allgemein_Bauteilname_4

            ' Ausführung
            Dim Ausfuehrung As String
            ' Lines are joined only when non-empty and the remark is set off by a blank line, e.g.
            ' A, empty, C and remark R give A, C, blank line, R.
            Ausfuehrung = XML_Allgemein_Ausfuehrung_1
            If XML_Allgemein_Ausfuehrung_2 <> "" Then Ausfuehrung = Ausfuehrung & vbNewLine & XML_Allgemein_Ausfuehrung_2
            If XML_Allgemein_Ausfuehrung_3 <> "" Then Ausfuehrung = Ausfuehrung & vbNewLine & XML_Allgemein_Ausfuehrung_3
            If XML_Allgemein_Bemerkung <> "" Then Ausfuehrung = Ausfuehrung & vbNewLine & vbNewLine & XML_Allgemein_Bemerkung
            Text_Ausfuehrung.Text = Ausfuehrung

            ' Baustoffe aufbereiten
            Baustoffe_Fuellen()

            ' Bilder
            UltraPictureBox1.Image = Image.FromFile(My.Application.Info.DirectoryPath & "/Gleichwertigkeitsnachweis/" & Verzeichnis & "/Bild-1.gif")
            UltraPictureBox2.Image = Image.FromFile(My.Application.Info.DirectoryPath & "/Gleichwertigkeitsnachweis/" & Verzeichnis & "/Bild-2.gif")
            UltraPictureBox3.Image = Image.FromFile(My.Application.Info.DirectoryPath & "/Gleichwertigkeitsnachweis/" & Verzeichnis & "/Bild-3.gif")
            UltraPictureBox4.Image = Image.FromFile(My.Application.Info.DirectoryPath & "/Gleichwertigkeitsnachweis/" & Verzeichnis & "/Bild-0.gif")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering a symbol shows one of boxes 1 to 3 and hides the other two; box 4 is not touched by
    ''' these handlers.
    ''' </summary>
    Private Sub Symbol_1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Symbol_1.MouseMove
        UltraPictureBox1.Visible = True
        UltraPictureBox2.Visible = False
        UltraPictureBox3.Visible = False
    End Sub

    Private Sub Symbol_2_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Symbol_2.MouseMove
        UltraPictureBox1.Visible = False
        UltraPictureBox2.Visible = True
        UltraPictureBox3.Visible = False
    End Sub

    Private Sub Symbol_3_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Symbol_3.MouseMove
        UltraPictureBox1.Visible = False
        UltraPictureBox2.Visible = False
        UltraPictureBox3.Visible = True
    End Sub


    ''' <summary>
    ''' Streams BauteilDaten.xml node by node, tracking the current section element and the last tag
    ''' name, and hands every non-empty text node to Datensatz_Lesen.
    ''' </summary>
    Private Sub XML_Laden()
        Dim db_0 As Single = 0
        Dim db_1 As Single = 0
        Dim db_2 As Single = 0

        Dim XML_Typ As String = ""
        Dim XML_Wert As String = ""
        Dim XML_Bereich As String = ""

        Try
            ' Bauteildaten einlesen
            Dim reader As XmlReader = New XmlTextReader(My.Application.Info.DirectoryPath & "\Gleichwertigkeitsnachweis\" & Verzeichnis & "\BauteilDaten.xml") With {.XmlResolver = Nothing}
            While (reader.Read())
                ' Element-Namen auslesen
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        ' Element-Namen auslesen
                        Select Case reader.Name
                            ' A section element sets the section for all following text until the
                            ' next section element; its attributes are read in order and db_0
                            ' keeps the last value converted to Single, so a non-numeric attribute
                            ' throws into the handler and stops parsing.
                            Case "Allgemein",
                                "Bauteil"
                                XML_Bereich = reader.Name
                                If reader.AttributeCount > 0 Then
                                    While reader.MoveToNextAttribute()
                                        db_0 = reader.Value
                                    End While
                                End If
                            Case Else
                                ' Any other element becomes the current tag name; it is not reset
                                ' on end elements, so text appearing after a nested child is
                                ' attributed to that child's name.
                                If reader.Name <> "" Then XML_Typ = reader.Name
                        End Select
                    Case XmlNodeType.Text
                        If reader.Value <> "" Then
                            XML_Wert = reader.Value
                            ' Each text node is dispatched at once, so a tag repeated in the file
                            ' overwrites the earlier value and the last one wins.
                            Datensatz_Lesen(XML_Bereich, db_0, XML_Typ, XML_Wert)
                        End If
                End Select
            End While

            reader.Close()
            reader = Nothing

        Catch ex As Exception
            ' Fehler

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & "Fehlernummer: " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Fehler")

        End Try
    End Sub

    ''' <summary>
    ''' Maps one section, tag and text triple onto the matching field; unknown sections or tags are
    ''' ignored. Numeric tags arrive as strings and are converted implicitly, so a non-numeric value
    ''' throws, is reported and only that value is lost.
    ''' </summary>
    Sub Datensatz_Lesen(ByVal Bereich As String, ByVal Nr As Single, ByVal Typ As String, ByVal Wert As String)
        Try
            ' Datensätze auslesen
            Select Case Bereich
                Case "Allgemein"
                    Select Case Typ
                        Case "Gliederung-1" : XML_Allgemein_Gliederung_1 = Wert
                        Case "Gliederung-2" : XML_Allgemein_Gliederung_2 = Wert
                        Case "Gliederung-3" : XML_Allgemein_Gliederung_3 = Wert
                        Case "Bauteilname-1" : XML_Allgemein_Bauteilname_1 = Wert
                        Case "Bauteilname-2" : XML_Allgemein_Bauteilname_2 = Wert
                        Case "Bauteilname-3" : XML_Allgemein_Bauteilname_3 = Wert
                        Case "Bauteilname-4" : XML_Allgemein_Bauteilname_4 = Wert
                        Case "Abschnitt-0" : XML_Allgemein_Abschnitt_0 = Wert
                        Case "Abschnitt-1" : XML_Allgemein_Abschnitt_1 = Wert
                        Case "Abschnitt-2" : XML_Allgemein_Abschnitt_2 = Wert
                        Case "Abschnitt-3" : XML_Allgemein_Abschnitt_3 = Wert
                        Case "Ausfuehrung-1" : XML_Allgemein_Ausfuehrung_1 = Wert
                        Case "Ausfuehrung-2" : XML_Allgemein_Ausfuehrung_2 = Wert
                        Case "Ausfuehrung-3" : XML_Allgemein_Ausfuehrung_3 = Wert
                        Case "Bemerkung" : XML_Allgemein_Bemerkung = Wert
                        ' Division converts the text to Double first; the Integer then gets
                        ' banker's rounding, e.g. 1000 gives 1, 1500 gives 2 and 500 gives 0.
                        Case "Bauelement-Typ" : XML_Allgemein_Bauelement_Typ = Wert / 1000
                        ' Reference values are kept as thousandths of the file value, e.g. 45
                        ' becomes 0.045.
                        Case "Bauelement-Ref-Ers" : XML_Allgemein_Bauelement_Referenzwert_Ersatz = Wert / 1000
                        Case "Bauelement-Ref-Det" : XML_Allgemein_Bauelement_Referenzwert_Detailliert = Wert / 1000
                        Case "Bauelement-Korrekturwert" : XML_Allgemein_Bauelement_Referenzwert_Korrekturwert = Wert / 1000
                        Case "KategorieBeiblatt" : XML_Allgemein_Kategorie_Beiblatt = Wert
                        Case "ZugehoerigeKatB" : XML_Allgemein_Kategorie_B = Wert
                        Case "ZugehoerigeKatB-Ref-Ers" : XML_Allgemein_Kategorie_B_Referenzwert_Ersatz = Wert / 1000
                        Case "ZugehoerigeKatB-Ref-Det" : XML_Allgemein_Kategorie_B_Referenzwert_Detailliert = Wert / 1000
                        ' No scaling here, unlike the reference values; a fractional value is
                        ' rounded to Integer.
                        Case "Randbedingung" : XML_Allgemein_Randbedingung = Wert
                    End Select
                Case "Bauteil"
                    Select Case Typ
                        Case "Anzahl-Schichten" : XML_Bauteil_Anzahl_Schichten = Wert
                        ' Layer tags fill indexes 1 to 10; tag names outside Schicht-1 to
                        ' Schicht-10 fall through and are ignored.
                        Case "Schicht-1-Material" : XML_Bauteil_Material(1) = Wert
                        Case "Schicht-1-BB2Nummer" : XML_Bauteil_BB2Nummer(1) = Wert
                        Case "Schicht-2-Material" : XML_Bauteil_Material(2) = Wert
                        Case "Schicht-2-BB2Nummer" : XML_Bauteil_BB2Nummer(2) = Wert
                        Case "Schicht-3-Material" : XML_Bauteil_Material(3) = Wert
                        Case "Schicht-3-BB2Nummer" : XML_Bauteil_BB2Nummer(3) = Wert
                        Case "Schicht-4-Material" : XML_Bauteil_Material(4) = Wert
                        Case "Schicht-4-BB2Nummer" : XML_Bauteil_BB2Nummer(4) = Wert
                        Case "Schicht-5-Material" : XML_Bauteil_Material(5) = Wert
                        Case "Schicht-5-BB2Nummer" : XML_Bauteil_BB2Nummer(5) = Wert
                        Case "Schicht-6-Material" : XML_Bauteil_Material(6) = Wert
                        Case "Schicht-6-BB2Nummer" : XML_Bauteil_BB2Nummer(6) = Wert
                        Case "Schicht-7-Material" : XML_Bauteil_Material(7) = Wert
                        Case "Schicht-7-BB2Nummer" : XML_Bauteil_BB2Nummer(7) = Wert
                        Case "Schicht-8-Material" : XML_Bauteil_Material(8) = Wert
                        Case "Schicht-8-BB2Nummer" : XML_Bauteil_BB2Nummer(8) = Wert
                        Case "Schicht-9-Material" : XML_Bauteil_Material(9) = Wert
                        Case "Schicht-9-BB2Nummer" : XML_Bauteil_BB2Nummer(9) = Wert
                        Case "Schicht-10-Material" : XML_Bauteil_Material(10) = Wert
                        Case "Schicht-10-BB2Nummer" : XML_Bauteil_BB2Nummer(10) = Wert
                    End Select
            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch: Clear drops both columns and items, so the columns have to
    ''' be added again on each call.
    ''' </summary>
    Private Sub Baustoffe_Fuellen()
        Try
            ListView_Konstruktion.Clear()

            ' Titel
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Nr), 25, HorizontalAlignment.Center)
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), 300, HorizontalAlignment.Left)
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Baustoff), 80, HorizontalAlignment.Center)

            ' Datensätze 
            Dim Farbe As Color
            Dim ZeilenFarbe As Integer = 1
            Dim i As Integer

            ' The colour flips for every slot 1 to 10, filled or not, so shading follows slot
            ' numbers: with only layers 1 and 3 filled both rows are coloured, while layers 1 and
            ' 2 give coloured then white.
            For i = 1 To 10
                If ZeilenFarbe = 0 Then
                    ' weiße Zeile
                    Farbe = Color.White
                    ZeilenFarbe = 1
                Else
                    ' farbige Zeile
                    Farbe = Zeilenfarbe1(VB_Version.Optik)
                    ZeilenFarbe = 0
                End If

                If XML_Bauteil_Material(i) <> "" Then
                    ListView_Konstruktion.Items.Add(ListViewItemKonstruktion(CStr(i), XML_Bauteil_Material(i), XML_Bauteil_BB2Nummer(i), Farbe))
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a three-column row: the item text is the first column, material and BB2 number follow
    ''' as subitems 1 and 2, and all three get the same background.
    ''' </summary>
    Public Function ListViewItemKonstruktion(ByVal Nr As String, ByVal Material As String, ByVal BB2Nummer As String, ByVal Farbe As Color) As ListViewItem
        Dim li As New ListViewItem
        With li
            With .SubItems
                li.Text = Nr
                .Add(Material)
                .Add(BB2Nummer)

                li.BackColor = Farbe
                li.SubItems(1).BackColor = Farbe
                li.SubItems(2).BackColor = Farbe
            End With
        End With

        Return li
    End Function

    ''' <summary>
    ''' Only Text_Laenge is wired to this handler.
    ''' </summary>
    Private Sub Text_GotFocus(sender As System.Object, e As System.EventArgs) Handles Text_Laenge.GotFocus
        Try
            ' Textbox markieren
            Text_Markieren(sender)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound on sender, so it works for any control with Text and Select(start, length);
    ''' selecting the whole text lets typing replace the value.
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

    Private Sub Text_Laenge_LostFocus(sender As System.Object, e As System.EventArgs) Handles Text_Laenge.LostFocus

        Try
            ' A non-numeric entry, including an empty box, is replaced by 0 and focus is put back
            ' on the box.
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
    ''' Recomputes on leaving the formula box, so a length typed directly into Text_Laenge is
    ''' overwritten the next time this runs.
    ''' </summary>
    Private Sub Text_Formel_LostFocus(sender As System.Object, e As System.EventArgs) Handles Text_Formel.LostFocus
        Text_Formel_Berechnen()
    End Sub

    ''' <summary>
    ''' Turns Text_Formel into a length: numeric input is formatted directly, anything else has its
    ''' variable placeholders substituted and is evaluated by Formel_Berechnen, with the substituted
    ''' text shown in Text_Formel_Werte.
    ''' </summary>
    Private Sub Text_Formel_Berechnen()

        If Not IsNumeric(Text_Formel.Text) Then
            ' Formel ist nicht nummerisch, daher Formel erstellen

            Dim Formel As String
            Formel = CType(Text_Formel.Text, String)

            ' Wert aus den Variablen übernehmen
            Dim i As Integer
            For i = 1 To 500
                ' Each bracketed variable name is replaced by that variable's result for entries 1
                ' to 500, e.g. [a]*2 with a result of 3.5 becomes 3.5*2; placeholders with no
                ' matching variable stay in the text passed on.
                Formel = Replace(Formel, "[" & VB_Berechnungen(i).Variable & "]", VB_Berechnungen(i).Ergebnis)
            Next i

            Text_Formel_Werte.Text = Formel

            ' Formel berechnen
            Text_Laenge.Text = Formel_Berechnen(Formel)
        Else
            ' Formel ist nummerisch
            Text_Formel_Werte.Text = Text_Formel.Text
            ' The length is rounded to two decimals in the current number format, e.g. 2.456 gives
            ' 2.46.
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If


        ' Falls Formel keinen Wert hat
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
    End Sub


#Region "HTMLKatalogwerte"
    ''' <summary>
    ''' Composes the catalog summary from the XML fields and pushes it into HTMLKatalogwerte;
    ''' section rows span all four columns, value rows use the name, symbol with subscript, value
    ''' and unit columns.
    ''' </summary>
    Private Sub Ergebnisse_eintragen()
        ' Abschnitte eintragen, wenn nicht eingetragen auch nicht auszeichnen.
        Try
            Dim HTML As String = ""

            ' Katalogwerte anzeigen
            HTML = HTML & HTML_Tabelle_Abschnitt("Katalogwerte")
            ' The five-argument call picks the String overload, so the three Gliederung parts are
            ' shown joined with dots, e.g. 4, 2 and 1 as 4.2.1, dots included even when a part is
            ' empty.
            HTML = HTML & HTML_Tabelle_Zeile("Abschnitt BB2", "", "", XML_Allgemein_Gliederung_1 & "." & XML_Allgemein_Gliederung_2 & "." & XML_Allgemein_Gliederung_3, "")

            ' Referenzwerte abrufen
            HTML = HTML & HTML_Tabelle_Abschnitt("Referenzwerte")
            ' Six-argument calls use the Single overload, which formats with the given number of
            ' decimals, e.g. 0.5 with 2 prints 0.50.
            HTML = HTML & HTML_Tabelle_Zeile("Referenzwert", "ψ", "ref,Ers", XML_Allgemein_Bauelement_Referenzwert_Ersatz, 2, "W/(mK)")
            ' Only type 1 adds the detailed reference row and the correction row.
            If XML_Allgemein_Bauelement_Typ = 1 Then
                ' detaillierter Wert für Bauelemente mit Abminderung
                HTML = HTML & HTML_Tabelle_Zeile("", "ψ", "ref,Det", XML_Allgemein_Bauelement_Referenzwert_Detailliert, 2, "W/(mK)")
                ' Bauelement-Korrekturwert
                HTML = HTML & HTML_Tabelle_Zeile("Korrektur Bauelement", "", "", XML_Allgemein_Bauelement_Referenzwert_Korrekturwert, 2, "W/(mK)")
            End If
            HTML = HTML & HTML_Tabelle_Zeile_Leerzeile()

            ' Systembild anzeigen
            HTML = HTML & HTML_Tabelle_Abschnitt("Kategorie")
            HTML = HTML & HTML_Tabelle_Zeile("Kategorie", "", "", XML_Allgemein_Kategorie_Beiblatt, "")
            ' The category-B block appears only for category A with type 0 or 1; any other
            ' combination shows just the category letter.
            If XML_Allgemein_Kategorie_Beiblatt = "A" Then
                Select Case XML_Allgemein_Bauelement_Typ
                    Case 0
                        HTML = HTML & HTML_Tabelle_Zeile("", "ψ", "ref,Ers,A", XML_Allgemein_Bauelement_Referenzwert_Ersatz, 2, "W/(mK)")
                        HTML = HTML & HTML_Tabelle_Zeile_Leerzeile()
                        HTML = HTML & HTML_Tabelle_Ueberschrift("Zugehöriges Bild aus Kategorie B")
                        HTML = HTML & HTML_Tabelle_Zeile("Bild Nr.", "", "", XML_Allgemein_Kategorie_B, "")
                        ' With five arguments the Single goes to the String overload and is
                        ' printed by default conversion instead of fixed decimals, e.g. 0.5 as 0.5
                        ' rather than 0.50.
                        HTML = HTML & HTML_Tabelle_Zeile("", "ψ", "ref,Ers,B", XML_Allgemein_Kategorie_B_Referenzwert_Ersatz, "W/(mK)")
                    Case 1
                        HTML = HTML & HTML_Tabelle_Zeile("", "ψ", "ref,Det,A", XML_Allgemein_Bauelement_Referenzwert_Detailliert, 2, "W/(mK)")
                        HTML = HTML & HTML_Tabelle_Zeile_Leerzeile()
                        HTML = HTML & HTML_Tabelle_Ueberschrift("Zugehöriges Bild aus Kategorie B")
                        HTML = HTML & HTML_Tabelle_Zeile("Bild Nr.", "", "", XML_Allgemein_Kategorie_B, "")
                        HTML = HTML & HTML_Tabelle_Zeile("", "ψ", "ref,Det,B", XML_Allgemein_Kategorie_B_Referenzwert_Detailliert, "W/(mK)")
                End Select
            End If
            HTML = HTML & HTML_Tabelle_Zeile_Leerzeile()

            ' Randbedingung anzeigen
            HTML = HTML & HTML_Tabelle_Abschnitt("Randbedingung")
            ' Zero decimals prints the boundary condition as a whole number.
            HTML = HTML & HTML_Tabelle_Zeile("Randbedingung", "", "", XML_Allgemein_Randbedingung, 0, "")
            HTML = HTML & HTML_Tabelle_Zeile_Leerzeile()

            ' Anzeigen
            wbShowHTML(HTMLKatalogwerte, HTML_Start() & HTML_Tabelle_Start() & HTML & HTML_Tabelle_Ende() & HTML_Ende())

        Catch ex As Exception
            ' Fehler
            MsgBox(ex.Message & " / " & ex.StackTrace)
        End Try
    End Sub

    ' HTML-TEIL
    Function HTML_Start() As String
        ' Opens a document with an empty title; HTML_Ende closes the body and html tags again.
        HTML_Start = "<html>" & _
        "<head>" & _
        "<title></title>" & _
        "</head>" & _
        "<body>"
    End Function

    Function HTML_Ende() As String
        HTML_Ende = "</body>" & _
                    "</html>"
    End Function

    Function HTML_Tabelle_Start() As String
        ' Full-width table without border; the row helpers below assume four columns.
        HTML_Tabelle_Start = "<table align=""left"" border=""0"" cellpadding=""1"" cellspacing=""1"" width=""100%""><tbody>"
    End Function

    ''' <summary>
    ''' Grey section header spanning all four columns, bold and underlined with explicit black text.
    ''' </summary>
    Function HTML_Tabelle_Abschnitt(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "12"
        HTML_Tabelle_Abschnitt = "<tr bgcolor=""lightgray"">" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif; color:black;""><strong><u>" & Bezeichnung & "</u></strong></span></span></td>" & _
                            "</tr>"
    End Function

    ''' <summary>
    ''' Same grey, bold, underlined layout as the section header, but without an explicit text
    ''' colour.
    ''' </summary>
    Function HTML_Tabelle_Ueberschrift(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "12"
        HTML_Tabelle_Ueberschrift = "<tr bgcolor=""lightgray"">" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;""><strong><u>" & Bezeichnung & "</u></strong></span></span></td>" & _
                            "</tr>"
    End Function

    ''' <summary>
    ''' Unshaded 14px bold underlined row in red across all four columns.
    ''' </summary>
    Function HTML_Tabelle_Ergebnis_Rot(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "14"
        HTML_Tabelle_Ergebnis_Rot = "<tr>" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif; color:red;""><strong><u>" & Bezeichnung & "</u></strong></span></span></td>" & _
                            "</tr>"
    End Function

    ''' <summary>
    ''' Green counterpart of the red result row, same size and layout.
    ''' </summary>
    Function HTML_Tabelle_Ergebnis_Gruen(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "14"
        HTML_Tabelle_Ergebnis_Gruen = "<tr>" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif; color:green;""><strong><u>" & Bezeichnung & "</u></strong></span></span></td>" & _
                            "</tr>"
    End Function

    ''' <summary>
    ''' The value cell is FormatNumber(Ergebnis, Kommastelle), so decimals are fixed and the
    ''' separators follow the current culture, e.g. 1234.5 with 2 gives 1,234.50 under an English
    ''' culture.
    ''' </summary>
    Function HTML_Tabelle_Zeile(ByVal Bezeichnung As String, ByVal Formelbuchstabe As String, ByVal Indize As String, ByVal Ergebnis As Single, ByVal Kommastelle As Integer, ByVal Einheit As String) As String
        Dim Groesse As String = "12"
        HTML_Tabelle_Zeile = "<tr>" & _
                            "<td width=""55%""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Bezeichnung & "</span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%"" style=""text-align: Left;""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Formelbuchstabe & "<sub>" & Indize & "</sub></span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%"" style=""text-align: Right;""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & FormatNumber(Ergebnis, Kommastelle) & "</span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Einheit & "</span></span></td>" & _
                            "</tr>"
    End Function

    ''' <summary>
    ''' Same four-cell layout, but the value is inserted as given, so callers pass preformatted
    ''' text.
    ''' </summary>
    Function HTML_Tabelle_Zeile(ByVal Bezeichnung As String, ByVal Formelbuchstabe As String, ByVal Indize As String, ByVal Ergebnis As String, ByVal Einheit As String) As String
        Dim Groesse As String = "12"
        HTML_Tabelle_Zeile = "<tr>" & _
                            "<td width=""55%""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Bezeichnung & "</span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%"" style=""text-align: Left;""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Formelbuchstabe & "<sub>" & Indize & "</sub></span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%"" style=""text-align: Right;""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Ergebnis & "</span></span></td>" & vbCrLf & vbTab & vbTab & vbTab & _
                            "<td width=""15%""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;"">" & Einheit & "</span></span></td>" & _
                            "</tr>"
    End Function

    ' Abschnitt oder Kopfzeilen
    Function HTML_Tabelle_Zeile_Abschnitt(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "12"
        ' Unshaded bold underlined heading row, unlike the grey HTML_Tabelle_Abschnitt.
        HTML_Tabelle_Zeile_Abschnitt = "<tr>" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;""><strong><u>" & Bezeichnung & "</u></strong></span></span></td>" & _
                            "</tr>"
    End Function

    Function HTML_Tabelle_Zeile_Leerzeile() As String
        Dim Groesse As String = "12"
        ' The cell holds a non-breaking space, ChrW(160), so the empty row keeps its text height
        ' instead of collapsing.
        HTML_Tabelle_Zeile_Leerzeile = "<tr>" & _
        "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif;""><strong>" & ChrW(160) & "</strong></span></span></td>" & _
        "</tr>"
    End Function

    Function HTML_Tabelle_Zeile_Hinweis_Rot(ByVal Bezeichnung As String) As String
        Dim Groesse As String = "10"
        ' Smaller 10px red note row across all four columns.
        HTML_Tabelle_Zeile_Hinweis_Rot = "<tr>" & _
                            "<td colspan=""4""><span style=""font-size: " & Groesse & "px;""><span style=""font-family: arial, helvetica, sans - serif; color:red;"">" & Bezeichnung & "</span></span></td>" & _
                            "</tr>"
    End Function

    Function HTML_Tabelle_Ende() As String
        HTML_Tabelle_Ende = "</tbody></table>"
    End Function

    ''' <summary>
    ''' Body.InnerHtml needs a loaded document, so the browser is first sent to about:blank when it
    ''' has no URL or shows another page.
    ''' </summary>
    Private Sub wbShowHTML(ByVal WebBrowser As WebBrowser, ByVal HtmlText As String)
        ' Show the HTML text
        With WebBrowser
            If IsNothing(.Url) OrElse .Url.AbsoluteUri <> "about:blank" Then
                .Navigate("about:blank")
                ' DoEvents lets the control process the navigation so Document.Body exists before
                ' the assignment; other pending UI events can also run at this point.
                Application.DoEvents()
            End If

            ' Replaces the body content on each call, so only the latest table is shown; the save
            ' handler reads this same InnerHtml back into the entry.
            .Document.Body.InnerHtml = HtmlText
        End With
    End Sub
#End Region

End Class
End Namespace
