' Writes every value of the component catalogue dialog into a key-value data file named
' BauteilDaten.dat inside the given directory, through one Modul_INI instance, and saves the
' rich-text conditions to BauteilDaten.rtf beside it. Text fields go out unchanged. Numeric fields
' are parsed with CSng, and most measured values are stored multiplied by 1000; check boxes are
' stored as integers and the Phi table is written row by row. The sections are Allgemein, Bauteil,
' Variable-1 to Variable-4, UWert-1, UWert-2 and Phi, and the string Variable carries the current
' section name through the four variable blocks. The writes run strictly in sequence with no error
' handling, so the first field that fails to convert stops the sub and nothing after it is
' written.
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinTabControl
Imports combit
Imports DevComponents.DotNetBar.SuperGrid

Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    '====================================================================================================
    'Daten speichern
    '====================================================================================================
    Sub Daten_Speichern(ByVal Verzeichnis As String)
        'INI-Klasse deklarieren
        Dim ProjektINI As Modul_INI = New Modul_INI(Verzeichnis & "\BauteilDaten.dat")

        ' Holds the section name for the four variable blocks. Each block sets it first, so every
        ' Write in that block lands under Variable-1, Variable-2, Variable-3 or Variable-4. Moving
        ' a block above its assignment would file its keys under the previous variable's section.
        Dim Variable As String

        '------------------------------------------------------------------------------------------------
        'Allgemein'
        '------------------------------------------------------------------------------------------------
        'Anzahl der Variablen
        ProjektINI.Write("Allgemein", "AnzahlVariablen", CSng(Text_Anzahl_Variablen.Text).ToString)

        'Gruppendaten
        ProjektINI.Write("Allgemein", "Bauteilname-1", CSng(Text_Gruppe_Nummer.Text).ToString)
        ' The group number above goes through CSng before it is written, so it must be numeric in
        ' the current culture. It is also normalised, so "007" is stored as "7". An empty or
        ' non-numeric box raises InvalidCastException. The group name here is written exactly as
        ' typed.
        ProjektINI.Write("Allgemein", "Bauteilname-2", Text_Gruppe_Name.Text)

        'Bauteildaten
        ProjektINI.Write("Allgemein", "Bauteilname-3", Text_Bauteil_Nummer.Text)
        ' Unlike the group number, the component number above is written as raw text with no CSng,
        ' so leading zeros or letters are kept. The conditions box after this line is not stored
        ' as a key in the data file. RichTextBox.SaveFile writes it as a separate RTF file in the
        ' same directory and replaces any earlier file of that name.
        ProjektINI.Write("Allgemein", "Bauteilname-4", Text_Bauteil_Name.Text)

        'Bedingungen
        RichTextBox_Bedingungen.SaveFile(Verzeichnis & "\BauteilDaten.rtf")

        '------------------------------------------------------------------------------------------------
        'Bauteil'
        '------------------------------------------------------------------------------------------------

        'Bauteilbezeichnungen
        ProjektINI.Write("Bauteil", "Name-1", Text_Bauteil_Bezeichnung_1.Text)
        ' The eight layer designations are stored as typed, one key per row numbered 1 to 8. The
        ' numeric lists that follow use the same numbering, so Name-n, Dicke-n, Dichte-n and
        ' Lambda-n belong to the same row n.
        ProjektINI.Write("Bauteil", "Name-2", Text_Bauteil_Bezeichnung_2.Text)
        ProjektINI.Write("Bauteil", "Name-3", Text_Bauteil_Bezeichnung_3.Text)
        ProjektINI.Write("Bauteil", "Name-4", Text_Bauteil_Bezeichnung_4.Text)
        ProjektINI.Write("Bauteil", "Name-5", Text_Bauteil_Bezeichnung_5.Text)
        ProjektINI.Write("Bauteil", "Name-6", Text_Bauteil_Bezeichnung_6.Text)
        ProjektINI.Write("Bauteil", "Name-7", Text_Bauteil_Bezeichnung_7.Text)
        ' Nothing ties these names to AnzahlVariablen. All eight keys are written on every save,
        ' even when a box is empty.
        ProjektINI.Write("Bauteil", "Name-8", Text_Bauteil_Bezeichnung_8.Text)

        'Bauteildicke
        ProjektINI.Write("Bauteil", "Dicke-1", (CSng(Text_Bauteil_Dicke_1.Text) * 1000).ToString)
        ' Thickness values, including the first one above, are parsed with CSng in the current
        ' culture and stored as text multiplied by 1000. Example: with a German culture "0,25"
        ' parses to 0.25, and 0.25 * 1000 gives 250, which is written as "250". The product is a
        ' Single, so a result with a fraction keeps the culture's decimal separator: "0,0005" is
        ' written as "0,5".
        ProjektINI.Write("Bauteil", "Dicke-2", (CSng(Text_Bauteil_Dicke_2.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dicke-3", (CSng(Text_Bauteil_Dicke_3.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dicke-4", (CSng(Text_Bauteil_Dicke_4.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dicke-5", (CSng(Text_Bauteil_Dicke_5.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dicke-6", (CSng(Text_Bauteil_Dicke_6.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dicke-7", (CSng(Text_Bauteil_Dicke_7.Text) * 1000).ToString)
        ' A blank or non-numeric thickness box makes CSng throw InvalidCastException here. That
        ' ends the sub before any density, lambda or later section is written, and nothing in this
        ' method substitutes a default.
        ProjektINI.Write("Bauteil", "Dicke-8", (CSng(Text_Bauteil_Dicke_8.Text) * 1000).ToString)

        'Bauteildichte
        ProjektINI.Write("Bauteil", "Dichte-1", (CSng(Text_Bauteil_Dichte_1.Text) * 1000).ToString)
        ' Densities get the same times-1000 scaling as thicknesses. For example, "1800" becomes
        ' 1800000, which a Single still holds exactly and writes as "1800000".
        ProjektINI.Write("Bauteil", "Dichte-2", (CSng(Text_Bauteil_Dichte_2.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-3", (CSng(Text_Bauteil_Dichte_3.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-4", (CSng(Text_Bauteil_Dichte_4.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-5", (CSng(Text_Bauteil_Dichte_5.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-6", (CSng(Text_Bauteil_Dichte_6.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-7", (CSng(Text_Bauteil_Dichte_7.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Dichte-8", (CSng(Text_Bauteil_Dichte_8.Text) * 1000).ToString)

        'Bauteillambda
        ProjektINI.Write("Bauteil", "Lambda-1", (CSng(Text_Bauteil_Lambda_1.Text) * 1000).ToString)
        ' Lambda values are scaled the same way, so "0,04" is stored as "40" under a German
        ' culture.
        ProjektINI.Write("Bauteil", "Lambda-2", (CSng(Text_Bauteil_Lambda_2.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Lambda-3", (CSng(Text_Bauteil_Lambda_3.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Lambda-4", (CSng(Text_Bauteil_Lambda_4.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Lambda-5", (CSng(Text_Bauteil_Lambda_5.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Lambda-6", (CSng(Text_Bauteil_Lambda_6.Text) * 1000).ToString)
        ProjektINI.Write("Bauteil", "Lambda-7", (CSng(Text_Bauteil_Lambda_7.Text) * 1000).ToString)
        ' The fixed eight-row list ends here. The per-variable sections below use keys such as
        ' Dicke-Variable-n, which are distinct from the Dicke-n keys of this section.
        ProjektINI.Write("Bauteil", "Lambda-8", (CSng(Text_Bauteil_Lambda_8.Text) * 1000).ToString)

        '------------------------------------------------------------------------------------------------
        'Variable-1
        '------------------------------------------------------------------------------------------------

        Variable = "Variable-1"
        '-------------------------------------------------------------------------
        'Allgemein
        'Anzahl
        ProjektINI.Write(Variable, "Anzahl", CSng(Text_Anzahl_V1.Text).ToString)
        'BaustofftabellenNr.
        ProjektINI.Write(Variable, "BaustofftabellenNr", CSng(Text_Nummer_V1.Text).ToString)

        '-------------------------------------------------------------------------
        'Zeile 1-25
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Name-Variable-1", Text_Bezeichnung_V1_1.Text)
        ' Anzahl and BaustofftabellenNr above are parsed with CSng but, unlike the measurements,
        ' are not scaled, so "3" is stored as "3". Variable-1 then lists 25 rows, more than the 10
        ' rows of the other three variables. Every row key is written whatever the Anzahl value
        ' is.
        ProjektINI.Write(Variable, "Name-Variable-2", Text_Bezeichnung_V1_2.Text)
        ProjektINI.Write(Variable, "Name-Variable-3", Text_Bezeichnung_V1_3.Text)
        ProjektINI.Write(Variable, "Name-Variable-4", Text_Bezeichnung_V1_4.Text)
        ProjektINI.Write(Variable, "Name-Variable-5", Text_Bezeichnung_V1_5.Text)
        ProjektINI.Write(Variable, "Name-Variable-6", Text_Bezeichnung_V1_6.Text)
        ProjektINI.Write(Variable, "Name-Variable-7", Text_Bezeichnung_V1_7.Text)
        ProjektINI.Write(Variable, "Name-Variable-8", Text_Bezeichnung_V1_8.Text)
        ProjektINI.Write(Variable, "Name-Variable-9", Text_Bezeichnung_V1_9.Text)
        ProjektINI.Write(Variable, "Name-Variable-10", Text_Bezeichnung_V1_10.Text)
        ProjektINI.Write(Variable, "Name-Variable-11", Text_Bezeichnung_V1_11.Text)
        ProjektINI.Write(Variable, "Name-Variable-12", Text_Bezeichnung_V1_12.Text)
        ProjektINI.Write(Variable, "Name-Variable-13", Text_Bezeichnung_V1_13.Text)
        ProjektINI.Write(Variable, "Name-Variable-14", Text_Bezeichnung_V1_14.Text)
        ProjektINI.Write(Variable, "Name-Variable-15", Text_Bezeichnung_V1_15.Text)
        ProjektINI.Write(Variable, "Name-Variable-16", Text_Bezeichnung_V1_16.Text)
        ProjektINI.Write(Variable, "Name-Variable-17", Text_Bezeichnung_V1_17.Text)
        ProjektINI.Write(Variable, "Name-Variable-18", Text_Bezeichnung_V1_18.Text)
        ProjektINI.Write(Variable, "Name-Variable-19", Text_Bezeichnung_V1_19.Text)
        ProjektINI.Write(Variable, "Name-Variable-20", Text_Bezeichnung_V1_20.Text)
        ProjektINI.Write(Variable, "Name-Variable-21", Text_Bezeichnung_V1_21.Text)
        ProjektINI.Write(Variable, "Name-Variable-22", Text_Bezeichnung_V1_22.Text)
        ProjektINI.Write(Variable, "Name-Variable-23", Text_Bezeichnung_V1_23.Text)
        ProjektINI.Write(Variable, "Name-Variable-24", Text_Bezeichnung_V1_24.Text)
        ' Row 25 is the last name row for Variable-1. Adding a row means adding new text boxes and
        ' matching keys in all four lists of this block, because nothing here loops over a count.
        ProjektINI.Write(Variable, "Name-Variable-25", Text_Bezeichnung_V1_25.Text)

        '-------------------------------------------------------------------------
        'Zeile 1-25
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dicke-Variable-1", (CSng(Text_Dicke_V1_1.Text) * 1000).ToString)
        ' The row thicknesses for Variable-1 are scaled by 1000 like the layer thicknesses, so row
        ' 1 above holding "0,1" is stored as "100".
        ProjektINI.Write(Variable, "Dicke-Variable-2", (CSng(Text_Dicke_V1_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-3", (CSng(Text_Dicke_V1_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-4", (CSng(Text_Dicke_V1_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-5", (CSng(Text_Dicke_V1_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-6", (CSng(Text_Dicke_V1_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-7", (CSng(Text_Dicke_V1_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-8", (CSng(Text_Dicke_V1_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-9", (CSng(Text_Dicke_V1_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-10", (CSng(Text_Dicke_V1_10.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-11", (CSng(Text_Dicke_V1_11.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-12", (CSng(Text_Dicke_V1_12.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-13", (CSng(Text_Dicke_V1_13.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-14", (CSng(Text_Dicke_V1_14.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-15", (CSng(Text_Dicke_V1_15.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-16", (CSng(Text_Dicke_V1_16.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-17", (CSng(Text_Dicke_V1_17.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-18", (CSng(Text_Dicke_V1_18.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-19", (CSng(Text_Dicke_V1_19.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-20", (CSng(Text_Dicke_V1_20.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-21", (CSng(Text_Dicke_V1_21.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-22", (CSng(Text_Dicke_V1_22.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-23", (CSng(Text_Dicke_V1_23.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-24", (CSng(Text_Dicke_V1_24.Text) * 1000).ToString)
        ' All 25 thickness boxes must hold numbers, even for rows beyond Anzahl. An empty trailing
        ' row stops the save here.
        ProjektINI.Write(Variable, "Dicke-Variable-25", (CSng(Text_Dicke_V1_25.Text) * 1000).ToString)

        '-------------------------------------------------------------------------
        'Zeile 1-25
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dichte-Variable-1", (CSng(Text_Dichte_V1_1.Text) * 1000).ToString)
        ' Density rows use the same scaling and row numbering as the thickness rows, so
        ' Dichte-Variable-n pairs with Dicke-Variable-n and Name-Variable-n.
        ProjektINI.Write(Variable, "Dichte-Variable-2", (CSng(Text_Dichte_V1_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-3", (CSng(Text_Dichte_V1_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-4", (CSng(Text_Dichte_V1_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-5", (CSng(Text_Dichte_V1_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-6", (CSng(Text_Dichte_V1_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-7", (CSng(Text_Dichte_V1_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-8", (CSng(Text_Dichte_V1_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-9", (CSng(Text_Dichte_V1_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-10", (CSng(Text_Dichte_V1_10.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-11", (CSng(Text_Dichte_V1_11.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-12", (CSng(Text_Dichte_V1_12.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-13", (CSng(Text_Dichte_V1_13.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-14", (CSng(Text_Dichte_V1_14.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-15", (CSng(Text_Dichte_V1_15.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-16", (CSng(Text_Dichte_V1_16.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-17", (CSng(Text_Dichte_V1_17.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-18", (CSng(Text_Dichte_V1_18.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-19", (CSng(Text_Dichte_V1_19.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-20", (CSng(Text_Dichte_V1_20.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-21", (CSng(Text_Dichte_V1_21.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-22", (CSng(Text_Dichte_V1_22.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-23", (CSng(Text_Dichte_V1_23.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-24", (CSng(Text_Dichte_V1_24.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-25", (CSng(Text_Dichte_V1_25.Text) * 1000).ToString)

        '-------------------------------------------------------------------------
        'Zeile 1-25
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Lambda-Variable-1", (CSng(Text_Lambda_V1_1.Text) * 1000).ToString)
        ' The lambda rows close the Variable-1 section. As with the layers, "0,035" becomes "35".
        ProjektINI.Write(Variable, "Lambda-Variable-2", (CSng(Text_Lambda_V1_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-3", (CSng(Text_Lambda_V1_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-4", (CSng(Text_Lambda_V1_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-5", (CSng(Text_Lambda_V1_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-6", (CSng(Text_Lambda_V1_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-7", (CSng(Text_Lambda_V1_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-8", (CSng(Text_Lambda_V1_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-9", (CSng(Text_Lambda_V1_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-10", (CSng(Text_Lambda_V1_10.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-11", (CSng(Text_Lambda_V1_11.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-12", (CSng(Text_Lambda_V1_12.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-13", (CSng(Text_Lambda_V1_13.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-14", (CSng(Text_Lambda_V1_14.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-15", (CSng(Text_Lambda_V1_15.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-16", (CSng(Text_Lambda_V1_16.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-17", (CSng(Text_Lambda_V1_17.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-18", (CSng(Text_Lambda_V1_18.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-19", (CSng(Text_Lambda_V1_19.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-20", (CSng(Text_Lambda_V1_20.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-21", (CSng(Text_Lambda_V1_21.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-22", (CSng(Text_Lambda_V1_22.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-23", (CSng(Text_Lambda_V1_23.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-24", (CSng(Text_Lambda_V1_24.Text) * 1000).ToString)
        ' With row 25 written, this section is complete. The next assignment changes Variable, so
        ' the following keys, which reuse the same names, go to a new section instead of the
        ' Variable-1 section.
        ProjektINI.Write(Variable, "Lambda-Variable-25", (CSng(Text_Lambda_V1_25.Text) * 1000).ToString)

        '------------------------------------------------------------------------------------------------
        'Variable-2
        '------------------------------------------------------------------------------------------------
        Variable = "Variable-2"
        '-------------------------------------------------------------------------
        'Allgemein
        'Anzahl
        ProjektINI.Write(Variable, "Anzahl", CSng(Text_Anzahl_V2.Text).ToString)
        'BaustofftabellenNr.
        ProjektINI.Write(Variable, "BaustofftabellenNr", CSng(Text_Nummer_V2.Text).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Name-Variable-1", Text_Bezeichnung_V2_1.Text)
        ' Variable-2 has the same layout as Variable-1 but only rows 1 to 10. Name-Variable-11 and
        ' higher are never written for this section.
        ProjektINI.Write(Variable, "Name-Variable-2", Text_Bezeichnung_V2_2.Text)
        ProjektINI.Write(Variable, "Name-Variable-3", Text_Bezeichnung_V2_3.Text)
        ProjektINI.Write(Variable, "Name-Variable-4", Text_Bezeichnung_V2_4.Text)
        ProjektINI.Write(Variable, "Name-Variable-5", Text_Bezeichnung_V2_5.Text)
        ProjektINI.Write(Variable, "Name-Variable-6", Text_Bezeichnung_V2_6.Text)
        ProjektINI.Write(Variable, "Name-Variable-7", Text_Bezeichnung_V2_7.Text)
        ProjektINI.Write(Variable, "Name-Variable-8", Text_Bezeichnung_V2_8.Text)
        ProjektINI.Write(Variable, "Name-Variable-9", Text_Bezeichnung_V2_9.Text)
        ProjektINI.Write(Variable, "Name-Variable-10", Text_Bezeichnung_V2_10.Text)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dicke-Variable-1", (CSng(Text_Dicke_V2_1.Text) * 1000).ToString)
        ' The thickness rows of Variable-2 are scaled by 1000 as above. Row n here pairs with
        ' Name-Variable-n.
        ProjektINI.Write(Variable, "Dicke-Variable-2", (CSng(Text_Dicke_V2_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-3", (CSng(Text_Dicke_V2_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-4", (CSng(Text_Dicke_V2_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-5", (CSng(Text_Dicke_V2_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-6", (CSng(Text_Dicke_V2_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-7", (CSng(Text_Dicke_V2_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-8", (CSng(Text_Dicke_V2_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-9", (CSng(Text_Dicke_V2_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-10", (CSng(Text_Dicke_V2_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dichte-Variable-1", (CSng(Text_Dichte_V2_1.Text) * 1000).ToString)
        ' The density rows of Variable-2 use the same scaling. A non-numeric box throws before the
        ' lambda rows are reached.
        ProjektINI.Write(Variable, "Dichte-Variable-2", (CSng(Text_Dichte_V2_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-3", (CSng(Text_Dichte_V2_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-4", (CSng(Text_Dichte_V2_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-5", (CSng(Text_Dichte_V2_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-6", (CSng(Text_Dichte_V2_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-7", (CSng(Text_Dichte_V2_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-8", (CSng(Text_Dichte_V2_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-9", (CSng(Text_Dichte_V2_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-10", (CSng(Text_Dichte_V2_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Lambda-Variable-1", (CSng(Text_Lambda_V2_1.Text) * 1000).ToString)
        ' The lambda rows of Variable-2 are the last keys of its section.
        ProjektINI.Write(Variable, "Lambda-Variable-2", (CSng(Text_Lambda_V2_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-3", (CSng(Text_Lambda_V2_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-4", (CSng(Text_Lambda_V2_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-5", (CSng(Text_Lambda_V2_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-6", (CSng(Text_Lambda_V2_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-7", (CSng(Text_Lambda_V2_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-8", (CSng(Text_Lambda_V2_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-9", (CSng(Text_Lambda_V2_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-10", (CSng(Text_Lambda_V2_10.Text) * 1000).ToString)

        '------------------------------------------------------------------------------------------------
        'Variable-3
        '------------------------------------------------------------------------------------------------
        Variable = "Variable-3"
        '-------------------------------------------------------------------------
        'Allgemein
        'Anzahl
        ProjektINI.Write(Variable, "Anzahl", CSng(Text_Anzahl_V3.Text).ToString)
        'BaustofftabellenNr.
        ProjektINI.Write(Variable, "BaustofftabellenNr", CSng(Text_Nummer_V3.Text).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Name-Variable-1", Text_Bezeichnung_V3_1.Text)
        ' Variable-3 repeats the Variable-2 pattern with its own text boxes. The only differences
        ' are the section name set above and the V3 part of the control names.
        ProjektINI.Write(Variable, "Name-Variable-2", Text_Bezeichnung_V3_2.Text)
        ProjektINI.Write(Variable, "Name-Variable-3", Text_Bezeichnung_V3_3.Text)
        ProjektINI.Write(Variable, "Name-Variable-4", Text_Bezeichnung_V3_4.Text)
        ProjektINI.Write(Variable, "Name-Variable-5", Text_Bezeichnung_V3_5.Text)
        ProjektINI.Write(Variable, "Name-Variable-6", Text_Bezeichnung_V3_6.Text)
        ProjektINI.Write(Variable, "Name-Variable-7", Text_Bezeichnung_V3_7.Text)
        ProjektINI.Write(Variable, "Name-Variable-8", Text_Bezeichnung_V3_8.Text)
        ProjektINI.Write(Variable, "Name-Variable-9", Text_Bezeichnung_V3_9.Text)
        ProjektINI.Write(Variable, "Name-Variable-10", Text_Bezeichnung_V3_10.Text)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dicke-Variable-1", (CSng(Text_Dicke_V3_1.Text) * 1000).ToString)
        ' The thickness rows of Variable-3 are scaled by 1000, ten rows only.
        ProjektINI.Write(Variable, "Dicke-Variable-2", (CSng(Text_Dicke_V3_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-3", (CSng(Text_Dicke_V3_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-4", (CSng(Text_Dicke_V3_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-5", (CSng(Text_Dicke_V3_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-6", (CSng(Text_Dicke_V3_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-7", (CSng(Text_Dicke_V3_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-8", (CSng(Text_Dicke_V3_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-9", (CSng(Text_Dicke_V3_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-10", (CSng(Text_Dicke_V3_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dichte-Variable-1", (CSng(Text_Dichte_V3_1.Text) * 1000).ToString)
        ' The density rows of Variable-3 are scaled by 1000 like all the other densities.
        ProjektINI.Write(Variable, "Dichte-Variable-2", (CSng(Text_Dichte_V3_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-3", (CSng(Text_Dichte_V3_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-4", (CSng(Text_Dichte_V3_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-5", (CSng(Text_Dichte_V3_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-6", (CSng(Text_Dichte_V3_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-7", (CSng(Text_Dichte_V3_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-8", (CSng(Text_Dichte_V3_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-9", (CSng(Text_Dichte_V3_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-10", (CSng(Text_Dichte_V3_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Lambda-Variable-1", (CSng(Text_Lambda_V3_1.Text) * 1000).ToString)
        ' The lambda rows of Variable-3 close its section.
        ProjektINI.Write(Variable, "Lambda-Variable-2", (CSng(Text_Lambda_V3_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-3", (CSng(Text_Lambda_V3_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-4", (CSng(Text_Lambda_V3_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-5", (CSng(Text_Lambda_V3_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-6", (CSng(Text_Lambda_V3_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-7", (CSng(Text_Lambda_V3_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-8", (CSng(Text_Lambda_V3_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-9", (CSng(Text_Lambda_V3_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-10", (CSng(Text_Lambda_V3_10.Text) * 1000).ToString)

        '------------------------------------------------------------------------------------------------
        'Variable-4
        '------------------------------------------------------------------------------------------------
        Variable = "Variable-4"
        '-------------------------------------------------------------------------
        'Allgemein
        'Anzahl
        ProjektINI.Write(Variable, "Anzahl", CSng(Text_Anzahl_V4.Text).ToString)
        'BaustofftabellenNr.
        ProjektINI.Write(Variable, "BaustofftabellenNr", CSng(Text_Nummer_V4.Text).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Name-Variable-1", Text_Bezeichnung_V4_1.Text)
        ' Variable-4, the last variable block, follows the same ten-row pattern with the V4
        ' controls.
        ProjektINI.Write(Variable, "Name-Variable-2", Text_Bezeichnung_V4_2.Text)
        ProjektINI.Write(Variable, "Name-Variable-3", Text_Bezeichnung_V4_3.Text)
        ProjektINI.Write(Variable, "Name-Variable-4", Text_Bezeichnung_V4_4.Text)
        ProjektINI.Write(Variable, "Name-Variable-5", Text_Bezeichnung_V4_5.Text)
        ProjektINI.Write(Variable, "Name-Variable-6", Text_Bezeichnung_V4_6.Text)
        ProjektINI.Write(Variable, "Name-Variable-7", Text_Bezeichnung_V4_7.Text)
        ProjektINI.Write(Variable, "Name-Variable-8", Text_Bezeichnung_V4_8.Text)
        ProjektINI.Write(Variable, "Name-Variable-9", Text_Bezeichnung_V4_9.Text)
        ProjektINI.Write(Variable, "Name-Variable-10", Text_Bezeichnung_V4_10.Text)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dicke-Variable-1", (CSng(Text_Dicke_V4_1.Text) * 1000).ToString)
        ' The thickness rows of Variable-4 are scaled by 1000.
        ProjektINI.Write(Variable, "Dicke-Variable-2", (CSng(Text_Dicke_V4_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-3", (CSng(Text_Dicke_V4_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-4", (CSng(Text_Dicke_V4_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-5", (CSng(Text_Dicke_V4_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-6", (CSng(Text_Dicke_V4_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-7", (CSng(Text_Dicke_V4_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-8", (CSng(Text_Dicke_V4_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-9", (CSng(Text_Dicke_V4_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dicke-Variable-10", (CSng(Text_Dicke_V4_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Dichte-Variable-1", (CSng(Text_Dichte_V4_1.Text) * 1000).ToString)
        ' The density rows of Variable-4 are scaled by 1000.
        ProjektINI.Write(Variable, "Dichte-Variable-2", (CSng(Text_Dichte_V4_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-3", (CSng(Text_Dichte_V4_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-4", (CSng(Text_Dichte_V4_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-5", (CSng(Text_Dichte_V4_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-6", (CSng(Text_Dichte_V4_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-7", (CSng(Text_Dichte_V4_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-8", (CSng(Text_Dichte_V4_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-9", (CSng(Text_Dichte_V4_9.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Dichte-Variable-10", (CSng(Text_Dichte_V4_10.Text) * 1000).ToString)
        '-------------------------------------------------------------------------
        'Zeile 1-10
        ' Jede Zeile als String in das INI-File schreiben'
        ProjektINI.Write(Variable, "Lambda-Variable-1", (CSng(Text_Lambda_V4_1.Text) * 1000).ToString)
        ' The lambda rows of Variable-4 are scaled by 1000.
        ProjektINI.Write(Variable, "Lambda-Variable-2", (CSng(Text_Lambda_V4_2.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-3", (CSng(Text_Lambda_V4_3.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-4", (CSng(Text_Lambda_V4_4.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-5", (CSng(Text_Lambda_V4_5.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-6", (CSng(Text_Lambda_V4_6.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-7", (CSng(Text_Lambda_V4_7.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-8", (CSng(Text_Lambda_V4_8.Text) * 1000).ToString)
        ProjektINI.Write(Variable, "Lambda-Variable-9", (CSng(Text_Lambda_V4_9.Text) * 1000).ToString)
        ' After row 10 of Variable-4 the Variable string is no longer used, and the remaining
        ' sections are named with literals.
        ProjektINI.Write(Variable, "Lambda-Variable-10", (CSng(Text_Lambda_V4_10.Text) * 1000).ToString)

        'UWert berechnung 1'
        ProjektINI.Write("UWert-1", "UWert-RSI", (CSng(Text_UWert_1_RSI.Text) * 1000).ToString)
        ' RSI above and RSE here are stored multiplied by 1000 like the layer values, so "0,13"
        ' becomes "130".
        ProjektINI.Write("UWert-1", "UWert-RSE", (CSng(Text_UWert_1_RSE.Text) * 1000).ToString)
        ' In Visual Basic, CInt on a Boolean gives -1 for True and 0 for False, so a ticked box is
        ' stored as "-1", not "1". UWert-Wert-n takes its value from the check box numbered n, one
        ' for each of the eight rows of the Bauteil section.
        ProjektINI.Write("UWert-1", "UWert-Wert-1", CInt(Check_UWert_1_Bauteil_1.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-2", CInt(Check_UWert_1_Bauteil_2.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-3", CInt(Check_UWert_1_Bauteil_3.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-4", CInt(Check_UWert_1_Bauteil_4.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-5", CInt(Check_UWert_1_Bauteil_5.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-6", CInt(Check_UWert_1_Bauteil_6.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-7", CInt(Check_UWert_1_Bauteil_7.Checked).ToString)
        ProjektINI.Write("UWert-1", "UWert-Wert-8", CInt(Check_UWert_1_Bauteil_8.Checked).ToString)

        'UWert berechnung 2'
        ProjektINI.Write("UWert-2", "UWert-RSI", (CSng(Text_UWert_2_RSI.Text) * 1000).ToString)
        ' The second set repeats the first under section UWert-2, with its own RSI, RSE and check
        ' boxes. It uses the same times-1000 scaling and the same -1/0 flags.
        ProjektINI.Write("UWert-2", "UWert-RSE", (CSng(Text_UWert_2_RSE.Text) * 1000).ToString)
        ' Ticked is again stored as "-1" and unticked as "0".
        ProjektINI.Write("UWert-2", "UWert-Wert-1", CInt(Check_UWert_2_Bauteil_1.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-2", CInt(Check_UWert_2_Bauteil_2.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-3", CInt(Check_UWert_2_Bauteil_3.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-4", CInt(Check_UWert_2_Bauteil_4.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-5", CInt(Check_UWert_2_Bauteil_5.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-6", CInt(Check_UWert_2_Bauteil_6.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-7", CInt(Check_UWert_2_Bauteil_7.Checked).ToString)
        ProjektINI.Write("UWert-2", "UWert-Wert-8", CInt(Check_UWert_2_Bauteil_8.Checked).ToString)

        'Phi Werte'
        ProjektINI.Write("Allgemein", "Vorgabe_Phi", (CSng(Text_Phi_Normvorgabe.Text) * 1000).ToString)
        ' Vorgabe_Phi above goes to the Allgemein section even though it is written this late. The
        ' correction value here is scaled by 1000 and stored under the fixed suffix 0-0-0-0 in the
        ' Phi section, in the same key family the grid rows use below.
        ProjektINI.Write("Phi", "Wert-Variable-0-0-0-0", (CSng(Text_Phi_Korrektur.Text) * 1000).ToString)

        'Alle Zeilen der Tabelle durchlaufen'
        For Each row As GridRow In SuperGridControl.PrimaryGrid.Rows
            ' Cell 0 is the row identifier that gives each row's keys their suffix. CStr turns a
            ' Nothing cell into Nothing, which joins as an empty suffix and yields
            ' "Wert-Variable-". Two rows with the same identifier, or a row with identifier
            ' 0-0-0-0, target keys already written, and the later write comes last.
            Dim Ident As String = CStr(row.Cells(0).Value)
            ' Cell 1 is scaled by 1000 like the other values. CSng of a Nothing cell gives 0. A
            ' string value is parsed in the current culture, so "0,2" becomes "200".
            ProjektINI.Write("Phi", "Wert-Variable-" & Ident, (CSng(row.Cells(1).Value) * 1000).ToString)
            ' CInt turns the Art cell into a whole number. Nothing gives 0, and a tie is rounded
            ' to the nearest even integer, so 2.5 gives 2.
            ProjektINI.Write("Phi", "Art-" & Ident, CInt(row.Cells(2).Value).ToString)
            ' The four text cells are converted with ToString rather than CStr. A Nothing value
            ' therefore raises NullReferenceException and stops the loop, and no keys are written
            ' for the rest of that row or for later rows.
            ProjektINI.Write("Phi", "Text1-" & Ident, row.Cells(3).Value.ToString)
            ProjektINI.Write("Phi", "Text2-" & Ident, row.Cells(4).Value.ToString)
            ProjektINI.Write("Phi", "Text3-" & Ident, row.Cells(5).Value.ToString)
            ' Text4 is the last key for each row. This loop writes no row-count key, only keys
            ' tied to each identifier.
            ProjektINI.Write("Phi", "Text4-" & Ident, row.Cells(6).Value.ToString)
        Next

    End Sub


End Class
End Namespace
