' Saves the whole project into an XML file and the matching picture files into a zip archive, and
' loads both back. All of it works through shared global state: the VB_Allgemein,
' VB_Randbedingungen, VB_Waermebruecke and VB_Berechnungen records, and the folder
' VB_Version.TempPfad. Daten_Speichern writes every filled record as a tagged element, with
' XML_Schreiben writing each field. Daten_Laden streams the file back and passes each text value,
' with the group name and slot indexes, to Datensatz_Lesen. Bilder_Speichern zips the files that
' the saved records name, and Bilder_Laden empties the temp folder with Alle_Dateien_Temp_Loeschen
' before extracting the zip into it. The order in which elements are written is part of the
' format, because the reader never resets its group state on end tags.
Imports System.Xml
Imports System.IO
Imports Start.Modul_Variablen
Imports Start.Modul_Sprache
Namespace Start
Partial Module Modul_Speichern_Laden

    ''' <summary>
    ''' Builds the complete XML in a temp file first and copies it over Datei only after the writer
    ''' has been closed. An exception while writing therefore jumps to the Catch before Datei is
    ''' touched, and the previous file at Datei stays as it was.
    ''' </summary>
    Public Sub Daten_Speichern(ByVal Datei As String)
        '======================================================
        '
        '======================================================
        Dim Doc As XmlTextWriter = Nothing
        Try
            '
            Dim Datei_Temp As String
            ' A backup left from an earlier save is deleted first, so the writer always starts
            ' with a fresh file in the temp folder.
            Datei_Temp = VB_Version.TempPfad & "Sicherung.xml"
            If File.Exists(Datei_Temp) Then Kill(Datei_Temp)
            '
            '===================================================================
            ' >> Dokument erstellen
            '===================================================================
            '
            ' Encoding.Default is the system ANSI code page. WriteStartDocument writes its name
            ' into the XML declaration, so the reader decodes with the same code page.
            Doc = New XmlTextWriter(Datei_Temp, System.Text.Encoding.Default)
            ' Writes the XML declaration, which carries the encoding name. It must come before any
            ' element, and Daten_Laden relies on it to decode the text again.
            Doc.WriteStartDocument()
            '
            ' ==================================================================
            '      >> Projektdaten
            ' ==================================================================
            '
            Dim i As Integer
            ' The loop counters are reused at every depth: n walks the top-level records, j the
            ' lists inside one thermal bridge, and i the lists nested inside one list entry.
            Dim j As Integer
            Dim n As Integer
            '
            Doc.WriteStartElement("Projekt")

            '
            With VB_Allgemein

                ' Projektadressen
                '
                Doc.WriteStartElement("Allgemein")
                ' Every field is written as its own element named by a fixed code, even when the
                ' value is empty. When the file is read back, that code, not the element's
                ' position, tells which field the text belongs to, so a code must keep its
                ' meaning. The codes are not consecutive.
                XML_Schreiben(Doc, "AG-001", .Projektadressen.Bezeichnung)
                XML_Schreiben(Doc, "AG-003", .Projektadressen.Bauvorhaben)
                XML_Schreiben(Doc, "AG-004", .Projektadressen.Kurzbezeichnung)
                XML_Schreiben(Doc, "AG-005", .Projektadressen.Bearbeiter)
                XML_Schreiben(Doc, "AG-006", .Projektadressen.ProjektNr)
                XML_Schreiben(Doc, "AG-007", .Projektadressen.Datum_Erstellt)
                XML_Schreiben(Doc, "AG-008", .Projektadressen.Datum_Bearbeitet)
                XML_Schreiben(Doc, "AG-009", .Projektadressen.Ausstellungsdatum)
                XML_Schreiben(Doc, "AG-010", .Projektadressen.Objekt_Strasse)
                XML_Schreiben(Doc, "AG-011", .Projektadressen.Objekt_PLZ)
                XML_Schreiben(Doc, "AG-012", .Projektadressen.Objekt_Ort)
                XML_Schreiben(Doc, "AG-013", .Projektadressen.Objekt_Gemarkung)
                XML_Schreiben(Doc, "AG-014", .Projektadressen.Objekt_Flurstueck)
                XML_Schreiben(Doc, "AG-015", .Projektadressen.Objekt_Gebaeudeteil)
                XML_Schreiben(Doc, "AG-016", .Projektadressen.Objekt_Bemerkung)
                XML_Schreiben(Doc, "AG-030", .Projektadressen.Eigentuemer_Name_1)
                XML_Schreiben(Doc, "AG-031", .Projektadressen.Eigentuemer_Name_2)
                XML_Schreiben(Doc, "AG-032", .Projektadressen.Eigentuemer_Strasse)
                XML_Schreiben(Doc, "AG-033", .Projektadressen.Eigentuemer_PLZ)
                XML_Schreiben(Doc, "AG-034", .Projektadressen.Eigentuemer_Ort)
                XML_Schreiben(Doc, "AG-035", .Projektadressen.Eigentuemer_Telefon)
                XML_Schreiben(Doc, "AG-036", .Projektadressen.Eigentuemer_Fax)
                XML_Schreiben(Doc, "AG-037", .Projektadressen.Eigentuemer_Handy)
                XML_Schreiben(Doc, "AG-038", .Projektadressen.Eigentuemer_Email)
                XML_Schreiben(Doc, "AG-040", .Projektadressen.Architekt_Name_1)
                XML_Schreiben(Doc, "AG-041", .Projektadressen.Architekt_Name_2)
                XML_Schreiben(Doc, "AG-042", .Projektadressen.Architekt_Strasse)
                XML_Schreiben(Doc, "AG-043", .Projektadressen.Architekt_PLZ)
                XML_Schreiben(Doc, "AG-044", .Projektadressen.Architekt_Ort)
                XML_Schreiben(Doc, "AG-045", .Projektadressen.Architekt_Telefon)
                XML_Schreiben(Doc, "AG-046", .Projektadressen.Architekt_Fax)
                XML_Schreiben(Doc, "AG-047", .Projektadressen.Architekt_Handy)
                XML_Schreiben(Doc, "AG-048", .Projektadressen.Architekt_Email)
                XML_Schreiben(Doc, "AG-050", .Projektadressen.Fachplaner_1_Bezeichnung)
                XML_Schreiben(Doc, "AG-051", .Projektadressen.Fachplaner_1_Name_1)
                XML_Schreiben(Doc, "AG-052", .Projektadressen.Fachplaner_1_Name_2)
                XML_Schreiben(Doc, "AG-053", .Projektadressen.Fachplaner_1_Strasse)
                XML_Schreiben(Doc, "AG-054", .Projektadressen.Fachplaner_1_PLZ)
                XML_Schreiben(Doc, "AG-055", .Projektadressen.Fachplaner_1_Ort)
                XML_Schreiben(Doc, "AG-056", .Projektadressen.Fachplaner_1_Telefon)
                XML_Schreiben(Doc, "AG-057", .Projektadressen.Fachplaner_1_Fax)
                XML_Schreiben(Doc, "AG-058", .Projektadressen.Fachplaner_1_Handy)
                XML_Schreiben(Doc, "AG-059", .Projektadressen.Fachplaner_1_Email)
                XML_Schreiben(Doc, "AG-060", .Projektadressen.Fachplaner_2_Bezeichnung)
                XML_Schreiben(Doc, "AG-061", .Projektadressen.Fachplaner_2_Name_1)
                XML_Schreiben(Doc, "AG-062", .Projektadressen.Fachplaner_2_Name_2)
                XML_Schreiben(Doc, "AG-063", .Projektadressen.Fachplaner_2_Strasse)
                XML_Schreiben(Doc, "AG-064", .Projektadressen.Fachplaner_2_PLZ)
                XML_Schreiben(Doc, "AG-065", .Projektadressen.Fachplaner_2_Ort)
                XML_Schreiben(Doc, "AG-066", .Projektadressen.Fachplaner_2_Telefon)
                XML_Schreiben(Doc, "AG-067", .Projektadressen.Fachplaner_2_Fax)
                XML_Schreiben(Doc, "AG-068", .Projektadressen.Fachplaner_2_Handy)
                XML_Schreiben(Doc, "AG-069", .Projektadressen.Fachplaner_2_Email)
                XML_Schreiben(Doc, "AG-070", .Vorbemerkung)
                XML_Schreiben(Doc, "AG-071", .Vorbemerkung_Ausdruck)
                XML_Schreiben(Doc, "AG-072", .Bericht_Datei)
                ' Closes "Allgemein". Every WriteStartElement needs its matching WriteEndElement
                ' here, or the following elements would be nested inside this group.
                Doc.WriteEndElement()
                '
            End With
            '
            With VB_Randbedingungen

                ' Berechnungsdaten
                '
                Doc.WriteStartElement("Randbedingungen")
                ' The general calculation settings and the KfW fields. Values that are not strings
                ' reach XML_Schreiben through its String parameter and are converted implicitly
                ' there.
                XML_Schreiben(Doc, "RB-001", .Umfassungsflaeche)
                XML_Schreiben(Doc, "RB-003", .Ausdruck_Was)
                XML_Schreiben(Doc, "RB-004", .Ausdruck_Wie)
                XML_Schreiben(Doc, "RB-005", .Varianten_Aktiv)
                XML_Schreiben(Doc, "RB-006", .Varianten_Anzahl)
                XML_Schreiben(Doc, "RB-007", .Gleichwertigkeit_Art)
                XML_Schreiben(Doc, "RB-008", .Vorlage_Psi_Ausdruck)
                XML_Schreiben(Doc, "RB-009", .Vorlage_fRSI_Ausdruck)
                ' KFW
                XML_Schreiben(Doc, "RB-020", .KFW_Sachverstaendiger_Name)
                XML_Schreiben(Doc, "RB-021", .KFW_Sachverstaendiger_Strasse)
                XML_Schreiben(Doc, "RB-022", .KFW_Sachverstaendiger_Strasse_Nr)
                XML_Schreiben(Doc, "RB-023", .KFW_Sachverstaendiger_PLZ)
                XML_Schreiben(Doc, "RB-024", .KFW_Sachverstaendiger_Ort)
                XML_Schreiben(Doc, "RB-025", .KFW_Bauvorhaben_Objekt)
                XML_Schreiben(Doc, "RB-026", .KFW_Bauvorhaben_Baujahr)
                XML_Schreiben(Doc, "RB-027", .KFW_Bauvorhaben_Strasse)
                XML_Schreiben(Doc, "RB-028", .KFW_Bauvorhaben_Strasse_Nr)
                XML_Schreiben(Doc, "RB-029", .KFW_Bauvorhaben_PLZ)
                XML_Schreiben(Doc, "RB-030", .KFW_Bauvorhaben_Ort)
                XML_Schreiben(Doc, "RB-031", .KFW_Ausstellungsdatum)
                XML_Schreiben(Doc, "RB-032", .KFW_Energieeffizienzstufe)
                XML_Schreiben(Doc, "RB-033", .KFW_Basis)
                ' Ends "Randbedingungen" before any thermal bridge is written, so the bridges
                ' follow as siblings under "Projekt".
                Doc.WriteEndElement()
                '
                '
                '
                ' Wärmebrücke _____________________________________________
                '
                For n = 1 To 200
                    '
                    With VB_Waermebruecke(n)
                        '
                        If .GUID <> "" Then
                            ' Only slots with a non-empty GUID are written. The Nr attribute
                            ' carries the array index, so the reader can put each record back into
                            ' its original slot and gaps are kept. For example, if only slots 1
                            ' and 5 are filled, the file holds Nr="1" and Nr="5".
                            Doc.WriteStartElement("Waermebruecke")
                            ' An attribute has to be written right after WriteStartElement and
                            ' before any child element; n is converted to its text form.
                            Doc.WriteAttributeString("Nr", n)
                            ' All plain fields of the bridge come before its nested lists.
                            ' Daten_Laden keeps the last opened group until the next group starts,
                            ' so a bridge field written after a nested list would be read as part
                            ' of that list.
                            XML_Schreiben(Doc, "WB-001", .GUID)
                            XML_Schreiben(Doc, "WB-002", .Bezeichnung)
                            XML_Schreiben(Doc, "WB-003", .Aktiv)
                            XML_Schreiben(Doc, "WB-004", .CalcType)
                            XML_Schreiben(Doc, "WB-005", .CalcWithMultiTemp)
                            XML_Schreiben(Doc, "WB-006", .Generell.PositionNum)
                            XML_Schreiben(Doc, "WB-007", .Generell.PositionName)
                            XML_Schreiben(Doc, "WB-008", .Generell.Remark1)
                            XML_Schreiben(Doc, "WB-009", .Generell.Remark2)
                            XML_Schreiben(Doc, "WB-010", .Generell.Remark3)
                            XML_Schreiben(Doc, "WB-011", .Generell.Remark4)
                            XML_Schreiben(Doc, "WB-012", .Laenge)
                            XML_Schreiben(Doc, "WB-013", .ProtocolTextList)
                            XML_Schreiben(Doc, "WB-014", .Psi_Manuell)
                            XML_Schreiben(Doc, "WB-015", .Laenge_Formel)
                            XML_Schreiben(Doc, "WB-016", .Psi_Referenz)
                            XML_Schreiben(Doc, "WB-017", .Kategorie)
                            XML_Schreiben(Doc, "WB-018", .Bb2ModuleCalcModus)
                            XML_Schreiben(Doc, "WB-019", .Geladene_Datei_Pruefung)
                            XML_Schreiben(Doc, "WB-020", .Geladene_Datei_Name)
                            XML_Schreiben(Doc, "WB-021", .Geladene_Datei_Datum)
                            XML_Schreiben(Doc, "WB-022", .Abschnitt_Beiblatt_2)
                            XML_Schreiben(Doc, "WB-023", .Abschnitt_Beiblatt_2_Nummer)
                            XML_Schreiben(Doc, "WB-024", .Abschnitt_Beiblatt_2_Text)
                            XML_Schreiben(Doc, "WB-027", .Lage)
                            XML_Schreiben(Doc, "WB-028", .Kennung)
                            XML_Schreiben(Doc, "WB-029", .Quelle)
                            XML_Schreiben(Doc, "WB-030", .Variante_0)
                            XML_Schreiben(Doc, "WB-031", .Variante_1)
                            XML_Schreiben(Doc, "WB-032", .Variante_2)
                            XML_Schreiben(Doc, "WB-033", .Variante_3)
                            XML_Schreiben(Doc, "WB-034", .Variante_4)
                            '
                            Select Case .CalcType
                                ' The catalog fields WB-050 to WB-055 are written only for the two
                                ' catalog calculation types. Files with other types contain no
                                ' such elements.
                                Case "Katalog", "Katalog2019"
                                    XML_Schreiben(Doc, "WB-050", .Katalog.Verzeichnis)
                                    XML_Schreiben(Doc, "WB-051", .Katalog.Auswahl_1)
                                    XML_Schreiben(Doc, "WB-052", .Katalog.Auswahl_2)
                                    XML_Schreiben(Doc, "WB-053", .Katalog.Auswahl_3)
                                    XML_Schreiben(Doc, "WB-054", .Katalog.Auswahl_4)
                                    XML_Schreiben(Doc, "WB-055", .Katalog.Gleichwertigkeit)
                            End Select
                            '
                            Select Case .CalcType
                                ' The equivalence fields WB-060 to WB-086 are written only when
                                ' the calculation type is "GWN".
                                Case "GWN"
                                    XML_Schreiben(Doc, "WB-060", .Gleichwertigkeit.Verzeichnis)
                                    XML_Schreiben(Doc, "WB-061", .Gleichwertigkeit.Art)
                                    XML_Schreiben(Doc, "WB-062", .Gleichwertigkeit.Gliederung_1)
                                    XML_Schreiben(Doc, "WB-063", .Gleichwertigkeit.Gliederung_2)
                                    XML_Schreiben(Doc, "WB-064", .Gleichwertigkeit.Gliederung_3)
                                    XML_Schreiben(Doc, "WB-065", .Gleichwertigkeit.Bauteilname_1)
                                    XML_Schreiben(Doc, "WB-066", .Gleichwertigkeit.Bauteilname_2)
                                    XML_Schreiben(Doc, "WB-067", .Gleichwertigkeit.Bauteilname_3)
                                    XML_Schreiben(Doc, "WB-068", .Gleichwertigkeit.Bauteilname_4)
                                    XML_Schreiben(Doc, "WB-069", .Gleichwertigkeit.Ausfuehrung_1)
                                    XML_Schreiben(Doc, "WB-070", .Gleichwertigkeit.Ausfuehrung_2)
                                    XML_Schreiben(Doc, "WB-071", .Gleichwertigkeit.Ausfuehrung_3)
                                    XML_Schreiben(Doc, "WB-072", .Gleichwertigkeit.Bemerkung)
                                    XML_Schreiben(Doc, "WB-073", .Gleichwertigkeit.Bauelement_Typ)
                                    XML_Schreiben(Doc, "WB-074", .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz)
                                    XML_Schreiben(Doc, "WB-075", .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert)
                                    XML_Schreiben(Doc, "WB-076", .Gleichwertigkeit.Bauelement_Referenzwert_Korrekturwert)
                                    XML_Schreiben(Doc, "WB-077", .Gleichwertigkeit.Kategorie_Beiblatt)
                                    XML_Schreiben(Doc, "WB-078", .Gleichwertigkeit.Kategorie_B)
                                    XML_Schreiben(Doc, "WB-079", .Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz)
                                    XML_Schreiben(Doc, "WB-080", .Gleichwertigkeit.Kategorie_B_Referenzwert_Detailliert)
                                    XML_Schreiben(Doc, "WB-081", .Gleichwertigkeit.Randbedingung)
                                    XML_Schreiben(Doc, "WB-082", .Gleichwertigkeit.Gleichwertigkeit)
                                    XML_Schreiben(Doc, "WB-083", .Gleichwertigkeit.Abschnitt_1)
                                    XML_Schreiben(Doc, "WB-084", .Gleichwertigkeit.Abschnitt_2)
                                    XML_Schreiben(Doc, "WB-085", .Gleichwertigkeit.Abschnitt_3)
                                    XML_Schreiben(Doc, "WB-086", .Gleichwertigkeit.Abschnitt_4)
                            End Select
                            '
                            With .ResultsPsiValueCalculation
                                '
                                XML_Schreiben(Doc, "WB-101", .ConvergenzInPerCent)
                                ' The psi-value results are written for every bridge, whatever its
                                ' calculation type; empty values become empty elements.
                                XML_Schreiben(Doc, "WB-102", .MaxDeltaTemperature)
                                XML_Schreiben(Doc, "WB-103", .TextKindOfHeatflows)
                                XML_Schreiben(Doc, "WB-104", .TotalHeatFlowBase)
                                XML_Schreiben(Doc, "WB-105", .TotalHeatFlowConvergence)
                                XML_Schreiben(Doc, "WB-106", .Value_f_L2D)
                                XML_Schreiben(Doc, "WB-107", .Value_L2D)
                                XML_Schreiben(Doc, "WB-108", .Value_Psi)
                                XML_Schreiben(Doc, "WB-109", .Value_Psi_rechn_ers)
                                XML_Schreiben(Doc, "WB-110", .Value_Psi_ref_det)
                                XML_Schreiben(Doc, "WB-111", .Value_Psi_ref_Ers)
                                '
                            End With
                            '
                            With .ResultsFValueCalculation
                                '
                                XML_Schreiben(Doc, "WB-201", .ConvergenzInPerCent)
                                ' The temperature-factor results are likewise written for every
                                ' bridge, independent of the calculation type.
                                XML_Schreiben(Doc, "WB-202", .CriticalTemperature)
                                XML_Schreiben(Doc, "WB-203", .MinTemperatureInside)
                                XML_Schreiben(Doc, "WB-204", .MinTemperatureOutside)
                                XML_Schreiben(Doc, "WB-205", .OutsideTemperature)
                                XML_Schreiben(Doc, "WB-206", .RoomTemperature)
                                XML_Schreiben(Doc, "WB-207", .TextKindOfHeatflows)
                                XML_Schreiben(Doc, "WB-208", .TotalHeatFlowBase)
                                XML_Schreiben(Doc, "WB-209", .TotalHeatFlowConvergence)
                                XML_Schreiben(Doc, "WB-210", .Value_f_Rsi)
                                XML_Schreiben(Doc, "WB-211", .Value_Tab1)
                                XML_Schreiben(Doc, "WB-212", .Str_Tab1Corr)
                                XML_Schreiben(Doc, "WB-213", .Str_Tab1Mate)
                                XML_Schreiben(Doc, "WB-214", .Str_Tab1Place)
                                '
                            End With
                            '
                            With .SystemPictures
                                ' Only picture file names are stored here. Bilder_Speichern later
                                ' looks up files under TempPfad by these names and puts them into
                                ' the zip.
                                XML_Schreiben(Doc, "WB-301", .PictureBoundary)
                                XML_Schreiben(Doc, "WB-302", .PictureGradient)
                                XML_Schreiben(Doc, "WB-303", .PictureHatched)
                                XML_Schreiben(Doc, "WB-304", .PictureHeatFlow)
                                XML_Schreiben(Doc, "WB-305", .PictureIsotherm)
                                XML_Schreiben(Doc, "WB-306", .PictureTemTable)
                            End With
                            '
                            With .L2dCalculation
                                ' The L2D picture is also stored only by name; its file goes into
                                ' the picture archive.
                                XML_Schreiben(Doc, "WB-401", .Picture)
                                XML_Schreiben(Doc, "WB-402", .Auswahl_PsiValue)
                            End With
                            '
                            'UValueList
                            For j = 1 To 20
                                ' The U-value input list is walked from index 1 to 20. The Nr
                                ' attribute holds that index unchanged, so the reader must use the
                                ' same base when it restores the slot.
                                With .InputDataUValueList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("UValueList")
                                        Doc.WriteAttributeString("Nr", j)
                                        ' The WB-U codes are shared with UValueKatalogList below;
                                        ' on load, only the enclosing element name tells the two
                                        ' lists apart.
                                        XML_Schreiben(Doc, "WB-U-001", .GUID)
                                        XML_Schreiben(Doc, "WB-U-002", .Name)
                                        XML_Schreiben(Doc, "WB-U-003", .ShortName)
                                        XML_Schreiben(Doc, "WB-U-004", .Fx)
                                        XML_Schreiben(Doc, "WB-U-005", .FxLongName)
                                        XML_Schreiben(Doc, "WB-U-006", .FxName)
                                        XML_Schreiben(Doc, "WB-U-007", .ValueLength)
                                        XML_Schreiben(Doc, "WB-U-008", .ValueU)
                                        XML_Schreiben(Doc, "WB-U-009", .UValuePositionList.Direction)
                                        XML_Schreiben(Doc, "WB-U-010", .UValuePositionList.xPos)
                                        XML_Schreiben(Doc, "WB-U-011", .UValuePositionList.yPos)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'UValueKatalogList
                            For j = 0 To 2
                                ' The catalog U-value list starts at index 0 and writes only a
                                ' subset of the codes: 001 to 003 and 008.
                                With .Katalog_UValueList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("UValueKatalogList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-U-001", .GUID)
                                        XML_Schreiben(Doc, "WB-U-002", .Name)
                                        XML_Schreiben(Doc, "WB-U-003", .ShortName)
                                        XML_Schreiben(Doc, "WB-U-008", .ValueU)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'MaterialList
                            For j = 1 To 100
                                ' The area input list, indexes 1 to 100, is written under the
                                ' element name "MaterialList" with WB-M codes.
                                With .InputDataAreaList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("MaterialList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-M-001", .GUID)
                                        XML_Schreiben(Doc, "WB-M-002", .Name)
                                        XML_Schreiben(Doc, "WB-M-003", .Lambda)
                                        XML_Schreiben(Doc, "WB-M-004", .LambdaY)
                                        XML_Schreiben(Doc, "WB-M-005", .PictureMaterial)
                                        ' The coordinates are nested inside the material element
                                        ' and come after its WB-M fields. Once a
                                        ' "MaterialList-Koordinaten" element has been read, the
                                        ' reader's group stays on it, so a WB-M field written
                                        ' afterwards would be filed as a coordinate.
                                        For i = 1 To 100
                                            '
                                            With .GeometryList(i)
                                                If .GUID <> "" Then
                                                    Doc.WriteStartElement("MaterialList-Koordinaten")
                                                    Doc.WriteAttributeString("Nr", i)
                                                    XML_Schreiben(Doc, "WB-M-K-001", .GUID)
                                                    XML_Schreiben(Doc, "WB-M-K-002", .Name)
                                                    XML_Schreiben(Doc, "WB-M-K-003", .Number)
                                                    XML_Schreiben(Doc, "WB-M-K-004", .xCoord)
                                                    XML_Schreiben(Doc, "WB-M-K-005", .yCoord)
                                                    Doc.WriteEndElement()
                                                End If
                                            End With
                                            '
                                        Next i
                                        ' Closes the "MaterialList" element only after all of its
                                        ' coordinate children.
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'MaterialKatalogList
                            For j = 0 To 10
                                '
                                With .Katalog_MaterialList(j)
                                    ' The catalog materials reuse the WB-M codes, but WB-M-004 and
                                    ' WB-M-005 here hold Rohdichte and Dicke, not LambdaY and
                                    ' PictureMaterial. The meaning of a code depends on its
                                    ' enclosing group.
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("MaterialKatalogList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-M-001", .GUID)
                                        XML_Schreiben(Doc, "WB-M-002", .Name)
                                        XML_Schreiben(Doc, "WB-M-003", .Lambda)
                                        XML_Schreiben(Doc, "WB-M-004", .Rohdichte)
                                        XML_Schreiben(Doc, "WB-M-005", .Dicke)
                                        XML_Schreiben(Doc, "WB-M-006", .BB2Nummer)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                                '
                            Next j
                            'ModuleList
                            For j = 0 To 20
                                '
                                With .ModuleList(j)
                                    ' The module list, indexes 0 to 20, each entry keyed by a
                                    ' non-empty GUID.
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("ModuleList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-ML-001", .GUID)
                                        XML_Schreiben(Doc, "WB-ML-002", .Name)
                                        XML_Schreiben(Doc, "WB-ML-003", .Nr)
                                        XML_Schreiben(Doc, "WB-ML-004", .Description)
                                        XML_Schreiben(Doc, "WB-ML-005", .IsAttachment)
                                        XML_Schreiben(Doc, "WB-ML-006", .L_mod)
                                        XML_Schreiben(Doc, "WB-ML-007", .L_x)
                                        XML_Schreiben(Doc, "WB-ML-008", .L2D_mod)
                                        XML_Schreiben(Doc, "WB-ML-009", .TypeName)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                                '
                            Next j

                            'Anhang-MaterialList
                            For j = 0 To 100
                                ' This list uses the same element name "MaterialList" as the area
                                ' list above and sets the same index variable on load. Only the
                                ' WB-AM code prefix of its children tells the two apart, so the
                                ' codes must stay distinct.
                                With .MaterialList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("MaterialList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-AM-001", .GUID)
                                        XML_Schreiben(Doc, "WB-AM-002", .Name)
                                        XML_Schreiben(Doc, "WB-AM-003", .Lambda)
                                        XML_Schreiben(Doc, "WB-AM-004", .LambdaY)
                                        XML_Schreiben(Doc, "WB-AM-005", .PictureMaterial)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'CalcTable
                            For j = 0 To 20
                                ' The psi-value calculation table, indexes 0 to 20.
                                With .PsiValueCalcTable(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("CalcTable")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-CT-001", .GUID)
                                        XML_Schreiben(Doc, "WB-CT-002", .Nr)
                                        XML_Schreiben(Doc, "WB-CT-003", .Formula)
                                        XML_Schreiben(Doc, "WB-CT-004", .ShortName)
                                        XML_Schreiben(Doc, "WB-CT-005", .Value)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'BoundaryListPsiValues
                            For j = 0 To 100
                                ' Boundary data for the psi calculation, indexes 0 to 100, written
                                ' only for entries with a GUID.
                                With .BoundaryListPsiValues(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("BoundaryListPsiValues")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-BLP-001", .GUID)
                                        XML_Schreiben(Doc, "WB-BLP-002", .Number)
                                        XML_Schreiben(Doc, "WB-BLP-003", .Typ)
                                        XML_Schreiben(Doc, "WB-BLP-004", .Temperature)
                                        XML_Schreiben(Doc, "WB-BLP-005", .RS)
                                        XML_Schreiben(Doc, "WB-BLP-006", .Length)
                                        XML_Schreiben(Doc, "WB-BLP-007", .HeatFlow_q)
                                        XML_Schreiben(Doc, "WB-BLP-008", .IsAdiabat)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            'BoundaryList
                            For j = 1 To 100
                                ' The boundary input list, indexes 1 to 100. As with materials,
                                ' all WB-RB fields are written before the nested coordinate
                                ' elements.
                                With .InputDataBoundaryList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("BoundaryList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-RB-001", .GUID)
                                        XML_Schreiben(Doc, "WB-RB-002", .Name)
                                        XML_Schreiben(Doc, "WB-RB-003", .ShortName)
                                        XML_Schreiben(Doc, "WB-RB-004", .HeatFlow_q)
                                        XML_Schreiben(Doc, "WB-RB-005", .isAdiabat)
                                        XML_Schreiben(Doc, "WB-RB-006", .Length)
                                        XML_Schreiben(Doc, "WB-RB-007", .Number)
                                        XML_Schreiben(Doc, "WB-RB-008", .Rs)
                                        XML_Schreiben(Doc, "WB-RB-009", .Temp)
                                        XML_Schreiben(Doc, "WB-RB-010", .Typ)
                                        XML_Schreiben(Doc, "WB-RB-011", .isInside)
                                        XML_Schreiben(Doc, "WB-RB-012", .RsPsi)
                                        XML_Schreiben(Doc, "WB-RB-013", .RsF)
                                        XML_Schreiben(Doc, "WB-RB-014", .TempPsi)
                                        XML_Schreiben(Doc, "WB-RB-015", .TempF)
                                        '
                                        For i = 1 To 100
                                            '
                                            With .GeometryList(i)
                                                If .GUID <> "" Then
                                                    ' Coordinate points of one boundary, nested inside
                                                    ' its "BoundaryList" element, each with its own Nr
                                                    ' index.
                                                    Doc.WriteStartElement("BoundaryList-Koordinaten")
                                                    Doc.WriteAttributeString("Nr", i)
                                                    XML_Schreiben(Doc, "WB-RB-K-001", .GUID)
                                                    XML_Schreiben(Doc, "WB-RB-K-002", .Name)
                                                    XML_Schreiben(Doc, "WB-RB-K-003", .Number)
                                                    XML_Schreiben(Doc, "WB-RB-K-004", .xCoord)
                                                    XML_Schreiben(Doc, "WB-RB-K-005", .yCoord)
                                                    Doc.WriteEndElement()
                                                End If
                                            End With
                                            '
                                        Next i
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            '
                            'l2dMatrix
                            With .L2dCalculation.l2dMatrix.L2dMatrixHeader
                                ' Unlike the lists, the matrix header is written for every bridge,
                                ' without a GUID check and without an Nr attribute, since each
                                ' bridge has exactly one header.
                                Doc.WriteStartElement("L2D-MatrixHeader")
                                XML_Schreiben(Doc, "WB-L2D-MH-01", .GUID)
                                XML_Schreiben(Doc, "WB-L2D-MH-02", .Name)
                                XML_Schreiben(Doc, "WB-L2D-MH-03", .Picture)
                                XML_Schreiben(Doc, "WB-L2D-MH-04", .Value1)
                                XML_Schreiben(Doc, "WB-L2D-MH-05", .Value2)
                                XML_Schreiben(Doc, "WB-L2D-MH-06", .Value3)
                                XML_Schreiben(Doc, "WB-L2D-MH-07", .Value4)
                                XML_Schreiben(Doc, "WB-L2D-MH-08", .Value5)
                                XML_Schreiben(Doc, "WB-L2D-MH-09", .Value6)
                                XML_Schreiben(Doc, "WB-L2D-MH-10", .Value7)
                                XML_Schreiben(Doc, "WB-L2D-MH-11", .Value8)
                                Doc.WriteEndElement()
                            End With
                            ' The matrix lines, indexes 0 to 10, written only when they have a
                            ' GUID.
                            For j = 0 To 10
                                With .L2dCalculation.l2dMatrix.L2dMatrixLineList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("L2D-MatrixLine")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-L2D-ML-01", .GUID)
                                        XML_Schreiben(Doc, "WB-L2D-ML-02", .Name)
                                        XML_Schreiben(Doc, "WB-L2D-ML-03", .Picture)
                                        XML_Schreiben(Doc, "WB-L2D-ML-04", .Value1)
                                        XML_Schreiben(Doc, "WB-L2D-ML-05", .Value2)
                                        XML_Schreiben(Doc, "WB-L2D-ML-06", .Value3)
                                        XML_Schreiben(Doc, "WB-L2D-ML-07", .Value4)
                                        XML_Schreiben(Doc, "WB-L2D-ML-08", .Value5)
                                        XML_Schreiben(Doc, "WB-L2D-ML-09", .Value6)
                                        XML_Schreiben(Doc, "WB-L2D-ML-10", .Value7)
                                        XML_Schreiben(Doc, "WB-L2D-ML-11", .Value8)
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            '
                            'l2dPsiCalcList
                            For j = 0 To 10
                                ' Each psi calculation entry writes its nine fields first and then
                                ' its two nested lists, keeping the fields-before-children order
                                ' that the reader needs.
                                With .L2dCalculation.l2dPsiCalcList(j)
                                    If .GUID <> "" Then
                                        Doc.WriteStartElement("L2D-PsiCalcList")
                                        Doc.WriteAttributeString("Nr", j)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-01", .GUID)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-02", .Name)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-03", .Number)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-04", .PsiValue)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-05", .Suml2D)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-06", .SumQ)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-07", .SumUValue)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-08", .Laenge)
                                        XML_Schreiben(Doc, "WB-L2D-PSI-Calc-09", .Laenge_Formel)
                                        ' Room-to-room entries nested in the calculation entry; on
                                        ' load their Nr fills the innermost index.
                                        For i = 0 To 10
                                            '
                                            With .L2dRoomToRoomList(i)
                                                If .GUID <> "" Then
                                                    Doc.WriteStartElement("L2D-RoomToRoomList")
                                                    Doc.WriteAttributeString("Nr", i)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-01", .GUID)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-02", .Name)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-03", .DeltaT)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-04", .Factor)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-05", .L2dValue)
                                                    XML_Schreiben(Doc, "WB-L2D-RoomToRoom-06", .Q)
                                                    Doc.WriteEndElement()
                                                End If
                                            End With
                                            '
                                        Next i
                                        ' U-value entries of the calculation entry. The field name
                                        ' Lenght is used as declared.
                                        For i = 0 To 10
                                            '
                                            With .L2dUValueList(i)
                                                If .GUID <> "" Then
                                                    Doc.WriteStartElement("L2D-UValueList")
                                                    Doc.WriteAttributeString("Nr", i)
                                                    XML_Schreiben(Doc, "WB-L2D-UValue-01", .GUID)
                                                    XML_Schreiben(Doc, "WB-L2D-UValue-02", .Name)
                                                    XML_Schreiben(Doc, "WB-L2D-UValue-03", .Factor)
                                                    XML_Schreiben(Doc, "WB-L2D-UValue-04", .Lenght)
                                                    XML_Schreiben(Doc, "WB-L2D-UValue-05", .UValue)
                                                    Doc.WriteEndElement()
                                                End If
                                            End With
                                            '
                                        Next i
                                        ' Closes "L2D-PsiCalcList" after both nested lists.
                                        Doc.WriteEndElement()
                                    End If
                                End With
                            Next j
                            '
                            ' Ende Wärmebrücke ______________________________
                            Doc.WriteEndElement()
                            '
                        End If
                        '
                    End With
                Next n
                '
            End With
            '
            ' Ende Wärmebrücke ________________________________________
            '
            ' Berechnungen _________________________________________________
            '
            For n = 1 To 500
                '
                With VB_Berechnungen(n)
                    ' The calculation records, slots 1 to 500, are written after all bridges and
                    ' are still inside the root "Projekt" element.
                    If .GUID <> "" Then
                        Doc.WriteStartElement("Berechnungen")
                        Doc.WriteAttributeString("Nr", n)
                        XML_Schreiben(Doc, "B-001", .GUID)
                        XML_Schreiben(Doc, "B-002", .Bezeichnung)
                        XML_Schreiben(Doc, "B-003", .Aktiv)
                        XML_Schreiben(Doc, "B-004", .Variable)
                        XML_Schreiben(Doc, "B-005", .Formel)
                        XML_Schreiben(Doc, "B-006", .Ergebnis)
                        Doc.WriteEndElement()
                    End If
                End With
                '
            Next n
            '
            ' Ende Berechnungen ____________________________________________
            '
            Doc.WriteEndElement()
            ' WriteEndDocument closes any element that is still open. The Close that follows
            ' flushes the text to disk and releases the temp file, and both must happen before the
            ' file is copied.
            Doc.WriteEndDocument()
            Doc.Close()
            '
            If File.Exists(Datei) Then Kill(Datei)
            ' The old target is deleted first, and the finished temp file is then copied into
            ' place with overwrite allowed.
            File.Copy(Datei_Temp, Datei, True)

        Catch ex As Exception
            ' Inside Catch, the Err object reflects the caught exception. Error number 5 gets its
            ' own message about the data folder; every other error shows its number, description
            ' and stack trace.
            Select Case Err.Number
                Case 5
                    MsgBox(MySprache(My.Settings.Meldung_Fehler_Verzeichnis_Daten), vbCritical, "Fehler beim Speichern der Daten.")
                Case Else
                    MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & "Fehlernummer: " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, vbCritical, "Fehler")
            End Select
        Finally
            ' Releases the writer when an exception jumped past the normal Close, so the temp file
            ' is not left open.
            If Doc IsNot Nothing Then Doc.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Packs the report documents and every picture file named by the thermal bridges into a temp
    ''' zip, then copies it to Datei. While doing so it keeps an expected count n and compares it
    ''' with the number of entries actually added.
    ''' </summary>
    Public Sub Bilder_Speichern(ByVal Datei As String)
        '======================================================
        '
        '======================================================
        Dim Datei_Temp As String
        ' The temp archive lives in the same folder as the picture files it collects.
        Datei_Temp = VB_Version.TempPfad & "BilderSicherung.zip"
        Dim zip As C1.Zip.C1ZipFile = New C1.Zip.C1ZipFile
        ' n counts the files the records say should be in the archive. Some branches count a file
        ' only when it exists, others count it whenever a name is set.
        Dim n As Integer = 0
        '
        Dim i As Integer
        Dim j As Integer
        '
        Try
            ' Deletes an old temp archive so that Create starts a new, empty zip.
            If File.Exists(Datei_Temp) Then Kill(Datei_Temp)
            zip.Create(Datei_Temp)
            ' When a report name is set, the .docx and .pdf files are added without an existence
            ' check and always counted as 2.
            If VB_Allgemein.Bericht_Datei <> "" Then
                zip.Entries.Add(VB_Version.TempPfad & VB_Allgemein.Bericht_Datei & ".docx")
                zip.Entries.Add(VB_Version.TempPfad & VB_Allgemein.Bericht_Datei & ".pdf")
                n = n + 2
            End If
            '
            For i = 1 To 200
                With VB_Waermebruecke(i)
                    If .GUID <> "" Then
                        '
                        Select Case .CalcType
                            ' Only these calculation types have system pictures, material pictures
                            ' and L2D pictures to collect.
                            Case "psiValue", "fValue", "Katalog", "Katalog2019", "GWN"
                                ' A system picture is counted only when its file exists. A missing
                                ' system picture therefore never makes n differ from the entry
                                ' count.
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureBoundary) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureBoundary)
                                    n += 1
                                End If
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureGradient) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureGradient)
                                    n += 1
                                End If
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHatched) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureHatched)
                                    n += 1
                                End If
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHeatFlow) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureHeatFlow)
                                    n += 1
                                End If
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureIsotherm) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureIsotherm)
                                    n += 1
                                End If
                                If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureTemTable) Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .SystemPictures.PictureTemTable)
                                    n += 1
                                End If
                                ' A material picture is counted whenever its name is set, even if
                                ' the file is missing. For example, 3 named pictures of which 2
                                ' exist give n = 3 but only 2 entries, which later triggers the
                                ' incomplete-data message.
                                For j = 0 To 100
                                    With .InputDataAreaList(j)
                                        If .PictureMaterial <> "" Then
                                            If File.Exists(VB_Version.TempPfad & "\" & .PictureMaterial) Then
                                                zip.Entries.Add(VB_Version.TempPfad & "\" & .PictureMaterial)
                                            End If
                                            n += 1
                                        End If
                                    End With
                                Next j
                                ' The same rule holds for the L2D picture: a set name is counted
                                ' even when no file is added.
                                If .L2dCalculation.Picture <> "" Then
                                    If File.Exists(VB_Version.TempPfad & "\" & .L2dCalculation.Picture) Then
                                        zip.Entries.Add(VB_Version.TempPfad & "\" & .L2dCalculation.Picture)
                                    End If
                                    n += 1
                                End If
                                ' The matrix header picture is counted by name, and added only if
                                ' the file exists.
                                If .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture <> "" Then
                                    If File.Exists(VB_Version.TempPfad & "\" & .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture) Then
                                        zip.Entries.Add(VB_Version.TempPfad & "\" & .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture)
                                    End If
                                    n += 1
                                End If
                                ' Matrix line pictures, indexes 0 to 10, follow the same
                                ' count-by-name rule.
                                For j = 0 To 10
                                    With .L2dCalculation.l2dMatrix.L2dMatrixLineList(j)
                                        If .Picture <> "" Then
                                            If File.Exists(VB_Version.TempPfad & "\" & .Picture) Then
                                                zip.Entries.Add(VB_Version.TempPfad & "\" & .Picture)
                                            End If
                                            n += 1
                                        End If
                                    End With
                                Next j

                            ' Manually entered values have no files to archive.
                            Case "ManValue"
                                '
                            Case "PDF"
                                ' A PDF bridge's file is named from its GUID plus "_PDF.PDF" and
                                ' is counted even if absent.
                                If File.Exists(VB_Version.TempPfad & "\" & .GUID & "_PDF" & ".PDF") Then
                                    zip.Entries.Add(VB_Version.TempPfad & "\" & .GUID & "_PDF" & ".PDF")
                                End If
                                n = n + 1
                            ' Photo entries add nothing to the archive or to the count.
                            Case "Foto"
                        End Select
                        '
                    End If
                End With
            Next i
            '
            If n <> zip.Entries.Count Then
                ' When the counts differ, the user sees both numbers. Then the error check
                ' WB_Pruefen(0) runs, and the bridge overview is shown as an MDI child of
                ' Form_Zentrale with its list refilled. The save itself goes on, so the smaller
                ' archive is still copied.
                MsgBox(MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_5) & " " & zip.Entries.Count & " " & MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_6) & " " & n & " " & MySprache(My.Settings.Meldung_Datensatz_unvollstaendig_7), MsgBoxStyle.Information)
                Class_Fehlerpruefung.WB_Pruefen(0)
                Form_Waermebruecke_Uebersicht.MdiParent = Form_Zentrale
                Form_Waermebruecke_Uebersicht.Show()
                Form_Waermebruecke_Uebersicht.ListView_Waermebruecken_fuellen()
            End If
            ' As with the XML, the target is replaced only after the temp archive has been fully
            ' built.
            If File.Exists(Datei) Then Kill(Datei)
            File.Copy(Datei_Temp, Datei, True)
        Catch ex As Exception
            ' Error number 5 gets a message about the picture folder; any other error shows its
            ' number, description and stack trace.
            Select Case Err.Number
                Case 5
                    MsgBox(MySprache(My.Settings.Meldung_Fehler_Verzeichnis_Bilder), vbCritical, "Fehler beim Speichern der Bilder.")
                Case Else
                    MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & "Fehlernummer: " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, vbCritical, "Fehler")
            End Select
        End Try
    End Sub

    ''' <summary>
    ''' Wert is declared as String, so callers passing numbers or booleans rely on implicit
    ''' conversion to text. WriteString escapes characters such as &lt; and &amp;. An empty value
    ''' gives an element with no text node, which Daten_Laden then never passes on.
    ''' </summary>
    Public Sub XML_Schreiben(ByVal XML As XmlWriter, ByVal name As String, Wert As String)
        ' Schreibt in die XML-Datei "name" = "Wert"
        '=================================================
        XML.WriteStartElement(name)
        XML.WriteString(Wert)
        XML.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads the file node by node and keeps a small state: the current group, the three slot
    ''' indexes and the last field tag. Each text node is passed straight to Datensatz_Lesen with
    ''' that state, so the results depend on the element order that Daten_Speichern produces.
    ''' </summary>
    Public Sub Daten_Laden(ByVal Datei As String)
        '======================================================
        ' Daten aus der XML - Datei lesen
        '======================================================
        Dim Nr As Single
        Dim i As Single
        Dim j As Single
        ' Gruppe holds the name of the last opened group element. End tags are not handled, so it
        ' is never reset when a group closes.
        Dim Gruppe As String
        Dim NodeName As String
        Dim NodeText As String
        NodeText = ""
        NodeName = ""
        Gruppe = ""
        Dim XML As XmlReader = Nothing
        '
        Try
            ' With DTD processing prohibited, a DOCTYPE in the file raises an exception, which
            ' ends in the Catch. With no resolver, no external resource is fetched.
            XML = New XmlTextReader(Datei) With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}

            With XML
                ' Read visits every node, including end elements and the declaration. Only element
                ' and text nodes are acted on below.
                While .Read()

                    Select Case .NodeType
                        '==========================================
                        ' Element: Beschreibung für den Inhalt
                        Case XmlNodeType.Element
                            '
                            Select Case .Name
                                ' Top-level groups set Gruppe and take Nr from their attributes;
                                ' if there are several, the last one wins. "Allgemein" and
                                ' "Randbedingungen" have no attribute, so Nr keeps its previous
                                ' value, which is 0 at the start of the file.
                                Case "Allgemein", "Randbedingungen", "Waermebruecke", "Berechnungen", "Anhang"
                                    Gruppe = .Name
                                    If .AttributeCount > 0 Then
                                        While .MoveToNextAttribute
                                            Nr = .Value
                                        End While
                                    End If
                                ' First-level lists inside a bridge set i. Nr still holds the
                                ' enclosing bridge, so an entry is addressed by the pair Nr and i.
                                Case "UValueList", "UValueKatalogList", "MaterialList", "MaterialKatalogList", "BoundaryList" _
                                , "L2D-MatrixHeader", "L2D-MatrixLine", "L2D-PsiCalcList", "ModuleList", "CalcTable"
                                    Gruppe = .Name
                                    If .AttributeCount > 0 Then
                                        While .MoveToNextAttribute
                                            i = .Value
                                        End While
                                    End If
                                ' Nested lists set j and leave Nr and i as they are, so a
                                ' coordinate or room entry is addressed by Nr, i and j together.
                                Case "MaterialList-Koordinaten", "BoundaryList-Koordinaten" _
                                , "L2D-RoomToRoomList", "L2D-UValueList"
                                    Gruppe = .Name
                                    If .AttributeCount > 0 Then
                                        While .MoveToNextAttribute
                                            j = .Value
                                        End While
                                    End If

                                ' Every other element is treated as a field tag, including the
                                ' root "Projekt". For example, <Waermebruecke Nr="5"> followed by
                                ' <WB-002>Ecke</WB-002> leads to the call
                                ' Datensatz_Lesen("Waermebruecke", 5, i, j, "WB-002", "Ecke").
                                Case Else
                                    If .Name <> "" Then
                                        NodeName = .Name
                                    End If
                            End Select
                            '
                            '
                            '==========================================
                            'Text: Der eigentliche Inhalt
                        Case XmlNodeType.Text
                            ' Empty elements produce no text node, and empty text is skipped as
                            ' well, so a field saved empty is never passed on.
                            If .Value <> "" Then
                                NodeText = .Value
                                ' Each value is applied as soon as it is read. If a later node
                                ' throws, the values read before it stay applied.
                                Datensatz_Lesen(Gruppe, Nr, i, j, NodeName, NodeText)
                            End If
                            '
                            '
                    End Select
                End While
                '
                .Close()
            End With
        Catch ex As Exception
            ' Any failure, including a prohibited DTD or malformed XML, ends reading at that point
            ' and shows the error number, description and stack trace.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & "Fehlernummer: " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, vbCritical, "Fehler")
        Finally
            ' Closes the reader even when reading stopped early with an exception.
            If XML IsNot Nothing Then XML.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the temp folder first and then extracts the archive into it, so only files from this
    ''' archive plus any kept Thumbs.db remain. A file placed in the temp folder before this call is
    ''' lost.
    ''' </summary>
    Public Sub Bilder_Laden(ByVal Datei As String)
        '======================================================
        ' ZIP-Datei mit Bildern auspacken
        '======================================================
        Try
            '
            Alle_Dateien_Temp_Loeschen()
            ' The archive is opened from Datei as it is; nothing is extracted until the loop below
            ' checks each target path.
            Dim zipFile As C1.Zip.C1ZipFile = New C1.Zip.C1ZipFile()
            zipFile.Open(Datei)
            ' The base is normalised to a full path that ends with a separator. Without the
            ' separator, a base such as C:\T would also match C:\T2\x.png.
            Dim Basis As String = Path.GetFullPath(VB_Version.TempPfad & "\")
            If Not Basis.EndsWith(Path.DirectorySeparatorChar.ToString()) Then Basis &= Path.DirectorySeparatorChar
            '
            ' Entpacken
            For Each entry As C1.Zip.C1ZipEntry In zipFile.Entries
                ' Entries with no compressed data or no file name are skipped.
                If entry.SizeCompressed > 0 And entry.FileName <> "" Then
                    ' The target path is resolved in full before it is compared. With TempPfad
                    ' C:\T, the entry a.png resolves to C:\T\a.png and is extracted, while
                    ' ..\b.png resolves to C:\b.png and is skipped because it lies outside the
                    ' base.
                    Dim Ziel As String = Path.GetFullPath(VB_Version.TempPfad & "\" & entry.FileName)
                    If Ziel.StartsWith(Basis, StringComparison.OrdinalIgnoreCase) Then
                        ' Each entry is extracted by its own name to the resolved target inside
                        ' the temp folder.
                        zipFile.Entries.Extract(entry.FileName, Ziel)
                    End If
                End If
            Next

            ' Releases the archive once every entry has been handled.
            zipFile.Close()

        Catch ex As Exception
            ' Any failure, for example a file that is not a valid zip, is shown to the user; files
            ' already extracted stay in the temp folder.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & "Fehlernummer: " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, vbCritical, "Fehler")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the files directly in the temp folder, except Thumbs.db.
    ''' </summary>
    Public Sub Alle_Dateien_Temp_Loeschen()
        '==================================
        '
        '==================================
        On Error Resume Next
        ' Because On Error Resume Next is active, every error here is skipped, whether the folder
        ' is missing or a file cannot be deleted, and no error reaches the caller.
        Dim Verzeichnis As DirectoryInfo
        Verzeichnis = New DirectoryInfo(VB_Version.TempPfad)
        '
        Dim DateiListe As FileInfo()
        ' GetFiles without search options returns only the top-level files, so subfolders and
        ' their contents are left alone.
        DateiListe = Verzeichnis.GetFiles()
        Dim n As Integer
        Dim i = DateiListe.Length - 1
        For n = 0 To i
            ' Files named Thumbs.db are kept; all others are deleted one by one, and a failed
            ' delete just moves on to the next file.
            If DateiListe(n).Name <> "Thumbs.db" Then
                Kill(DateiListe(n).FullName)
            End If
        Next
        '
    End Sub

End Module
End Namespace
