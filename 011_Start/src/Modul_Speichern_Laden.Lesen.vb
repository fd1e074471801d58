' Dispatches on the group first and the tag second. Each Case of the outer Select opens one target
' record with a With block, and the inner Select assigns the text to one member. Nothing is
' returned or validated; each call only overwrites, so where a value lands depends entirely on the
' Gruppe, Nr, i and j the loader passes. The reader keeps no state between calls, so tags that
' depend on each other (WB-016 and WB-017 on WB-004) rely on the order in which they arrive.
Imports Start.Modul_Variablen
Namespace Start
Partial Module Modul_Speichern_Laden

    ''' <summary>
    ''' Puts one value read by Daten_Laden back into the project variables: the reverse of the
    ''' tags Daten_Speichern writes. Gruppe is the enclosing list element, Nr the thermal-bridge or
    ''' calculation slot, i the list index and j the nested index (coordinates, room-to-room and
    ''' U-value lines). The text is converted by the implicit conversion of the field's type under
    ''' the current culture, the same one the writer used. A tag the group does not know is
    ''' skipped. The values of BoundaryListPsiValues are not read back: that element is not one of
    ''' the loader's groups, so no index arrives with them. A value that does not convert throws, and
    ''' Daten_Laden ends the load with its error message.
    ''' </summary>
    Public Sub Datensatz_Lesen(ByVal Gruppe As String, ByVal Nr As Single, ByVal i As Single, ByVal j As Single, ByVal NodeName As String, ByVal NodeText As String)
        '======================================================
        ' Einen Wert aus der XML - Datei zuordnen
        '======================================================
        Select Case Gruppe
            ' Allgemein has no list, so Nr, i and j are ignored and every tag writes into the
            ' single VB_Allgemein record. If the same tag comes twice, the later value stays.
            Case "Allgemein"
                With VB_Allgemein
                    Select Case NodeName
                        ' The numbering has gaps: AG-002 and AG-017 to AG-029 have no Case. A tag
                        ' moved to another number here is no longer read from files that use the
                        ' old number.
                        Case "AG-001" : .Projektadressen.Bezeichnung = NodeText
                        Case "AG-003" : .Projektadressen.Bauvorhaben = NodeText
                        Case "AG-004" : .Projektadressen.Kurzbezeichnung = NodeText
                        Case "AG-005" : .Projektadressen.Bearbeiter = NodeText
                        Case "AG-006" : .Projektadressen.ProjektNr = NodeText
                        Case "AG-007" : .Projektadressen.Datum_Erstellt = NodeText
                        Case "AG-008" : .Projektadressen.Datum_Bearbeitet = NodeText
                        Case "AG-009" : .Projektadressen.Ausstellungsdatum = NodeText
                        Case "AG-010" : .Projektadressen.Objekt_Strasse = NodeText
                        Case "AG-011" : .Projektadressen.Objekt_PLZ = NodeText
                        Case "AG-012" : .Projektadressen.Objekt_Ort = NodeText
                        Case "AG-013" : .Projektadressen.Objekt_Gemarkung = NodeText
                        Case "AG-014" : .Projektadressen.Objekt_Flurstueck = NodeText
                        Case "AG-015" : .Projektadressen.Objekt_Gebaeudeteil = NodeText
                        Case "AG-016" : .Projektadressen.Objekt_Bemerkung = NodeText
                        Case "AG-030" : .Projektadressen.Eigentuemer_Name_1 = NodeText
                        Case "AG-031" : .Projektadressen.Eigentuemer_Name_2 = NodeText
                        Case "AG-032" : .Projektadressen.Eigentuemer_Strasse = NodeText
                        Case "AG-033" : .Projektadressen.Eigentuemer_PLZ = NodeText
                        Case "AG-034" : .Projektadressen.Eigentuemer_Ort = NodeText
                        Case "AG-035" : .Projektadressen.Eigentuemer_Telefon = NodeText
                        Case "AG-036" : .Projektadressen.Eigentuemer_Fax = NodeText
                        Case "AG-037" : .Projektadressen.Eigentuemer_Handy = NodeText
                        Case "AG-038" : .Projektadressen.Eigentuemer_Email = NodeText
                        Case "AG-040" : .Projektadressen.Architekt_Name_1 = NodeText
                        Case "AG-041" : .Projektadressen.Architekt_Name_2 = NodeText
                        Case "AG-042" : .Projektadressen.Architekt_Strasse = NodeText
                        Case "AG-043" : .Projektadressen.Architekt_PLZ = NodeText
                        Case "AG-044" : .Projektadressen.Architekt_Ort = NodeText
                        Case "AG-045" : .Projektadressen.Architekt_Telefon = NodeText
                        Case "AG-046" : .Projektadressen.Architekt_Fax = NodeText
                        Case "AG-047" : .Projektadressen.Architekt_Handy = NodeText
                        Case "AG-048" : .Projektadressen.Architekt_Email = NodeText
                        Case "AG-050" : .Projektadressen.Fachplaner_1_Bezeichnung = NodeText
                        Case "AG-051" : .Projektadressen.Fachplaner_1_Name_1 = NodeText
                        Case "AG-052" : .Projektadressen.Fachplaner_1_Name_2 = NodeText
                        Case "AG-053" : .Projektadressen.Fachplaner_1_Strasse = NodeText
                        Case "AG-054" : .Projektadressen.Fachplaner_1_PLZ = NodeText
                        Case "AG-055" : .Projektadressen.Fachplaner_1_Ort = NodeText
                        Case "AG-056" : .Projektadressen.Fachplaner_1_Telefon = NodeText
                        Case "AG-057" : .Projektadressen.Fachplaner_1_Fax = NodeText
                        Case "AG-058" : .Projektadressen.Fachplaner_1_Handy = NodeText
                        Case "AG-059" : .Projektadressen.Fachplaner_1_Email = NodeText
                        Case "AG-060" : .Projektadressen.Fachplaner_2_Bezeichnung = NodeText
                        Case "AG-061" : .Projektadressen.Fachplaner_2_Name_1 = NodeText
                        Case "AG-062" : .Projektadressen.Fachplaner_2_Name_2 = NodeText
                        Case "AG-063" : .Projektadressen.Fachplaner_2_Strasse = NodeText
                        Case "AG-064" : .Projektadressen.Fachplaner_2_PLZ = NodeText
                        Case "AG-065" : .Projektadressen.Fachplaner_2_Ort = NodeText
                        Case "AG-066" : .Projektadressen.Fachplaner_2_Telefon = NodeText
                        Case "AG-067" : .Projektadressen.Fachplaner_2_Fax = NodeText
                        Case "AG-068" : .Projektadressen.Fachplaner_2_Handy = NodeText
                        Case "AG-069" : .Projektadressen.Fachplaner_2_Email = NodeText
                        ' AG-070 to AG-072 sit on VB_Allgemein itself rather than on
                        ' Projektadressen.
                        Case "AG-070" : .Vorbemerkung = NodeText
                        Case "AG-071" : .Vorbemerkung_Ausdruck = NodeText
                        Case "AG-072" : .Bericht_Datei = NodeText
                    End Select
                End With
            ' Like Allgemein, this is one record without an index. RB-002 and RB-010 to RB-019
            ' have no Case.
            Case "Randbedingungen"
                With VB_Randbedingungen
                    Select Case NodeName
                        ' No range check is made, so any value that converts reaches
                        ' Umfassungsflaeche unchanged.
                        Case "RB-001" : .Umfassungsflaeche = NodeText
                        Case "RB-003" : .Ausdruck_Was = NodeText
                        Case "RB-004" : .Ausdruck_Wie = NodeText
                        Case "RB-005" : .Varianten_Aktiv = NodeText
                        Case "RB-006" : .Varianten_Anzahl = NodeText
                        Case "RB-007" : .Gleichwertigkeit_Art = NodeText
                        Case "RB-008" : .Vorlage_Psi_Ausdruck = NodeText
                        Case "RB-009" : .Vorlage_fRSI_Ausdruck = NodeText
                        ' RB-020 to RB-033 fill one field per tag; street and house number stay in
                        ' separate fields and are never joined here.
                        Case "RB-020" : .KFW_Sachverstaendiger_Name = NodeText
                        Case "RB-021" : .KFW_Sachverstaendiger_Strasse = NodeText
                        Case "RB-022" : .KFW_Sachverstaendiger_Strasse_Nr = NodeText
                        Case "RB-023" : .KFW_Sachverstaendiger_PLZ = NodeText
                        Case "RB-024" : .KFW_Sachverstaendiger_Ort = NodeText
                        Case "RB-025" : .KFW_Bauvorhaben_Objekt = NodeText
                        Case "RB-026" : .KFW_Bauvorhaben_Baujahr = NodeText
                        Case "RB-027" : .KFW_Bauvorhaben_Strasse = NodeText
                        Case "RB-028" : .KFW_Bauvorhaben_Strasse_Nr = NodeText
                        Case "RB-029" : .KFW_Bauvorhaben_PLZ = NodeText
                        Case "RB-030" : .KFW_Bauvorhaben_Ort = NodeText
                        Case "RB-031" : .KFW_Ausstellungsdatum = NodeText
                        Case "RB-032" : .KFW_Energieeffizienzstufe = NodeText
                        Case "RB-033" : .KFW_Basis = NodeText
                    End Select
                End With
            ' Nr picks the thermal bridge. As a Single it becomes an index by VB rounding to even:
            ' 3 gives slot 3, 2.5 gives 2 and 3.5 gives 4.
            Case "Waermebruecke"
                ' The With target is evaluated once per call, so every member set below goes to
                ' the same slot. Nr must address a slot that already exists.
                With VB_Waermebruecke(Nr)
                    Select Case NodeName
                        ' CalcType from WB-004 is read again further down by WB-016 and WB-017.
                        Case "WB-001" : .GUID = NodeText
                        Case "WB-002" : .Bezeichnung = NodeText
                        Case "WB-003" : .Aktiv = NodeText
                        Case "WB-004" : .CalcType = NodeText
                        Case "WB-005" : .CalcWithMultiTemp = NodeText
                        ' WB-006 to WB-011 fill the Generell sub-record one field per tag.
                        Case "WB-006" : .Generell.PositionNum = NodeText
                        Case "WB-007" : .Generell.PositionName = NodeText
                        Case "WB-008" : .Generell.Remark1 = NodeText
                        Case "WB-009" : .Generell.Remark2 = NodeText
                        Case "WB-010" : .Generell.Remark3 = NodeText
                        Case "WB-011" : .Generell.Remark4 = NodeText
                        ' Length (WB-012) and its formula (WB-015) are separate tags. The formula
                        ' is not re-evaluated on load; the stored length is kept as written.
                        Case "WB-012" : .Laenge = NodeText
                        Case "WB-013" : .ProtocolTextList = NodeText
                        Case "WB-014" : .Psi_Manuell = NodeText
                        Case "WB-015" : .Laenge_Formel = NodeText
                        Case "WB-016" : .Psi_Referenz = NodeText
                            ' The copy happens only if CalcType already equals "Katalog2019" when
                            ' WB-016 arrives, so WB-004 must come first in the file. Example: for
                            ' a Katalog2019 bridge, WB-016 "0,05" fills Psi_Referenz and
                            ' Bauelement_Referenzwert_Ersatz with the same converted value. A
                            ' later WB-074 overwrites the copy.
                            If .CalcType = "Katalog2019" Then .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz = .Psi_Referenz
                        Case "WB-017" : .Kategorie = NodeText
                            ' The same order rule applies to WB-017: Kategorie_Beiblatt takes the
                            ' converted Kategorie only under "Katalog2019", and a later WB-077
                            ' replaces it.
                            If .CalcType = "Katalog2019" Then .Gleichwertigkeit.Kategorie_Beiblatt = .Kategorie
                        ' WB-025 and WB-026 have no Case.
                        Case "WB-018" : .Bb2ModuleCalcModus = NodeText
                        Case "WB-019" : .Geladene_Datei_Pruefung = NodeText
                        Case "WB-020" : .Geladene_Datei_Name = NodeText
                        Case "WB-021" : .Geladene_Datei_Datum = NodeText
                        Case "WB-022" : .Abschnitt_Beiblatt_2 = NodeText
                        Case "WB-023" : .Abschnitt_Beiblatt_2_Nummer = NodeText
                        Case "WB-024" : .Abschnitt_Beiblatt_2_Text = NodeText
                        Case "WB-027" : .Lage = NodeText
                        Case "WB-028" : .Kennung = NodeText
                        Case "WB-029" : .Quelle = NodeText
                        ' The file carries no variant count, so a missing WB-030 to WB-034 tag
                        ' leaves that field as it was before the call.
                        Case "WB-030" : .Variante_0 = NodeText
                        Case "WB-031" : .Variante_1 = NodeText
                        Case "WB-032" : .Variante_2 = NodeText
                        Case "WB-033" : .Variante_3 = NodeText
                        Case "WB-034" : .Variante_4 = NodeText
                        ' Katalog (WB-050 to WB-055) and Gleichwertigkeit (WB-060 to WB-086) are
                        ' sub-records of the same slot, reached through the one With target.
                        Case "WB-050" : .Katalog.Verzeichnis = NodeText
                        Case "WB-051" : .Katalog.Auswahl_1 = NodeText
                        Case "WB-052" : .Katalog.Auswahl_2 = NodeText
                        Case "WB-053" : .Katalog.Auswahl_3 = NodeText
                        Case "WB-054" : .Katalog.Auswahl_4 = NodeText
                        Case "WB-055" : .Katalog.Gleichwertigkeit = NodeText
                        ' Each numbered set uses consecutive tags: Gliederung 1 to 3, Bauteilname
                        ' 1 to 4, Ausfuehrung 1 to 3 and, from WB-083, Abschnitt 1 to 4.
                        Case "WB-060" : .Gleichwertigkeit.Verzeichnis = NodeText
                        Case "WB-061" : .Gleichwertigkeit.Art = NodeText
                        Case "WB-062" : .Gleichwertigkeit.Gliederung_1 = NodeText
                        Case "WB-063" : .Gleichwertigkeit.Gliederung_2 = NodeText
                        Case "WB-064" : .Gleichwertigkeit.Gliederung_3 = NodeText
                        Case "WB-065" : .Gleichwertigkeit.Bauteilname_1 = NodeText
                        Case "WB-066" : .Gleichwertigkeit.Bauteilname_2 = NodeText
                        Case "WB-067" : .Gleichwertigkeit.Bauteilname_3 = NodeText
                        Case "WB-068" : .Gleichwertigkeit.Bauteilname_4 = NodeText
                        Case "WB-069" : .Gleichwertigkeit.Ausfuehrung_1 = NodeText
                        Case "WB-070" : .Gleichwertigkeit.Ausfuehrung_2 = NodeText
                        Case "WB-071" : .Gleichwertigkeit.Ausfuehrung_3 = NodeText
                        Case "WB-072" : .Gleichwertigkeit.Bemerkung = NodeText
                        Case "WB-073" : .Gleichwertigkeit.Bauelement_Typ = NodeText
                        ' WB-074 and WB-077 write the fields that WB-016 and WB-017 may fill by
                        ' copy. For a Katalog2019 bridge, whichever tag is read last decides the
                        ' value.
                        Case "WB-074" : .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz = NodeText
                        Case "WB-075" : .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert = NodeText
                        Case "WB-076" : .Gleichwertigkeit.Bauelement_Referenzwert_Korrekturwert = NodeText
                        Case "WB-077" : .Gleichwertigkeit.Kategorie_Beiblatt = NodeText
                        Case "WB-078" : .Gleichwertigkeit.Kategorie_B = NodeText
                        Case "WB-079" : .Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz = NodeText
                        Case "WB-080" : .Gleichwertigkeit.Kategorie_B_Referenzwert_Detailliert = NodeText
                        Case "WB-081" : .Gleichwertigkeit.Randbedingung = NodeText
                        Case "WB-082" : .Gleichwertigkeit.Gleichwertigkeit = NodeText
                        Case "WB-083" : .Gleichwertigkeit.Abschnitt_1 = NodeText
                        Case "WB-084" : .Gleichwertigkeit.Abschnitt_2 = NodeText
                        Case "WB-085" : .Gleichwertigkeit.Abschnitt_3 = NodeText
                        Case "WB-086" : .Gleichwertigkeit.Abschnitt_4 = NodeText
                        ' The WB-1xx tags restore the stored psi results as saved; nothing is
                        ' recomputed on load.
                        Case "WB-101" : .ResultsPsiValueCalculation.ConvergenzInPerCent = NodeText
                        Case "WB-102" : .ResultsPsiValueCalculation.MaxDeltaTemperature = NodeText
                        Case "WB-103" : .ResultsPsiValueCalculation.TextKindOfHeatflows = NodeText
                        Case "WB-104" : .ResultsPsiValueCalculation.TotalHeatFlowBase = NodeText
                        Case "WB-105" : .ResultsPsiValueCalculation.TotalHeatFlowConvergence = NodeText
                        Case "WB-106" : .ResultsPsiValueCalculation.Value_f_L2D = NodeText
                        Case "WB-107" : .ResultsPsiValueCalculation.Value_L2D = NodeText
                        Case "WB-108" : .ResultsPsiValueCalculation.Value_Psi = NodeText
                        Case "WB-109" : .ResultsPsiValueCalculation.Value_Psi_rechn_ers = NodeText
                        Case "WB-110" : .ResultsPsiValueCalculation.Value_Psi_ref_det = NodeText
                        Case "WB-111" : .ResultsPsiValueCalculation.Value_Psi_ref_Ers = NodeText
                        ' The fRsi results start again at ConvergenzInPerCent under WB-201. This
                        ' is a separate record from the WB-101 one, so the two convergence values
                        ' never overwrite each other.
                        Case "WB-201" : .ResultsFValueCalculation.ConvergenzInPerCent = NodeText
                        Case "WB-202" : .ResultsFValueCalculation.CriticalTemperature = NodeText
                        Case "WB-203" : .ResultsFValueCalculation.MinTemperatureInside = NodeText
                        Case "WB-204" : .ResultsFValueCalculation.MinTemperatureOutside = NodeText
                        Case "WB-205" : .ResultsFValueCalculation.OutsideTemperature = NodeText
                        Case "WB-206" : .ResultsFValueCalculation.RoomTemperature = NodeText
                        Case "WB-207" : .ResultsFValueCalculation.TextKindOfHeatflows = NodeText
                        Case "WB-208" : .ResultsFValueCalculation.TotalHeatFlowBase = NodeText
                        Case "WB-209" : .ResultsFValueCalculation.TotalHeatFlowConvergence = NodeText
                        Case "WB-210" : .ResultsFValueCalculation.Value_f_Rsi = NodeText
                        Case "WB-211" : .ResultsFValueCalculation.Value_Tab1 = NodeText
                        Case "WB-212" : .ResultsFValueCalculation.Str_Tab1Corr = NodeText
                        Case "WB-213" : .ResultsFValueCalculation.Str_Tab1Mate = NodeText
                        Case "WB-214" : .ResultsFValueCalculation.Str_Tab1Place = NodeText
                        ' Each picture field receives the node text as it stands.
                        Case "WB-301" : .SystemPictures.PictureBoundary = NodeText
                        Case "WB-302" : .SystemPictures.PictureGradient = NodeText
                        Case "WB-303" : .SystemPictures.PictureHatched = NodeText
                        Case "WB-304" : .SystemPictures.PictureHeatFlow = NodeText
                        Case "WB-305" : .SystemPictures.PictureIsotherm = NodeText
                        Case "WB-306" : .SystemPictures.PictureTemTable = NodeText
                        ' Only these two L2dCalculation fields are read here; its matrix and psi
                        ' lists come in their own groups below.
                        Case "WB-401" : .L2dCalculation.Picture = NodeText
                        Case "WB-402" : .L2dCalculation.Auswahl_PsiValue = NodeText
                    End Select
                End With
            ' i picks the entry within this bridge's U-value list, using the same rounding as Nr.
            ' The bridge slot and entry i must both exist before any field can be set.
            Case "UValueList"
                With VB_Waermebruecke(Nr).InputDataUValueList(i)
                    Select Case NodeName
                        Case "WB-U-001" : .GUID = NodeText
                        Case "WB-U-002" : .Name = NodeText
                        Case "WB-U-003" : .ShortName = NodeText
                        Case "WB-U-004" : .Fx = NodeText
                        Case "WB-U-005" : .FxLongName = NodeText
                        Case "WB-U-006" : .FxName = NodeText
                        Case "WB-U-007" : .ValueLength = NodeText
                        Case "WB-U-008" : .ValueU = NodeText
                        ' There is one position sub-record per entry, so Direction, xPos and yPos
                        ' are set directly without a further index.
                        Case "WB-U-009" : .UValuePositionList.Direction = NodeText
                        Case "WB-U-010" : .UValuePositionList.xPos = NodeText
                        Case "WB-U-011" : .UValuePositionList.yPos = NodeText
                    End Select
                End With
            ' Catalogue U-values reuse the WB-U tag names but read only 001, 002, 003 and 008. The
            ' length, factor and position tags are ignored in this group.
            Case "UValueKatalogList"
                With VB_Waermebruecke(Nr).Katalog_UValueList(i)
                    Select Case NodeName
                        Case "WB-U-001" : .GUID = NodeText
                        Case "WB-U-002" : .Name = NodeText
                        Case "WB-U-003" : .ShortName = NodeText
                        Case "WB-U-008" : .ValueU = NodeText
                    End Select
                End With
            Case "MaterialList"
                ' Both material lists are written under this element name; the tag prefix
                ' (WB-M- for the area materials, WB-AM- for the attachment list) tells them apart.
                With VB_Waermebruecke(Nr).InputDataAreaList(i)
                    ' Each MaterialList node passes through both With blocks in turn; this Select
                    ' ignores WB-AM tags and the next one ignores WB-M tags.
                    Select Case NodeName
                        Case "WB-M-001" : .GUID = NodeText
                        Case "WB-M-002" : .Name = NodeText
                        Case "WB-M-003" : .Lambda = NodeText
                        Case "WB-M-004" : .LambdaY = NodeText
                        Case "WB-M-005" : .PictureMaterial = NodeText
                    End Select
                End With
                ' This With is evaluated even for WB-M tags, so i must be a valid index into
                ' MaterialList as well as InputDataAreaList.
                With VB_Waermebruecke(Nr).MaterialList(i)
                    Select Case NodeName
                        Case "WB-AM-001" : .GUID = NodeText
                        Case "WB-AM-002" : .Name = NodeText
                        Case "WB-AM-003" : .Lambda = NodeText
                        Case "WB-AM-004" : .LambdaY = NodeText
                        Case "WB-AM-005" : .PictureMaterial = NodeText
                    End Select
                End With
            Case "MaterialList-Koordinaten"
                ' i is the area and j the point within its GeometryList. The slot a point lands in
                ' is set by j; WB-M-K-003 only fills Number and moves nothing.
                With VB_Waermebruecke(Nr).InputDataAreaList(i).GeometryList(j)
                    Select Case NodeName
                        Case "WB-M-K-001" : .GUID = NodeText
                        Case "WB-M-K-002" : .Name = NodeText
                        Case "WB-M-K-003" : .Number = NodeText
                        Case "WB-M-K-004" : .xCoord = NodeText
                        Case "WB-M-K-005" : .yCoord = NodeText
                    End Select
                End With
            ' The WB-M names are reused with other meanings here: WB-M-004 fills Rohdichte and
            ' WB-M-005 Dicke, where the area materials use them for LambdaY and PictureMaterial.
            ' The group name alone decides the field.
            Case "MaterialKatalogList"
                With VB_Waermebruecke(Nr).Katalog_MaterialList(i)
                    Select Case NodeName
                        Case "WB-M-001" : .GUID = NodeText
                        Case "WB-M-002" : .Name = NodeText
                        Case "WB-M-003" : .Lambda = NodeText
                        Case "WB-M-004" : .Rohdichte = NodeText
                        Case "WB-M-005" : .Dicke = NodeText
                        Case "WB-M-006" : .BB2Nummer = NodeText
                    End Select
                End With
            Case "ModuleList"
                ' Inside the With, .Nr is the module entry's own member, set by WB-ML-003. It is
                ' distinct from the Nr parameter that picks the bridge.
                With VB_Waermebruecke(Nr).ModuleList(i)
                    Select Case NodeName
                        Case "WB-ML-001" : .GUID = NodeText
                        Case "WB-ML-002" : .Name = NodeText
                        Case "WB-ML-003" : .Nr = NodeText
                        Case "WB-ML-004" : .Description = NodeText
                        Case "WB-ML-005" : .IsAttachment = NodeText
                        Case "WB-ML-006" : .L_mod = NodeText
                        Case "WB-ML-007" : .L_x = NodeText
                        Case "WB-ML-008" : .L2D_mod = NodeText
                        Case "WB-ML-009" : .TypeName = NodeText
                    End Select
                End With
            Case "CalcTable"
                ' Likewise, WB-CT-002 sets the row's own Nr member; row i and bridge Nr come from
                ' the arguments.
                With VB_Waermebruecke(Nr).PsiValueCalcTable(i)
                    Select Case NodeName
                        Case "WB-CT-001" : .GUID = NodeText
                        Case "WB-CT-002" : .Nr = NodeText
                        Case "WB-CT-003" : .Formula = NodeText
                        Case "WB-CT-004" : .ShortName = NodeText
                        Case "WB-CT-005" : .Value = NodeText
                    End Select
                End With
            Case "BoundaryList"
                ' The general Rs and Temp (WB-RB-008 and WB-RB-009) sit beside the separate psi
                ' and fRsi pairs (WB-RB-012 to WB-RB-015). Each is filled only by its own tag;
                ' none is derived from another.
                With VB_Waermebruecke(Nr).InputDataBoundaryList(i)
                    Select Case NodeName
                        Case "WB-RB-001" : .GUID = NodeText
                        Case "WB-RB-002" : .Name = NodeText
                        Case "WB-RB-003" : .ShortName = NodeText
                        Case "WB-RB-004" : .HeatFlow_q = NodeText
                        Case "WB-RB-005" : .isAdiabat = NodeText
                        Case "WB-RB-006" : .Length = NodeText
                        Case "WB-RB-007" : .Number = NodeText
                        Case "WB-RB-008" : .Rs = NodeText
                        Case "WB-RB-009" : .Temp = NodeText
                        Case "WB-RB-010" : .Typ = NodeText
                        Case "WB-RB-011" : .isInside = NodeText
                        Case "WB-RB-012" : .RsPsi = NodeText
                        Case "WB-RB-013" : .RsF = NodeText
                        Case "WB-RB-014" : .TempPsi = NodeText
                        Case "WB-RB-015" : .TempF = NodeText
                    End Select
                End With
            Case "BoundaryList-Koordinaten"
                ' Points of boundary i are indexed by j and laid out like the area coordinates,
                ' with WB-RB-K tags.
                With VB_Waermebruecke(Nr).InputDataBoundaryList(i).GeometryList(j)
                    Select Case NodeName
                        Case "WB-RB-K-001" : .GUID = NodeText
                        Case "WB-RB-K-002" : .Name = NodeText
                        Case "WB-RB-K-003" : .Number = NodeText
                        Case "WB-RB-K-004" : .xCoord = NodeText
                        Case "WB-RB-K-005" : .yCoord = NodeText
                    End Select
                End With
            Case "L2D-MatrixHeader"
                ' The matrix header is a single record per bridge, so only Nr is used; i and j are
                ' ignored.
                With VB_Waermebruecke(Nr).L2dCalculation.l2dMatrix.L2dMatrixHeader
                    Select Case NodeName
                        Case "WB-L2D-MH-01" : .GUID = NodeText
                        Case "WB-L2D-MH-02" : .Name = NodeText
                        Case "WB-L2D-MH-03" : .Picture = NodeText
                        Case "WB-L2D-MH-04" : .Value1 = NodeText
                        Case "WB-L2D-MH-05" : .Value2 = NodeText
                        Case "WB-L2D-MH-06" : .Value3 = NodeText
                        Case "WB-L2D-MH-07" : .Value4 = NodeText
                        Case "WB-L2D-MH-08" : .Value5 = NodeText
                        Case "WB-L2D-MH-09" : .Value6 = NodeText
                        Case "WB-L2D-MH-10" : .Value7 = NodeText
                        Case "WB-L2D-MH-11" : .Value8 = NodeText
                    End Select
                End With
            Case "L2D-MatrixLine"
                ' Matrix rows use i as the row index and have the same eleven-field layout as the
                ' header, with ML tags in place of MH.
                With VB_Waermebruecke(Nr).L2dCalculation.l2dMatrix.L2dMatrixLineList(i)
                    Select Case NodeName
                        Case "WB-L2D-ML-01" : .GUID = NodeText
                        Case "WB-L2D-ML-02" : .Name = NodeText
                        Case "WB-L2D-ML-03" : .Picture = NodeText
                        Case "WB-L2D-ML-04" : .Value1 = NodeText
                        Case "WB-L2D-ML-05" : .Value2 = NodeText
                        Case "WB-L2D-ML-06" : .Value3 = NodeText
                        Case "WB-L2D-ML-07" : .Value4 = NodeText
                        Case "WB-L2D-ML-08" : .Value5 = NodeText
                        Case "WB-L2D-ML-09" : .Value6 = NodeText
                        Case "WB-L2D-ML-10" : .Value7 = NodeText
                        Case "WB-L2D-ML-11" : .Value8 = NodeText
                    End Select
                End With
            Case "L2D-PsiCalcList"
                ' Each psi entry i owns the two nested lists read in the next two groups, where j
                ' indexes within that entry.
                With VB_Waermebruecke(Nr).L2dCalculation.l2dPsiCalcList(i)
                    Select Case NodeName
                        Case "WB-L2D-PSI-Calc-01" : .GUID = NodeText
                        Case "WB-L2D-PSI-Calc-02" : .Name = NodeText
                        Case "WB-L2D-PSI-Calc-03" : .Number = NodeText
                        Case "WB-L2D-PSI-Calc-04" : .PsiValue = NodeText
                        Case "WB-L2D-PSI-Calc-05" : .Suml2D = NodeText
                        Case "WB-L2D-PSI-Calc-06" : .SumQ = NodeText
                        Case "WB-L2D-PSI-Calc-07" : .SumUValue = NodeText
                        Case "WB-L2D-PSI-Calc-08" : .Laenge = NodeText
                        Case "WB-L2D-PSI-Calc-09" : .Laenge_Formel = NodeText
                    End Select
                End With
            Case "L2D-RoomToRoomList"
                ' Entry i must already exist in l2dPsiCalcList before its room-to-room lines can
                ' be set.
                With VB_Waermebruecke(Nr).L2dCalculation.l2dPsiCalcList(i).L2dRoomToRoomList(j)
                    Select Case NodeName
                        Case "WB-L2D-RoomToRoom-01" : .GUID = NodeText
                        Case "WB-L2D-RoomToRoom-02" : .Name = NodeText
                        Case "WB-L2D-RoomToRoom-03" : .DeltaT = NodeText
                        Case "WB-L2D-RoomToRoom-04" : .Factor = NodeText
                        Case "WB-L2D-RoomToRoom-05" : .L2dValue = NodeText
                        Case "WB-L2D-RoomToRoom-06" : .Q = NodeText
                    End Select
                End With
            Case "L2D-UValueList"
                ' j indexes the U-value lines of psi entry i, following the same nesting as the
                ' room-to-room list.
                With VB_Waermebruecke(Nr).L2dCalculation.l2dPsiCalcList(i).L2dUValueList(j)
                    Select Case NodeName
                        Case "WB-L2D-UValue-01" : .GUID = NodeText
                        Case "WB-L2D-UValue-02" : .Name = NodeText
                        Case "WB-L2D-UValue-03" : .Factor = NodeText
                        Case "WB-L2D-UValue-04" : .Lenght = NodeText
                        Case "WB-L2D-UValue-05" : .UValue = NodeText
                    End Select
                End With
            ' Calculations live outside the thermal bridges. Here Nr indexes VB_Berechnungen,
            ' rounded as above, and i and j are unused.
            Case "Berechnungen"
                With VB_Berechnungen(Nr)
                    Select Case NodeName
                        Case "B-001" : .GUID = NodeText
                        Case "B-002" : .Bezeichnung = NodeText
                        Case "B-003" : .Aktiv = NodeText
                        Case "B-004" : .Variable = NodeText
                        ' Formula and result are taken as stored; the result is not recomputed
                        ' from the formula here.
                        Case "B-005" : .Formel = NodeText
                        Case "B-006" : .Ergebnis = NodeText
                    End Select
                End With
        End Select
    End Sub

End Module
End Namespace
