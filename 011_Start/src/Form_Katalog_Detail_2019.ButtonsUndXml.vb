' Loads a component's catalogue data from XML into this form and writes the edited form back into
' the shared VB_Waermebruecke array when OK is pressed. Daten_Laden calls XML_Laden first.
' XML_Laden streams BauteilDaten.xml and hands each text value to Datensatz_Lesen, which fills the
' shared XML_ fields. Daten_Laden then fills up to four selection combos from those fields and
' restores the saved selections. Button_OK_Click validates the input, then copies the controls,
' the pictures and the XML material and U-value data into the entry whose GUID equals Form_Guid,
' and closes the form.
Imports DevExpress.XtraEditors
Imports System.Xml
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

#Region "Variablen"
    'XML
#End Region

#Region "Buttons"

    ''' <summary>
    ''' Two checks each stop at the first failure and leave the form open on the relevant tab. Any
    ''' exception, including one from the checks themselves, goes to the Catch and skips Me.Close.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Try
            If Text_Bezeichnung.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_Bezeichnung))
                TabControl.Tabs.Item(1).Selected = True
                Text_Bezeichnung.Select()
                Exit Sub
            End If

            ' CSng throws on empty or non-numeric text, so such input ends in the Catch rather
            ' than this message; only a value that parses to zero is reported here.
            If CSng(Text_Laenge.Text) = 0 Then
                ' The OkCancel result is not read, so either button leads to Exit Sub.
                MsgBox(MySprache(My.Settings.Meldung_Bauteillaenge), MsgBoxStyle.OkCancel, MySprache(My.Settings.Beschriftung_Achtung))

                TabControl.Tabs.Item(0).Selected = True
                Text_Formel.Select()

                Exit Sub
            End If

            ' Scans the fixed range 0 to 200 and writes into each entry whose GUID equals
            ' Form_Guid.
            For I = 0 To 200
                With VB_Waermebruecke(I)
                    If .GUID = Form_Guid Then

                        .Bezeichnung = Text_Bezeichnung.Text
                        .Aktiv = Check_Aktiv.Value

                        .Laenge = Text_Laenge.Text
                        .Laenge_Formel = Text_Formel.Text

                        .Psi_Manuell = Text_Psi.Text
                        .Psi_Referenz = Text_Psi_Referenz.Text
                        .Kategorie = Text_Kategorie.Text
                        .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz = .Psi_Referenz
                        .Gleichwertigkeit.Kategorie_Beiblatt = .Kategorie

                        .Variante_0 = Switch_Variante_0.Value
                        .Variante_1 = Switch_Variante_1.Value
                        .Variante_2 = Switch_Variante_2.Value
                        .Variante_3 = Switch_Variante_3.Value
                        .Variante_4 = Switch_Variante_4.Value

                        .ResultsPsiValueCalculation.Value_Psi = Text_Psi.Text

                        ' Only item data 6 sets the calculation type; any other value leaves
                        ' CalcType and CalcWithMultiTemp as they were.
                        Select Case VB6.GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                            Case 6
                                .CalcType = "Katalog2019"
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


                        With .Katalog
                            .Auswahl_1 = Auswahl_Bauteil_1.SelectedIndex
                            .Auswahl_2 = Auswahl_Bauteil_2.SelectedIndex
                            .Auswahl_3 = Auswahl_Bauteil_3.SelectedIndex
                            .Auswahl_4 = Auswahl_Bauteil_4.SelectedIndex

                            ' Katalog.Gleichwertigkeit receives the RTF text, while
                            ' .Gleichwertigkeit on the entry is a separate object that gets Art
                            ' and the reference fields.
                            .Gleichwertigkeit = RichTextBox_Ergebnis.Rtf
                        End With

                        .Gleichwertigkeit.Art = 3

                        ' Speichern
                        .GUID = System.Guid.NewGuid.ToString()


                        ' The entry has just received a fresh GUID, so from here on it no longer
                        ' matches Form_Guid. The three PNG files in TempPfad are named after that
                        ' new GUID, for example <guid>.PictureBoundary.Png, and SystemPictures
                        ' stores only the file names. An empty picture box makes Save throw, which
                        ' ends in the Catch.
                        Dim Bild_Text As Bitmap = UltraPictureBox3.Image
                        Dim Bild_Color As Bitmap = UltraPictureBox1.Image
                        Dim Bild_Farbe As Bitmap = UltraPictureBox2.Image

                        Bild_Text.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureBoundary.Png"), System.Drawing.Imaging.ImageFormat.Png)
                        Bild_Color.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureGradient.Png"), System.Drawing.Imaging.ImageFormat.Png)
                        Bild_Farbe.Save(IO.Path.Combine(VB_Version.TempPfad, .GUID & ".PictureHatched.Png"), System.Drawing.Imaging.ImageFormat.Png)
                        .SystemPictures.PictureBoundary = .GUID & ".PictureBoundary.Png"
                        .SystemPictures.PictureGradient = .GUID & ".PictureGradient.Png"
                        .SystemPictures.PictureHatched = .GUID & ".PictureHatched.Png"

                        ' Three U-value slots are filled. A slot gets a GUID only when its value
                        ' is above zero, otherwise an empty string. In "U" & h + 1 the addition
                        ' binds first, so h = 0 gives "U1" and "UWert 1".
                        For h = 0 To 2
                            With .Katalog_UValueList(h)
                                If VB_UWert(h) > 0 Then .GUID = System.Guid.NewGuid.ToString() Else .GUID = ""

                                .ShortName = "U" & h + 1
                                .Name = "UWert " & h + 1
                                .ValueU = VB_UWert(h)
                            End With
                        Next

                        ' Ten material slots are copied from the 1-based XML_Bauteil arrays, so
                        ' slot h reads index h + 1. As with the U-values, a lambda of zero or less
                        ' leaves the GUID empty.
                        For h = 0 To 9
                            With .Katalog_MaterialList(h)
                                If XML_Bauteil_Lambda(h + 1) > 0 Then .GUID = System.Guid.NewGuid.ToString() Else .GUID = ""

                                .ShortName = h + 1
                                .Name = XML_Bauteil_Name(h + 1)
                                .Lambda = XML_Bauteil_Lambda(h + 1)
                                .Rohdichte = XML_Bauteil_Dichte(h + 1)
                                .Dicke = XML_Bauteil_Dicke(h + 1)

                            End With
                        Next

                    End If
                End With
            Next

            ' Reached only when nothing above threw.
            Me.Close()

        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & VbNewLine & VbNewLine & "Fehlernummer: " & Err.Number & VbNewLine & Err.Description & VbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Fehler")
        End Try

    End Sub


#End Region

#Region "XML"
    ''' <summary>
    ''' Fills the form from the catalogue XML and the saved selections, then triggers a full
    ''' refresh. On any exception it shows only the message and skips the refresh.
    ''' </summary>
    Private Sub Daten_Laden()
        Try
            ' Must run first, because the labels, counts and short names read below are the XML_
            ' fields it fills.
            XML_Laden()

            Datenbanklabel_0.Text = XML_Allgemein_Bauteilname_1
            Datenbanklabel_1.Text = XML_Allgemein_Bauteilname_2
            Datenbanklabel_2.Text = XML_Allgemein_Bauteilname_3
            Datenbanklabel_3.Text = XML_Allgemein_Bauteilname_4

            ' Only fills an empty name, so a name already stored for the entry is kept.
            If Text_Bezeichnung.Text = "" Then Text_Bezeichnung.Text = XML_Allgemein_Bauteilname_4

            Text_Kategorie.Text = XML_Allgemein_Kategorie

            ' The counter is Single but is used as an array index; VB converts it implicitly.
            Dim i As Single
            ' The variable count decides how many combos are filled and shown. Combos beyond it
            ' keep their designer visibility, and a count outside 1 to 4 fills none.
            Select Case XML_Anzahl_Variablen
                Case 1
                    ' The XML arrays start at 1 while combo items start at 0, so item 0 shows
                    ' Kurzname(1). A stored Auswahl of 0 therefore means the first XML entry.
                    For i = 1 To XML_Anzahl_Variablen_1
                        Auswahl_Bauteil_1.Items.Add(XML_Bauteil_Kurzname_Variable_1(i))
                    Next

                    Label_Bauteil_1.Text = XML_Bauteil_Bezeichnung_Variable_1

                    ' Restoring a selection has to follow filling the items. A stored index beyond
                    ' the item count throws, and the Catch then skips the two final lines.
                    Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1

                Case 2
                    '1
                    Auswahl_Bauteil_2.Visible = True
                    Label_Bauteil_2.Visible = True

                    For i = 1 To XML_Anzahl_Variablen_1
                        Auswahl_Bauteil_1.Items.Add(XML_Bauteil_Kurzname_Variable_1(i))
                    Next
                    '2
                    For i = 1 To XML_Anzahl_Variablen_2
                        Auswahl_Bauteil_2.Items.Add(XML_Bauteil_Kurzname_Variable_2(i))
                    Next

                    Label_Bauteil_1.Text = XML_Bauteil_Bezeichnung_Variable_1
                    Label_Bauteil_2.Text = XML_Bauteil_Bezeichnung_Variable_2

                    Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                    Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2

                Case 3
                    '1
                    Auswahl_Bauteil_2.Visible = True
                    Label_Bauteil_2.Visible = True
                    Auswahl_Bauteil_3.Visible = True
                    Label_Bauteil_3.Visible = True
                    '1 
                    For i = 1 To XML_Anzahl_Variablen_1
                        Auswahl_Bauteil_1.Items.Add(XML_Bauteil_Kurzname_Variable_1(i))
                    Next
                    '2
                    For i = 1 To XML_Anzahl_Variablen_2
                        Auswahl_Bauteil_2.Items.Add(XML_Bauteil_Kurzname_Variable_2(i))
                    Next
                    '3
                    For i = 1 To XML_Anzahl_Variablen_3
                        Auswahl_Bauteil_3.Items.Add(XML_Bauteil_Kurzname_Variable_3(i))
                    Next

                    Label_Bauteil_1.Text = XML_Bauteil_Bezeichnung_Variable_1
                    Label_Bauteil_2.Text = XML_Bauteil_Bezeichnung_Variable_2
                    Label_Bauteil_3.Text = XML_Bauteil_Bezeichnung_Variable_3

                    Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                    Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2
                    Auswahl_Bauteil_3.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_3


                Case 4
                    '1
                    Auswahl_Bauteil_2.Visible = True
                    Label_Bauteil_2.Visible = True
                    Auswahl_Bauteil_3.Visible = True
                    Label_Bauteil_3.Visible = True
                    Auswahl_Bauteil_4.Visible = True
                    Label_Bauteil_4.Visible = True
                    '1 
                    For i = 1 To XML_Anzahl_Variablen_1
                        Auswahl_Bauteil_1.Items.Add(XML_Bauteil_Kurzname_Variable_1(i))
                    Next
                    '2
                    For i = 1 To XML_Anzahl_Variablen_2
                        Auswahl_Bauteil_2.Items.Add(XML_Bauteil_Kurzname_Variable_2(i))
                    Next
                    '3
                    For i = 1 To XML_Anzahl_Variablen_3
                        Auswahl_Bauteil_3.Items.Add(XML_Bauteil_Kurzname_Variable_3(i))
                    Next
                    '4
                    For i = 1 To XML_Anzahl_Variablen_4
                        Auswahl_Bauteil_4.Items.Add(XML_Bauteil_Kurzname_Variable_4(i))
                    Next

                    Label_Bauteil_1.Text = XML_Bauteil_Bezeichnung_Variable_1
                    Label_Bauteil_2.Text = XML_Bauteil_Bezeichnung_Variable_2
                    Label_Bauteil_3.Text = XML_Bauteil_Bezeichnung_Variable_3
                    Label_Bauteil_4.Text = XML_Bauteil_Bezeichnung_Variable_4

                    Auswahl_Bauteil_1.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_1
                    Auswahl_Bauteil_2.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_2
                    Auswahl_Bauteil_3.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_3
                    Auswahl_Bauteil_4.SelectedIndex = VB_Waermebruecke(Form_Guid_Nr).Katalog.Auswahl_4

            End Select

            ' Set only after all combos are filled and their selections restored, just before
            ' Alles_Aktualisieren runs.
            VB_Jetzt_Fertig = 1
            Alles_Aktualisieren()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the component file node by node. It tracks the current section, its attribute value
    ''' and the current tag, and passes these with each text value to Datensatz_Lesen.
    ''' </summary>
    Private Sub XML_Laden()
        Dim XML_Wert As Single = 0
        Dim XML_Wert_Schreiben As Single = 0
        Dim XML_Wert_Einlesen As Single = 0
        Dim XML_Tag As String = ""
        Dim XML_Neuer_Wert As String = ""
        Dim XML_Neuer_Kopf As String = ""
        Try

            ' The path combines the application folder, Katalog2019\DIN and the entry's
            ' Katalog.Verzeichnis. With XmlResolver set to Nothing the reader resolves no external
            ' resources.
            Dim XML_Dokument As XmlReader = New XmlTextReader(My.Application.Info.DirectoryPath & "\Katalog2019\DIN\" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "\BauteilDaten.xml") With {.XmlResolver = Nothing}
            With XML_Dokument

                While .Read()
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            Select Case .Name
                                ' Section elements set the current header. Only the last
                                ' attribute's value survives in XML_Wert, converted to Single, so
                                ' a non-numeric attribute throws. A section without attributes
                                ' keeps the previous value.
                                Case "Allgemein", "Bauteil", "Variablen", "Psi", "UWert"
                                    XML_Neuer_Kopf = .Name
                                    If .AttributeCount > 0 Then

                                        While .MoveToNextAttribute
                                            XML_Wert = .Value
                                        End While

                                    End If
                                Case Else
                                    ' Any other element becomes the tag passed with the text nodes
                                    ' that follow it.
                                    If .Name <> "" Then XML_Tag = .Name
                            End Select

                        Case XmlNodeType.Text
                            If .Value <> "" Then
                                XML_Neuer_Wert = .Value

                                ' For example, <Bauteil Nr="2"><Name>Ziegel</Name></Bauteil> leads
                                ' to Datensatz_Lesen("Bauteil", 2, "Name", "Ziegel"). Whitespace
                                ' between elements arrives as whitespace nodes, not Text, so it is
                                ' not passed on.
                                Datensatz_Lesen(XML_Neuer_Kopf, XML_Wert, XML_Tag, XML_Neuer_Wert)

                            End If

                    End Select

                End While
                .Close()

            End With
        Catch ex As Exception
            ' Any read or conversion error ends the whole load here, and the fields hold only the
            ' records read so far.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & VbNewLine & VbNewLine & "Fehlernummer: " & Err.Number & VbNewLine & Err.Description & VbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Fehler")
        End Try
    End Sub

#End Region

End Class
End Namespace
