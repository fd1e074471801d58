' Shows and edits one catalogue-type thermal bridge entry from the shared VB_Waermebruecke array,
' found by its GUID, and writes the edits back on OK. The constructor finds the entry and labels
' the controls. Form_Load copies the stored fields into the controls and calls Daten_Laden, which
' reads the catalogue directory's BauteilDaten.dat and BauteilDaten.rtf, fills up to four selector
' lists and then allows recalculation through the VB_Jetzt_Fertig flag. Every later selector
' change reruns Alles_Aktualisieren, which rebuilds the layers, swaps the pictures, computes two
' U-values and looks up the Psi value with its equivalence text. The OK handler stores selections,
' result text, U-values, layers and three PNG snapshots under a fresh GUID.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Math

Namespace Start
Public Class Form_Katalog_Detail
    ''' <summary>
    ''' GUID passed to the constructor; the OK handler matches entries against it, so it must stay
    ''' the original value even after the entry receives a new GUID.
    ''' </summary>
    Dim Form_Guid As String
    ''' <summary>
    ''' Index into VB_Waermebruecke of the edited entry, set by the constructor search; all loaders
    ''' read the catalogue directory and stored selections through it. If no GUID matches, it keeps
    ''' its default of 0.
    ''' </summary>
    Dim Form_Guid_Nr As Integer

    Dim VB_Bauteil_Typ As Single

    Dim VB_Bauteil_Nr As Single
    Dim VB_Bauteil_Bezeichnung As String
    Dim VB_Bauteil_Laenge As Single

    Dim VB_Bauteil_Phi As Single

    Dim VB_Verzeichnis_WB As String

    Dim VB_Bauteil_Auswahl_1 As Single
    Dim VB_Bauteil_Auswahl_2 As Single
    Dim VB_Bauteil_Auswahl_3 As Single
    Dim VB_Bauteil_Auswahl_4 As Single

    ''' <summary>
    ''' Gate for Alles_Aktualisieren: stays 0 while Daten_Laden fills the selectors, so the
    ''' SelectedIndexChanged events raised by that filling do not trigger a recalculation against
    ''' half-filled lists; Daten_Laden sets it to 1 at the very end.
    ''' </summary>
    Dim VB_Jetzt_Fertig As Single
    ''' <summary>
    ''' Layer table used by slots 1 to 8; element 0 is never filled. Baustoffe_Laden fills it from
    ''' the "Bauteil" section, then Baustoffe_Fuellen overwrites some slots with the chosen variants
    ''' before U_Wert_Fuellen and the OK handler read it.
    ''' </summary>
    Dim VB_Bauteil_Name(8) As String
    Dim VB_Bauteil_Dichte(8) As Single
    Dim VB_Bauteil_Lambda(8) As Single
    Dim VB_Bauteil_Dicke(8) As Single

    ''' <summary>
    ''' Computed U-values: element 0 holds U1 and element 1 holds U2 (0 when the second value is
    ''' hidden); the OK handler copies both into Katalog_UValueList.
    ''' </summary>
    Dim VB_UWert(2) As Single

    ''' <summary>
    ''' Upper bounds of the variant arrays below: variable group 1 holds entries 1 to 25, groups 2
    ''' to 4 hold entries 1 to 10 each, with element 0 left unfilled.
    ''' </summary>
    Dim VB_Anzahl_Variablen_1 As Single = 25
    Dim VB_Anzahl_Variablen_2_4 As Single = 10
    ''' <summary>
    ''' Variant tables per selector, indexed by list position plus one, so the first combo item maps
    ''' to entry 1. Element 0 stays empty or zero and is what Baustoffe_Fuellen reads when a
    ''' selector has no selection.
    ''' </summary>
    Dim VB_Bauteil_Name_Variable_1(VB_Anzahl_Variablen_1) As String
    Dim VB_Bauteil_Dichte_Variable_1(VB_Anzahl_Variablen_1) As Single
    Dim VB_Bauteil_Lambda_Variable_1(VB_Anzahl_Variablen_1) As Single
    Dim VB_Bauteil_Dicke_Variable_1(VB_Anzahl_Variablen_1) As Single

    Dim VB_Bauteil_Name_Variable_2(VB_Anzahl_Variablen_2_4) As String
    Dim VB_Bauteil_Dichte_Variable_2(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Lambda_Variable_2(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Dicke_Variable_2(VB_Anzahl_Variablen_2_4) As Single

    Dim VB_Bauteil_Name_Variable_3(VB_Anzahl_Variablen_2_4) As String
    Dim VB_Bauteil_Dichte_Variable_3(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Lambda_Variable_3(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Dicke_Variable_3(VB_Anzahl_Variablen_2_4) As Single

    Dim VB_Bauteil_Name_Variable_4(VB_Anzahl_Variablen_2_4) As String
    Dim VB_Bauteil_Dichte_Variable_4(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Lambda_Variable_4(VB_Anzahl_Variablen_2_4) As Single
    Dim VB_Bauteil_Dicke_Variable_4(VB_Anzahl_Variablen_2_4) As Single

    ''' <summary>
    ''' Builds the form for the entry whose GUID is given; the lookup must happen here because
    ''' Form_Load and every loader address the entry only through Form_Guid_Nr.
    ''' </summary>
    Public Sub New(ByVal GUID As String)
        InitializeComponent()
        Try
            Me.Text = MySprache(My.Settings.Beschriftung_Katalogdetail)

            Form_Guid = GUID

            Dim i As Integer
            ' Scans entries 0 to 200 without stopping, so if several entries share the GUID the
            ' last one wins.
            For i = 0 To 200             'Suche die Zeile des ausgewählten Bauteils
                With VB_Waermebruecke(i)
                    If .GUID = Form_Guid Then Form_Guid_Nr = i
                End With
            Next


            ' Each calculation type is stored with item data equal to its position, from 0 to 7;
            ' Form_Load and the OK handler work with that item data, not with the visible text, so
            ' the order here fixes the mapping, e.g. item data 6 is the catalogue type.
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_0)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 0, 0)      'Keine Berechnung
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_1)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 1, 1)      'Überschlägig
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_2)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 2, 2)      'Geometriemodelle
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_3)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 3, 3)      'Manuelle Eingabe
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_4)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 4, 4)      'Standard Wärmebrücke
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_5)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 5, 5)      'DIN EN ISO 10211
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_6)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 6, 6)      'Katalog
            Combo_Berechnungsart.Items.Add(MySprache(My.Settings.Berechnungsart_7)) : Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Combo_Berechnungsart, 7, 7)      'Protokoll

            ' Tab captions and all labels come from the language lookup MySprache with the keys
            ' kept in My.Settings.
            TabControl.Tabs("Konstruktionsaufbau").Text = MySprache(My.Settings.Beschriftung_Konstruktionsaufbau)
            TabControl.Tabs("Temperaturverlauf").Text = MySprache(My.Settings.Beschriftung_Temperaturverlauf)
            TabControl.Tabs("Waermebrueckenfaktor").Text = MySprache(My.Settings.Beschriftung_Waermebrueckenfaktor)

            Label_Uwert_1.Text = MySprache(My.Settings.Beschriftung_U_Wert) & " 1"
            Label_Uwert_2.Text = MySprache(My.Settings.Beschriftung_U_Wert) & " 2"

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
            Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)

            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the stored entry into the controls, then calls Daten_Laden last because the catalogue
    ''' loaders need the stored selections and the computed length in place. Any exception is shown
    ''' and closes the form.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim i As Integer
            Dim Berechnungsart As Integer

            With VB_Waermebruecke(Form_Guid_Nr)


                Text_Bezeichnung.Text = .Bezeichnung
                Check_Aktiv.Value = .Aktiv
                Text_Laenge.Text = .Laenge
                Text_Formel.Text = .Laenge_Formel
                ' Evaluates the stored length formula right away, so Text_Laenge reflects the
                ' formula rather than only the stored length.
                Text_Formel_Berechnen()
                ' Only the "Katalog" calculation type is recognised; any other CalcType leaves
                ' Berechnungsart at 0, so the combo selects the item whose data is 0.
                Select Case .CalcType
                    Case "Katalog"
                        Berechnungsart = 6
                End Select

                ' Searches by item data rather than by index, so the selection stays correct if
                ' the list order ever differs from the data values.
                For i = 0 To Combo_Berechnungsart.Items.Count - 1          'Auswahl des Comboboxeintrags der ausgewählten Berechnungsart des Bauteils
                    If Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(Combo_Berechnungsart, i) = Berechnungsart Then Combo_Berechnungsart.SelectedIndex = i
                Next

                With .Generell
                    Text_Position.Text = .PositionNum
                    Text_Positionsbezeichnung.Text = .PositionName

                    Text_Bemerkung_1.Text = .Remark1
                    Text_Bemerkung_2.Text = .Remark2
                    Text_Bemerkung_3.Text = .Remark3
                    Text_Bemerkung_4.Text = .Remark4
                End With

                ' Focus starts in the name box.
                Text_Bezeichnung.Select()
            End With

            ' Runs after the controls are filled; Daten_Laden fills in a default name only when
            ' the stored one is empty.
            Daten_Laden()
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        End Try
    End Sub



    ''' <summary>
    ''' Closes without writing anything back to VB_Waermebruecke.
    ''' </summary>
    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the name and the length, then writes every field of the matching entry, renames it
    ''' with a new GUID, saves three PNG pictures under that GUID and rebuilds its U-value and
    ''' material lists. The form closes only when both checks pass.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Dim i, k, Berechnungsart As Integer

        ' An empty name switches to tab 1 and puts the cursor in the name box; nothing is saved.
        If Text_Bezeichnung.Text = "" Then
            MsgBox(MySprache(My.Settings.Meldung_Bezeichnung))      'Bitte Buchstaben eintragen
            TabControl.Tabs(1).Selected = True
            Text_Bezeichnung.Select()
        Else
            ' A length of 0 switches to tab 2 and focuses the formula box instead of saving; the
            ' OK/Cancel answer of the message is not evaluated.
            If CSng(Text_Laenge.Text) = 0 Then
                MsgBox(MySprache(My.Settings.Meldung_Bauteillaenge), MsgBoxStyle.OkCancel, MySprache(My.Settings.Beschriftung_Achtung))     'Die Bauteillänge muss größer Null sein
                TabControl.Tabs(2).Selected = True
                Text_Formel.Select()
            Else


                ' Walks all 201 entries and compares each with Form_Guid, the GUID held from the
                ' constructor, not with Form_Guid_Nr.
                For i = 0 To 200

                    With VB_Waermebruecke(i)
                        If .GUID = Form_Guid Then
                            .Bezeichnung = Text_Bezeichnung.Text
                            .Aktiv = Check_Aktiv.Value
                            .Laenge = CSng(Text_Laenge.Text)
                            .Laenge_Formel = Text_Formel.Text
                            ' The Psi value shown in Text_Psi, set by Phi_Fuellen, is stored both
                            ' as the manual value and as the calculation result.
                            .Psi_Manuell = Text_Psi.Text
                            .ResultsPsiValueCalculation.Value_Psi = Text_Psi.Text
                            ' Only item data 6 writes a calculation type; any other selection
                            ' leaves CalcType and CalcWithMultiTemp unchanged.
                            Berechnungsart = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                            Select Case Berechnungsart
                                Case 6              'Katalog
                                    .CalcType = "Katalog"
                                    .CalcWithMultiTemp = False
                            End Select
                            With .Generell
                                .PositionNum = Text_Position.Text
                                .PositionName = Text_Positionsbezeichnung.Text

                                .Remark1 = Text_Bemerkung_1.Text
                                .Remark2 = Text_Bemerkung_2.Text
                                .Remark3 = Text_Bemerkung_3.Text
                                .Remark4 = Text_Bemerkung_4.Text
                            End With

                            ' Stores the selector indexes so Daten_Laden can restore them next
                            ' time, and the whole result RTF as the equivalence proof.
                            With .Katalog
                                .Auswahl_1 = Auswahl_Bauteil_1.SelectedIndex
                                .Auswahl_2 = Auswahl_Bauteil_2.SelectedIndex
                                .Auswahl_3 = Auswahl_Bauteil_3.SelectedIndex
                                .Auswahl_4 = Auswahl_Bauteil_4.SelectedIndex

                                .Gleichwertigkeit = RichTextBox_Ergebnis.Rtf

                            End With


                            ' A new GUID is assigned before the pictures are saved because the
                            ' file names below are built from it; the entry is therefore found
                            ' under a different GUID after saving.
                            .GUID = System.Guid.NewGuid.ToString

                            ' The picture boxes are mapped to files as follows: box 3 becomes the
                            ' boundary picture, box 1 the gradient picture and box 2 the hatched
                            ' picture. They are written to VB_Version.TempPfad, and only the file
                            ' names are stored in SystemPictures.
                            Dim bmp_Psi_Wert As Bitmap = DirectCast(UltraPictureBox3.Image, Bitmap)
                            Dim bmp_Konstruktion As Bitmap = DirectCast(UltraPictureBox1.Image, Bitmap)
                            Dim bmp_Temperaturverlauf As Bitmap = DirectCast(UltraPictureBox2.Image, Bitmap)
                            bmp_Psi_Wert.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureBoundary.Png"), Imaging.ImageFormat.Png)
                            bmp_Konstruktion.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureGradient.Png"), Imaging.ImageFormat.Png)
                            bmp_Temperaturverlauf.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHatched.Png"), Imaging.ImageFormat.Png)
                            .SystemPictures.PictureBoundary = .GUID & ".PictureBoundary.Png"
                            .SystemPictures.PictureGradient = .GUID & ".PictureGradient.Png"
                            .SystemPictures.PictureHatched = .GUID & ".PictureHatched.Png"

                            ' Two U-value slots: a slot gets a GUID only when its value is above
                            ' 0, otherwise an empty GUID, e.g. a hidden second U-value stored as 0
                            ' gets "".
                            For k = 0 To 1

                                With .Katalog_UValueList(k)
                                    If VB_UWert(k) > 0 Then .GUID = System.Guid.NewGuid.ToString Else .GUID = ""

                                    .ShortName = "U" & CStr(k + 1)
                                    .Name = "UWert " & CStr(k + 1)
                                    .ValueU = VB_UWert(k)

                                End With
                            Next

                            ' Material slot k takes layer k+1 of the layer table, so slots 0 to 7
                            ' mirror layers 1 to 8; a layer with Lambda 0 or less gets an empty
                            ' GUID.
                            For k = 0 To 7

                                With .Katalog_MaterialList(k)
                                    If VB_Bauteil_Lambda(k + 1) > 0 Then .GUID = System.Guid.NewGuid.ToString Else .GUID = ""
                                    .ShortName = CStr(k + 1)
                                    .Name = VB_Bauteil_Name(k + 1)
                                    .Lambda = VB_Bauteil_Lambda(k + 1)
                                    .Rohdichte = VB_Bauteil_Dichte(k + 1)
                                End With    'Katalog_MaterialList

                            Next


                        End If

                    End With
                Next

                ' Closes only after the whole search loop, so all entries carrying the old GUID
                ' have been written.
                Me.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads the catalogue's general section, restores the saved selector indexes and finally opens
    ''' the recalculation gate. The path is the application directory plus Katalog\DIN\ plus the
    ''' entry's Katalog.Verzeichnis.
    ''' </summary>
    Private Sub Daten_Laden()
        Dim INI As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim Anzahl_Variablen As String
        Dim o, i As Single


        ' Four descriptive labels from the keys Bauteilname-1 to Bauteilname-4 of section
        ' "Allgemein", each empty when the key is missing.
        Datenbanklabel_0.Text = INI.ReadString("Allgemein", "Bauteilname-1", "").ToString
        Datenbanklabel_1.Text = INI.ReadString("Allgemein", "Bauteilname-2", "").ToString
        Datenbanklabel_2.Text = INI.ReadString("Allgemein", "Bauteilname-3", "").ToString
        Datenbanklabel_3.Text = INI.ReadString("Allgemein", "Bauteilname-4", "").ToString

        ' A missing name is built from the second and third labels, e.g. "Wall" and "Type A" give
        ' "Wall (Type A)".
        If Text_Bezeichnung.Text = "" Then Text_Bezeichnung.Text = Datenbanklabel_1.Text & " (" & Datenbanklabel_2.Text & ")"
        ' Loads the conditions text shown next to the selectors; the zoom factor 1.3 enlarges it.
        RichTextBox_Bedingungen.LoadFile(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.rtf")
        RichTextBox_Bedingungen.ZoomFactor = 1.3!

        ' AnzahlVariablen decides how many selectors are filled and shown. Only the texts "1" to
        ' "4" are handled; any other value, including a missing key, fills none of the lists.
        Anzahl_Variablen = INI.ReadString("Allgemein", "AnzahlVariablen", "").ToString
        Select Case Anzahl_Variablen
            Case "1"
                ' With a single variable, selector 1 and its label are moved to a fixed top
                ' position.
                Auswahl_Bauteil_1.Top = 17
                Label_Bauteil_1.Top = 19
                ' Each list takes "Anzahl" entries (default 1) named Name-Variable-1,
                ' Name-Variable-2 and so on, so list position p matches file entry p+1.
                o = INI.ReadInteger("Variable-1", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_1.Items.Add(INI.ReadString("Variable-1", "Name-Variable-" & i).ToString)
                Next
                ' Setting SelectedIndex raises SelectedIndexChanged, but VB_Jetzt_Fertig is still
                ' 0 at this point, so Alles_Aktualisieren does nothing yet.
                Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1

            Case "2"
                ' Selectors 2 to 4 and their labels are made visible only for the counts that use
                ' them.
                Auswahl_Bauteil_2.Visible = True
                Label_Bauteil_2.Visible = True

                o = INI.ReadInteger("Variable-1", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_1.Items.Add(INI.ReadString("Variable-1", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-2", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_2.Items.Add(INI.ReadString("Variable-2", "Name-Variable-" & i).ToString)
                Next
                Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2
            Case "3"
                Auswahl_Bauteil_2.Visible = True
                Label_Bauteil_2.Visible = True
                Auswahl_Bauteil_3.Visible = True
                Label_Bauteil_3.Visible = True

                o = INI.ReadInteger("Variable-1", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_1.Items.Add(INI.ReadString("Variable-1", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-2", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_2.Items.Add(INI.ReadString("Variable-2", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-3", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_3.Items.Add(INI.ReadString("Variable-3", "Name-Variable-" & i).ToString)
                Next
                Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2
                Auswahl_Bauteil_3.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_3
            Case "4"
                Auswahl_Bauteil_2.Visible = True
                Label_Bauteil_2.Visible = True
                Auswahl_Bauteil_3.Visible = True
                Label_Bauteil_3.Visible = True
                Auswahl_Bauteil_4.Visible = True
                Label_Bauteil_4.Visible = True

                o = INI.ReadInteger("Variable-1", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_1.Items.Add(INI.ReadString("Variable-1", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-2", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_2.Items.Add(INI.ReadString("Variable-2", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-3", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_3.Items.Add(INI.ReadString("Variable-3", "Name-Variable-" & i).ToString)
                Next
                o = INI.ReadInteger("Variable-4", "Anzahl", 1)
                For i = 1 To o
                    Auswahl_Bauteil_4.Items.Add(INI.ReadString("Variable-4", "Name-Variable-" & i).ToString)
                Next
                Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2
                Auswahl_Bauteil_3.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_3
                Auswahl_Bauteil_4.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_4
        End Select


        ' Only now is recalculation allowed; the direct call then computes everything once with
        ' the restored selections.
        VB_Jetzt_Fertig = 1
        Alles_Aktualisieren()
    End Sub

    ''' <summary>
    ''' Runs the full recalculation in a fixed order: raw layer data, overlay of the chosen
    ''' variants, pictures, U-values, Psi. U_Wert_Fuellen relies on the layer table completed by the
    ''' first two steps. Does nothing while VB_Jetzt_Fertig is not 1.
    ''' </summary>
    Private Sub Alles_Aktualisieren()
        If VB_Jetzt_Fertig = 1 Then
            Baustoffe_Laden()
            Baustoffe_Fuellen()
            Bilder_Laden()
            U_Wert_Fuellen()
            Phi_Fuellen()
        End If
    End Sub

    ''' <summary>
    ''' Rereads the 8 base layers and all variant entries on every call, which resets any slot that
    ''' Baustoffe_Fuellen replaced the last time.
    ''' </summary>
    Private Sub Baustoffe_Laden()                       'Liest alle Informationen aus der Datei BauteilDaten.dat aus (Bauteilname, Rohdichte, Lambda, Dicke..)....
        Dim INI As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim i As Single

        i = 1
        Do
            VB_Bauteil_Name(i) = INI.ReadString("Bauteil", "Name-" & i, "").ToString
            ' Density, lambda and thickness are each divided by 1000 after reading, e.g. a stored
            ' "870" becomes 0.87; missing keys give 0.
            VB_Bauteil_Dichte(i) = INI.ReadSingle("Bauteil", "Dichte-" & i, "0") / 1000
            VB_Bauteil_Lambda(i) = INI.ReadSingle("Bauteil", "Lambda-" & i, "0") / 1000
            VB_Bauteil_Dicke(i) = INI.ReadSingle("Bauteil", "Dicke-" & i, "0") / 1000
            i = i + 1
        Loop Until i > 8


        ' Group 1 reads up to 25 variants, groups 2 to 4 up to 10 each, whatever Anzahl says;
        ' missing keys simply leave empty names and zeros.
        For i = 1 To VB_Anzahl_Variablen_1
            VB_Bauteil_Name_Variable_1(i) = INI.ReadString("Variable-1", "Name-Variable-" & i, "").ToString
            VB_Bauteil_Dichte_Variable_1(i) = INI.ReadSingle("Variable-1", "Dichte-Variable-" & i, "0") / 1000
            VB_Bauteil_Lambda_Variable_1(i) = INI.ReadSingle("Variable-1", "Lambda-Variable-" & i, "0") / 1000
            VB_Bauteil_Dicke_Variable_1(i) = INI.ReadSingle("Variable-1", "Dicke-Variable-" & i, "0") / 1000
        Next

        For i = 1 To VB_Anzahl_Variablen_2_4
            VB_Bauteil_Name_Variable_2(i) = INI.ReadString("Variable-2", "Name-Variable-" & i, "").ToString
            VB_Bauteil_Name_Variable_3(i) = INI.ReadString("Variable-3", "Name-Variable-" & i, "").ToString
            VB_Bauteil_Name_Variable_4(i) = INI.ReadString("Variable-4", "Name-Variable-" & i, "").ToString

            VB_Bauteil_Dichte_Variable_2(i) = INI.ReadSingle("Variable-2", "Dichte-Variable-" & i, "0") / 1000
            VB_Bauteil_Dichte_Variable_3(i) = INI.ReadSingle("Variable-3", "Dichte-Variable-" & i, "0") / 1000
            VB_Bauteil_Dichte_Variable_4(i) = INI.ReadSingle("Variable-4", "Dichte-Variable-" & i, "0") / 1000

            VB_Bauteil_Lambda_Variable_2(i) = INI.ReadSingle("Variable-2", "Lambda-Variable-" & i, "0") / 1000
            VB_Bauteil_Lambda_Variable_3(i) = INI.ReadSingle("Variable-3", "Lambda-Variable-" & i, "0") / 1000
            VB_Bauteil_Lambda_Variable_4(i) = INI.ReadSingle("Variable-4", "Lambda-Variable-" & i, "0") / 1000

            VB_Bauteil_Dicke_Variable_2(i) = INI.ReadSingle("Variable-2", "Dicke-Variable-" & i, "0") / 1000
            VB_Bauteil_Dicke_Variable_3(i) = INI.ReadSingle("Variable-3", "Dicke-Variable-" & i, "0") / 1000
            VB_Bauteil_Dicke_Variable_4(i) = INI.ReadSingle("Variable-4", "Dicke-Variable-" & i, "0") / 1000
        Next
    End Sub


    ''' <summary>
    ''' For each active variable group, copies the chosen variant into the layer slot named by that
    ''' group's BaustofftabellenNr, then rebuilds the construction list from slots 1 to 8.
    ''' </summary>
    Private Sub Baustoffe_Fuellen()
        Dim INI As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim AnzahlVariablen, ArtTabelle As String
        Dim PositionVariable As Single

        ' The count is stored in a String and compared as a number, so for example 3 runs the
        ' blocks for groups 1, 2 and 3.
        AnzahlVariablen = INI.ReadLong("Allgemein", "AnzahlVariablen", 1)
        If AnzahlVariablen >= 1 Then
            ' Target slot in the 8-slot layer table; e.g. BaustofftabellenNr=3 with the second
            ' list item chosen puts Variable-1 entry 2 into slot 3.
            ArtTabelle = INI.ReadLong("Variable-1", "BaustofftabellenNr", 1)        'Auswahl an welcher Stelle die Baustoffdaten eintragegen werden
            ' Selection index plus one gives the variant number; with no selection (-1) this
            ' becomes 0 and copies the unfilled element 0, an empty name with zero values.
            PositionVariable = CStr(Auswahl_Bauteil_1.SelectedIndex + 1).ToString

            VB_Bauteil_Name(CSng(ArtTabelle)) = VB_Bauteil_Name_Variable_1(PositionVariable)
            VB_Bauteil_Dichte(CSng(ArtTabelle)) = VB_Bauteil_Dichte_Variable_1(PositionVariable)
            VB_Bauteil_Lambda(CSng(ArtTabelle)) = VB_Bauteil_Lambda_Variable_1(PositionVariable)
            VB_Bauteil_Dicke(CSng(ArtTabelle)) = VB_Bauteil_Dicke_Variable_1(PositionVariable)
        End If

        If AnzahlVariablen >= 2 Then
            ArtTabelle = INI.ReadLong("Variable-2", "BaustofftabellenNr", 1)        'Auswahl an welcher Stelle die Baustoffdaten eintragegen werden
            PositionVariable = CStr(Auswahl_Bauteil_2.SelectedIndex + 1).ToString

            VB_Bauteil_Name(CSng(ArtTabelle)) = VB_Bauteil_Name_Variable_2(PositionVariable)
            VB_Bauteil_Dichte(CSng(ArtTabelle)) = VB_Bauteil_Dichte_Variable_2(PositionVariable)
            VB_Bauteil_Lambda(CSng(ArtTabelle)) = VB_Bauteil_Lambda_Variable_2(PositionVariable)
            VB_Bauteil_Dicke(CSng(ArtTabelle)) = VB_Bauteil_Dicke_Variable_2(PositionVariable)
        End If

        If AnzahlVariablen >= 3 Then
            ArtTabelle = INI.ReadLong("Variable-3", "BaustofftabellenNr", 1)        'Auswahl an welcher Stelle die Baustoffdaten eintragegen werden
            PositionVariable = CStr(Auswahl_Bauteil_3.SelectedIndex + 1).ToString

            VB_Bauteil_Name(CSng(ArtTabelle)) = VB_Bauteil_Name_Variable_3(PositionVariable)
            VB_Bauteil_Dichte(CSng(ArtTabelle)) = VB_Bauteil_Dichte_Variable_3(PositionVariable)
            VB_Bauteil_Lambda(CSng(ArtTabelle)) = VB_Bauteil_Lambda_Variable_3(PositionVariable)
            VB_Bauteil_Dicke(CSng(ArtTabelle)) = VB_Bauteil_Dicke_Variable_3(PositionVariable)
        End If

        If AnzahlVariablen >= 4 Then
            ArtTabelle = INI.ReadLong("Variable-4", "BaustofftabellenNr", 1)        'Auswahl an welcher Stelle die Baustoffdaten eintragegen werden
            PositionVariable = CStr(Auswahl_Bauteil_4.SelectedIndex + 1).ToString

            VB_Bauteil_Name(CSng(ArtTabelle)) = VB_Bauteil_Name_Variable_4(PositionVariable)
            VB_Bauteil_Dichte(CSng(ArtTabelle)) = VB_Bauteil_Dichte_Variable_4(PositionVariable)
            VB_Bauteil_Lambda(CSng(ArtTabelle)) = VB_Bauteil_Lambda_Variable_4(PositionVariable)
            VB_Bauteil_Dicke(CSng(ArtTabelle)) = VB_Bauteil_Dicke_Variable_4(PositionVariable)
        End If

        ' Clear removes columns as well as items, so the four columns are added again on every
        ' recalculation.
        ListView_Konstruktion.Clear()
        ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Nr), 35, HorizontalAlignment.Center)
        ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), 270, HorizontalAlignment.Left)
        ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Rohdichte), 85, HorizontalAlignment.Center)
        ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Lambda), 85, HorizontalAlignment.Center)

        Dim i As Integer
        Dim a As Integer = 1
        Dim Farbe As System.Drawing.Color

        ' The colour alternates per slot number, not per shown row: slot 1 uses the theme row
        ' colour from Zeilenfarbe1 for VB_Version.Optik, slot 2 white and so on, even when a slot
        ' with an empty name is skipped.
        For i = 1 To 8
            If a = 0 Then
                ' Zeilen abwechselnd weiss ...
                Farbe = System.Drawing.Color.White
                a = 1
            Else
                ' ... und in der Zeilenfarbe der gewählten Optik
                Farbe = Zeilenfarbe1(VB_Version.Optik)
                a = 0
            End If

            ' Only slots with a name are listed.
            If VB_Bauteil_Name(i) <> "" Then
                ListView_Konstruktion.Items.Add(ListViewItemKonstruktion(CStr(i), VB_Bauteil_Name(i), VB_Bauteil_Dichte(i), VB_Bauteil_Lambda(i), Farbe))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Builds one construction row: the number as item text, then name, density with 0 decimals and
    ''' lambda with 3 decimals as sub-items, all in the given background colour.
    ''' </summary>
    Public Function ListViewItemKonstruktion(ByVal Nr As String, _
                                ByVal Bezeichnung As String, _
                                ByVal Rohdichte As Single, _
                                ByVal Lambda As Single, _
                                ByVal Farbe As System.Drawing.Color) As ListViewItem

        Dim lvi As New ListViewItem
        Dim info As ListViewItem.ListViewSubItemCollection = lvi.SubItems     ' Hilfsvariable

        lvi.Text = Nr
        info.Add(Bezeichnung)
        info.Add(FormatNumber(Rohdichte, 0))
        info.Add(FormatNumber(Lambda, 3))

        ' The colour is set on the item and on each of the three added sub-items.
        lvi.BackColor = Farbe
        lvi.SubItems(1).BackColor = Farbe
        lvi.SubItems(2).BackColor = Farbe
        lvi.SubItems(3).BackColor = Farbe

        info = Nothing
        Return lvi
    End Function

    ''' <summary>
    ''' Chooses between the normal and the alternate picture set and disposes the images it
    ''' replaced. Box 1 gets Bild-2, box 2 Bild-1 and box 3 Bild-3, or the matching "-2" variants.
    ''' </summary>
    Private Sub Bilder_Laden()
        Dim INI As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim Path As String
        Dim BildAustausch As String
        ' The current images are kept so they can be disposed once the new ones are in place;
        ' Image.FromFile keeps its file open until the image is disposed.
        Dim Alt_Bild_1 As Drawing.Image = UltraPictureBox1.Image
        Dim Alt_Bild_2 As Drawing.Image = UltraPictureBox2.Image
        Dim Alt_Bild_3 As Drawing.Image = UltraPictureBox3.Image

        Path = My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis

        ' Bilder: Bild 2 - Konstruktion / Bild 1 - Temperaturverlauf / Bild 3 - PSI-Wert
        BildAustausch = INI.ReadString("Austauschbild", "Bauteil", "").ToString
        ' 1. Der Bild-Austausch ist nicht aktiv
        If BildAustausch = "" Then
            UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2.gif")
            UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1.gif")
            UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3.gif")

        End If
        ' 2. Der Austausch ist  anhand dem Auswahlbauteil 1
        If BildAustausch = "1" Then
            ' Key "Austauschbild"/"Bauteil" names which selector controls the swap. The key
            ' Auswahl-n for that selector's chosen position n (index plus one) must read "1" to
            ' load the alternate set; any other value, or a missing key defaulting to "0", loads
            ' the normal set.
            If INI.ReadString("Austauschbild", "Auswahl-" & (Auswahl_Bauteil_1.SelectedIndex + 1).ToString, "0").ToString = "1" Then
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1-2.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3-2.gif")
            Else
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3.gif")
            End If
        End If
        ' 2. Der Austausch ist anhand dem Auswahlbauteil 2
        If BildAustausch = "2" Then
            If INI.ReadString("Austauschbild", "Auswahl-" & (Auswahl_Bauteil_2.SelectedIndex + 1).ToString, "0").ToString = "1" Then
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1-2.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3-2.gif")
            Else
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3.gif")
            End If
        End If
        ' 2. Der Austausch ist anhand dem Auswahlbauteil 3
        If BildAustausch = "3" Then
            If INI.ReadString("Austauschbild", "Auswahl-" & (Auswahl_Bauteil_3.SelectedIndex + 1).ToString, "0").ToString = "1" Then
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1-2.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3-2.gif")
            Else
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3.gif")
            End If
        End If
        ' 2. Der Austausch ist anhand dem Auswahlbauteil 4
        If BildAustausch = "4" Then
            If INI.ReadString("Austauschbild", "Auswahl-" & (Auswahl_Bauteil_4.SelectedIndex + 1).ToString, "0").ToString = "1" Then
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1-2.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3-2.gif")
            Else
                UltraPictureBox1.Image = Drawing.Image.FromFile(Path & "\Bild-2.gif")
                UltraPictureBox2.Image = Drawing.Image.FromFile(Path & "\Bild-1.gif")
                UltraPictureBox3.Image = Drawing.Image.FromFile(Path & "\Bild-3.gif")
            End If
        End If
        ' A replaced image is disposed only when it differs from the one now shown. When "Bauteil"
        ' holds a value other than empty or "1" to "4", nothing is loaded and nothing is disposed.
        If Alt_Bild_1 IsNot Nothing AndAlso Alt_Bild_1 IsNot UltraPictureBox1.Image Then Alt_Bild_1.Dispose()
        If Alt_Bild_2 IsNot Nothing AndAlso Alt_Bild_2 IsNot UltraPictureBox2.Image Then Alt_Bild_2.Dispose()
        If Alt_Bild_3 IsNot Nothing AndAlso Alt_Bild_3 IsNot UltraPictureBox3.Image Then Alt_Bild_3.Dispose()
    End Sub

    ''' <summary>
    ''' Computes U = 1 / R for two layer combinations. R starts as the sum of UWert-RSI and
    ''' UWert-RSE divided by 1000 and adds thickness / lambda for each layer flagged in the file.
    ''' </summary>
    Private Sub U_Wert_Fuellen()
        Dim UWerte As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim RSI_RSE_1, RSI_RSE_2 As Single
        Dim i As Single

        ' E.g. RSI 130 and RSE 40 in the file give a starting R of (130 + 40) / 1000 = 0.17.
        RSI_RSE_1 = (Convert.ToSingle(UWerte.ReadString("UWert-1", "UWert-RSI", 0)) _
                  + Convert.ToSingle(UWerte.ReadString("UWert-1", "UWert-RSE", 0))) / 1000

        i = 1
        Do
            ' A layer counts when its UWert-Wert-i flag reads "1" or "-1"; a missing flag defaults
            ' to 0 and skips the layer. The layer's thickness is divided by 1000 once more here on
            ' top of the division made when loading.
            If UWerte.ReadString("UWert-1", "UWert-Wert-" & i, 0) = "1" Or _
               UWerte.ReadString("UWert-1", "UWert-Wert-" & i, 0) = "-1" Then
                RSI_RSE_1 = RSI_RSE_1 + (VB_Bauteil_Dicke(i) / 1000) / (VB_Bauteil_Lambda(i))    'Dicke (m) / lambda (W/(mK))
            End If
            i = i + 1
        Loop Until i > 8
        ' Rounded to 2 decimals for display; VB_UWert stores that rounded text converted back to
        ' Single, so it equals the shown value.
        Text_Uwert_1.Text = FormatNumber(1 / RSI_RSE_1, 2)
        VB_UWert(0) = FormatNumber(1 / RSI_RSE_1, 2)

        RSI_RSE_2 = (Convert.ToSingle(UWerte.ReadString("UWert-2", "UWert-RSI", 0)) _
                  + Convert.ToSingle(UWerte.ReadString("UWert-2", "UWert-RSE", 0))) / 1000

        i = 1
        Do
            If UWerte.ReadString("UWert-2", "UWert-Wert-" & i, 0) = "1" Or _
               UWerte.ReadString("UWert-2", "UWert-Wert-" & i, 0) = "-1" Then
                RSI_RSE_2 = RSI_RSE_2 + (VB_Bauteil_Dicke(i) / 1000) / (VB_Bauteil_Lambda(i))    'Dicke (m) / lambda(W/(mK))
            End If
            i = i + 1
        Loop Until i > 8
        Text_Uwert_2.Text = FormatNumber(1 / RSI_RSE_2, 2)
        VB_UWert(1) = FormatNumber(1 / RSI_RSE_2, 2)

        ' An R sum of exactly 0 means no second combination is defined: U2 is cleared, stored as 0
        ' and its label, box and unit are hidden.
        If RSI_RSE_2 = 0 Then
            Text_Uwert_2.Text = ""
            VB_UWert(1) = 0
            Label_Uwert_2.Visible = False
            Text_Uwert_2.Visible = False
            Einheit_Uwert_2.Visible = False
        Else
            Label_Uwert_2.Visible = True
            Text_Uwert_2.Visible = True
            Einheit_Uwert_2.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Looks up the Psi value for the current combination of the four selectors, writes the
    ''' equivalence text as RTF, sets Text_Psi, enables or disables OK and puts the value in the
    ''' window title.
    ''' </summary>
    Private Sub Phi_Fuellen()
        Dim INI As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.dat")
        Dim Auswahl1, Auswahl2, Auswahl3, Auswahl4 As Single
        Dim Variable As String
        Dim Phi_Art As Single

        ' Each selector contributes its position plus one; with no selection (-1) the result 0 is
        ' replaced by 1, so hidden or empty selectors count as choice 1.
        Auswahl1 = Auswahl_Bauteil_1.SelectedIndex + 1
        If Auswahl1 = 0 Then Auswahl1 = 1
        Auswahl2 = Auswahl_Bauteil_2.SelectedIndex + 1
        If Auswahl2 = 0 Then Auswahl2 = 1
        Auswahl3 = Auswahl_Bauteil_3.SelectedIndex + 1
        If Auswahl3 = 0 Then Auswahl3 = 1
        Auswahl4 = Auswahl_Bauteil_4.SelectedIndex + 1
        If Auswahl4 = 0 Then Auswahl4 = 1

        ' Builds the key suffix, e.g. choices 2, 1, 3 with the fourth unused give "2-1-3-1".
        Variable = Auswahl1 & "-" & Auswahl2 & "-" & Auswahl3 & "-" & Auswahl4

        ' Psi is the combination's value minus the reference value at key 0-0-0-0, both divided by
        ' 1000, e.g. 150 and 20 give 0.15 - 0.02 = 0.13.
        VB_Bauteil_Phi = CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000) 'Berechnung des relevanten  Phi-Wertes
        ' Art-<key> picks the proof text; a missing key gives 0, which disables OK.
        Phi_Art = CSng(INI.ReadSingle("Phi", "Art-" & Variable, "0"))

        ' OK is re-enabled before the switch, so only type 0 leaves it disabled. Types not listed
        ' (e.g. 8) keep the previous RTF and Psi text.
        Button_OK.Enabled = True
        Dim derzeit As String = RichTextBox_Ergebnis.Rtf
        Select Case Phi_Art
            ' No proof possible: the result text says so, Psi is set to 0 and OK is disabled, so
            ' this combination cannot be saved.
            Case 0      'Keine Nachweisführung möglich
                Button_OK.Enabled = False
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Keine Nachweisf\'fchrung m\'f6glich.\f1\fs20\par  }"
                Text_Psi.Text = 0

            ' Proof by thermal resistance: Text1 and Text2 from the file are shown as the required
            ' and existing resistance, followed by the Psi value and Text3.
            Case 1       'Über den Wärmedurchlasswiderstand
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0\'dcber den W\'e4rmedurchla\'dfwiderstand.\par  R\dn6\fs20 WB\up0\fs28 " & _
                    " \u8805? \b " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\b0  (m\'b2K)/W\par " & _
                    " R\dn6\fs20 WB,vorh\up0\fs28 " & _
                    " \u8805? \b " & INI.ReadString("Phi", "Text2-" & Variable, "") & "\b0  (m\'b2K)/W\par " & _
                    "  \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\par  \b0 Psi-Wert = \b " & _
                    FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par " & _
                    " " & INI.ReadString("Phi", "Text3-" & Variable, "") & "\f1\fs20\par  }"
                ' FormatNumber with -1 uses the default number of decimals from the regional
                ' settings; the same difference is computed again rather than reusing
                ' VB_Bauteil_Phi.
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)
            Case 2       '2-5 = Nach DIN EN ISO 1011, Ergänzung vom 18.04.2005
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fswiss\fprq2\fcharset0 Calibri;}{\f2\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Gleiche Detailausbildung\line wie DIN 4108 Bbl. 2\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & _
                    FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  \pard\ltrpar\sa160\sl252\slmult1\qc\f1 " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\f2\fs20\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            ' Types 3 and 4 also show the required limit Vorgabe_Phi from "Allgemein", divided by
            ' 1000, next to the existing Psi.
            Case 3       '3-5 = Nach DIN 4108 Bbl. 2 / 3-11
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN 4108 Bbl. 2 bzw. \line DIN EN ISO 10211.\par " & _
                    " Psi \dn6\fs20 erf.\up0\fs28  \u8804? \b " & FormatNumber(CSng(INI.ReadSingle("Allgemein", "Vorgabe_Phi", "0") / 1000), -1) & "\b0 " & _
                    " W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\b\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            Case 4       '4-5 = Nach DIN 4108 Bbl. 2 / 4-12
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fswiss\fprq2\fcharset0 Calibri;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 W\'e4rmebr\'fcckenverlustkoeffizient nach DIN 4108 \line Bbl. 2 (Abweichung der Randbedingungen zu \line DIN EN ISO 10211 bei erdber\'fchrten Bauteilen)\par " & _
                    " Psi \dn6\fs20 erf.\up0\fs28  \u8804? \b " & FormatNumber(CSng(INI.ReadSingle("Allgemein", "Vorgabe_Phi", "0") / 1000), -1) & "\b0 " & _
                    " W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  \pard\ltrpar\sa160\sl252\slmult1\qc\f1 " & _
                    INI.ReadString("Phi", "Text1-" & Variable, "") & "\b\f0\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            Case 5       '5-5 = Nach DIN 4108 Bbl. 2 / Variabel 5
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fswiss\fprq2\fcharset0 Calibri;}{\f2\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Gleiche Detailausbildung\line wie DIN 4108 Bbl. 2\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  \pard\ltrpar\sa160\sl252\slmult1\qc\f1 " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\f2\fs20\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            ' Minor-case rule: the equivalence proof is shown as not needed, with the Psi value
            ' and Text1.
            Case 6      'Bagatellregelung / Nach DIN EN ISO 1011, Ergänzung vom 18.04.2005 / Bagatellregelung
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Bagatellregelung:\line Nachweis der Gleichwertigkeit entf\'e4llt.\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & _
                    FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\f1\fs20\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            Case 7       '7-5 = Nach DIN 4108 Bbl. 2 / Variabel 7
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Detail nicht in \line DIN 4108 Bbl. 2 enthalten.\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\b\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)

            ' No equivalence: the text states this, but the Psi value is still shown and OK stays
            ' enabled.
            Case 9      'Keine Gleichwertigkeit
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28" & _
                    " Nachweis der Gleichwertigkeit:\par  \b0 Keine Gleichwertigkeit zu \line DIN 4108 Bbl. 2 vorhanden.\par " & _
                    " \b W\'e4rmebr\'fcckenverlustkoeffizient \line nach DIN EN ISO 10211:\b0\par  Psi-Wert = \b " & _
                    FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1) & "\b0  W/(mK)\par  " & INI.ReadString("Phi", "Text1-" & Variable, "") & "\b\par  }"
                Text_Psi.Text = FormatNumber(CSng(INI.ReadSingle("Phi", "Wert-Variable-" & Variable, "0") / 1000) - CSng(INI.ReadSingle("Phi", "Wert-Variable-0-0-0-0", "0") / 1000), -1)
        End Select
        ' The title shows the Psi text as last set, e.g. the localised caption followed by "(Psi =
        ' 0.13 W/mK)".
        Me.Text = MySprache(My.Settings.Beschriftung_Katalogdetail) & " (" & MySprache(My.Settings.Beschriftung_Psi_Wert) & " = " & Text_Psi.Text & " W/mK)"
    End Sub


    ''' <summary>
    ''' Both Click and SelectedIndexChanged of all four selectors rerun the full recalculation, so
    ''' one change can recompute twice; the VB_Jetzt_Fertig gate keeps this from running during
    ''' loading.
    ''' </summary>
    Private Sub Auswahl_Bauteil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auswahl_Bauteil_1.Click, Auswahl_Bauteil_2.Click, Auswahl_Bauteil_3.Click, Auswahl_Bauteil_4.Click, Auswahl_Bauteil_1.SelectedIndexChanged, Auswahl_Bauteil_2.SelectedIndexChanged, Auswahl_Bauteil_3.SelectedIndexChanged, Auswahl_Bauteil_4.SelectedIndexChanged
        Alles_Aktualisieren()
    End Sub


    ''' <summary>
    ''' Resets a non-numeric length to 0 and returns focus to the box; sender is used late-bound.
    ''' </summary>
    Private Sub Text_Laenge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text_Laenge.LostFocus
        Try
            If Not IsNumeric(sender.Text) Then
                sender.text = 0
                sender.select()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Recomputes the length each time the formula box loses focus.
    ''' </summary>
    Private Sub Text_Formel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text_Formel.LostFocus
        Text_Formel_Berechnen()
    End Sub

    ''' <summary>
    ''' A non-numeric formula has every "[Name]" token replaced by the result of the matching
    ''' VB_Berechnungen entry from 1 to 500 and is then evaluated by Formel_Berechnen. E.g. "[A]*2"
    ''' with A = 3.5 becomes "3.5*2"; a number is only formatted to 2 decimals.
    ''' </summary>
    Private Sub Text_Formel_Berechnen()
        If Not IsNumeric(Text_Formel.Text) Then
            Dim Wert As String
            Dim i As Integer
            Wert = Text_Formel.Text
            For i = 1 To 500
                Wert = Replace(Wert, "[" & VB_Berechnungen(i).Variable & "]", VB_Berechnungen(i).Ergebnis)
            Next
            Text_Formel_Werte.Text = Wert
            Text_Laenge.Text = Formel_Berechnen(Wert)
        Else
            Text_Formel_Werte.Text = Text_Formel.Text
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
        ' An empty formula first runs the substitution branch, then is reset to "0" with length
        ' 0.00.
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
    End Sub
End Class
End Namespace
