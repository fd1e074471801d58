' Builds the data behind a print report by filling one print template, Druck_Vorlage(0), from the
' global arrays VB_Waermebruecke and VB_Berechnungen. GetGeneric_Druck creates the template and
' wraps it in a list. It then calls the component, standards and calculation fill routines in that
' order, and each routine clears its own list before adding. For each component, the pictures are
' loaded from the temp folder into ImageList1 and handed on from there. Timer2 resets the cursor
' and hides the print panel, and PDFError writes a message passed as a native ANSI pointer to the
' console.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The ANSI string behind ErrMessage is copied and written to the console with a line feed;
    ''' Data, ErrCode and ErrType are ignored and the result is always 0.
    ''' </summary>
    Private Function PDFError(ByVal Data As IntPtr, ByVal ErrCode As Integer, ByVal ErrMessage As IntPtr, ByVal ErrType As Integer) As Integer
        Dim Message As String = Marshal.PtrToStringAnsi(ErrMessage)
        Console.Write("{0}" & vbLf, Message)
        Return 0
    End Function

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Try
            ' The timer is stopped first so this reset runs once per start; any failure while
            ' resetting the panel is shown in a message box.
            Timer2.Stop()
            Cursor.Current = Cursors.Default
            Text_Druckvorgang.Text = ""
            Panel_Druckvorgang.Visible = False
            Circular_Druckvorgang.IsRunning = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function GetGeneric_Druck() As List(Of Class_Druck)

        ' The result stays Nothing until the list is assigned below.
        GetGeneric_Druck = Nothing


        Dim Liste_Vorlage_GebaeudeName(100) As String
        Dim Liste_Vorlage_GebaeudeNummer(100) As Single

        Dim Liste_Druck As New List(Of Class_Druck)

        ' A new template replaces whatever was in slot 0, so entries from earlier runs are not
        ' carried over.
        Druck_Vorlage(0) = New Class_Druck
        Liste_Druck.AddRange(New Class_Druck() {Druck_Vorlage(0)})
        GetGeneric_Druck = Liste_Druck

        ' These calls fill Druck_Vorlage(0) after the list has been assigned. Each one catches its
        ' own exceptions, so a failure in one shows a message and the others still run.
        Liste_Bauteile_anmelden()
        Liste_Normen_anmelden()
        Liste_Berechnungen_anmelden()

    End Function

    Private Sub Liste_Bauteile_anmelden()

        Try
            ' Clearing first means a second call on the same template rebuilds the list instead of
            ' appending duplicates.
            Druck_Vorlage(0).BauteilListe.Clear()

            ' Slots 1 to 200 are scanned and slot 0 is never read. An empty GUID marks an unused
            ' slot, and inactive components are skipped.
            For n As Integer = 1 To 200

                With VB_Waermebruecke(n)

                    If .GUID <> "" Then

                        'Prüfen ob Bauteil aktiv ist
                        If .Aktiv = True Then

                            ' These defaults remain for types that set nothing, such as "PDF" and
                            ' "Foto". Those types, and any unknown CalcType, match no case in the
                            ' second Select, so they never reach the list.
                            Dim Index As Single = 0
                            Dim Berechnungsart As String = ""
                            Dim Laenge As Single = 0
                            Dim PsiValue As Single = 0
                            Dim PsiValue_Verlust As Single = 0

                            ' The resulting Index codes are 0 for single-temperature psi, 1 for
                            ' multi-temperature psi, 2 for fValue, 3 for ManValue, 4 for
                            ' Textzeile, 5 for both catalogue types and 6 for GWN. The label comes
                            ' from the matching setting, passed through MySprache.
                            Select Case .CalcType
                                Case "psiValue"
                                    If .CalcWithMultiTemp = False Then
                                        Index = 0
                                        Laenge = .Laenge
                                        PsiValue = .ResultsPsiValueCalculation.Value_Psi
                                        Berechnungsart = MySprache(My.Settings.Berechnungsart_0)
                                        PsiValue_Verlust = .Berechnung_Verlust
                                    ElseIf .CalcWithMultiTemp = True Then
                                        Index = 1
                                        ' With several temperatures, length and psi are taken from
                                        ' the entry at Auswahl_PsiValue in l2dPsiCalcList, not
                                        ' from the component's own Laenge.
                                        Laenge = .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).Laenge
                                        PsiValue = .L2dCalculation.l2dPsiCalcList(.L2dCalculation.Auswahl_PsiValue).PsiValue
                                        Berechnungsart = MySprache(My.Settings.Berechnungsart_1)
                                        PsiValue_Verlust = .Berechnung_Verlust
                                    End If
                                Case "fValue"
                                    Index = 2
                                    Laenge = 0
                                    ' The f_Rsi value is carried in the PsiValue field, and length
                                    ' and loss stay 0.
                                    PsiValue = .ResultsFValueCalculation.Value_f_Rsi
                                    Berechnungsart = MySprache(My.Settings.Berechnungsart_2)
                                Case "ManValue"
                                    Index = 3
                                    Laenge = .Laenge
                                    PsiValue = .Psi_Manuell
                                    Berechnungsart = MySprache(My.Settings.Berechnungsart_3)
                                    PsiValue_Verlust = .Berechnung_Verlust
                                Case "Textzeile"
                                    Index = 4
                                    ' A text line only gets an index and a label; all numeric
                                    ' fields stay 0.
                                    Berechnungsart = MySprache(My.Settings.Berechnungsart_4)
                                Case "Katalog", "Katalog2019"
                                    Index = 5
                                    Laenge = .Laenge
                                    PsiValue = .Psi_Manuell
                                    Berechnungsart = MySprache(My.Settings.Berechnungsart_6)
                                    PsiValue_Verlust = .Berechnung_Verlust
                                Case "PDF"
                                Case "Foto"
                                Case "GWN"
                                    Index = 6
                                    Laenge = .Laenge
                                    Berechnungsart = MySprache(My.Settings.Berechnungsart_8)
                                    ' For GWN the loss field carries Zuschlag_HT, while PsiValue
                                    ' stays 0.
                                    PsiValue_Verlust = .Gleichwertigkeit.Zuschlag_HT
                            End Select

                            ' This second Select decides which pictures go with the entry and
                            ' which constructor is used.
                            Select Case .CalcType
                                Case "psiValue", "fValue", "Katalog", "Katalog2019", "GWN"

                                    ' ImageList1 is cleared and refilled for every component, so
                                    ' index 0 is the hatched view, 1 the boundary and 2 the
                                    ' isotherms of the current component only.
                                    ImageList1.Images.Clear()

                                    ' 3D Bild

                                    Dim Bild3D As Bitmap
                                    ' The existence check joins the path with "\" while the load
                                    ' uses Path.Combine. A missing file falls back to the Material
                                    ' resource.
                                    If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHatched) Then
                                        Bild3D = Bitmap.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureHatched))
                                    Else
                                        Bild3D = My.Resources.Material
                                    End If

                                    ' Bauteilrand

                                    Dim Bild_Bauteil As Bitmap
                                    If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureBoundary) Then
                                        Bild_Bauteil = Bitmap.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureBoundary))
                                    Else
                                        Bild_Bauteil = My.Resources.Material
                                    End If

                                    ' Isothermen

                                    Dim Bild_Isotherm As Bitmap
                                    If File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureIsotherm) Then
                                        Bild_Isotherm = Bitmap.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureIsotherm))
                                    Else
                                        Bild_Isotherm = My.Resources.Material
                                    End If


                                    ' The order of these adds fixes the indexes read below; only
                                    ' indexes 0 and 1 are passed to the entry, so the isotherm
                                    ' picture is loaded but not stored.
                                    ImageList1.Images.Add(Bild3D)
                                    ImageList1.Images.Add(Bild_Bauteil)
                                    ImageList1.Images.Add(Bild_Isotherm)

                                    'Bauteil Hinzufügen
                                    Druck_Vorlage(0).BauteilListe.Add(New Class_Druck_Bauteil(.Bezeichnung, .GUID, .Kennung, .Lage, .Quelle, .Aktiv, .Generell.PositionName,
                                                                                              .Generell.PositionNum, Index, Berechnungsart, PsiValue, Laenge, PsiValue_Verlust,
                                                                                              .Abschnitt_Beiblatt_2, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text,
                                                                                              .Gleichwertigkeit.Wert_A_B, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4,
                                                                                              .Gleichwertigkeit.Art, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz,
                                                                                              .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt,
                                                                                              ImageList1.Images(0), ImageList1.Images(1)))
                                    ' The loaded bitmaps are disposed once the entry has been
                                    ' built; the entry keeps the images returned by
                                    ' ImageList1.Images(0) and (1).
                                    Bild3D.Dispose()
                                    Bild_Bauteil.Dispose()
                                    Bild_Isotherm.Dispose()
                                Case "ManValue"

                                    ImageList1.Images.Clear()

                                    ' A manual value has no pictures, so Kein_Bild is added three
                                    ' times to keep indexes 0 and 1 valid for the constructor.
                                    ImageList1.Images.Add(My.Resources.Kein_Bild)
                                    ImageList1.Images.Add(My.Resources.Kein_Bild)
                                    ImageList1.Images.Add(My.Resources.Kein_Bild)

                                    'Bauteil Hinzufügen
                                    Druck_Vorlage(0).BauteilListe.Add(New Class_Druck_Bauteil(.Bezeichnung, .GUID, .Kennung, .Lage, .Quelle, .Aktiv, .Generell.PositionName,
                                                                                              .Generell.PositionNum, Index, Berechnungsart, PsiValue, Laenge, PsiValue_Verlust,
                                                                                              .Abschnitt_Beiblatt_2, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text,
                                                                                              .Gleichwertigkeit.Wert_A_B, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4,
                                                                                              .Gleichwertigkeit.Art, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz,
                                                                                              .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt,
                                                                                              ImageList1.Images(0), ImageList1.Images(1)))

                                ' Text lines use the short constructor without values or pictures
                                ' and leave ImageList1 untouched.
                                Case "Textzeile"

                                    'Bauteil Hinzufügen
                                    Druck_Vorlage(0).BauteilListe.Add(New Class_Druck_Bauteil(.Bezeichnung, .GUID, .Aktiv, .Generell.PositionName,
                                                                                          .Generell.PositionNum, Index, Berechnungsart))

                            End Select

                        End If
                    End If

                End With

            Next

        Catch ex As Exception
            ' Any exception ends the whole loop, so components in later slots are left out of the
            ' list; the stack trace is appended to the message.
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub
    Private Sub Liste_Normen_anmelden()

        Try
            'Liste Normen_Vorlage einfügen

            Druck_Vorlage(0).NormenListe.Clear()

            ' The six standards and their editions are fixed text, independent of the project
            ' data.
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN 4108-2 (2013-02)", "Wärmeschutz und Energie-Einsparung in Gebäuden - Mindestanforderungen an den Wärmeschutz"))
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN 4108 Beiblatt 2 (2019-06)", "Wärmeschutz und Energie-Einsparung in Gebäuden - Beiblatt 2"))
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN EN ISO 10211 (2018-03)", "Wärmebrücken im Hochbau - Wärmeströme und Oberflächentemperaturen - Detaillierte Berechnungen"))
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN EN ISO 13370 (2018-03)", "Wärmetechnisches Verhalten von Gebäuden - Wärmeübertragung über das Erdreich - Berechnungsverfahren"))
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN EN ISO 13789 (2018-04)", "Wärmetechnisches Verhalten von Gebäuden - Spezifischer Transmissions- und Lüftungswärmedurchgangskoeffizient - Berechnungsverfahren"))
            Druck_Vorlage(0).NormenListe.Add(New Class_Druck_Normen("DIN EN ISO 6946 (2018-03)", "Bauteile - Wärmedurchlasswiderstand und Wärmedurchgangskoeffizient - Berechnungsverfahren"))

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub Liste_Berechnungen_anmelden()

        Try
            'Liste Berechnungen_Vorlage einfügen
            Druck_Vorlage(0).BerechnungenListe.Clear()

            ' Same pattern as the component list: slots 1 to 500, empty GUIDs and inactive entries
            ' skipped, and only name, variable, formula and result are copied.
            For n As Integer = 1 To 500

                With VB_Berechnungen(n)

                    If .GUID <> "" Then

                        'Prüfen ob Berechnung aktiv ist
                        If .Aktiv = True Then

                            'Berechnung Hinzufügen
                            Druck_Vorlage(0).BerechnungenListe.Add(New Class_Druck_Berechnungen(.Bezeichnung, .Variable, .Formel, .Ergebnis))

                        End If
                    End If

                End With

            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Width and height are the original size times Scale, converted to Integer. For example,
    ''' 200×150 at 0.5 gives 100×75, and 100 at 0.333 gives 33.3, stored as 33. A scale that yields
    ''' a size of 0 makes the Bitmap constructor throw.
    ''' </summary>
    Private Function Scale_Bitmap(ByVal pic As Bitmap, ByVal Scale As Single) As Bitmap

        Dim width As Integer = pic.Width * Scale
        Dim height As Integer = pic.Height * Scale

        'Create a new empty bitmap to hold the resized image
        Dim returnBitmap As New Bitmap(width, height)

        'make a graphics object from the empty bitmap
        Using g As Graphics = Graphics.FromImage(returnBitmap)

            'draw the newly resized image
            g.DrawImage(pic, 0, 0, returnBitmap.Width, returnBitmap.Height)
        End Using

        ' The input bitmap is not disposed here, and the new bitmap belongs to the caller.
        Return returnBitmap

    End Function


End Class
End Namespace
