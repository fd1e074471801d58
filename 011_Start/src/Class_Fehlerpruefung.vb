' Checks, for each active entry of VB_Waermebruecke, that the picture or PDF files its calculation
' type needs exist in the temp folder VB_Version.TempPfad, and records the result in the entry's
' Fehler flag. WB_Pruefen walks slots 1 to 200 and counts both the entries it checked and those
' that failed. It then reports the totals in a message box built from My.Settings text keys passed
' through MySprache. Fehler is reset on every run, so the flags show only the latest check.
Namespace Start
Module Class_Fehlerpruefung

    ''' <summary>
    ''' Typ affects only the success message: with 1 a summary appears even when nothing failed, and
    ''' with any other value a clean run stays silent. Failures are reported whatever Typ is.
    ''' </summary>
    Public Sub WB_Pruefen(ByVal Typ As Integer)

        Dim Anzahl As Integer = 0
        Dim Anzahl_Fehler As Integer = 0


        ' Slot 0 is never examined. Slots with a blank GUID and inactive entries are skipped, so
        ' they are neither counted nor reset.
        For i = 1 To 200

            With VB_Waermebruecke(i)


                If (.GUID <> "") Then
                    If (.Aktiv = True) Then

                        ' Cleared before checking, so a file that has since appeared removes an
                        ' earlier failure. A CalcType other than the three handled cases leaves it
                        ' False and adds to neither counter.
                        .Fehler = False

                        Select Case (.CalcType)

                            Case "psiValue", "fValue"

                                'Statistik
                                Anzahl = Anzahl + 1

                                ' The six system pictures are mandatory. Each missing file sets
                                ' Fehler, and no later check clears it again.
                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureBoundary) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureGradient) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureHatched) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureHeatFlow) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureIsotherm) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .SystemPictures.PictureTemTable) = True) Then
                                Else
                                    .Fehler = True
                                End If

                                ' Material pictures are checked only for area slots 0 to 100 that
                                ' carry a GUID.
                                For x5 As Integer = 0 To 100
                                    If (.InputDataAreaList(x5).GUID <> "") Then

                                        If (IO.File.Exists(VB_Version.TempPfad + "\" + .InputDataAreaList(x5).PictureMaterial) = True) Then
                                        Else
                                            .Fehler = True
                                        End If

                                    End If

                                Next

                                ' The L2d pictures are optional: a blank name is skipped, but a
                                ' name whose file is missing counts as an error.
                                If (.L2dCalculation.Picture <> "") Then
                                    If (IO.File.Exists(VB_Version.TempPfad + "\" + .L2dCalculation.Picture) = True) Then
                                    Else
                                        .Fehler = True
                                    End If

                                End If
                                If (.L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture <> "") Then
                                    If (IO.File.Exists(VB_Version.TempPfad + "\" + .L2dCalculation.l2dMatrix.L2dMatrixHeader.Picture) = True) Then
                                    Else
                                        .Fehler = True
                                    End If
                                End If


                                ' Matrix line slots 0 to 10 follow the same optional-picture rule.
                                For x = 0 To 10
                                    If (.L2dCalculation.l2dMatrix.L2dMatrixLineList(x).Picture <> "") Then
                                        If (IO.File.Exists(VB_Version.TempPfad + "\" + .L2dCalculation.l2dMatrix.L2dMatrixLineList(x).Picture) = True) Then
                                        Else
                                            .Fehler = True
                                        End If


                                    End If

                                Next


                            ' Manual values are counted but need no files, so they never fail.
                            Case "ManValue"
                                'Statistik
                                Anzahl = Anzahl + 1

                            Case "PDF"
                                'Statistik
                                Anzahl = Anzahl + 1

                                ' The PDF is expected under the entry's GUID followed by _PDF.PDF.
                                If (IO.File.Exists(VB_Version.TempPfad + "\" + .GUID + "_PDF.PDF") = True) Then
                                Else
                                    .Fehler = True
                                End If

                        End Select

                        ' Each entry adds at most one to the error count, however many of its
                        ' files are missing.
                        If (.Fehler = True) Then
                            Anzahl_Fehler = Anzahl_Fehler + 1
                        End If


                    End If
                End If


            End With
        Next


        ' Example: if 4 entries are checked and one lacks its isotherm picture, Anzahl is 4 and
        ' Anzahl_Fehler is 1, so the failure message appears regardless of Typ.
        If (Anzahl_Fehler > 0) Then
            MsgBox(MySprache(My.Settings.Meldung_Pruefung_1) + Space(1) + CStr(Anzahl) + Space(1) + MySprache(My.Settings.Meldung_Pruefung_2) + Chr(13) + MySprache(My.Settings.Meldung_Pruefung_4) + Space(1) + CStr(Anzahl_Fehler) + MySprache(My.Settings.Meldung_Pruefung_5) + Chr(13) + MySprache(My.Settings.Meldung_Pruefung_6))
        Else
            If (Typ = 1) Then
                MsgBox(MySprache(My.Settings.Meldung_Pruefung_1) + Space(1) + CStr(Anzahl) + Space(1) + MySprache(My.Settings.Meldung_Pruefung_2) + Chr(13) + MySprache(My.Settings.Meldung_Pruefung_3))
            End If
        End If
    End Sub

End Module
End Namespace
