' Registers named values from the program's shared data as List & Label report variables
' (combit.Reporting) and wires menu entries that open report templates for design or export. Each
' registration method reads from VB_Allgemein, VB_Randbedingungen or VB_Version and adds key/value
' pairs to ListLabel.Variables under dotted names that the .lst templates refer to. The menu
' handlers set the form-level Design flag to True and then pass Design_Vorlage,
' Design_Inhaltsverzeichnis or Export_Vorlage a template path built from VB_Version.VorlagenPfad
' plus a fixed file name. Every registration method catches its own exceptions and shows them in a
' message box without rethrowing. The variables registered before the failing line stay
' registered, and the ones after it are skipped. ListLabel_Projektadressen_anmelden and
' ListLabel_PsiTherm_anmelden both register "ProjectSite.Name", and both give it the same value in
' demo and in normal mode.
Imports combit.Reporting

Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

#Region "Felder an Listlabel anmelden"

    '*******************************************************************************************************************
    ' Prozedur:   ListLabel_Firmendaten_anmelden
    ' Aufgabe:    Firmendaten für listlabel bereitstellen
    '*******************************************************************************************************************
    Private Sub ListLabel_Firmendaten_anmelden()
        ' The whole block is wrapped so that a failing property read or Add call shows a message
        ' and returns instead of ending the print path. Company variables added before the failure
        ' remain in ListLabel.Variables, and the later ones are missing.
        Try
            ' Templates bind their fields to these exact strings, so renaming a key such as
            ' "Firmendaten.Name_1" breaks every .lst template that uses it, even though the code
            ' here still compiles.
            With ListLabel
                .Variables.Add("Firmendaten.Name_1", VB_Allgemein.Firmendaten.Name_1)
                .Variables.Add("Firmendaten.Name_2", VB_Allgemein.Firmendaten.Name_2)
                .Variables.Add("Firmendaten.Strasse", VB_Allgemein.Firmendaten.Strasse)
                .Variables.Add("Firmendaten.PLZ", VB_Allgemein.Firmendaten.PLZ)
                .Variables.Add("Firmendaten.Ort", VB_Allgemein.Firmendaten.Ort)
                .Variables.Add("Firmendaten.Telefon", VB_Allgemein.Firmendaten.Telefon)
                .Variables.Add("Firmendaten.Fax", VB_Allgemein.Firmendaten.Fax)
                .Variables.Add("Firmendaten.Email", VB_Allgemein.Firmendaten.Email)
                ' The dena and Bafa entries are passed through unchanged like the address fields,
                ' and no formatting or empty check is applied to any company value.
                .Variables.Add("Firmendaten.dena", VB_Allgemein.Firmendaten.dena)
                .Variables.Add("Firmendaten.Bafa", VB_Allgemein.Firmendaten.Bafa)
            End With
        Catch ex As Exception
            ' Message and stack trace are concatenated with no separator, so the trace text starts
            ' directly after the last character of the message.
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   ListLabel_Vorbemerkung_anmelden
    ' Aufgabe:    Vorbemerkung für listlabel bereitstellen
    '*******************************************************************************************************************
    Private Sub ListLabel_Vorbemerkung_anmelden()
        Try
            With ListLabel
                ' The preliminary-remark text is always registered, whether or not a report PDF
                ' exists.
                .Variables.Add("Vorbemerkung.Text", VB_Allgemein.Vorbemerkung)
                ' "Bericht" is registered in every branch, so templates can always reference it.
                ' It holds a full PDF path only when a file name is set and the file exists, and
                ' otherwise it holds an empty string.
                If Not VB_Allgemein.Bericht_Datei = "" Then
                    ' No separator is inserted between the parts. For example, a TempPfad of
                    ' "C:\Temp\" and a Bericht_Datei of "B1" give "C:\Temp\B1.pdf", so TempPfad
                    ' must already end with a separator for the check to find the file.
                    If System.IO.File.Exists(VB_Version.TempPfad & VB_Allgemein.Bericht_Datei & ".pdf") Then
                        .Variables.Add("Bericht", VB_Version.TempPfad & VB_Allgemein.Bericht_Datei & ".pdf")
                    Else
                        ' The name is set but the PDF is absent, so templates receive an empty
                        ' string exactly as if no report name were set.
                        .Variables.Add("Bericht", "")
                    End If
                Else
                    .Variables.Add("Bericht", "")
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   ListLabel_Projektadressen_anmelden
    ' Aufgabe:    Projektadressen für listlabel bereitstellen
    '*******************************************************************************************************************
    Private Sub ListLabel_Projektadressen_anmelden()
        Try
            With ListLabel
                ' In demo mode only the three project-name fields are replaced by the banner text,
                ' and all address and date fields below still carry the real project data.
                If VB_Version.Demo Then
                    .Variables.Add("Bauvorhaben.Bezeichnung", "DEMOVERSION - DEMOVERSION - DEMOVERSION")
                    .Variables.Add("ProjectSite.Name", "DEMOVERSION - DEMOVERSION - DEMOVERSION")
                    .Variables.Add("Bauvorhaben.Bauvorhaben", "DEMOVERSION - DEMOVERSION - DEMOVERSION")
                Else
                    .Variables.Add("Bauvorhaben.Bezeichnung", VB_Allgemein.Projektadressen.Bezeichnung)
                    .Variables.Add("ProjectSite.Name", VB_Allgemein.Projektadressen.Bezeichnung)
                    .Variables.Add("Bauvorhaben.Bauvorhaben", VB_Allgemein.Projektadressen.Bauvorhaben)
                End If
                ' From here on, every variable is registered identically in demo and in normal
                ' mode.
                .Variables.Add("Bauvorhaben.Kurzbezeichnung", VB_Allgemein.Projektadressen.Kurzbezeichnung)
                .Variables.Add("Bauvorhaben.Bearbeiter", VB_Allgemein.Projektadressen.Bearbeiter)
                .Variables.Add("Bauvorhaben.ProjektNr", VB_Allgemein.Projektadressen.ProjektNr)
                ' The creation and edit dates are passed as stored, unlike the KFW issue date
                ' further down, which is formatted to a short-date string first.
                .Variables.Add("Bauvorhaben.Datum_Erstellt", VB_Allgemein.Projektadressen.Datum_Erstellt)
                .Variables.Add("Bauvorhaben.Datum_Bearbeitet", VB_Allgemein.Projektadressen.Datum_Bearbeitet)

                ' Building-object location fields, taken one-to-one from the Objekt_* members of
                ' Projektadressen.
                .Variables.Add("Objekt.Strasse", VB_Allgemein.Projektadressen.Objekt_Strasse)
                .Variables.Add("Objekt.PLZ", VB_Allgemein.Projektadressen.Objekt_PLZ)
                .Variables.Add("Objekt.Ort", VB_Allgemein.Projektadressen.Objekt_Ort)
                .Variables.Add("Objekt.Gemarkung", VB_Allgemein.Projektadressen.Objekt_Gemarkung)
                .Variables.Add("Objekt.Flurstueck", VB_Allgemein.Projektadressen.Objekt_Flurstueck)
                .Variables.Add("Objekt.Gebaeudeteil", VB_Allgemein.Projektadressen.Objekt_Gebaeudeteil)
                .Variables.Add("Objekt.Bemerkung", VB_Allgemein.Projektadressen.Objekt_Bemerkung)

                ' Owner contact block. The same nine fields (names, street, postcode, city, phone,
                ' fax, mobile, email) repeat for the architect and for both specialist planners.
                .Variables.Add("Eigentuemer.Name_1", VB_Allgemein.Projektadressen.Eigentuemer_Name_1)
                .Variables.Add("Eigentuemer.Name_2", VB_Allgemein.Projektadressen.Eigentuemer_Name_2)
                .Variables.Add("Eigentuemer.Strasse", VB_Allgemein.Projektadressen.Eigentuemer_Strasse)
                .Variables.Add("Eigentuemer.PLZ", VB_Allgemein.Projektadressen.Eigentuemer_PLZ)
                .Variables.Add("Eigentuemer.Ort", VB_Allgemein.Projektadressen.Eigentuemer_Ort)
                .Variables.Add("Eigentuemer.Telefon", VB_Allgemein.Projektadressen.Eigentuemer_Telefon)
                .Variables.Add("Eigentuemer.Fax", VB_Allgemein.Projektadressen.Eigentuemer_Fax)
                .Variables.Add("Eigentuemer.Handy", VB_Allgemein.Projektadressen.Eigentuemer_Handy)
                .Variables.Add("Eigentuemer.Email", VB_Allgemein.Projektadressen.Eigentuemer_Email)

                ' Architect contact block with the same field layout as the owner block.
                .Variables.Add("Architekt.Name_1", VB_Allgemein.Projektadressen.Architekt_Name_1)
                .Variables.Add("Architekt.Name_2", VB_Allgemein.Projektadressen.Architekt_Name_2)
                .Variables.Add("Architekt.Strasse", VB_Allgemein.Projektadressen.Architekt_Strasse)
                .Variables.Add("Architekt.PLZ", VB_Allgemein.Projektadressen.Architekt_PLZ)
                .Variables.Add("Architekt.Ort", VB_Allgemein.Projektadressen.Architekt_Ort)
                .Variables.Add("Architekt.Telefon", VB_Allgemein.Projektadressen.Architekt_Telefon)
                .Variables.Add("Architekt.Fax", VB_Allgemein.Projektadressen.Architekt_Fax)
                .Variables.Add("Architekt.Handy", VB_Allgemein.Projektadressen.Architekt_Handy)
                .Variables.Add("Architekt.Email", VB_Allgemein.Projektadressen.Architekt_Email)

                ' The specialist planner blocks additionally carry a Bezeichnung, and there are
                ' exactly two of them, numbered 1 and 2 in both the variable name and the source
                ' member.
                .Variables.Add("Fachplaner_1.Bezeichnung", VB_Allgemein.Projektadressen.Fachplaner_1_Bezeichnung)
                .Variables.Add("Fachplaner_1.Name_1", VB_Allgemein.Projektadressen.Fachplaner_1_Name_1)
                .Variables.Add("Fachplaner_1.Name_2", VB_Allgemein.Projektadressen.Fachplaner_1_Name_2)
                .Variables.Add("Fachplaner_1.Strasse", VB_Allgemein.Projektadressen.Fachplaner_1_Strasse)
                .Variables.Add("Fachplaner_1.PLZ", VB_Allgemein.Projektadressen.Fachplaner_1_PLZ)
                .Variables.Add("Fachplaner_1.Ort", VB_Allgemein.Projektadressen.Fachplaner_1_Ort)
                .Variables.Add("Fachplaner_1.Telefon", VB_Allgemein.Projektadressen.Fachplaner_1_Telefon)
                .Variables.Add("Fachplaner_1.Fax", VB_Allgemein.Projektadressen.Fachplaner_1_Fax)
                .Variables.Add("Fachplaner_1.Handy", VB_Allgemein.Projektadressen.Fachplaner_1_Handy)
                .Variables.Add("Fachplaner_1.Email", VB_Allgemein.Projektadressen.Fachplaner_1_Email)

                ' Second specialist planner block, which has the same eleven-field layout as the
                ' first.
                .Variables.Add("Fachplaner_2.Bezeichnung", VB_Allgemein.Projektadressen.Fachplaner_2_Bezeichnung)
                .Variables.Add("Fachplaner_2.Name_1", VB_Allgemein.Projektadressen.Fachplaner_2_Name_1)
                .Variables.Add("Fachplaner_2.Name_2", VB_Allgemein.Projektadressen.Fachplaner_2_Name_2)
                .Variables.Add("Fachplaner_2.Strasse", VB_Allgemein.Projektadressen.Fachplaner_2_Strasse)
                .Variables.Add("Fachplaner_2.PLZ", VB_Allgemein.Projektadressen.Fachplaner_2_PLZ)
                .Variables.Add("Fachplaner_2.Ort", VB_Allgemein.Projektadressen.Fachplaner_2_Ort)
                .Variables.Add("Fachplaner_2.Telefon", VB_Allgemein.Projektadressen.Fachplaner_2_Telefon)
                .Variables.Add("Fachplaner_2.Fax", VB_Allgemein.Projektadressen.Fachplaner_2_Fax)
                .Variables.Add("Fachplaner_2.Handy", VB_Allgemein.Projektadressen.Fachplaner_2_Handy)
                .Variables.Add("Fachplaner_2.Email", VB_Allgemein.Projektadressen.Fachplaner_2_Email)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   ListLabel_Randbedingungen_anmelden
    ' Aufgabe:    Randbedingungen für listlabel bereitstellen
    '*******************************************************************************************************************
    Private Sub ListLabel_Randbedingungen_anmelden()
        Try
            With ListLabel
                ' Boundary-condition values are read from VB_Randbedingungen rather than
                ' VB_Allgemein.
                .Variables.Add("Randbedingungen.Ausdruck_Was", VB_Randbedingungen.Ausdruck_Was)
                .Variables.Add("Randbedingungen.Ausdruck_Wie", VB_Randbedingungen.Ausdruck_Wie)
                .Variables.Add("Randbedingungen.Umfassungsflaeche", VB_Randbedingungen.Umfassungsflaeche)
                ' Index 0 of both thermal-bridge arrays feeds the unprefixed base variables, and
                ' indices 1 to 4 feed "Variante-1" to "Variante-4". Both arrays therefore need at
                ' least five elements. Otherwise the exception is caught here, and none of the
                ' later variant or KFW variables are registered.
                .Variables.Add("Randbedingungen.Waermebrueckenzuschlag-Verlust", VB_Randbedingungen.Waermebrueckenzuschlag_Variante(0))
                .Variables.Add("Randbedingungen.Waermebrueckenzuschlag-Delta", VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(0))
                ' The active flag and the variant count are registered as they are, while all four
                ' variant slots below are registered regardless of how many variants are counted.
                .Variables.Add("Randbedingungen.Varianten-Aktiv", VB_Randbedingungen.Varianten_Aktiv)
                .Variables.Add("Randbedingungen.Varianten-Anzahl", VB_Randbedingungen.Varianten_Anzahl)
                .Variables.Add("Randbedingungen.Variante-1-Waermebrueckenzuschlag-Verlust", VB_Randbedingungen.Waermebrueckenzuschlag_Variante(1))
                .Variables.Add("Randbedingungen.Variante-1-Waermebrueckenzuschlag-Delta", VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(1))
                .Variables.Add("Randbedingungen.Variante-2-Waermebrueckenzuschlag-Verlust", VB_Randbedingungen.Waermebrueckenzuschlag_Variante(2))
                .Variables.Add("Randbedingungen.Variante-2-Waermebrueckenzuschlag-Delta", VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(2))
                .Variables.Add("Randbedingungen.Variante-3-Waermebrueckenzuschlag-Verlust", VB_Randbedingungen.Waermebrueckenzuschlag_Variante(3))
                .Variables.Add("Randbedingungen.Variante-3-Waermebrueckenzuschlag-Delta", VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(3))
                .Variables.Add("Randbedingungen.Variante-4-Waermebrueckenzuschlag-Verlust", VB_Randbedingungen.Waermebrueckenzuschlag_Variante(4))
                .Variables.Add("Randbedingungen.Variante-4-Waermebrueckenzuschlag-Delta", VB_Randbedingungen.Waermebrueckenzuschlag_Delta_Variante(4))
                ' The KFW expert and building fields keep street and house number as separate
                ' variables, unlike the project addresses, which have a single street field.
                .Variables.Add("Randbedingungen.KFW.Sachverstaendiger_Name", VB_Randbedingungen.KFW_Sachverstaendiger_Name)
                .Variables.Add("Randbedingungen.KFW.Sachverstaendiger_Strasse", VB_Randbedingungen.KFW_Sachverstaendiger_Strasse)
                .Variables.Add("Randbedingungen.KFW.Sachverstaendiger_Strasse_Nr", VB_Randbedingungen.KFW_Sachverstaendiger_Strasse_Nr)
                .Variables.Add("Randbedingungen.KFW.Sachverstaendiger_PLZ", VB_Randbedingungen.KFW_Sachverstaendiger_PLZ)
                .Variables.Add("Randbedingungen.KFW.Sachverstaendiger_Ort", VB_Randbedingungen.KFW_Sachverstaendiger_Ort)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_Objekt", VB_Randbedingungen.KFW_Bauvorhaben_Objekt)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_Baujahr", VB_Randbedingungen.KFW_Bauvorhaben_Baujahr)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_Strasse", VB_Randbedingungen.KFW_Bauvorhaben_Strasse)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_Strasse_Nr", VB_Randbedingungen.KFW_Bauvorhaben_Strasse_Nr)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_PLZ", VB_Randbedingungen.KFW_Bauvorhaben_PLZ)
                .Variables.Add("Randbedingungen.KFW.Bauvorhaben_Ort", VB_Randbedingungen.KFW_Bauvorhaben_Ort)
                ' Only this value is converted before registration. FormatDateTime with ShortDate
                ' turns the stored date into a string in the current culture's short-date pattern,
                ' so the printed form depends on the machine's regional settings.
                .Variables.Add("Randbedingungen.KFW.Ausstellungsdatum", FormatDateTime(VB_Randbedingungen.KFW_Ausstellungsdatum, DateFormat.ShortDate))
                .Variables.Add("Randbedingungen.KFW.Energieeffizienzstufe", VB_Randbedingungen.KFW_Energieeffizienzstufe)
                .Variables.Add("Randbedingungen.KFW.Basis", VB_Randbedingungen.KFW_Basis)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   ListLabel_PsiTherm_anmelden
    ' Aufgabe:    PsiTherm für listlabel bereitstellen
    '*******************************************************************************************************************
    Private Sub ListLabel_PsiTherm_anmelden()
        Try
            With ListLabel
                ' Licensee name and page-unit text are registered as empty strings, so templates
                ' referencing them resolve without error and print nothing.
                .Variables.Add("Licensee.Name", "")
                .Variables.Add("PageSettings.PageUnitText", "")

                ' Demo mode uses the same banner text for the project name as
                ' ListLabel_Projektadressen_anmelden, and it also masks the office line.
                If VB_Version.Demo Then
                    .Variables.Add("ProjectSite.Name", "DEMOVERSION - DEMOVERSION - DEMOVERSION")
                    .Variables.Add("ProjectSite.OfficeLine", "DEMOVERSION - DEMOVERSION - DEMOVERSION")
                Else
                    .Variables.Add("ProjectSite.Name", VB_Allgemein.Projektadressen.Bezeichnung)
                    ' A non-empty VB_Version.Fusszeile overrides the company office line, and only
                    ' an empty footer falls back to Firmendaten.Buerozeile.
                    If VB_Version.Fusszeile = "" Then
                        .Variables.Add("ProjectSite.OfficeLine", VB_Allgemein.Firmendaten.Buerozeile)
                    Else
                        .Variables.Add("ProjectSite.OfficeLine", VB_Version.Fusszeile)
                    End If

                End If
                ' Both special-edition flags are fixed to False, while a logo image from the
                ' project resources is still registered under PictureLogo.
                .Variables.Add("SpecialEditionInfo.IsSpecialEdition", False)
                .Variables.Add("SpecialEditionInfo.PictureLogo", My.Resources.hintergrund_blau)
                .Variables.Add("SpecialEditionInfo.WithLogo", False)

            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Ausdruck"
    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Kopf_Fusszeile_0_Click, HANDLES Menu_Vorlage_Kopf_Fusszeile_0
    '             Design Kopf-Fusszeil
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Kopf_Fusszeile_0_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Kopf_Fusszeile_0.Click
        ' Every handler in this region sets Design to True before handing over, including the
        ' export handlers further down.
        Design = True
        ' VorlagenPfad is joined with an explicit backslash, so unlike TempPfad it is expected
        ' without a trailing separator. Header/footer variant 0 uses the unnumbered template file.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Kopf_Fusszeile.lst")
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Kopf_Fusszeile_1_Click, HANDLES Menu_Vorlage_Kopf_Fusszeile_1
    '             Design Kopf-Fusszeil
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Kopf_Fusszeile_1_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Kopf_Fusszeile_1.Click
        Design = True
        ' Header/footer variant 1 opens its own numbered template file.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Kopf_Fusszeile_1.lst")
    End Sub
    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Deckblatt_Click, HANDLES Menu_Vorlage_Deckblatt
    '             Design Deckblatt
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Deckblatt_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Deckblatt.Click
        Design = True
        ' The cover template depends on the manufacturer number. Numbers 11 to 16 open the
        ' standard cover, and 17, 18 or 19 open the GWN cover. Any other number opens nothing,
        ' although Design has already been set to True.
        Select Case VB_Version.HerstellerNummer
            Case 11 To 16
                Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Deckblatt.lst")
            Case 17, 18, 19     ' GWN
                Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Deckblatt_GWN.lst")
        End Select
    End Sub
    ''' <summary>
    ''' Header/footer variant 2, which follows the same pattern as variants 0 and 1.
    ''' </summary>
    Private Sub Menu_Vorlage_Kopf_Fusszeile_2_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Kopf_Fusszeile_2.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Kopf_Fusszeile_2.lst")
    End Sub
    ''' <summary>
    ''' Export handlers pass the template path, a name string and a semicolon-separated list of
    ''' allowed export formats, here RTF, PDF, XLS, XPS and JPEG. The cover export always uses the
    ''' standard cover template, whatever the manufacturer number is.
    ''' </summary>
    Private Sub Menu_Export_Deckblatt_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Deckblatt.Click
        Design = True
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Deckblatt.lst", "Deckblatt", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub


    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Deckblatt_Bericht_Click, HANDLES Menu_Vorlage_Deckblatt_Bericht
    '             Design Deckblatt
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Deckblatt_Bericht_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Deckblatt_Bericht.Click
        Design = True
        ' The report cover page has its own template, separate from the standard and GWN covers.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Deckblatt_Bericht.lst")
    End Sub


    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Inhaltsverzeichnis_Click, HANDLES Menu_Vorlage_Inhaltsverzeichnis
    '             Design Inhaltsverzeichnis
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Inhaltsverzeichnis_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Inhaltsverzeichnis.Click
        Design = True
        ' The table of contents goes through Design_Inhaltsverzeichnis instead of Design_Vorlage,
        ' even though its path is built the same way.
        Design_Inhaltsverzeichnis(VB_Version.VorlagenPfad & "\" & "Vorlage_Inhaltsverzeichnis.lst")
    End Sub


    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Vorbemerkung_Click, HANDLES Menu_Vorlage_Vorbemerkung
    '             Design Vorbemerkung
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Vorbemerkung_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Vorbemerkung.Click
        Design = True
        ' The preliminary-remark template is the one whose fields come from
        ' ListLabel_Vorbemerkung_anmelden, including the "Bericht" path.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Vorbemerkung.lst")
    End Sub
    Private Sub Menu_Export_Vorbemerkung_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Vorbemerkung.Click
        Design = True
        ' Exports the preliminary-remark template with the same format list as the other exports.
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Vorbemerkung.lst", "Vorbemerkung", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub


    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Projektdaten_Click, HANDLES Menu_Vorlage_Projektdaten
    '             Design Projektdaten
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Projektdaten_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Projektdaten.Click
        Design = True
        ' Opens the project-data template, whose fields are filled mainly by the project-address
        ' variables.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Projektdaten.lst")
    End Sub
    Private Sub Menu_Export_Projektdaten_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Projektdaten.Click
        Design = True
        ' Exports the project-data template under the name "Projektdaten".
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Projektdaten.lst", "Projektdaten", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub

    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Berechnungen_Click, HANDLES Menu_Vorlage_Berechnungen
    '             Design Berechnungen
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Berechnungen_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Berechnungen.Click
        Design = True
        ' Opens the calculations template for design.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Berechnungen.lst")
    End Sub
    Private Sub Menu_Export_Berechnungen_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Berechnungen.Click
        Design = True
        ' Exports the calculations template under the name "Berechnungen".
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Berechnungen.lst", "Berechnungen", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub
    Private Sub Menu_Vorlage_Bericht_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Bericht.Click
        Design = True
        ' Opens the report template for design.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Bericht.lst")
    End Sub
    Private Sub Menu_Export_Bericht_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Bericht.Click
        Design = True
        ' Uses the same report template file as Menu_Vorlage_Bericht_Click, with "Vorbemerkung" as
        ' the name argument.
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Bericht.lst", "Vorbemerkung", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub


    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Uebersicht_Psi_Click, HANDLES Menu_Vorlage_Uebersicht_Psi
    '             Design Psi-Übersicht
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Uebersicht_Psi_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Uebersicht_Psi.Click
        Design = True
        ' The Psi overview menu entry maps to the thermal-bridge Psi template file.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_Psi.lst")
    End Sub
    Private Sub Menu_Export_Uebersicht_Psi_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Uebersicht_Psi.Click
        Design = True
        ' The Psi overview export and the f overview export both pass "Bauteile" as the name, and
        ' they differ only in their template file.
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_Psi.lst", "Bauteile", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub
    Private Sub Menu_Vorlage_PsiTherm_Psi_Varianten_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_Psi_Varianten.Click
        Design = True
        ' The Psi variants template has a design entry but no matching export handler.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Varianten_Psi.lst")
    End Sub
    '*******************************************************************************************************************
    ' Prozedur:   Menu_Vorlage_Uebersicht_f_Click, HANDLES Menu_Vorlage_Uebersicht_f
    '             Design f-Übersicht
    '*******************************************************************************************************************
    Private Sub Menu_Vorlage_Uebersicht_f_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Uebersicht_f.Click
        Design = True
        ' The f overview menu entry maps to the thermal-bridge f template file.
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_f.lst")
    End Sub
    Private Sub Menu_Export_Uebersicht_f_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Export_Uebersicht_f.Click
        Design = True
        ' Exports the f overview with the same name and format list as the Psi export.
        Export_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_f.lst", "Bauteile", "RTF;PDF;XLS;XPS;PICTURE_JPEG")
    End Sub

    ''' <summary>
    ''' The two GWN appendix templates (A and C) are design-only entries and are not gated by the
    ''' manufacturer number, unlike the cover selection above.
    ''' </summary>
    Private Sub Menu_Vorlage_Uebersicht_GWN_Anh_A_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Uebersicht_GWN_Anh_A.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_GWN_Anh_A.lst")
    End Sub
    Private Sub Menu_Vorlage_Uebersicht_GWN_Anh_C_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Uebersicht_GWN_Anh_C.Click
        ' Appendix C opens its own template file, built with the same path pattern.
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\" & "Vorlage_Waermebruecken_GWN_Anh_C.lst")
    End Sub
#End Region

End Class
End Namespace
