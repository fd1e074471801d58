' Writes one field value at a time from a parsed detail file into the shared Waermebruecke array,
' so a whole detail is built up by many calls with the same Nr. Daten_XML_einlesen first checks
' Typ against the detail's own fields. Otherwise it picks the section by Bereich_1 and uses the
' counters as indexes into that section's lists. Coordinates and L2D matrix lines are filled by
' two helpers, and Neue_GUID keeps the first id an entry receives. Whatever a call writes stays in
' the array for the calls that follow.
Namespace Start
Partial Public Class Form_Waermebruecke_einlesen

    ''' <summary>
    ''' Puts one value of a heatDetail into Waermebruecke(Nr). The field names of the file are the
    ''' member names of the bridge variables (CalcType, PositionName, Value_Psi, ...); Bereich_1 to
    ''' Bereich_3 and the counters from Daten_einlesen say which list entry it belongs to. Lists are
    ''' filled from entry 1, as in the project file. An entry gets a GUID with its first value, since
    ''' the program takes only entries with a GUID. The first value of a detail also notes its name,
    ''' picture archive and source file with its date (for Datei_pruefen). Numbers go through
    ''' ReplaceX. A value for an entry beyond the list sizes is dropped.
    ''' </summary>
    Private Sub Daten_XML_einlesen(ByVal Name As String,
                                   ByVal Nr As Single,
                                   ByVal Nr_2 As Single,
                                   ByVal Nr_3 As Single,
                                   ByVal Nr_PsiCalcLine As Single,
                                   ByVal Nr_RoomToRoomLine As Single,
                                   ByVal Nr_UValueLine As Single,
                                   ByVal Bereich_1 As String,
                                   ByVal Bereich_2 As String,
                                   ByVal Bereich_3 As String,
                                   ByVal Typ As String,
                                   ByVal Wert As String,
                                   ByVal Bilddatei As Integer,
                                   ByVal Datei As String)
        ' Any exception ends the call without a message, and whatever was written before it stays
        ' in place. This covers an index past a list's bounds, a list that is Nothing, and a Wert
        ' that CBool or CInt cannot convert.
        Try
            ' All writes in this call go to element Nr of the shared array, so calls with the same
            ' Nr build up one detail value by value.
            With Waermebruecke(Nr)
                ' In Visual Basic a Nothing string also equals "", so a fresh element counts as
                ' new here. The GUID is set before the file date is read, so if a later line in
                ' this block throws, the following calls skip the block and do not retry it.
                If .GUID = "" Then
                    .GUID = System.Guid.NewGuid.ToString
                    .Bezeichnung = Name
                    .Bilddatei = Bilddatei
                    .Geladene_Datei_Pruefung = True
                    .Geladene_Datei_Name = Datei
                    ' The write time is read from the file path passed in with each value. Only
                    ' the time at the first value of the detail is kept.
                    .Geladene_Datei_Datum = IO.File.GetLastWriteTime(Datei)
                End If
                '
                ' Felder des Details selbst
                Select Case Typ
                    Case "CalcType" : .CalcType = Wert : Exit Sub
                    ' CBool accepts True/False text in any letter case and numeric text. Any other
                    ' text throws, and the catch at the end drops the value.
                    Case "CalcWithMultiTemp" : .CalcWithMultiTemp = CBool(Wert) : Exit Sub
                    Case "Bb2ModuleCalcModus" : .Bb2ModuleCalcModus = Wert : Exit Sub
                    Case "Abschnitt_Beiblatt_2" : .Abschnitt_Beiblatt_2 = CInt(ReplaceX(Wert)) : Exit Sub
                    Case "Abschnitt_Beiblatt_2_Nummer" : .Abschnitt_Beiblatt_2_Nummer = Wert : Exit Sub
                    Case "Abschnitt_Beiblatt_2_Text" : .Abschnitt_Beiblatt_2_Text = Wert : Exit Sub
                End Select
                '
                Select Case Bereich_1
                    ' Generell and SystemPictures are single records, not lists, so no counter is
                    ' needed and values are stored as text.
                    Case "Generell"
                        With .Generell
                            Select Case Typ
                                Case "PositionName" : .PositionName = Wert
                                Case "PositionNum" : .PositionNum = Wert
                                Case "Remark1" : .Remark1 = Wert
                                Case "Remark2" : .Remark2 = Wert
                                Case "Remark3" : .Remark3 = Wert
                                Case "Remark4" : .Remark4 = Wert
                            End Select
                        End With
                    Case "SystemPictures"
                        With .SystemPictures
                            Select Case Typ
                                Case "PictureBoundary" : .PictureBoundary = Wert
                                Case "PictureGradient" : .PictureGradient = Wert
                                Case "PictureHatched" : .PictureHatched = Wert
                                Case "PictureHeatFlow" : .PictureHeatFlow = Wert
                                Case "PictureIsotherm" : .PictureIsotherm = Wert
                                Case "PictureTemTable" : .PictureTemTable = Wert
                            End Select
                        End With
                    Case "ResultsPsiValueCalculation"
                        ' And evaluates both sides, which is harmless here. A boundary row is
                        ' written only when Nr_2 is positive, and it is tagged with a GUID on
                        ' every value it receives.
                        If Bereich_2 = "BoundaryListPsiValues" And Nr_2 > 0 Then
                            With .BoundaryListPsiValues(Nr_2)
                                .GUID = Neue_GUID(.GUID)
                                Select Case Typ
                                    Case "Number" : .Number = Wert
                                    Case "Typ" : .Typ = Wert
                                    Case "Temperature" : .Temperature = ReplaceX(Wert)
                                    ' Both spellings of the key land in the same RS member.
                                    Case "Rs", "RS" : .RS = ReplaceX(Wert)
                                    Case "Length" : .Length = ReplaceX(Wert)
                                    Case "HeatFlow_q" : .HeatFlow_q = ReplaceX(Wert)
                                    Case "IsAdiabat" : .IsAdiabat = CBool(Wert)
                                End Select
                            End With
                        End If
                        ' The same Typ is then checked against the result fields as well. None of
                        ' the boundary keys above occurs in this list, so each value ends up in
                        ' only one place.
                        With .ResultsPsiValueCalculation
                            Select Case Typ
                                Case "ConvergenzInPerCent" : .ConvergenzInPerCent = ReplaceX(Wert)
                                Case "MaxDeltaTemperature" : .MaxDeltaTemperature = ReplaceX(Wert)
                                Case "TextKindOfHeatflows" : .TextKindOfHeatflows = Wert
                                Case "TotalHeatFlowBase" : .TotalHeatFlowBase = ReplaceX(Wert)
                                Case "TotalHeatFlowConvergence" : .TotalHeatFlowConvergence = ReplaceX(Wert)
                                Case "Value_f_L2D" : .Value_f_L2D = ReplaceX(Wert)
                                Case "Value_L2D" : .Value_L2D = ReplaceX(Wert)
                                Case "Value_Psi" : .Value_Psi = ReplaceX(Wert)
                                Case "Value_Psi_rechn_ers" : .Value_Psi_rechn_ers = ReplaceX(Wert)
                                Case "Value_Psi_ref_det" : .Value_Psi_ref_det = ReplaceX(Wert)
                                Case "Value_Psi_ref_Ers" : .Value_Psi_ref_Ers = ReplaceX(Wert)
                            End Select
                        End With
                    ' The three Str_Tab1 fields and TextKindOfHeatflows are kept as raw text. All
                    ' other F-value results pass through ReplaceX.
                    Case "ResultsFValueCalculation"
                        With .ResultsFValueCalculation
                            Select Case Typ
                                Case "ConvergenzInPerCent" : .ConvergenzInPerCent = ReplaceX(Wert)
                                Case "CriticalTemperature" : .CriticalTemperature = ReplaceX(Wert)
                                Case "MinTemperatureInside" : .MinTemperatureInside = ReplaceX(Wert)
                                Case "MinTemperatureOutside" : .MinTemperatureOutside = ReplaceX(Wert)
                                Case "OutsideTemperature" : .OutsideTemperature = ReplaceX(Wert)
                                Case "RoomTemperature" : .RoomTemperature = ReplaceX(Wert)
                                Case "TextKindOfHeatflows" : .TextKindOfHeatflows = Wert
                                Case "TotalHeatFlowBase" : .TotalHeatFlowBase = ReplaceX(Wert)
                                Case "TotalHeatFlowConvergence" : .TotalHeatFlowConvergence = ReplaceX(Wert)
                                Case "Value_f_Rsi" : .Value_f_Rsi = ReplaceX(Wert)
                                Case "Value_Tab1" : .Value_Tab1 = ReplaceX(Wert)
                                Case "Str_Tab1Corr" : .Str_Tab1Corr = Wert
                                Case "Str_Tab1Mate" : .Str_Tab1Mate = Wert
                                Case "Str_Tab1Place" : .Str_Tab1Place = Wert
                            End Select
                        End With
                    ' For example, the items "a" then "b" give "a" & vbCrLf & "b". While the text
                    ' is still empty, an incoming line replaces it, so empty lines at the start
                    ' are not kept.
                    Case "ProtocolTextList"
                        ' Each Item is one line of the protocol; the lines are kept as one text.
                        If .ProtocolTextList = "" Then
                            .ProtocolTextList = Wert
                        Else
                            .ProtocolTextList = .ProtocolTextList & vbCrLf & Wert
                        End If
                    Case "InputData_AreaList", "MaterialList"
                        ' The counter of these lists must be at least 1, matching lists that are
                        ' filled from entry 1.
                        If Nr_2 < 1 Then Exit Sub
                        ' IIf evaluates both lists and returns an Object. Arrays are reference
                        ' types, so Liste refers to the chosen list itself, and writes through
                        ' Liste(Nr_2) change .MaterialList or .InputDataAreaList directly.
                        Dim Liste() As VarMaterial = IIf(Bereich_1 = "MaterialList", .MaterialList, .InputDataAreaList)
                        ' A coordinate needs both Bereich_3 = "Coord" and a positive Nr_3. In that
                        ' case the material entry itself gets no GUID from this value.
                        If Bereich_3 = "Coord" And Nr_3 > 0 Then
                            If Liste(Nr_2).GeometryList Is Nothing Then Exit Sub
                            ' The element is passed ByRef, so Koordinate_einlesen writes into the
                            ' coordinate stored in the list, not into a copy.
                            Koordinate_einlesen(Liste(Nr_2).GeometryList(Nr_3), Typ, Wert)
                        Else
                            With Liste(Nr_2)
                                .GUID = Neue_GUID(.GUID)
                                Select Case Typ
                                    Case "Name" : .Name = Wert
                                    ' Both spellings are accepted, since either may occur in the
                                    ' file.
                                    Case "ShortName", "Shortname" : .ShortName = Wert
                                    Case "Lambda" : .Lambda = ReplaceX(Wert)
                                    Case "LambdaY" : .LambdaY = ReplaceX(Wert)
                                    Case "PictureMaterial" : .PictureMaterial = Wert
                                End Select
                            End With
                        End If
                    ' Unlike the material lists, there is no Nothing check on GeometryList here. A
                    ' missing list throws, and the catch drops the value.
                    Case "Inputdata_BoundaryList"
                        If Nr_2 < 1 Then Exit Sub
                        If Bereich_3 = "Coord" And Nr_3 > 0 Then
                            Koordinate_einlesen(.InputDataBoundaryList(Nr_2).GeometryList(Nr_3), Typ, Wert)
                        Else
                            With .InputDataBoundaryList(Nr_2)
                                .GUID = Neue_GUID(.GUID)
                                Select Case Typ
                                    Case "Name" : .Name = Wert
                                    Case "ShortName" : .ShortName = Wert
                                    Case "Number" : .Number = CInt(ReplaceX(Wert))
                                    Case "Typ" : .Typ = Wert
                                    Case "HeatFlow_q" : .HeatFlow_q = ReplaceX(Wert)
                                    Case "IsAdiabat", "isAdiabat" : .isAdiabat = CBool(Wert)
                                    Case "IsInside", "isInside" : .isInside = CBool(Wert)
                                    Case "Length" : .Length = ReplaceX(Wert)
                                    Case "Rs" : .Rs = ReplaceX(Wert)
                                    Case "RsPsi" : .RsPsi = ReplaceX(Wert)
                                    Case "RsF" : .RsF = ReplaceX(Wert)
                                    ' Temperature and Temp both go to .Temp. TempPsi and TempF are
                                    ' kept as separate values.
                                    Case "Temperature", "Temp" : .Temp = ReplaceX(Wert)
                                    Case "TempPsi" : .TempPsi = ReplaceX(Wert)
                                    Case "TempF" : .TempF = ReplaceX(Wert)
                                End Select
                            End With
                        End If
                    Case "Inputdata_UValueList"
                        If Nr_2 < 1 Then Exit Sub
                        ' The U-value entry gets its GUID before the branch, so position values
                        ' also mark the entry as present.
                        With .InputDataUValueList(Nr_2)
                            .GUID = Neue_GUID(.GUID)
                            ' Nr_3 only has to be positive and is not used as an index. Every
                            ' position value is written to the one UValuePositionList member of
                            ' this entry.
                            If Bereich_3 = "uValPos" And Nr_3 > 0 Then
                                With .UValuePositionList
                                    Select Case Typ
                                        Case "Direction" : .Direction = ReplaceX(Wert)
                                        Case "XPos", "xPos" : .xPos = ReplaceX(Wert)
                                        Case "YPos", "yPos" : .yPos = ReplaceX(Wert)
                                    End Select
                                End With
                            Else
                                Select Case Typ
                                    Case "Name" : .Name = Wert
                                    Case "ShortName" : .ShortName = Wert
                                    Case "Fx" : .Fx = ReplaceX(Wert)
                                    Case "FxLongName" : .FxLongName = Wert
                                    Case "FxName" : .FxName = Wert
                                    Case "ValueLength" : .ValueLength = ReplaceX(Wert)
                                    Case "ValueU" : .ValueU = ReplaceX(Wert)
                                End Select
                            End If
                        End With
                    ' Nr is stored as text here, while Number in other lists goes through CInt.
                    Case "ModuleList"
                        If Nr_2 < 1 Then Exit Sub
                        With .ModuleList(Nr_2)
                            .GUID = Neue_GUID(.GUID)
                            Select Case Typ
                                Case "Name" : .Name = Wert
                                Case "Nr" : .Nr = Wert
                                Case "Description" : .Description = Wert
                                Case "IsAttachment" : .IsAttachment = CBool(Wert)
                                Case "L_mod" : .L_mod = ReplaceX(Wert)
                                Case "L_x" : .L_x = ReplaceX(Wert)
                                Case "L2D_mod" : .L2D_mod = ReplaceX(Wert)
                                Case "TypeName" : .TypeName = Wert
                            End Select
                        End With
                    ' Picture and PictureRoomDefiniton are two key names for the same member.
                    Case "L2dCalculation"
                        With .L2dCalculation
                            Select Case Typ
                                Case "Picture", "PictureRoomDefiniton" : .Picture = Wert
                                Case "Auswahl_PsiValue" : .Auswahl_PsiValue = CInt(ReplaceX(Wert))
                            End Select
                        End With
                    ' The matrix header is a single line, so it takes no counter. Matrix rows are
                    ' indexed by Nr_2 and must start at 1.
                    Case "L2dMatrixHeader"
                        L2D_Matrixzeile_einlesen(.L2dCalculation.l2dMatrix.L2dMatrixHeader, Typ, Wert)
                    Case "L2dMatrixLine"
                        If Nr_2 < 1 Then Exit Sub
                        L2D_Matrixzeile_einlesen(.L2dCalculation.l2dMatrix.L2dMatrixLineList(Nr_2), Typ, Wert)
                    ' Psi calculation lines are indexed by their own counter, Nr_PsiCalcLine, not
                    ' by Nr_2. The list and line element names are both accepted.
                    Case "L2dPsiCalcList", "L2dPsiCalcLine"
                        If Nr_PsiCalcLine < 1 Then Exit Sub
                        With .L2dCalculation.l2dPsiCalcList(Nr_PsiCalcLine)
                            .GUID = Neue_GUID(.GUID)
                            Select Case Typ
                                Case "Name" : .Name = Wert
                                Case "Number" : .Number = CInt(ReplaceX(Wert))
                                Case "PsiValue" : .PsiValue = ReplaceX(Wert)
                                Case "Suml2D" : .Suml2D = ReplaceX(Wert)
                                Case "SumQ" : .SumQ = ReplaceX(Wert)
                                Case "SumUValue" : .SumUValue = ReplaceX(Wert)
                                Case "Laenge" : .Laenge = ReplaceX(Wert)
                                Case "Laenge_Formel" : .Laenge_Formel = Wert
                            End Select
                        End With
                    Case "L2dRoomToRoomList", "L2dRoomToRoomLine"
                        ' A room-to-room line sits inside a psi calculation line, so both counters
                        ' must be positive. For example, counters 2 and 3 write
                        ' l2dPsiCalcList(2).L2dRoomToRoomList(3).
                        If Nr_PsiCalcLine < 1 Or Nr_RoomToRoomLine < 1 Then Exit Sub
                        With .L2dCalculation.l2dPsiCalcList(Nr_PsiCalcLine).L2dRoomToRoomList(Nr_RoomToRoomLine)
                            .GUID = Neue_GUID(.GUID)
                            Select Case Typ
                                Case "Name" : .Name = Wert
                                Case "DeltaT" : .DeltaT = ReplaceX(Wert)
                                Case "Factor" : .Factor = ReplaceX(Wert)
                                Case "L2dValue" : .L2dValue = ReplaceX(Wert)
                                Case "Q" : .Q = ReplaceX(Wert)
                            End Select
                        End With
                    Case "L2dUValueList", "L2dUValueLine"
                        ' U-value lines are nested the same way: Nr_PsiCalcLine picks the parent
                        ' and Nr_UValueLine picks the line. The key and member Lenght are used as
                        ' they stand.
                        If Nr_PsiCalcLine < 1 Or Nr_UValueLine < 1 Then Exit Sub
                        With .L2dCalculation.l2dPsiCalcList(Nr_PsiCalcLine).L2dUValueList(Nr_UValueLine)
                            .GUID = Neue_GUID(.GUID)
                            Select Case Typ
                                Case "Name" : .Name = Wert
                                Case "Factor" : .Factor = ReplaceX(Wert)
                                Case "Lenght" : .Lenght = ReplaceX(Wert)
                                Case "UValue" : .UValue = ReplaceX(Wert)
                            End Select
                        End With
                    ' Only values whose Bereich_1 matches none of the sections above reach this
                    ' point, so a PsiValueCalcTable item is recognised by Bereich_2 alone.
                    Case Else
                        ' The table of the psi value calculation has no list element of its own
                        ' in the reader; its entries come as PsiValueCalcTable items.
                        If Bereich_2 = "PsiValueCalcTable" And Nr_2 > 0 Then
                            With .PsiValueCalcTable(Nr_2)
                                .GUID = Neue_GUID(.GUID)
                                Select Case Typ
                                    Case "Nr" : .Nr = Wert
                                    Case "Formula" : .Formula = Wert
                                    Case "ShortName" : .ShortName = Wert
                                    ' Value passes through ReplaceX, while Nr, Formula and
                                    ' ShortName are kept as text.
                                    Case "Value" : .Value = ReplaceX(Wert)
                                End Select
                            End With
                        End If
                End Select
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills one coordinate of a geometry list, whether it belongs to a material entry or a
    ''' boundary entry. The GUID is set on every call, even when Typ matches no case, so any value
    ''' marks the coordinate as present.
    ''' </summary>
    Private Sub Koordinate_einlesen(ByRef Koordinate As VarGeometryCoordinate, ByVal Typ As String, ByVal Wert As String)
        With Koordinate
            .GUID = Neue_GUID(.GUID)
            Select Case Typ
                Case "Name" : .Name = Wert
                Case "Number" : .Number = CInt(ReplaceX(Wert))
                Case "XCoord", "xCoord" : .xCoord = ReplaceX(Wert)
                Case "YCoord", "yCoord" : .yCoord = ReplaceX(Wert)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Fills one L2D matrix line, which is either the header or a row. All eight values are stored
    ''' as text without ReplaceX, and two key names lead to Picture.
    ''' </summary>
    Private Sub L2D_Matrixzeile_einlesen(ByRef Zeile As VarL2DMatrixLine, ByVal Typ As String, ByVal Wert As String)
        With Zeile
            .GUID = Neue_GUID(.GUID)
            Select Case Typ
                Case "Name" : .Name = Wert
                Case "Picture", "PictureGradientColor" : .Picture = Wert
                Case "Value1" : .Value1 = Wert
                Case "Value2" : .Value2 = Wert
                Case "Value3" : .Value3 = Wert
                Case "Value4" : .Value4 = Wert
                Case "Value5" : .Value5 = Wert
                Case "Value6" : .Value6 = Wert
                Case "Value7" : .Value7 = Wert
                Case "Value8" : .Value8 = Wert
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Returns the GUID unchanged if it has one, or a new one for an empty or Nothing string. For
    ''' example, the first value of an entry gets a fresh id, and every later value returns that
    ''' same id, so the entry keeps one id for the whole load.
    ''' </summary>
    Private Function Neue_GUID(ByVal GUID As String) As String
        If GUID = "" Or GUID Is Nothing Then Return System.Guid.NewGuid.ToString
        Return GUID
    End Function

End Class
End Namespace
