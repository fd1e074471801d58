' Builds a project printout: each enabled section is rendered from a List & Label template into a
' temporary .ll file and a matching PDF, numbered by a running page counter. The results are then
' merged into one List & Label preview or joined into a single bookmarked PDF. Ausdruck_starten
' fills the form's parallel arrays Datei_Vorlage, Datei_Ausgabe, PDF_Ausgabe, Datei_Aktiv,
' Datei_Bezeichnung, Datei_Seitennummer and Datei_Seitenzahl, indexed by Anzahl_Druckvorlagen.
' Index 0 is the cover sheet and index 1 is held for the table of contents, which is rendered
' last, once every section's start page is known.
Imports System.Drawing.Printing
Imports System.IO
Imports combit.Reporting
Imports DevExpress.XtraRichEdit.API.Native

Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one complete print job from top to bottom. Sections are produced in a fixed order:
    ''' cover, preliminary remarks, project data, calculations, the thermal bridge part (overview,
    ''' variants and one detail per active bridge), KfW form sheet, standards, and the attached
    ''' report. The table of contents comes last, followed by the final output. Every section
    ''' follows the same pattern: claim the next array slot, build temp file names, pick a template,
    ''' record label and start page, render to .ll and PDF, then add the rendered page count to
    ''' Anzahl_Seiten. Any exception ends the run with a message box.
    ''' </summary>
    Private Sub Ausdruck_starten()
        Try
            Dim I As Integer
            Dim K As Integer
            Dim L As Integer
            Dim Pruefung As Boolean
            ' Collecting, waiting for finalizers and collecting again also reclaims objects that
            ' only became unreachable once their finalizers had run. Memory and handles from
            ' earlier work are released before the reports are generated.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            'Pfade festlegen
            Select Case My.Settings.Sprache
                ' The language setting picks the template folder: 1 uses the base Vorlagen folder,
                ' 2 and 3 use language subfolders. Any other value leaves VB_Version.VorlagenPfad
                ' at whatever it held before, so later template paths depend on that earlier
                ' value.
                Case 1
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen"
                Case 2
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen\en-GB"
                Case 3
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen\pl-pl"
            End Select
            ' The wait cursor stays while the rest of this method runs synchronously on the UI
            ' thread.
            Cursor.Current = Cursors.WaitCursor
            ' These calls run before any template is rendered: selections from the list view are
            ' read first and all values are computed next, so every report reads current data. The
            ' List & Label instance is then set up with Design cleared.
            ListView_Checked_auswerten()
            Alles_Berechnen()
            Design = False
            ListLabel_anmelden()
            ' Anzahl_Seiten is the running page counter. Its value when a section starts becomes
            ' that section's start page and is passed to the report as PageSettings.StartNumber.
            ' The cover therefore starts at 0.
            Anzahl_Seiten = 0
            ' Bildnummer is a random integer from 0 to 100000, the rounded product of three Rnd
            ' values times 100000. It is appended to every temp file name of this run, so the .ll
            ' and PDF files of one run share a common suffix. Example: Rnd values of 0.5, 0.4 and
            ' 0.25 give 0.05 * 100000 = 5000.
            VB_Version.Bildnummer = CInt(Rnd(2) * Rnd() * Rnd() * 100000)
            ' Text_Druckvorgang shows the step currently being produced. It is updated before each
            ' section so the user can follow progress through a long run.
            Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_3)
            'Druck vorbereiten
            Anzahl_Druckvorlagen = 0
            ' Slot 0 is the cover sheet. Both the preview merge (Datei_Ausgabe(0) is the base file
            ' that others are appended to) and the PDF merge (the loop starts at 0) treat it as
            ' the first document.
            Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Deckblatt_" & VB_Version.Bildnummer & ".ll"
            PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Deckblatt_" & VB_Version.Bildnummer & ".pdf"
            ' Manufacturer numbers 11 to 16 use the standard cover template and 17 to 19 use the
            ' GWN variant. Any other number assigns no template to slot 0.
            Select Case VB_Version.HerstellerNummer
                Case 11 To 16
                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Deckblatt.lst"
                Case 17 To 19
                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Deckblatt_GWN.lst"
            End Select
            ' Datei_Aktiv is True for the fixed sections and False for the per-bridge detail
            ' entries and the attached report.
            Datei_Aktiv(Anzahl_Druckvorlagen) = True
            Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Deckblatt)
            ' The start page is also stored as text per slot, next to the label, so the table of
            ' contents rendered later can list each section with its page.
            Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
            'Startseite im Bericht festlegen
            ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
            ' Each section is rendered twice from the same template: once to the .ll preview file,
            ' used for the page count and the non-PDF output, and once to a PDF, used when the
            ' final output is a merged PDF.
            Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
            Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
            ' Print_Seitenzahl reads the page count of the .ll file just written. It is stored as
            ' text and converted back with CDbl when added to the counter.
            Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
            ' The start page of the next section is this one's start plus its page count. Example:
            ' cover starts at 0 and renders 1 page, so Anzahl_Seiten becomes 1.
            Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
            ' One extra page is added for the table of contents that follows the cover. With a
            ' one-page cover, the counter goes from 1 to 2, the table of contents itself is
            ' numbered 1, and the first real section starts at 2.
            Anzahl_Seiten += 1
            ' Moves the index to 1, the slot reserved for the table of contents. Every later
            ' section increments the index again before use, so slot 1 is never taken by a section
            ' and is filled only near the end of this method.
            Anzahl_Druckvorlagen += 1
            ' Preliminary remarks need both the print flag and the project-level
            ' Vorbemerkung_Ausdruck flag. If either is False, no slot is used and the next section
            ' takes index 2.
            If VB_Version.Ausdruck.Vorbemerkung = True Then
                If VB_Allgemein.Vorbemerkung_Ausdruck = True Then
                    Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_4)
                    ' Incrementing before use moves from the reserved slot 1 to slot 2. The same
                    ' increment-then-fill order in every later block keeps slots contiguous from 2
                    ' up to Anzahl_Druckvorlagen.
                    Anzahl_Druckvorlagen += 1
                    Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Vorbemerkung_" & VB_Version.Bildnummer & ".ll"
                    PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Vorbemerkung_" & VB_Version.Bildnummer & ".pdf"
                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Vorbemerkung.lst"
                    Datei_Aktiv(Anzahl_Druckvorlagen) = True
                    Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Vorbemerkung)
                    'Startseite im Bericht festlegen
                    Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                    ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                    Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                    Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                    Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                    ' No extra page is added here or in later sections; only the cover is followed
                    ' by the table-of-contents page.
                    Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                End If
            End If
            ' Project data and calculations are independent optional sections, each added only
            ' when its print flag is set, and always in this order.
            If VB_Version.Ausdruck.Projektdaten = True Then
                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_5)
                Anzahl_Druckvorlagen += 1
                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Projektdaten_" & VB_Version.Bildnummer & ".ll"
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Projektdaten_" & VB_Version.Bildnummer & ".pdf"
                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Projektdaten.lst"
                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Projektdaten)
                'Startseite im Bericht festlegen
                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
            End If
            If VB_Version.Ausdruck.Berechnungen = True Then
                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_6)
                Anzahl_Druckvorlagen += 1
                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Berechnungen_" & VB_Version.Bildnummer & ".ll"
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Berechnungen_" & VB_Version.Bildnummer & ".pdf"
                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Berechnungen.lst"
                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Berechnungen)
                'Startseite im Bericht festlegen
                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
            End If
            'UBP-Bericht ausgeben
            Select Case VB_Version.HerstellerNummer
                ' Manufacturer numbers 11 to 16 produce the Psi and f-value thermal bridge
                ' reports. Ausdruck_Was selects which: 0 gives only the Psi block, 1 only the f
                ' block, and 2 runs both blocks one after another.
                Case 11 To 16
                    ' First block: the Psi overview, the variants table and one detail per active
                    ' bridge whose type is psiValue, Katalog, Katalog2019 or PDF.
                    Select Case VB_Randbedingungen.Ausdruck_Was
                        Case 0, 2
                            If VB_Version.Ausdruck.Uebersicht = True Then
                                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_7)
                                Anzahl_Druckvorlagen += 1
                                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_Psi_" & VB_Version.Bildnummer & ".ll"
                                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_Psi_" & VB_Version.Bildnummer & ".pdf"
                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Waermebruecken_Psi.lst"
                                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Uebersicht_Psi_Berechnungen)
                                'Startseite im Bericht festlegen
                                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                            End If
                            ' The variants table needs the Varianten print flag and active
                            ' variants in the boundary conditions. Its status text reuses the
                            ' overview message.
                            If VB_Version.Ausdruck.Varianten And VB_Randbedingungen.Varianten_Aktiv = True Then
                                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_7)
                                Anzahl_Druckvorlagen += 1
                                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Varianten_Psi_" & VB_Version.Bildnummer & ".ll"
                                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Varianten_Psi_" & VB_Version.Bildnummer & ".pdf"
                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Varianten_Psi.lst"
                                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Varianten_Psi_Berechnungen)
                                'Startseite im Bericht festlegen
                                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                            End If
                            ' K numbers detail pages and L numbers attached PDF documents in the
                            ' labels. Both restart at 0 for each bridge loop, so the labels count
                            ' from 1 within each block.
                            If VB_Version.Ausdruck.Waermebruecken = True Then
                                K = 0
                                L = 0
                                For I = 1 To 200
                                    With VB_Waermebruecke(I)
                                        If .GUID <> "" Then
                                            If .Aktiv = True Then
                                                ' The calculation type picks the report. Types not
                                                ' listed here fall to Case Else and add nothing, so
                                                ' only the listed types take a slot and advance the
                                                ' page counter.
                                                Select Case .CalcType
                                                    Case "psiValue"
                                                        K += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_8) & " " & CStr(I) & " " & MySprache(My.Settings.Meldung_Drucken_9)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Detail_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Detail_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        ' CalcWithMultiTemp selects between the
                                                        ' single-temperature Psi templates, chosen by
                                                        ' Vorlage_Psi_Ausdruck 0, 1 or 2, and the L2DPsi
                                                        ' template.
                                                        Pruefung = .CalcWithMultiTemp
                                                        If Pruefung = False Then
                                                            Select Case VB_Randbedingungen.Vorlage_Psi_Ausdruck
                                                                Case 0
                                                                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_Psi.lst"
                                                                Case 1
                                                                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_Psi_2.lst"
                                                                Case 2
                                                                    Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_Psi_3.lst"
                                                            End Select
                                                        Else
                                                            If Pruefung = True Then
                                                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_L2DPsi.lst"
                                                            End If
                                                        End If
                                                        ' Detail entries are marked inactive and labelled
                                                        ' with the running detail number K, such as the
                                                        ' second Psi detail getting " (Psi) - 2".
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Waermebruecke_Detail) & " (Psi) - " & CStr(K)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    ' Catalog-based bridges, both Katalog and
                                                    ' Katalog2019, share one catalog template and the
                                                    ' dedicated catalog render and export methods. They
                                                    ' are counted in K together with the Psi details.
                                                    Case "Katalog", "Katalog2019"
                                                        K += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_8) & " " & CStr(I) & " " & MySprache(My.Settings.Meldung_Drucken_16)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Katalog_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Katalog_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_Katalog.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Waermebruecke_Detail) & " " & CStr(K)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Katalog_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Katalog_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    ' A bridge of type PDF is rendered through
                                                    ' Vorlage_PDF with the PsiTherm methods and counted
                                                    ' separately in L for its label.
                                                    Case "PDF"
                                                        L += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_10)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_PDF.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_PDF_Dokument) & " " & CStr(L)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    Case Else
                                                End Select
                                            End If
                                        End If
                                    End With
                                Next I
                            End If
                    End Select
                    ' Second block, run for Ausdruck_Was 1 and 2: the f-value overview and one
                    ' detail per active fValue or PDF bridge. When the value is 2 it follows the
                    ' Psi block, so the counters and slots continue from there.
                    Select Case VB_Randbedingungen.Ausdruck_Was
                        Case 1, 2
                            If VB_Version.Ausdruck.Uebersicht = True Then
                                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_11)
                                Anzahl_Druckvorlagen += 1
                                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_f_" & VB_Version.Bildnummer & ".ll"
                                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_f_" & VB_Version.Bildnummer & ".pdf"
                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Waermebruecken_f.lst"
                                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Uebersicht_f_Berechnungen)
                                'Startseite im Bericht festlegen
                                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                            End If
                            If VB_Version.Ausdruck.Waermebruecken = True Then
                                K = 0
                                L = 0
                                For I = 1 To 200
                                    With VB_Waermebruecke(I)
                                        If .GUID <> "" Then
                                            If .Aktiv = True Then
                                                Select Case .CalcType
                                                    Case "fValue"
                                                        K += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_8) & " " & CStr(I) & " " & MySprache(My.Settings.Meldung_Drucken_9)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Detail_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_Detail_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        ' Vorlage_fRSI_Ausdruck 0, 1 or 2 picks one of the
                                                        ' three f-value detail templates.
                                                        Select Case VB_Randbedingungen.Vorlage_fRSI_Ausdruck
                                                            Case 0
                                                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_F.lst"
                                                            Case 1
                                                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_F_2.lst"
                                                            Case 2
                                                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_F_3.lst"
                                                        End Select
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        ' Details in this block reuse the Detail file names.
                                                        ' Only fValue bridges reach this line, and in the
                                                        ' Psi block only psiValue bridges reach the Detail
                                                        ' names, so the same bridge slot is not written
                                                        ' twice.
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Waermebruecke_Detail) & " (f-RSI) - " & CStr(K)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    Case "PDF"
                                                        ' With Ausdruck_Was = 2 the Psi block has already
                                                        ' produced every PDF-type bridge. Leaving the Select
                                                        ' here stops the same attachment from appearing
                                                        ' twice and stops a second slot from overwriting the
                                                        ' same temp files.
                                                        If VB_Randbedingungen.Ausdruck_Was = 2 Then Exit Select
                                                        L += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_10)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_PDF.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_PDF_Dokument) & " " & CStr(L)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    Case Else
                                                End Select
                                            End If
                                        End If
                                    End With
                                Next I
                            End If
                    End Select
                ' Manufacturer numbers 17 to 19 produce the GWN reports instead.
                ' Gleichwertigkeit_Art 0 uses the Anhang A templates and file names, 1 the Anhang
                ' C ones; other values add no thermal bridge section.
                Case 17 To 19
                    Select Case VB_Randbedingungen.Gleichwertigkeit_Art
                        Case 0
                            If VB_Version.Ausdruck.Uebersicht = True Then
                                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_17)
                                Anzahl_Druckvorlagen += 1
                                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_GWN_Anh_A_" & VB_Version.Bildnummer & ".ll"
                                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_GWN_Anh_A_" & VB_Version.Bildnummer & ".pdf"
                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Waermebruecken_GWN_Anh_A.lst"
                                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Uebersicht_GWN_Anh_A)
                                'Startseite im Bericht festlegen
                                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                            End If
                            If VB_Version.Ausdruck.Waermebruecken = True Then
                                K = 0
                                L = 0
                                For I = 1 To 200
                                    With VB_Waermebruecke(I)
                                        If .GUID <> "" Then
                                            If .Aktiv = True Then
                                                Select Case .CalcType
                                                    ' Only GWN bridges get a detail report in this
                                                    ' block.
                                                    Case "GWN"
                                                        K += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_8) & " " & CStr(I) & " " & MySprache(My.Settings.Meldung_Drucken_9)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_GWN_Anh_A_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_GWN_Anh_A_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_GWN_Anh_A.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Waermebruecke_Detail) & " " & CStr(K)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    ' psiValue and Katalog2019 bridges are listed with
                                                    ' empty bodies, so they add no slot and no pages, as
                                                    ' does any other type through Case Else.
                                                    Case "psiValue"
                                                    Case "Katalog2019"
                                                    ' PDF-type bridges are attached the same way as in
                                                    ' the Psi block, using the same file names and
                                                    ' Vorlage_PDF template.
                                                    Case "PDF"
                                                        L += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_10)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_PDF.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_PDF_Dokument) & " " & CStr(L)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    Case Else
                                                End Select
                                            End If
                                        End If
                                    End With
                                Next I
                            End If
                        ' Same structure as the Anhang A branch above, differing only in the
                        ' overview template, the status message and the detail file and template
                        ' names.
                        Case 1
                            If VB_Version.Ausdruck.Uebersicht = True Then
                                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_18)
                                Anzahl_Druckvorlagen += 1
                                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_GWN_Anh_C_" & VB_Version.Bildnummer & ".ll"
                                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecken_GWN_Anh_C_" & VB_Version.Bildnummer & ".pdf"
                                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Waermebruecken_GWN_Anh_C.lst"
                                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Uebersicht_GWN_Anh_C)
                                'Startseite im Bericht festlegen
                                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                            End If
                            If VB_Version.Ausdruck.Waermebruecken = True Then
                                K = 0
                                L = 0
                                For I = 1 To 200
                                    With VB_Waermebruecke(I)
                                        If .GUID <> "" Then
                                            If .Aktiv = True Then
                                                Select Case .CalcType
                                                    ' Each GWN bridge gets an Anhang C detail report.
                                                    Case "GWN"
                                                        K += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_8) & " " & CStr(I) & " " & MySprache(My.Settings.Meldung_Drucken_9)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_GWN_Anh_C_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_GWN_Anh_C_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\PsiTherm_GWN_Anh_C.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Waermebruecke_Detail) & " " & CStr(K)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    ' As in the Anhang A branch, psiValue and
                                                    ' Katalog2019 bridges produce nothing here.
                                                    Case "psiValue"
                                                    Case "Katalog2019"
                                                    Case "PDF"
                                                        L += 1
                                                        Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_10)
                                                        Anzahl_Druckvorlagen += 1
                                                        Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".ll"
                                                        PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Waermebruecke_PDF_" & CStr(I) & "_" & VB_Version.Bildnummer & ".pdf"
                                                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_PDF.lst"
                                                        Datei_Aktiv(Anzahl_Druckvorlagen) = False
                                                        Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_PDF_Dokument) & " " & CStr(L)
                                                        'Startseite im Bericht festlegen
                                                        Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                                                        ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                                                        Print_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Export_PDF_PsiTherm_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen), I)
                                                        Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                                                        Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                                                    Case Else
                                                End Select
                                            End If
                                        End If
                                    End With
                                Next I
                            End If
                    End Select
            End Select
            'KFW-Formblatt ausgeben
            If VB_Version.Ausdruck.KFW_Formblatt = True Then
                ' The KfW form sheet comes after all thermal bridge output and before the
                ' standards list.
                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_19)
                Anzahl_Druckvorlagen += 1
                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_KFW_Formblatt_" & VB_Version.Bildnummer & ".ll"
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_KFW_Formblatt_" & VB_Version.Bildnummer & ".pdf"
                ' Manufacturer numbers 11 to 16 use the C form-sheet template. The remaining
                ' branches assign no template, so Datei_Vorlage for this slot keeps its existing
                ' value in those cases.
                Select Case VB_Version.HerstellerNummer
                    Case 11 To 16
                        Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_KFW_Formblatt_C.lst"
                    Case 16
                    Case 17 To 19
                        Select Case VB_Randbedingungen.Gleichwertigkeit_Art
                            Case 0
                            Case 1
                        End Select
                End Select
                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_KFW_Formblatt)
                'Startseite im Bericht festlegen
                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
            End If
            'Normen ausgeben
            If VB_Version.Ausdruck.Normen = True Then
                ' The list of standards is an optional fixed section with a single template.
                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_12)
                Anzahl_Druckvorlagen += 1
                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Normen_" & VB_Version.Bildnummer & ".ll"
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Normen_" & VB_Version.Bildnummer & ".pdf"
                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Normen.lst"
                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_DIN_Normen)
                'Startseite im Bericht festlegen
                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
            End If
            'Bericht ausgeben
            If VB_Version.Ausdruck.Bericht = True And VB_Allgemein.Bericht_Datei <> "" Then
                ' The attached report takes two slots. The first is a rendered cover page for the
                ' attachment, numbered like any other section. The second is the external PDF
                ' itself.
                Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_13)
                Anzahl_Druckvorlagen += 1
                Datei_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Deckblatt_Bericht_" & VB_Version.Bildnummer & ".ll"
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Deckblatt_Bericht_" & VB_Version.Bildnummer & ".pdf"
                Datei_Vorlage(Anzahl_Druckvorlagen) = VB_Version.VorlagenPfad & "\Vorlage_Deckblatt_Bericht.lst"
                Datei_Aktiv(Anzahl_Druckvorlagen) = True
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Anhang_Bericht)
                'Startseite im Bericht festlegen
                Datei_Seitennummer(Anzahl_Druckvorlagen) = CStr(Anzahl_Seiten)
                ListLabel.Variables.Add("PageSettings.StartNumber", Anzahl_Seiten)
                Print_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), Datei_Ausgabe(Anzahl_Druckvorlagen))
                Export_PDF_Vorlage(Datei_Vorlage(Anzahl_Druckvorlagen), PDF_Ausgabe(Anzahl_Druckvorlagen))
                Datei_Seitenzahl(Anzahl_Druckvorlagen) = CStr(Print_Seitenzahl(Datei_Ausgabe(Anzahl_Druckvorlagen)))
                Anzahl_Seiten = CInt(Anzahl_Seiten + CDbl(Datei_Seitenzahl(Anzahl_Druckvorlagen)))
                ' The second slot holds only a PDF. Its page count is never read, so Anzahl_Seiten
                ' does not include the attached document's pages.
                Anzahl_Druckvorlagen += 1
                PDF_Ausgabe(Anzahl_Druckvorlagen) = VB_Version.TempPfad & "\Druck_Bericht_" & VB_Version.Bildnummer & ".pdf"
                ' An empty .ll name marks this slot as PDF-only. The preview merge below skips it,
                ' so the attached report appears only in the merged PDF output.
                Datei_Ausgabe(Anzahl_Druckvorlagen) = ""
                ' The stored report file name is appended directly to TempPfad with ".pdf", with
                ' no separator inserted. The copy overwrites any earlier file of the same name
                ' from a run with the same Bildnummer.
                File.Copy(VB_Version.TempPfad & VB_Allgemein.Bericht_Datei & ".pdf", PDF_Ausgabe(Anzahl_Druckvorlagen), True)
                Datei_Aktiv(Anzahl_Druckvorlagen) = False
                Datei_Bezeichnung(Anzahl_Druckvorlagen) = MySprache(My.Settings.Beschriftung_Bericht)
            End If
            Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_14)
            ' Now every section's start page is known, so the reserved slot 1 is filled with the
            ' table of contents. It is rendered with the separate Inhaltsverzeichnis methods,
            ' which can read the labels and start pages collected above.
            Datei_Ausgabe(1) = VB_Version.TempPfad & "\Druck_Inhaltsverzeichnis_" & VB_Version.Bildnummer & ".ll"
            PDF_Ausgabe(1) = VB_Version.TempPfad & "\Druck_Inhaltsverzeichnis_" & VB_Version.Bildnummer & ".pdf"
            Datei_Vorlage(1) = VB_Version.VorlagenPfad & "\Vorlage_Inhaltsverzeichnis.lst"
            Datei_Aktiv(1) = True
            Datei_Bezeichnung(1) = MySprache(My.Settings.Beschriftung_Inhaltsverzeichnis)
            'Startseite festlegen
            ListLabel.Variables.Add("PageSettings.StartNumber", 1)
            ' The table of contents always starts at page 1, directly after the cover at page 0.
            ' This matches the single page reserved when the counter was advanced after the cover.
            Datei_Seitennummer(1) = CStr(1)
            Print_Inhaltsverzeichnis(Datei_Vorlage(1), Datei_Ausgabe(1))
            Export_PDF_Inhaltsverzeichnis(Datei_Vorlage(1), PDF_Ausgabe(1))
            'Ausdruck erzeugen
            Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_15)
            Dim vorschau As PreviewFile
            Dim startinfo As ProcessStartInfo
            ' Two output paths. With Ausgabe_nicht_als_PDF set, the .ll files are merged into one
            ' List & Label preview and opened. Otherwise the per-section PDFs are joined into one
            ' PDF shown in Form_PDF.
            If VB_Version.Ausgabe_nicht_als_PDF = True Then
                ' The cover's .ll file is opened as the base preview (False here, as opposed to
                ' creating a new file), and every other slot from 1 up is appended in slot order.
                ' The table of contents therefore follows the cover directly.
                vorschau = New PreviewFile(Datei_Ausgabe(0), False)
                For I = 1 To Anzahl_Druckvorlagen
                    ' Slots with an empty .ll name, namely the attached external report, are left
                    ' out of the preview.
                    If Datei_Ausgabe(I) <> "" Then vorschau.Append(Datei_Ausgabe(I))
                Next

                vorschau.Dispose()
                vorschau.Close()
                PreviewControl.Visible = False
                ' The merged .ll file is opened through the shell, so the program registered for
                ' that extension displays it in a normal window.
                startinfo = New ProcessStartInfo(Datei_Ausgabe(0))
                startinfo.WindowStyle = ProcessWindowStyle.Normal
                Process.Start(startinfo)
            Else
                PreviewControl.Visible = False
                ' CPDF builds a new PDF in memory. Errors go to PDFError, and the document info
                ' and viewer preference are set so the viewer can show the document title.
                Dim Stapeldruck As New CPDF
                Stapeldruck.SetLicenseKey("YOUR_PDF_LICENSE_KEY")
                Stapeldruck.SetOnErrorProc(AddressOf PDFError)
                Stapeldruck.CreateNewPDFA(Nothing)
                Stapeldruck.SetDocInfoA(CPDF.TDocumentInfo.diCreator, "Psi-Therm Projekt")
                Stapeldruck.SetDocInfoA(CPDF.TDocumentInfo.diSubject, "Zusammenstellung Wärmebrücken")
                Stapeldruck.SetDocInfoA(CPDF.TDocumentInfo.diTitle, "Zusammenstellung Wärmebrücken")
                Stapeldruck.SetDocInfoA(CPDF.TDocumentInfo.diAuthor, "Beispielsoftware")
                Stapeldruck.SetViewerPreferences(CPDF.TViewerPreference.vpDisplayDocTitle, CPDF.TViewPrefAddVal.avNone)
                ' Pages are imported as pages, as set by ifImportAsPage. Each source PDF is
                ' appended after the pages already in the new document.
                Stapeldruck.SetImportFlags(CPDF.TImportFlags.ifImportAsPage)
                ' Slots are joined in index order 0, 1, 2 … so the order is cover, table of
                ' contents, then sections. This matches the page numbers stored earlier. Every
                ' slot up to Anzahl_Druckvorlagen needs a PDF here, including the PDF-only report
                ' slot.
                For I = 0 To Anzahl_Druckvorlagen
                    Stapeldruck.OpenImportFileA(PDF_Ausgabe(I), CPDF.TPwdType.ptOpen, "")
                    ' K is reused here as the page count before the import. The new file's first
                    ' page lands at K + 1, and the bookmark labelled with Datei_Bezeichnung points
                    ' there. Example: with a one-page cover and a one-page table of contents, K =
                    ' 2 when slot 2 is imported, so its bookmark targets page 3.
                    K = Stapeldruck.GetPageCount()
                    Stapeldruck.ImportPDFFile(K + 1, 1.0, 1.0)
                    Stapeldruck.AddBookmarkA(Datei_Bezeichnung(I), -1, K + 1, True)
                    Stapeldruck.CloseImportFile()
                Next I
                ' The merged document is written to a new Ausgabe file in the temp folder only if
                ' a document is open. If the output file cannot be opened, the method returns at
                ' once and neither the viewer nor the later Timer2.Start runs.
                If Stapeldruck.HaveOpenDoc() = True Then
                    Dim Ausgabe_PDF As String
                    Ausgabe_PDF = VB_Version.TempPfad & "\Ausgabe_" & VB_Version.Bildnummer & ".pdf"
                    If Stapeldruck.OpenOutputFileA(Ausgabe_PDF) = False Then
                        Exit Sub
                    End If
                    ' CloseFile writes the document to the output file. Only when it succeeds is
                    ' the result shown in the modal Form_PDF dialog; Timer2 is started before the
                    ' dialog opens.
                    If Stapeldruck.CloseFile() = True Then
                        Timer2.Start()
                        Dim D As Form_PDF = New Form_PDF(Ausgabe_PDF)
                        D.ShowDialog()
                    End If
                End If
            End If
            ' Timer2 is started after both output paths, and also in the Catch below, so an error
            ' follows the same path after the message.
            Timer2.Start()
        Catch ex As Exception
            ' Any failure in any step, whether a missing template, a failed render or a failed
            ' file copy, stops the rest of the run. The message box shows the exception text
            ' directly followed by its stack trace.
            MsgBox(ex.Message & ex.StackTrace)
            Timer2.Start()
        End Try

    End Sub

End Class
End Namespace
