' Builds the printable data for one thermal-bridge component and registers the general report
' variables with the combit reporting engine. GetGeneric_Druck_PsiTherm reads
' VB_Waermebruecke(Bauteilnummer), builds a new item in the shared slot Druck_PsiTherm(0), fills
' that item's sub-lists and returns it inside a one-element list.
' GetGeneric_Druck_Inhaltsverzeichnis builds table-of-contents entries from the active print
' templates. When Design is set, the AutoDefineNewPage handler runs ListLabel_anmelden, which
' registers the variable groups in a fixed order and then refreshes Druck_Vorlage_List.
Imports combit.Reporting
Imports Microsoft.VisualBasic.Compatibility

Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

#Region "Definitionen"

#End Region

    ''' <summary>
    ''' The six pictures are loaded first because the PsiThermItem constructor needs them. The
    ''' header item is created next, and every later block clears and refills one sub-list of
    ''' Druck_PsiTherm(0). Fixed-size source arrays are scanned slot by slot, and a slot with an
    ''' empty GUID (or an empty picture name) counts as unused and is skipped.
    ''' </summary>
    Private Function GetGeneric_Druck_PsiTherm(ByVal Bauteilnummer As Integer) As List(Of PsiThermItem)

        ' Each of the six pictures is either a scaled copy of a file in the temp folder or the
        ' Material resource, so none is left unassigned.
        Dim Bild_Struktur As Drawing.Bitmap
        Dim Bild_Gradient As Drawing.Bitmap
        Dim Bild_Schraffur As Drawing.Bitmap
        Dim Bild_Waermefluss As Drawing.Bitmap
        Dim Bild_Isothermen As Drawing.Bitmap
        Dim Bild_TemTable As Drawing.Bitmap
        Dim PDF_Dateiname As String

        Dim I As Integer
        Dim J As Integer
        Dim M As Integer

        Dim Arrows(100) As String
        Dim HeatFlow(100) As Single
        ' This list gets exactly one entry, the item held in Druck_PsiTherm(0).
        Dim P_Liste As List(Of PsiThermItem)

        P_Liste = New List(Of PsiThermItem)

        '----------------------------------------------------------------
        'Struktur
        With VB_Waermebruecke(Bauteilnummer)
            ' The existence check joins the path with a literal backslash, while the load below
            ' uses Path.Combine. Both point into VB_Version.TempPfad.
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureBoundary) Then
                ' The scale factor passed is Scale_Print divided by 10, computed as Double. For
                ' example, a Scale_Print of 15 passes 1.5 and a Scale_Print of 10 passes 1.
                Bild_Struktur = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureBoundary)), VB_Version.Scale_Print / 10)
            Else
                ' If the picture file is missing, the generic Material resource is used instead.
                Bild_Struktur = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'Gradient
        With VB_Waermebruecke(Bauteilnummer)
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureGradient) Then
                Bild_Gradient = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureGradient)), VB_Version.Scale_Print / 10)
            Else
                Bild_Gradient = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'Schraffur
        With VB_Waermebruecke(Bauteilnummer)
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHatched) Then
                Bild_Schraffur = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureHatched)), VB_Version.Scale_Print / 10)
            Else
                Bild_Schraffur = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'Waermefluss
        With VB_Waermebruecke(Bauteilnummer)
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHeatFlow) Then
                Bild_Waermefluss = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureHeatFlow)), VB_Version.Scale_Print / 10)
            Else
                Bild_Waermefluss = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'Isothermen
        With VB_Waermebruecke(Bauteilnummer)
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureIsotherm) Then
                Bild_Isothermen = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureIsotherm)), VB_Version.Scale_Print / 10)
            Else
                Bild_Isothermen = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'TemTable
        With VB_Waermebruecke(Bauteilnummer)
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureTemTable) Then
                Bild_TemTable = Scale_Bitmap(System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureTemTable)), VB_Version.Scale_Print / 10)
            Else
                Bild_TemTable = My.Resources.Material
            End If
        End With

        '----------------------------------------------------------------
        'Name Pdf-Datei
        With VB_Waermebruecke(Bauteilnummer)
            ' The PDF name is the component GUID followed by "_PDF.PDF" in the temp folder. If
            ' that file does not exist, the name stays empty.
            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .GUID & "_PDF.PDF") Then
                PDF_Dateiname = VB_Version.TempPfad & "\" & .GUID & "_PDF.PDF"
            Else
                PDF_Dateiname = ""
            End If
        End With

        '----------------------------------------------------------------
        'Werte ausgeben und in Liste eintragen
        With VB_Waermebruecke(Bauteilnummer)

            ' CalcType chooses the constructor overload. The five listed types pass the PDF file
            ' name, the catalogue equivalence, the Psi reference, the category and the loss
            ' calculation. "GWN" passes the long Gleichwertigkeit field list instead and no PDF
            ' name. For any other CalcType, Druck_PsiTherm(0) is not reassigned here and keeps
            ' whatever it held before.
            Select Case .CalcType
                Case Is = "psiValue", "fValue", "Katalog", "Katalog2019", "PDF"


                    ' The leading 0 and the component length are the first two constructor
                    ' arguments, followed by the position and remark texts and the Beiblatt 2
                    ' section data.
                    Druck_PsiTherm(0) = New PsiThermItem(0, .Laenge,
                                                       .Generell.PositionName, .Generell.PositionNum, .Generell.Remark1, .Generell.Remark2, .Generell.Remark3, .Generell.Remark4,
                                                       .Abschnitt_Beiblatt_2, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text,
                                                       Bild_Struktur, Bild_Gradient, Bild_Schraffur, Bild_Waermefluss, Bild_Isothermen, Bild_TemTable, PDF_Dateiname,
                                                       .Katalog.Gleichwertigkeit, .Psi_Referenz, .Kategorie, .Berechnung_Verlust)


                Case "GWN"

                    ' The GWN variant takes the same first 17 arguments (up to the six pictures)
                    ' and then the equivalence directory, the structure and component names, the
                    ' references and the categories.
                    Druck_PsiTherm(0) = New PsiThermItem(0, .Laenge,
                                                       .Generell.PositionName, .Generell.PositionNum, .Generell.Remark1, .Generell.Remark2, .Generell.Remark3, .Generell.Remark4,
                                                       .Abschnitt_Beiblatt_2, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text,
                                                       Bild_Struktur, Bild_Gradient, Bild_Schraffur, Bild_Waermefluss, Bild_Isothermen, Bild_TemTable,
                                                       .Gleichwertigkeit.Verzeichnis, .Gleichwertigkeit.Art, .Gleichwertigkeit.Gliederung_1, .Gleichwertigkeit.Gliederung_2, .Gleichwertigkeit.Gliederung_3,
                                                       .Gleichwertigkeit.Bauteilname_1, .Gleichwertigkeit.Bauteilname_2, .Gleichwertigkeit.Bauteilname_3, .Gleichwertigkeit.Bauteilname_4,
                                                       .Gleichwertigkeit.Abschnitt_1, .Gleichwertigkeit.Abschnitt_2, .Gleichwertigkeit.Abschnitt_3, .Gleichwertigkeit.Abschnitt_4,
                                                       .Gleichwertigkeit.Ausfuehrung_1, .Gleichwertigkeit.Ausfuehrung_2, .Gleichwertigkeit.Ausfuehrung_3, .Gleichwertigkeit.Bemerkung,
                                                       .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Bauelement_Referenzwert_Korrekturwert,
                                                       .Gleichwertigkeit.Kategorie_Beiblatt, .Gleichwertigkeit.Kategorie_B, .Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz, .Gleichwertigkeit.Kategorie_B_Referenzwert_Detailliert,
                                                       .Gleichwertigkeit.Randbedingung, .Gleichwertigkeit.Gleichwertigkeit, .Gleichwertigkeit.Zuschlag_HT, .Gleichwertigkeit.Wert_A_B)

            End Select

        End With
        ' The item is wrapped in a one-element array, which has the same effect as a single Add.
        P_Liste.AddRange(New PsiThermItem() {Druck_PsiTherm(0)})

        '----------------------------------------------------------------
        'Psi-Werte-Ermittlung:  atlPsiValueCalculation(Berechnung_Ergebnisse_Aktuelles_Bauteil)
        With VB_Waermebruecke(Bauteilnummer).ResultsPsiValueCalculation
            ' The list is cleared before the Add, so after this call it holds exactly one
            ' psi-value result and M below is 1.
            Druck_PsiTherm(0).ResultsPsiValueCalculation.Clear()
            Druck_PsiTherm(0).ResultsPsiValueCalculation.Add(New ResultPsiValuesClass(
                .ConvergenzInPerCent,
                .MaxDeltaTemperature,
                .TextKindOfHeatflows,
                .TotalHeatFlowBase,
                .TotalHeatFlowConvergence,
                .Value_f_L2D,
                .Value_L2D,
                .Value_Psi,
                .Value_Psi_rechn_ers,
                .Value_Psi_ref_det,
                .Value_Psi_ref_Ers))
            ' M - 1 points at the result object that was just added, and its boundary list is then
            ' refilled.
            M = Druck_PsiTherm(0).ResultsPsiValueCalculation.Count
            Druck_PsiTherm(0).ResultsPsiValueCalculation(M - 1).BoundaryListPsiValues.Clear()
            ' All 101 slots (0 to 100) are scanned, and used slots are appended in slot order. For
            ' example, if slots 0, 1 and 5 are used, three boundaries are added with no gaps.
            For I = 0 To 100
                With VB_Waermebruecke(Bauteilnummer).BoundaryListPsiValues(I)
                    If .GUID <> "" Then
                        Druck_PsiTherm(0).ResultsPsiValueCalculation(M - 1).BoundaryListPsiValues.Add(New BoundaryItem(
                            .HeatFlow_q,
                            .IsAdiabat,
                            .Length,
                            .Number,
                            .RS,
                            .Temperature,
                            .Typ))
                    End If
                End With
            Next
        End With

        '----------------------------------------------------------------
        'Psi-Werte-Ermittlung:  atlPsiValueCalculation(Berechnung_Ergebnisse_Aktuelles_Bauteil)
        Druck_PsiTherm(0).PsiValueCalcTable.Clear()
        ' The calculation table has 21 slots (0 to 20), and only slots with a GUID are copied.
        For I = 0 To 20
            With VB_Waermebruecke(Bauteilnummer).PsiValueCalcTable(I)
                If .GUID <> "" Then
                    Druck_PsiTherm(0).PsiValueCalcTable.Add(New PsiValueCalcTableClass(
                        .Nr,
                        .Formula,
                        .ShortName,
                        .Value))
                End If
            End With
        Next

        '----------------------------------------------------------------
        ' Modulberechnung:   atlModuleList(Berechnung_Ergebnisse_Aktuelles_Bauteil)
        Druck_PsiTherm(0).ModuleList.Clear()
        ' The module list also has 21 slots and follows the same skip-empty-GUID rule.
        For I = 0 To 20
            With VB_Waermebruecke(Bauteilnummer).ModuleList(I)
                If .GUID <> "" Then
                    Druck_PsiTherm(0).ModuleList.Add(New ModuleListClass(
                        .Name,
                        .Nr,
                        .Description,
                        .IsAttachment,
                        .L_mod,
                        .L_x,
                        .L2D_mod,
                        .TypeName))
                End If
            End With
        Next

        '----------------------------------------------------------------
        'F-Wert-Ermittlung:  ResultsFValueCalculation(Berechnung_Ergebnisse_Aktuelles_Bauteil)
        With VB_Waermebruecke(Bauteilnummer).ResultsFValueCalculation
            ' This follows the same pattern as the psi result: one f-value result object replaces
            ' any previous content.
            Druck_PsiTherm(0).ResultsFValueCalculation.Clear()
            Druck_PsiTherm(0).ResultsFValueCalculation.Add(New ResultFValuesClass(
                .ConvergenzInPerCent,
                .CriticalTemperature,
                .MinTemperatureInside,
                .MinTemperatureOutside,
                .OutsideTemperature,
                .RoomTemperature,
                .TextKindOfHeatflows,
                .TotalHeatFlowBase,
                .TotalHeatFlowConvergence,
                .Value_f_Rsi,
                .Value_Tab1,
                .Str_Tab1Corr,
                .Str_Tab1Mate,
                .Str_Tab1Place))
            ' M - 1 again addresses the single f-value result that was just added.
            M = Druck_PsiTherm(0).ResultsFValueCalculation.Count
            Druck_PsiTherm(0).ResultsFValueCalculation(M - 1).BoundaryListFValues.Clear()
            For I = 0 To 100
                ' The f-value boundaries come from the input boundary list, not from a result
                ' list, so the field names differ (isAdiabat, Rs, Temp).
                With VB_Waermebruecke(Bauteilnummer).InputDataBoundaryList(I)
                    If .GUID <> "" Then
                        Druck_PsiTherm(0).ResultsFValueCalculation(M - 1).BoundaryListFValues.Add(New BoundaryItem(
                            .HeatFlow_q,
                            .isAdiabat,
                            .Length,
                            .Number,
                            .Rs,
                            .Temp,
                            .Typ))
                    End If
                End With
            Next
        End With

        '----------------------------------------------------------------
        'Eingabedaten: Berechnung
        Druck_PsiTherm(0).MaterialList.Clear()
        ' Both material lists are cleared for every CalcType, but only psiValue and fValue fill
        ' the area list. The catalogue types and GWN fill MaterialList alone.
        Druck_PsiTherm(0).InputData_AreaList.Clear()
        With VB_Waermebruecke(Bauteilnummer)
            Select Case .CalcType
                Case "psiValue", "fValue"  ' Teil B Waermebrueeckenberechnung
                    ' Up to 101 material areas are copied, each with its own geometry points.
                    For I = 0 To 100
                        With VB_Waermebruecke(Bauteilnummer).InputDataAreaList(I)
                            If .GUID <> "" Then
                                ' The same bitmap instance is handed to both the material item and
                                ' the area item. Unlike the six main pictures, it is not scaled.
                                Dim tempPic As Bitmap
                                If System.IO.File.Exists(VB_Version.TempPfad & "\" & .PictureMaterial) Then
                                    tempPic = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .PictureMaterial))
                                Else
                                    tempPic = My.Resources.Material
                                End If
                                Druck_PsiTherm(0).MaterialList.Add(New MaterialItem(.Name, .Lambda, .LambdaY, tempPic))
                                Druck_PsiTherm(0).InputData_AreaList.Add(New InputDataMaterialArea(.ShortName, .Name, .Lambda, .LambdaY, tempPic))

                                ' M - 1 is the area just appended, whose geometry list is rebuilt
                                ' from slots 0 to 100.
                                M = Druck_PsiTherm(0).InputData_AreaList.Count
                                Druck_PsiTherm(0).InputData_AreaList(M - 1).InputData_AreaGeometryList.Clear()
                                For J = 0 To 100
                                    With VB_Waermebruecke(Bauteilnummer).InputDataAreaList(I).GeometryList(J)
                                        If .GUID <> "" Then Druck_PsiTherm(0).InputData_AreaList(M - 1).InputData_AreaGeometryList.Add(New GeometryCoordinate(.Name, .Number, .xCoord, .yCoord))
                                    End With
                                Next
                            End If
                        End With
                    Next

                ' Catalogue materials use 11 slots (0 to 10) and the overload that takes
                ' thickness, lambda and density.
                Case "Katalog", "Katalog2019"
                    For I = 0 To 10
                        With VB_Waermebruecke(Bauteilnummer).Katalog_MaterialList(I)
                            If .GUID <> "" Then Druck_PsiTherm(0).MaterialList.Add(New MaterialItem(.ShortName, .Name, .Dicke, .Lambda, .Rohdichte))
                        End With
                    Next

                ' In GWN mode the short name is the 1-based slot number. If slot 1 is unused, the
                ' names run "1", "3" and so on, because the slot index is used rather than a
                ' running count.
                Case "GWN"
                    For I = 0 To 10
                        With VB_Waermebruecke(Bauteilnummer).Katalog_MaterialList(I)
                            ' I + 1 turns slot 0 into the label "1".
                            If .GUID <> "" Then Druck_PsiTherm(0).MaterialList.Add(New MaterialItem((I + 1).ToString, .Name, .BB2Nummer))
                        End With
                    Next

            End Select
        End With

        '----------------------------------------------------------------
        'Eingabedaten:
        Druck_PsiTherm(0).InputData_BoundaryList.Clear()
        ' Input boundaries are copied for every CalcType, each with up to 101 geometry points.
        For I = 0 To 100
            With VB_Waermebruecke(Bauteilnummer).InputDataBoundaryList(I)
                If .GUID <> "" Then
                    Druck_PsiTherm(0).InputData_BoundaryList.Add(New InputDataBoundary(
                        .isAdiabat,
                        .Length,
                        .Name,
                        .Rs,
                        .ShortName,
                        .Temp))

                    ' M - 1 addresses the boundary just added, so its geometry list is attached to
                    ' the right entry.
                    M = Druck_PsiTherm(0).InputData_BoundaryList.Count
                    Druck_PsiTherm(0).InputData_BoundaryList(M - 1).InputData_BoundaryGeometryList.Clear()
                    For J = 0 To 100
                        With VB_Waermebruecke(Bauteilnummer).InputDataBoundaryList(I).GeometryList(J)
                            If .GUID <> "" Then Druck_PsiTherm(0).InputData_BoundaryList(M - 1).InputData_BoundaryGeometryList.Add(New GeometryCoordinate(.Name, .Number, .xCoord, .yCoord))
                        End With
                    Next
                End If
            End With
        Next

        '----------------------------------------------------------------
        'Eingabedaten:
        Druck_PsiTherm(0).UValueList.Clear()
        ' As with the materials, both U-value lists are cleared for every CalcType, but only
        ' psiValue and fValue fill the input-data variant.
        Druck_PsiTherm(0).InputData_UValueList.Clear()
        With VB_Waermebruecke(Bauteilnummer)
            Select Case .CalcType
                Case Is = "psiValue", "fValue"  ' Teil B Waermebrueeckenberechnung
                    ' Up to 21 U-values are copied, each carrying its length, its U value and its
                    ' Fx factor with names.
                    For I = 0 To 20
                        With VB_Waermebruecke(Bauteilnummer).InputDataUValueList(I)
                            If .GUID <> "" Then
                                Druck_PsiTherm(0).UValueList.Add(New UValueItem(.Name, .ShortName, .ValueLength, .ValueU, .Fx, .FxName, .FxLongName))
                                Druck_PsiTherm(0).InputData_UValueList.Add(New InputDataUValue(.Name, .ShortName, .ValueLength, .ValueU, .Fx, .FxName, .FxLongName))

                                ' UValuePositionList is read as a single object here, not looped,
                                ' so each U-value entry gets exactly one position (x, y and
                                ' direction).
                                M = Druck_PsiTherm(0).InputData_UValueList.Count
                                Druck_PsiTherm(0).InputData_UValueList(M - 1).InputData_UValueGeometryList.Clear()
                                With VB_Waermebruecke(Bauteilnummer).InputDataUValueList(I).UValuePositionList
                                    Druck_PsiTherm(0).InputData_UValueList(M - 1).InputData_UValueGeometryList.Add(New GeometryUValuePosition(.xPos, .yPos, .Direction))
                                End With
                            End If
                        End With
                    Next

                ' Catalogue types copy at most three U-values (slots 0 to 2), with only name,
                ' short name and U value.
                Case Is = "Katalog", "Katalog2019"
                    For I = 0 To 2
                        With VB_Waermebruecke(Bauteilnummer).Katalog_UValueList(I)
                            If .GUID <> "" Then Druck_PsiTherm(0).UValueList.Add(New UValueItem(.Name, .ShortName, .ValueU))
                        End With
                    Next

            End Select

        End With

        '----------------------------------------------------------------
        'L2D-Bild:  Druck_PsiTherm(Druckdaten_Bauteile).L2dCalculation.PictureRoomDefiniton
        With VB_Waermebruecke(Bauteilnummer)
            ' The room-definition picture is set only when a picture name exists. Otherwise
            ' PictureRoomDefiniton keeps its previous value.
            If .L2dCalculation.Picture <> "" Then
                Dim picture As Drawing.Bitmap = Nothing

                If System.IO.File.Exists(VB_Version.TempPfad & "\" & .L2dCalculation.Picture) Then
                    picture = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .L2dCalculation.Picture))
                Else
                    picture = My.Resources.Material
                End If
                Druck_PsiTherm(0).L2dCalculation.PictureRoomDefiniton = picture
            End If
        End With

        'L2Dmatrix eintragen
        Druck_PsiTherm(0).L2dCalculation.L2dMatrix.L2dMatrixHeader.Clear()

        'L2DMatrix Header Kopfzeile
        If VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture <> "" Then
            ' At most one header line is added, and only when the header has a picture name. A
            ' missing file falls back to the Material resource.
            With VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dMatrix.L2dMatrixHeader
                Dim Picture As Drawing.Bitmap
                If System.IO.File.Exists(VB_Version.TempPfad & "\" & .Picture) Then
                    Picture = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .Picture))
                Else
                    Picture = My.Resources.Material
                End If
                Druck_PsiTherm(0).L2dCalculation.L2dMatrix.L2dMatrixHeader.Add(New L2DMatrixLine(.Name, .Value1, .Value2, .Value3, .Value4, .Value5, .Value6, .Value7, .Value8, Picture))
            End With
        End If

        'L2DMatrix Eckpunkte
        Druck_PsiTherm(0).L2dCalculation.L2dMatrix.L2dMatrixLineList.Clear()
        ' Up to 11 corner-point lines are copied. Here a line counts as used when its picture name
        ' is non-empty, not by its GUID.
        For I = 0 To 10
            With VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dMatrix.L2dMatrixLineList(I)
                If .Picture <> "" Then
                    Dim Picture As Drawing.Bitmap
                    If System.IO.File.Exists(VB_Version.TempPfad & "\" & .Picture) Then
                        Picture = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .Picture))
                    Else
                        Picture = My.Resources.Material
                    End If
                    Druck_PsiTherm(0).L2dCalculation.L2dMatrix.L2dMatrixLineList.Add(New L2DMatrixLine(.Name, .Value1, .Value2, .Value3, .Value4, .Value5, .Value6, .Value7, .Value8, Picture))
                End If
            End With
        Next

        'L2DpSI-Berechnung
        Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList.Clear()
        For J = 0 To 10
            With VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dPsiCalcList(J)
                If .GUID <> "" Then
                    Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList.Add(New L2DPsiCalcLine(.Name, .Number, .PsiValue, .Suml2D, .SumQ, .SumUValue))

                    'L2D Room to Room
                    M = Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList.Count
                    ' M - 1 is the Psi line added just above. The second recount before the
                    ' U-values gives the same index.
                    Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList(M - 1).L2dRoomToRoomList.Clear()
                    For I = 0 To 10
                        With VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dPsiCalcList(J).L2dRoomToRoomList(I)
                            ' Each room-to-room entry carries its temperature difference, factor,
                            ' L2D value and heat flow Q.
                            If .GUID <> "" Then Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList(M - 1).L2dRoomToRoomList.Add(New L2DRoomToRoomLine(.Name, .DeltaT, .Factor, .L2dValue, .Q))
                        End With
                    Next

                    'U-Werte
                    M = Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList.Count
                    Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList(M - 1).L2dUValueList.Clear()
                    For I = 0 To 10
                        With VB_Waermebruecke(Bauteilnummer).L2dCalculation.l2dPsiCalcList(J).L2dUValueList(I)
                            If .GUID <> "" Then Druck_PsiTherm(0).L2dCalculation.L2dPsiCalcList(M - 1).L2dUValueList.Add(New L2DUValueLine(.Name, .Factor, .Lenght, .UValue))
                        End With
                    Next
                End If
            End With
        Next

        'Protokolltext
        Druck_PsiTherm(0).ProtocolTextList.Add(New ProtocolText(VB_Waermebruecke(Bauteilnummer).ProtocolTextList))

        ' Ausdruck_Wie selects cumulative print sections: 0 gives the data sheet only, 1 adds
        ' input data, and 2 also adds the calculation protocol. Any other value leaves the three
        ' flags as they were.
        Select Case VB_Randbedingungen.Ausdruck_Wie
            Case 0
                Druck_PsiTherm(0).OutputControl.PrintWithDataSheet = True
                Druck_PsiTherm(0).OutputControl.PrintWithInputData = False
                Druck_PsiTherm(0).OutputControl.PrintWithCalcProtocol = False
            Case 1
                Druck_PsiTherm(0).OutputControl.PrintWithDataSheet = True
                Druck_PsiTherm(0).OutputControl.PrintWithInputData = True
                Druck_PsiTherm(0).OutputControl.PrintWithCalcProtocol = False
            Case 2
                Druck_PsiTherm(0).OutputControl.PrintWithDataSheet = True
                Druck_PsiTherm(0).OutputControl.PrintWithInputData = True
                Druck_PsiTherm(0).OutputControl.PrintWithCalcProtocol = True
        End Select

        ' The result is returned by assigning to the function name. The list contains the one
        ' header item.
        GetGeneric_Druck_PsiTherm = P_Liste
    End Function


    ''' <summary>
    ''' One entry is returned for each active print template, in template order.
    ''' </summary>
    Private Function GetGeneric_Druck_Inhaltsverzeichnis() As List(Of Class_Druck_Inhaltsverzeichnis)
        Dim I As Integer
        Dim Druck_Inhaltsverzeichnis() As Class_Druck_Inhaltsverzeichnis
        Dim Druck_Inhaltsverzeichnis_List As List(Of Class_Druck_Inhaltsverzeichnis)

        Druck_Inhaltsverzeichnis_List = New List(Of Class_Druck_Inhaltsverzeichnis)

        ' The upper bound Anzahl_Druckvorlagen is inclusive, so templates 0 through
        ' Anzahl_Druckvorlagen are checked.
        For I = 0 To Anzahl_Druckvorlagen
            If Datei_Aktiv(I) = True Then
                ReDim Druck_Inhaltsverzeichnis(I)
                ' CInt converts the stored page number. A value it cannot convert raises an
                ' exception that this method does not catch.
                Druck_Inhaltsverzeichnis(I) = New Class_Druck_Inhaltsverzeichnis(Datei_Bezeichnung(I), CInt(Datei_Seitennummer(I)))
                Druck_Inhaltsverzeichnis_List.AddRange(New Class_Druck_Inhaltsverzeichnis() {Druck_Inhaltsverzeichnis(I)})
            End If
        Next
        Return Druck_Inhaltsverzeichnis_List
    End Function

#Region "ListLabel & Report"

    ''' <summary>
    ''' Variables are registered for a new page only while in design mode.
    ''' </summary>
    Private Sub ListLabel_AutoDefineNewPage(ByVal sender As Object, ByVal e As combit.Reporting.AutoDefineNewPageEventArgs) Handles ListLabel.AutoDefineNewPage
        If Design Then ListLabel_anmelden()
    End Sub

    'LISTLABEL
    Private Sub ListLabel_anmelden()
        ' The variable groups are registered in a fixed order, and then the template list is
        ' rebuilt. An exception in any step skips all later steps and shows the message with its
        ' stack trace.
        Try
            ListLabel_Allgemeines_anmelden()
            ListLabel_Firmendaten_anmelden()
            ListLabel_Vorbemerkung_anmelden()
            ListLabel_Projektadressen_anmelden()
            ListLabel_Randbedingungen_anmelden()
            ListLabel_PsiTherm_anmelden()
            Druck_Vorlage_List = GetGeneric_Druck()
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    Private Sub ListLabel_Allgemeines_anmelden()
        Try

            With ListLabel
                ' The program name gets the version number in square brackets, for example "Name
                ' [x]".
                .Variables.Add("Allgemein.Programmname", VB_Version.Programmname & " [" & VB_Version.Versionsnummer & "]")
                .Variables.Add("Allgemein.Herstellername", VB_Version.Hersteller)
                .Variables.Add("Allgemein.HerstellerNummer", VB_Version.HerstellerNummer)
                If VB_Version.Demo = True Then
                    ' In the demo build, the license name is the program name framed by repeated
                    ' DEMOVERSION markers.
                    .Variables.Add("Allgemein.Lizenzname", "DEMOVERSION - DEMOVERSION - DEMOVERSION - DEMOVERSION - " & VB_Version.Programmname & " - DEMOVERSION - DEMOVERSION - DEMOVERSION - DEMOVERSION")
                Else
                    .Variables.Add("Allgemein.Lizenzname", VB_Version.Programmname)
                End If

                .Variables.Add("Allgemein.Kopfzeilename", VB_Version.Kopfzeilename)
                .Variables.Add("Allgemein.CALNETRA_Logo", VB_Version.CALNETRA_Logo)
                .Variables.Add("Allgemein.Buerozeile", VB_Allgemein.Firmendaten.Buerozeile)
                ' The issue date is formatted as a short date in the current culture.
                .Variables.Add("Allgemein.Ausstellungsdatum", FormatDateTime(VB_Allgemein.Projektadressen.Ausstellungsdatum, DateFormat.ShortDate))

                '0 Plaindesign
                '1 Vertikales Layout

                Select Case VB6.GetItemData(Auswahl_Style, Auswahl_Style.SelectedIndex)
                    ' Item data 0 and 1 are swapped when passed to the report: Plaindesign sends
                    ' Style 1 and the vertical layout sends Style 0.
                    Case 0 'Plaindesign
                        .Variables.Add("Allgemein.Style", 1)

                    Case 1 'Vertikales Layout
                        .Variables.Add("Allgemein.Style", 0)

                    Case Else
                        ' Any other item data value is passed through unchanged. For example, 2
                        ' sends Style 2.
                        .Variables.Add("Allgemein.Style", VB6.GetItemData(Auswahl_Style, Auswahl_Style.SelectedIndex))

                End Select

                ' The project parameter is fetched by casting the number 22 to LlProjectParameter.
                ' Its type is then set from the hexadecimal flag, its value is set to "PDF", and
                ' it is added back.
                Dim ParaType0 As ProjectParameter = .ProjectParameters(CType(22, LlProjectParameter))

                ParaType0.ParameterType = CType(&H20000000, LlProjectParameterType)
                ParaType0.Value = "PDF"
                .ProjectParameters.Add(ParaType0)

                'Leserechte definieren
                .DesignerWorkspace.ReadOnlyObjects.Add("Lizenzname")
                ' Lizenzname is always read-only in the designer, and Bauvorhaben is locked as
                ' well only in the demo build.
                If VB_Version.Demo = True Then .DesignerWorkspace.ReadOnlyObjects.Add("Bauvorhaben")


            End With
        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so ListLabel_anmelden continues
            ' with the next group.
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub


#End Region


End Class
End Namespace
