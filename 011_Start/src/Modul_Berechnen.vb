' Recomputes the calculation table in VB_Berechnungen, then resolves the length formulas of every
' active VB_Waermebruecke entry by substituting the table results, and finally sums the entries'
' losses into the five variant totals of VB_Randbedingungen. The order matters: lengths can only
' use table results that have already been computed, and the losses use those lengths.
' VB_Version.HerstellerNummer chooses between two ways of building the totals. A separate class
' keeps a shared list of names of forms that are currently open.
Namespace Start
Module Modul_Berechnen

    ''' <summary>
    ''' Runs in three passes over shared global arrays: table formulas (slots 1 to 500), Wärmebrücke
    ''' lengths (slots 1 to 200), then the loss totals. Calling it again recomputes everything from
    ''' the current formulas, because both total arrays are reset before they are accumulated.
    ''' </summary>
    Public Sub Alles_Berechnen()
        Dim lTrue As Boolean = True
        Dim lFormelsatz_gerechnet As String
        Dim ii As Integer

        ''*** Alle Kalkulationstabelle durchgehen und Formeln berechnen

        For ii = 1 To 500

            ' Slots with an empty GUID are skipped and keep whatever Ergebnis they already had.
            With VB_Berechnungen(ii)
                If .GUID <> "" Then
                    If .Aktiv = True Then
                        ' A numeric formula is only formatted to two decimals. Anything else,
                        ' including an empty string, goes through substitution and
                        ' Formel_Berechnen.
                        If IsNumeric(.Formel) = False Then
                            lFormelsatz_gerechnet = .Formel

                            '*** Alle vorherigen Berechnungen in Formelsatz einfügen

                            If ii > 1 Then
                                ' Only rows with a lower index are substituted, so a formula can
                                ' refer only to rows above it. A reference to a later row stays as
                                ' bracketed text in the string passed to Formel_Berechnen. For
                                ' example, row 3 "[a]*2", with row 1 having Variable "a" and
                                ' Ergebnis "1,50", becomes "1,50*2". Every occurrence is replaced.
                                For i_Verweisfelder = 1 To ii - 1
                                    lFormelsatz_gerechnet = Replace(lFormelsatz_gerechnet, "[" & VB_Berechnungen(i_Verweisfelder).Variable & "]", VB_Berechnungen(i_Verweisfelder).Ergebnis, 1)
                                Next
                            End If

                            .Ergebnis = Formel_Berechnen(lFormelsatz_gerechnet)

                        Else
                            .Ergebnis = FormatNumber(.Formel, 2)
                        End If

                        If .Formel = "" Then
                            .Formel = "0"
                            .Ergebnis = FormatNumber(.Formel, 2)
                        End If
                    Else
                        ' Inactive rows yield a formatted zero, so later formulas that refer to
                        ' them substitute zero.
                        .Ergebnis = FormatNumber(0, 2)
                    End If
                End If
            End With
        Next

        For i = 1 To 200

            With VB_Waermebruecke(i)

                If .GUID <> "" Then
                    If .Aktiv = True Then


                        If IsNumeric(.Laenge_Formel) = False Then
                            lFormelsatz_gerechnet = .Laenge_Formel

                            ' All 500 table rows are substituted here, because the table pass has
                            ' already finished.
                            For i_Verweisfelder = 1 To 500
                                lFormelsatz_gerechnet = Replace(lFormelsatz_gerechnet, "[" & VB_Berechnungen(i_Verweisfelder).Variable & "]", VB_Berechnungen(i_Verweisfelder).Ergebnis)
                            Next

                            ' The result of the substituted formula becomes the numeric-looking
                            ' Laenge that the loss calculation multiplies later.
                            .Laenge = Formel_Berechnen(lFormelsatz_gerechnet)

                        Else
                            .Laenge = FormatNumber(.Laenge_Formel, 2)
                        End If



                        ' This handles empty length formulas in the same way as empty table
                        ' formulas.
                        If .Laenge_Formel = "" Then
                            .Laenge_Formel = "0"
                            .Laenge = FormatNumber(.Laenge_Formel, 2)
                        End If


                        ''zweidimensionale Eingabe 2D
                        'Substituieren der Formel mit Rechenergebnissen (globale Variablen und manuelle Werte)
                        If IsNumeric(.L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel) = False Then
                            ' Only the entry of l2dPsiCalcList chosen by Auswahl_PsiValue is
                            ' resolved. Other entries in that list keep their previous Laenge.
                            lFormelsatz_gerechnet = .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel
                            For i_Verweisfelder = 1 To 500
                                lFormelsatz_gerechnet = Replace(lFormelsatz_gerechnet, "[" & VB_Berechnungen(i_Verweisfelder).Variable & "]", VB_Berechnungen(i_Verweisfelder).Ergebnis)
                            Next
                            .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge = Formel_Berechnen(lFormelsatz_gerechnet)

                        Else
                            .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge = FormatNumber(.L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel, 2)

                        End If

                        ' The same empty-formula handling as above, applied to the selected l2d
                        ' entry.
                        If .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel = "" Then
                            .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel = "0"
                            .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge = FormatNumber(.L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge_Formel, 2)


                        End If

                    End If

                End If
            End With

        Next

        '*** Wärmebrückenverluste berechnen 
        With VB_Randbedingungen
            ' Both the totals and the per-area values are zeroed first. Without this, repeated
            ' calls would add onto the previous results.
            For iW = 0 To 4
                .Waermebrueckenzuschlag_Variante(iW) = 0
            Next

            For iW = 0 To 4
                .Waermebrueckenzuschlag_Delta_Variante(iW) = 0
            Next

            ' A HerstellerNummer outside 11 to 19 leaves both arrays at zero.
            Select Case VB_Version.HerstellerNummer
                Case 11 To 16
                    For i = 1 To 200
                        With VB_Waermebruecke(i)
                            If .GUID <> "" Then
                                If .Aktiv = True Then
                                    ' The loss is reset so that a CalcType not listed below
                                    ' contributes zero.
                                    .Berechnung_Verlust = 0

                                    Select Case .CalcType
                                        Case "ManValue", "Katalog", "Katalog2019"
                                            ' Loss = manual psi × length. For example, 0.05 × 10 =
                                            ' 0.5.
                                            .Berechnung_Verlust = .Psi_Manuell * .Laenge

                                        Case "psiValue"
                                            ' With CalcWithMultiTemp set, the selected l2d entry's
                                            ' own psi and its own Laenge (resolved above) are used
                                            ' instead of the entry's Laenge.
                                            Select Case .CalcWithMultiTemp
                                                Case False
                                                    .Berechnung_Verlust = CType(.ResultsPsiValueCalculation.Value_Psi * .Laenge, Single)
                                                Case lTrue
                                                    .Berechnung_Verlust = CType(.L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).PsiValue * .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge, Single)
                                            End Select

                                    End Select

                                    ' With variants active, an entry is added to every variant it
                                    ' is flagged for, so it can count in several totals. Otherwise
                                    ' every loss goes to variant 0.
                                    If VB_Randbedingungen.Varianten_Aktiv = True Then
                                        If .Variante_0 = True Then VB_Randbedingungen.Waermebrueckenzuschlag_Variante(0) += .Berechnung_Verlust
                                        If .Variante_1 = True Then VB_Randbedingungen.Waermebrueckenzuschlag_Variante(1) += .Berechnung_Verlust
                                        If .Variante_2 = True Then VB_Randbedingungen.Waermebrueckenzuschlag_Variante(2) += .Berechnung_Verlust
                                        If .Variante_3 = True Then VB_Randbedingungen.Waermebrueckenzuschlag_Variante(3) += .Berechnung_Verlust
                                        If .Variante_4 = True Then VB_Randbedingungen.Waermebrueckenzuschlag_Variante(4) += .Berechnung_Verlust
                                    Else
                                        VB_Randbedingungen.Waermebrueckenzuschlag_Variante(0) += .Berechnung_Verlust
                                    End If

                                End If
                            End If
                        End With
                    Next

                    ' An area of zero or less leaves the per-area values at zero, which avoids a
                    ' division by zero. For example, a total of 12 over an area of 400 gives 0.03.
                    If VB_Randbedingungen.Umfassungsflaeche > 0 Then
                        For iW = 0 To 4
                            VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(iW) = VB_Randbedingungen.Waermebrueckenzuschlag_Variante(iW) / VB_Randbedingungen.Umfassungsflaeche
                        Next
                    End If
                Case 17 To 19
                    ' These accumulators are declared outside the loop, so psiValue_derivation_sum
                    ' collects contributions from all 200 entries.
                    Dim uValue_soll As Single = 0
                    Dim uValue_ist As Single = 0
                    Dim uValue_derivation As Single = 0
                    Dim psiValue_derivation_sum As Single = 0

                    For i = 1 To 200
                        ' The method is read from VB_Randbedingungen on every iteration, so it is
                        ' the same for every i.
                        Select Case .Gleichwertigkeit_Art
                            Case VerfahrenGleichwertigkeitArt.keinGleichwertigkeitsnachweis
                                ' Only variant 0 is zeroed here. The other variants keep the zero
                                ' from the reset above.
                                .Waermebrueckenzuschlag_Variante(0) = 0
                                .Waermebrueckenzuschlag_Delta_Variante(0) = 0
                            Case VerfahrenGleichwertigkeitArt.Warke_GWN
                                With VB_Waermebruecke(i)
                                    If .GUID <> "" Then
                                        If .Aktiv = True Then
                                            uValue_derivation = 0
                                            Select Case .CalcType
                                                Case "GWN"
                                                    Select Case .Gleichwertigkeit.Kategorie_Beiblatt
                                                        Case "A"
                                                            Select Case .Gleichwertigkeit.Bauelement_Typ
                                                                ' Type 0 compares the _Ersatz reference pair and
                                                                ' type 1 compares the _Detailliert pair. Any other
                                                                ' type leaves the entry's Gleichwertigkeit values
                                                                ' unchanged.
                                                                Case 0
                                                                    uValue_soll = .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz
                                                                    uValue_ist = .Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz
                                                                    ' Only a positive difference counts. For example,
                                                                    ' soll 0.10 and ist 0.06 with Laenge 5 give Wert_A_B
                                                                    ' 0.04, and Zuschlag_HT 0.2 is added to the sum. A
                                                                    ' difference of zero or less stores zeros and adds
                                                                    ' nothing.
                                                                    uValue_derivation = uValue_soll - uValue_ist
                                                                    If uValue_derivation > 0 Then
                                                                        psiValue_derivation_sum += uValue_derivation * .Laenge
                                                                        .Gleichwertigkeit.Zuschlag_HT = uValue_derivation * .Laenge
                                                                        .Gleichwertigkeit.Wert_A_B = uValue_derivation
                                                                    Else
                                                                        .Gleichwertigkeit.Zuschlag_HT = 0
                                                                        .Gleichwertigkeit.Wert_A_B = 0
                                                                    End If

                                                                Case 1
                                                                    uValue_soll = .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert
                                                                    uValue_ist = .Gleichwertigkeit.Kategorie_B_Referenzwert_Detailliert
                                                                    uValue_derivation = uValue_soll - uValue_ist
                                                                    If uValue_derivation > 0 Then
                                                                        psiValue_derivation_sum += uValue_derivation * .Laenge
                                                                        .Gleichwertigkeit.Zuschlag_HT = uValue_derivation * .Laenge
                                                                        .Gleichwertigkeit.Wert_A_B = uValue_derivation
                                                                    Else
                                                                        .Gleichwertigkeit.Zuschlag_HT = 0
                                                                        .Gleichwertigkeit.Wert_A_B = 0
                                                                    End If

                                                            End Select

                                                    End Select
                                                ' In this branch, the "psiValue" and "Katalog2019"
                                                ' entries add nothing to the sum.
                                                Case "psiValue"
                                                Case "Katalog2019"
                                            End Select

                                        End If
                                    End If
                                End With

                                If VB_Randbedingungen.Umfassungsflaeche > 0 Then

                                    For iW = 0 To 4

                                        ' This is recomputed after every entry, so only the value
                                        ' written after slot 200 reflects the full sum. All five
                                        ' variants get the same value. For example, a sum of 8
                                        ' over an area of 400 gives 0.02 + 0.03 = 0.05.
                                        VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(iW) = (psiValue_derivation_sum / VB_Randbedingungen.Umfassungsflaeche) + 0.03

                                    Next

                                End If

                            ' This method changes nothing, so the arrays stay at the zero set by
                            ' the reset.
                            Case VerfahrenGleichwertigkeitArt.Warke_vereinfacht



                        End Select

                    Next
            End Select

        End With


        Try


        Catch ex As Exception

            MsgBox(ex.Message)
        End Try

    End Sub

End Module


''*************************************************************************************************************
''***  Diese Klasse enthält Eigenschaften und Methoden, um festzustellen, ob ein Formular geöffnet oder 
''     geschlossen ist.
Public Class Modul_Form_geoeffnet

    ''' <summary>
    ''' A single list shared by all callers, holding form names as plain strings. Duplicates are
    ''' allowed.
    ''' </summary>
    Private Shared Formarray As New System.Collections.ArrayList()                     'die Formarray ist global

    ''' <summary>
    ''' Adding the same name twice stores it twice. A single formschliessen then leaves the form
    ''' still reported as open.
    ''' </summary>
    Public Shared Function formularoeffnen(ByVal mform As String) As Boolean
        'Das Formular, das gerade geöffnet wird, wird der Array hinzugefügt.
        Formarray.Add(mform)
    End Function

    Public Shared Function formularoffen(ByVal mform As String) As Boolean
        '*** Liste, die speichert, welche Formulare geöffnet sind

        Dim index As Integer = -1

        Formarray.Sort()

        ' Wird aufgerufen, um zu überprüfen, ob ein Formular geöffnet ist. Wird das Formular in der Liste gefunden, ist der Index nicht -1.

        index = Formarray.IndexOf(mform)
        ' Membership uses string equality, so the names must match exactly, including case.
        If index <> -1 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Removes only the first matching entry. A name that is not in the list is ignored.
    ''' </summary>
    Public Shared Function formschliessen(ByVal mform As String) As Boolean
        'Wenn ein Formular geschlossen ist, wird es entfernt.
        Formarray.Remove(mform)
    End Function

    ''' <summary>
    ''' After this, formularoffen returns False for every name until forms are added again.
    ''' </summary>
    Public Shared Sub form_clear()
        'Leert die Liste.

        Formarray.Clear()
    End Sub

End Class
End Namespace
