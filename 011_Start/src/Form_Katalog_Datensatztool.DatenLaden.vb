' Fills the component catalogue form from one stored record. Daten_Laden turns the given path into
' a folder and keeps it in VB_Verzeichnis. It then opens BauteilDaten.dat in that folder through
' Modul_INI and copies each entry into the matching text box or check box, and loads the rich-text
' conditions from BauteilDaten.rtf in the same folder. Data only flows from the files to the
' controls; nothing is written back here. Thickness, density, lambda, surface resistances and Phi
' values are divided by 1000 when loaded, while counts, table numbers and names are shown as read.
' Phi_Laden is called only at the very end, after every control has been filled.
Imports Start.Modul_Allgemein

Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads one record into the form, section by section, in a fixed order. The path has no folder
    ''' of its own; the folder is cut out of it below. Every read passes a default, so a missing key
    ''' gives an empty or zero field rather than an error. An exception from the path cut or from
    ''' LoadFile ends the method early, and controls not yet reached keep their previous contents.
    ''' </summary>
    Sub Daten_Laden(Verzeichnis As String)
        ' Holds the length of the incoming path; only the cut on the next lines uses it.
        Dim Strecke As Integer

        ' Len of a Nothing string returns 0, so a missing path reaches the cut below as length 0
        ' instead of failing here.
        Strecke = Len(Verzeichnis)
        ' Removes the last Len("Bauteildaten") + 5 = 12 + 5 = 17 characters. For
        ' "D:\Daten\Wand01\BauteilDaten.dat" (32 characters) this keeps 32 - 17 = 15 characters,
        ' "D:\Daten\Wand01", with no trailing backslash, which is why the file paths below add
        ' "\". An input shorter than 17 characters gives a negative length, and Strings.Left then
        ' throws ArgumentException before any file is touched.
        Verzeichnis = Strings.Left(Verzeichnis, Strecke - (Len("Bauteildaten") + 5))

        ' VB_Verzeichnis is not declared in this method, so the folder stays visible to other code
        ' after the call. It is set before any file is opened, so it already holds the new folder
        ' even if a later read throws.
        VB_Verzeichnis = Verzeichnis

        ' Every key read below comes from this one file, built as folder + "\" +
        ' "BauteilDaten.dat". The ini object is local and is only used within this call.
        Dim ini As Modul_INI = New Modul_INI(Verzeichnis + "\" + "BauteilDaten.dat")

        ' AnzahlVariablen is the only read in this method whose default is 1 instead of 0. The
        ' Single is turned into text by implicit conversion, which uses the current culture, so a
        ' value of 2.5 would show as "2,5" under a German culture.
        Text_Anzahl_Variablen.Text = ini.ReadSingle("Allgemein", "AnzahlVariablen", 1)

        ' The group number is read through ReadSingle with default 0 and is not scaled. The other
        ' three name parts, Bauteilname-2 to -4, are read as strings with an empty default.
        Text_Gruppe_Nummer.Text = ini.ReadSingle("Allgemein", "Bauteilname-1", 0)
        ' A missing Bauteilname-2 leaves the group name empty, not unchanged, because the default
        ' "" is assigned.
        Text_Gruppe_Name.Text = ini.ReadString("Allgemein", "Bauteilname-2", "").ToString
        Text_Bauteil_Nummer.Text = ini.ReadString("Allgemein", "Bauteilname-3", "").ToString
        Text_Bauteil_Name.Text = ini.ReadString("Allgemein", "Bauteilname-4", "").ToString

        'Bedingungen Lesen
        RichTextBox_Bedingungen.LoadFile(Verzeichnis + "\" + "BauteilDaten.rtf")

        'Bauteil Bezeichnung
        Text_Bauteil_Bezeichnung_1.Text = ini.ReadString("Bauteil", "Name-1", "").ToString
        ' LoadFile above reads BauteilDaten.rtf from the same folder as rich text. If that file is
        ' missing or is not valid rich text, the call throws, and every control from here down
        ' keeps the contents it had before this call.
        Text_Bauteil_Bezeichnung_2.Text = ini.ReadString("Bauteil", "Name-2", "").ToString
        ' The eight component rows use the keys Name-n, Dicke-n, Dichte-n and Lambda-n in section
        ' Bauteil, with n from 1 to 8. The U-value check boxes further down are also numbered 1 to
        ' 8.
        Text_Bauteil_Bezeichnung_3.Text = ini.ReadString("Bauteil", "Name-3", "").ToString
        Text_Bauteil_Bezeichnung_4.Text = ini.ReadString("Bauteil", "Name-4", "").ToString
        Text_Bauteil_Bezeichnung_5.Text = ini.ReadString("Bauteil", "Name-5", "").ToString
        Text_Bauteil_Bezeichnung_6.Text = ini.ReadString("Bauteil", "Name-6", "").ToString
        Text_Bauteil_Bezeichnung_7.Text = ini.ReadString("Bauteil", "Name-7", "").ToString
        ' Row 8 is the last row the Bauteil section provides. A key Name-9 in the file would not
        ' be read.
        Text_Bauteil_Bezeichnung_8.Text = ini.ReadString("Bauteil", "Name-8", "").ToString

        'Bauteil Dicke
        Text_Bauteil_Dicke_1.Text = ini.ReadSingle("Bauteil", "Dicke-1", 0) / 1000
        ' Each stored thickness is divided by 1000 before display, so a stored 240 appears as
        ' 0.24, or "0,24" under a German culture. A missing key gives 0 / 1000 = 0, shown as "0".
        ' Single / Integer yields a Single, which is then converted to text implicitly.
        Text_Bauteil_Dicke_2.Text = ini.ReadSingle("Bauteil", "Dicke-2", 0) / 1000
        Text_Bauteil_Dicke_3.Text = ini.ReadSingle("Bauteil", "Dicke-3", 0) / 1000
        Text_Bauteil_Dicke_4.Text = ini.ReadSingle("Bauteil", "Dicke-4", 0) / 1000
        Text_Bauteil_Dicke_5.Text = ini.ReadSingle("Bauteil", "Dicke-5", 0) / 1000
        Text_Bauteil_Dicke_6.Text = ini.ReadSingle("Bauteil", "Dicke-6", 0) / 1000
        Text_Bauteil_Dicke_7.Text = ini.ReadSingle("Bauteil", "Dicke-7", 0) / 1000
        ' Same scaling for row 8. Changing the factor here without changing the code that writes
        ' the file would shift every value by that ratio.
        Text_Bauteil_Dicke_8.Text = ini.ReadSingle("Bauteil", "Dicke-8", 0) / 1000

        'Bauteil Dichte
        Text_Bauteil_Dichte_1.Text = ini.ReadSingle("Bauteil", "Dichte-1", 0) / 1000
        ' Densities use the same divide-by-1000 rule as thicknesses. A stored 1800000 is shown as
        ' 1800, and a stored 1800 is shown as 1.8.
        Text_Bauteil_Dichte_2.Text = ini.ReadSingle("Bauteil", "Dichte-2", 0) / 1000
        Text_Bauteil_Dichte_3.Text = ini.ReadSingle("Bauteil", "Dichte-3", 0) / 1000
        Text_Bauteil_Dichte_4.Text = ini.ReadSingle("Bauteil", "Dichte-4", 0) / 1000
        Text_Bauteil_Dichte_5.Text = ini.ReadSingle("Bauteil", "Dichte-5", 0) / 1000
        Text_Bauteil_Dichte_6.Text = ini.ReadSingle("Bauteil", "Dichte-6", 0) / 1000
        Text_Bauteil_Dichte_7.Text = ini.ReadSingle("Bauteil", "Dichte-7", 0) / 1000
        Text_Bauteil_Dichte_8.Text = ini.ReadSingle("Bauteil", "Dichte-8", 0) / 1000

        'Bauteil Lambda
        Text_Bauteil_Lambda_1.Text = ini.ReadSingle("Bauteil", "Lambda-1", 0) / 1000
        ' Lambda values are also divided by 1000, so a stored 35 is shown as 0.035 and a stored
        ' 870 as 0.87.
        Text_Bauteil_Lambda_2.Text = ini.ReadSingle("Bauteil", "Lambda-2", 0) / 1000
        Text_Bauteil_Lambda_3.Text = ini.ReadSingle("Bauteil", "Lambda-3", 0) / 1000
        Text_Bauteil_Lambda_4.Text = ini.ReadSingle("Bauteil", "Lambda-4", 0) / 1000
        Text_Bauteil_Lambda_5.Text = ini.ReadSingle("Bauteil", "Lambda-5", 0) / 1000
        Text_Bauteil_Lambda_6.Text = ini.ReadSingle("Bauteil", "Lambda-6", 0) / 1000
        Text_Bauteil_Lambda_7.Text = ini.ReadSingle("Bauteil", "Lambda-7", 0) / 1000
        ' After this line all eight component rows are filled, and the four variable groups
        ' follow.
        Text_Bauteil_Lambda_8.Text = ini.ReadSingle("Bauteil", "Lambda-8", 0) / 1000

        ' The four variable groups use identical key names in the sections Variable-1 to
        ' Variable-4. This single string picks the section, so each read in a block goes to the
        ' section that was assigned last, and the reassignments further down must stay ahead of
        ' their blocks.
        Dim Variable As String = "Variable-1"
        'Variablen 1 - Anzahl und Baustofftabellennummer
        Text_Anzahl_V1.Text = ini.ReadSingle(Variable, "Anzahl", 0)
        ' Anzahl and BaustofftabellenNr are shown as read, without the division by 1000 that the
        ' measurement columns get. Both default to 0 when absent.
        Text_Nummer_V1.Text = ini.ReadSingle(Variable, "BaustofftabellenNr", 0)

        'Variablen 1 - Bezeichnung
        Text_Bezeichnung_V1_1.Text = ini.ReadString(Variable, "Name-Variable-1", "").ToString
        ' Variable 1 reads 25 entries in each column, while Variables 2 to 4 read only 10. Keys
        ' Name-Variable-11 to -25 in those later sections are therefore never loaded by this
        ' method.
        Text_Bezeichnung_V1_2.Text = ini.ReadString(Variable, "Name-Variable-2", "").ToString
        Text_Bezeichnung_V1_3.Text = ini.ReadString(Variable, "Name-Variable-3", "").ToString
        Text_Bezeichnung_V1_4.Text = ini.ReadString(Variable, "Name-Variable-4", "").ToString
        Text_Bezeichnung_V1_5.Text = ini.ReadString(Variable, "Name-Variable-5", "").ToString
        Text_Bezeichnung_V1_6.Text = ini.ReadString(Variable, "Name-Variable-6", "").ToString
        Text_Bezeichnung_V1_7.Text = ini.ReadString(Variable, "Name-Variable-7", "").ToString
        Text_Bezeichnung_V1_8.Text = ini.ReadString(Variable, "Name-Variable-8", "").ToString
        Text_Bezeichnung_V1_9.Text = ini.ReadString(Variable, "Name-Variable-9", "").ToString
        Text_Bezeichnung_V1_10.Text = ini.ReadString(Variable, "Name-Variable-10", "").ToString
        Text_Bezeichnung_V1_11.Text = ini.ReadString(Variable, "Name-Variable-11", "").ToString
        Text_Bezeichnung_V1_12.Text = ini.ReadString(Variable, "Name-Variable-12", "").ToString
        Text_Bezeichnung_V1_13.Text = ini.ReadString(Variable, "Name-Variable-13", "").ToString
        Text_Bezeichnung_V1_14.Text = ini.ReadString(Variable, "Name-Variable-14", "").ToString
        Text_Bezeichnung_V1_15.Text = ini.ReadString(Variable, "Name-Variable-15", "").ToString
        Text_Bezeichnung_V1_16.Text = ini.ReadString(Variable, "Name-Variable-16", "").ToString
        Text_Bezeichnung_V1_17.Text = ini.ReadString(Variable, "Name-Variable-17", "").ToString
        Text_Bezeichnung_V1_18.Text = ini.ReadString(Variable, "Name-Variable-18", "").ToString
        Text_Bezeichnung_V1_19.Text = ini.ReadString(Variable, "Name-Variable-19", "").ToString
        Text_Bezeichnung_V1_20.Text = ini.ReadString(Variable, "Name-Variable-20", "").ToString
        Text_Bezeichnung_V1_21.Text = ini.ReadString(Variable, "Name-Variable-21", "").ToString
        Text_Bezeichnung_V1_22.Text = ini.ReadString(Variable, "Name-Variable-22", "").ToString
        Text_Bezeichnung_V1_23.Text = ini.ReadString(Variable, "Name-Variable-23", "").ToString
        Text_Bezeichnung_V1_24.Text = ini.ReadString(Variable, "Name-Variable-24", "").ToString
        ' Entry 25 is the last name read for Variable 1. Its thickness, density and lambda come
        ' from the keys with the same index in the blocks below.
        Text_Bezeichnung_V1_25.Text = ini.ReadString(Variable, "Name-Variable-25", "").ToString

        'Varible 1 - Dicke
        Text_Dicke_V1_1.Text = ini.ReadSingle(Variable, "Dicke-Variable-1", 0) / 1000
        ' Thickness entries for Variable 1 follow the same rule as the component rows: stored
        ' value / 1000, default 0. For example, a stored 50 becomes 0.05.
        Text_Dicke_V1_2.Text = ini.ReadSingle(Variable, "Dicke-Variable-2", 0) / 1000
        Text_Dicke_V1_3.Text = ini.ReadSingle(Variable, "Dicke-Variable-3", 0) / 1000
        Text_Dicke_V1_4.Text = ini.ReadSingle(Variable, "Dicke-Variable-4", 0) / 1000
        Text_Dicke_V1_5.Text = ini.ReadSingle(Variable, "Dicke-Variable-5", 0) / 1000
        Text_Dicke_V1_6.Text = ini.ReadSingle(Variable, "Dicke-Variable-6", 0) / 1000
        Text_Dicke_V1_7.Text = ini.ReadSingle(Variable, "Dicke-Variable-7", 0) / 1000
        Text_Dicke_V1_8.Text = ini.ReadSingle(Variable, "Dicke-Variable-8", 0) / 1000
        Text_Dicke_V1_9.Text = ini.ReadSingle(Variable, "Dicke-Variable-9", 0) / 1000
        Text_Dicke_V1_10.Text = ini.ReadSingle(Variable, "Dicke-Variable-10", 0) / 1000
        Text_Dicke_V1_11.Text = ini.ReadSingle(Variable, "Dicke-Variable-11", 0) / 1000
        Text_Dicke_V1_12.Text = ini.ReadSingle(Variable, "Dicke-Variable-12", 0) / 1000
        Text_Dicke_V1_13.Text = ini.ReadSingle(Variable, "Dicke-Variable-13", 0) / 1000
        Text_Dicke_V1_14.Text = ini.ReadSingle(Variable, "Dicke-Variable-14", 0) / 1000
        Text_Dicke_V1_15.Text = ini.ReadSingle(Variable, "Dicke-Variable-15", 0) / 1000
        Text_Dicke_V1_16.Text = ini.ReadSingle(Variable, "Dicke-Variable-16", 0) / 1000
        Text_Dicke_V1_17.Text = ini.ReadSingle(Variable, "Dicke-Variable-17", 0) / 1000
        Text_Dicke_V1_18.Text = ini.ReadSingle(Variable, "Dicke-Variable-18", 0) / 1000
        Text_Dicke_V1_19.Text = ini.ReadSingle(Variable, "Dicke-Variable-19", 0) / 1000
        Text_Dicke_V1_20.Text = ini.ReadSingle(Variable, "Dicke-Variable-20", 0) / 1000
        Text_Dicke_V1_21.Text = ini.ReadSingle(Variable, "Dicke-Variable-21", 0) / 1000
        Text_Dicke_V1_22.Text = ini.ReadSingle(Variable, "Dicke-Variable-22", 0) / 1000
        Text_Dicke_V1_23.Text = ini.ReadSingle(Variable, "Dicke-Variable-23", 0) / 1000
        Text_Dicke_V1_24.Text = ini.ReadSingle(Variable, "Dicke-Variable-24", 0) / 1000
        ' Row 25 ends the thickness column. Index n here matches Text_Bezeichnung_V1_n above.
        Text_Dicke_V1_25.Text = ini.ReadSingle(Variable, "Dicke-Variable-25", 0) / 1000

        'Varible 1 - Dichte
        Text_Dichte_V1_1.Text = ini.ReadSingle(Variable, "Dichte-Variable-1", 0) / 1000
        ' Density entries for Variable 1, divided by 1000. A stored 2400000 becomes 2400.
        Text_Dichte_V1_2.Text = ini.ReadSingle(Variable, "Dichte-Variable-2", 0) / 1000
        Text_Dichte_V1_3.Text = ini.ReadSingle(Variable, "Dichte-Variable-3", 0) / 1000
        Text_Dichte_V1_4.Text = ini.ReadSingle(Variable, "Dichte-Variable-4", 0) / 1000
        Text_Dichte_V1_5.Text = ini.ReadSingle(Variable, "Dichte-Variable-5", 0) / 1000
        Text_Dichte_V1_6.Text = ini.ReadSingle(Variable, "Dichte-Variable-6", 0) / 1000
        Text_Dichte_V1_7.Text = ini.ReadSingle(Variable, "Dichte-Variable-7", 0) / 1000
        Text_Dichte_V1_8.Text = ini.ReadSingle(Variable, "Dichte-Variable-8", 0) / 1000
        Text_Dichte_V1_9.Text = ini.ReadSingle(Variable, "Dichte-Variable-9", 0) / 1000
        Text_Dichte_V1_10.Text = ini.ReadSingle(Variable, "Dichte-Variable-10", 0) / 1000
        Text_Dichte_V1_11.Text = ini.ReadSingle(Variable, "Dichte-Variable-11", 0) / 1000
        Text_Dichte_V1_12.Text = ini.ReadSingle(Variable, "Dichte-Variable-12", 0) / 1000
        Text_Dichte_V1_13.Text = ini.ReadSingle(Variable, "Dichte-Variable-13", 0) / 1000
        Text_Dichte_V1_14.Text = ini.ReadSingle(Variable, "Dichte-Variable-14", 0) / 1000
        Text_Dichte_V1_15.Text = ini.ReadSingle(Variable, "Dichte-Variable-15", 0) / 1000
        Text_Dichte_V1_16.Text = ini.ReadSingle(Variable, "Dichte-Variable-16", 0) / 1000
        Text_Dichte_V1_17.Text = ini.ReadSingle(Variable, "Dichte-Variable-17", 0) / 1000
        Text_Dichte_V1_18.Text = ini.ReadSingle(Variable, "Dichte-Variable-18", 0) / 1000
        Text_Dichte_V1_19.Text = ini.ReadSingle(Variable, "Dichte-Variable-19", 0) / 1000
        Text_Dichte_V1_20.Text = ini.ReadSingle(Variable, "Dichte-Variable-20", 0) / 1000
        Text_Dichte_V1_21.Text = ini.ReadSingle(Variable, "Dichte-Variable-21", 0) / 1000
        Text_Dichte_V1_22.Text = ini.ReadSingle(Variable, "Dichte-Variable-22", 0) / 1000
        Text_Dichte_V1_23.Text = ini.ReadSingle(Variable, "Dichte-Variable-23", 0) / 1000
        Text_Dichte_V1_24.Text = ini.ReadSingle(Variable, "Dichte-Variable-24", 0) / 1000
        ' Last density of Variable 1; the lambda column follows with the same 25 indices.
        Text_Dichte_V1_25.Text = ini.ReadSingle(Variable, "Dichte-Variable-25", 0) / 1000

        'Varible 1 - Lambda
        Text_Lambda_V1_1.Text = ini.ReadSingle(Variable, "Lambda-Variable-1", 0) / 1000
        ' Lambda entries for Variable 1, divided by 1000. A stored 40 becomes 0.04.
        Text_Lambda_V1_2.Text = ini.ReadSingle(Variable, "Lambda-Variable-2", 0) / 1000
        Text_Lambda_V1_3.Text = ini.ReadSingle(Variable, "Lambda-Variable-3", 0) / 1000
        Text_Lambda_V1_4.Text = ini.ReadSingle(Variable, "Lambda-Variable-4", 0) / 1000
        Text_Lambda_V1_5.Text = ini.ReadSingle(Variable, "Lambda-Variable-5", 0) / 1000
        Text_Lambda_V1_6.Text = ini.ReadSingle(Variable, "Lambda-Variable-6", 0) / 1000
        Text_Lambda_V1_7.Text = ini.ReadSingle(Variable, "Lambda-Variable-7", 0) / 1000
        Text_Lambda_V1_8.Text = ini.ReadSingle(Variable, "Lambda-Variable-8", 0) / 1000
        Text_Lambda_V1_9.Text = ini.ReadSingle(Variable, "Lambda-Variable-9", 0) / 1000
        Text_Lambda_V1_10.Text = ini.ReadSingle(Variable, "Lambda-Variable-10", 0) / 1000
        Text_Lambda_V1_11.Text = ini.ReadSingle(Variable, "Lambda-Variable-11", 0) / 1000
        Text_Lambda_V1_12.Text = ini.ReadSingle(Variable, "Lambda-Variable-12", 0) / 1000
        Text_Lambda_V1_13.Text = ini.ReadSingle(Variable, "Lambda-Variable-13", 0) / 1000
        Text_Lambda_V1_14.Text = ini.ReadSingle(Variable, "Lambda-Variable-14", 0) / 1000
        Text_Lambda_V1_15.Text = ini.ReadSingle(Variable, "Lambda-Variable-15", 0) / 1000
        Text_Lambda_V1_16.Text = ini.ReadSingle(Variable, "Lambda-Variable-16", 0) / 1000
        Text_Lambda_V1_17.Text = ini.ReadSingle(Variable, "Lambda-Variable-17", 0) / 1000
        Text_Lambda_V1_18.Text = ini.ReadSingle(Variable, "Lambda-Variable-18", 0) / 1000
        Text_Lambda_V1_19.Text = ini.ReadSingle(Variable, "Lambda-Variable-19", 0) / 1000
        Text_Lambda_V1_20.Text = ini.ReadSingle(Variable, "Lambda-Variable-20", 0) / 1000
        Text_Lambda_V1_21.Text = ini.ReadSingle(Variable, "Lambda-Variable-21", 0) / 1000
        Text_Lambda_V1_22.Text = ini.ReadSingle(Variable, "Lambda-Variable-22", 0) / 1000
        Text_Lambda_V1_23.Text = ini.ReadSingle(Variable, "Lambda-Variable-23", 0) / 1000
        Text_Lambda_V1_24.Text = ini.ReadSingle(Variable, "Lambda-Variable-24", 0) / 1000
        ' After this line every Variable-1 field is filled, and the section name is switched next.
        Text_Lambda_V1_25.Text = ini.ReadSingle(Variable, "Lambda-Variable-25", 0) / 1000

        ' Reassigning Variable is the only thing that moves the following reads to section
        ' Variable-2. The key names stay the same as in Variable-1.
        Variable = "Variable-2"

        'Variablen 2 - Anzahl und Baustofftabellennummer
        Text_Anzahl_V2.Text = ini.ReadSingle(Variable, "Anzahl", 0)
        ' Count and table number for Variable 2, unscaled, default 0, read exactly as for Variable
        ' 1.
        Text_Nummer_V2.Text = ini.ReadSingle(Variable, "BaustofftabellenNr", 0)

        'Variablen 2 - Bezeichnung
        Text_Bezeichnung_V2_1.Text = ini.ReadString(Variable, "Name-Variable-1", "").ToString
        ' Variable 2 has ten name fields, read from Name-Variable-1 to Name-Variable-10.
        Text_Bezeichnung_V2_2.Text = ini.ReadString(Variable, "Name-Variable-2", "").ToString
        Text_Bezeichnung_V2_3.Text = ini.ReadString(Variable, "Name-Variable-3", "").ToString
        Text_Bezeichnung_V2_4.Text = ini.ReadString(Variable, "Name-Variable-4", "").ToString
        Text_Bezeichnung_V2_5.Text = ini.ReadString(Variable, "Name-Variable-5", "").ToString
        Text_Bezeichnung_V2_6.Text = ini.ReadString(Variable, "Name-Variable-6", "").ToString
        Text_Bezeichnung_V2_7.Text = ini.ReadString(Variable, "Name-Variable-7", "").ToString
        Text_Bezeichnung_V2_8.Text = ini.ReadString(Variable, "Name-Variable-8", "").ToString
        Text_Bezeichnung_V2_9.Text = ini.ReadString(Variable, "Name-Variable-9", "").ToString
        ' Name 10 is the last one read for Variable 2.
        Text_Bezeichnung_V2_10.Text = ini.ReadString(Variable, "Name-Variable-10", "").ToString


        'Varible 2 - Dicke
        Text_Dicke_V2_1.Text = ini.ReadSingle(Variable, "Dicke-Variable-1", 0) / 1000
        ' Thickness for Variable 2, divided by 1000. A stored 120 is shown as 0.12.
        Text_Dicke_V2_2.Text = ini.ReadSingle(Variable, "Dicke-Variable-2", 0) / 1000
        Text_Dicke_V2_3.Text = ini.ReadSingle(Variable, "Dicke-Variable-3", 0) / 1000
        Text_Dicke_V2_4.Text = ini.ReadSingle(Variable, "Dicke-Variable-4", 0) / 1000
        Text_Dicke_V2_5.Text = ini.ReadSingle(Variable, "Dicke-Variable-5", 0) / 1000
        Text_Dicke_V2_6.Text = ini.ReadSingle(Variable, "Dicke-Variable-6", 0) / 1000
        Text_Dicke_V2_7.Text = ini.ReadSingle(Variable, "Dicke-Variable-7", 0) / 1000
        Text_Dicke_V2_8.Text = ini.ReadSingle(Variable, "Dicke-Variable-8", 0) / 1000
        Text_Dicke_V2_9.Text = ini.ReadSingle(Variable, "Dicke-Variable-9", 0) / 1000
        Text_Dicke_V2_10.Text = ini.ReadSingle(Variable, "Dicke-Variable-10", 0) / 1000

        'Varible 2 - Dichte
        Text_Dichte_V2_1.Text = ini.ReadSingle(Variable, "Dichte-Variable-1", 0) / 1000
        ' Density for Variable 2, divided by 1000, with the same ten indices as the names.
        Text_Dichte_V2_2.Text = ini.ReadSingle(Variable, "Dichte-Variable-2", 0) / 1000
        Text_Dichte_V2_3.Text = ini.ReadSingle(Variable, "Dichte-Variable-3", 0) / 1000
        Text_Dichte_V2_4.Text = ini.ReadSingle(Variable, "Dichte-Variable-4", 0) / 1000
        Text_Dichte_V2_5.Text = ini.ReadSingle(Variable, "Dichte-Variable-5", 0) / 1000
        Text_Dichte_V2_6.Text = ini.ReadSingle(Variable, "Dichte-Variable-6", 0) / 1000
        Text_Dichte_V2_7.Text = ini.ReadSingle(Variable, "Dichte-Variable-7", 0) / 1000
        Text_Dichte_V2_8.Text = ini.ReadSingle(Variable, "Dichte-Variable-8", 0) / 1000
        Text_Dichte_V2_9.Text = ini.ReadSingle(Variable, "Dichte-Variable-9", 0) / 1000
        Text_Dichte_V2_10.Text = ini.ReadSingle(Variable, "Dichte-Variable-10", 0) / 1000

        'Varible 2 - Lambda
        Text_Lambda_V2_1.Text = ini.ReadSingle(Variable, "Lambda-Variable-1", 0) / 1000
        ' Lambda for Variable 2, divided by 1000. A missing key is shown as 0.
        Text_Lambda_V2_2.Text = ini.ReadSingle(Variable, "Lambda-Variable-2", 0) / 1000
        Text_Lambda_V2_3.Text = ini.ReadSingle(Variable, "Lambda-Variable-3", 0) / 1000
        Text_Lambda_V2_4.Text = ini.ReadSingle(Variable, "Lambda-Variable-4", 0) / 1000
        Text_Lambda_V2_5.Text = ini.ReadSingle(Variable, "Lambda-Variable-5", 0) / 1000
        Text_Lambda_V2_6.Text = ini.ReadSingle(Variable, "Lambda-Variable-6", 0) / 1000
        Text_Lambda_V2_7.Text = ini.ReadSingle(Variable, "Lambda-Variable-7", 0) / 1000
        Text_Lambda_V2_8.Text = ini.ReadSingle(Variable, "Lambda-Variable-8", 0) / 1000
        Text_Lambda_V2_9.Text = ini.ReadSingle(Variable, "Lambda-Variable-9", 0) / 1000
        Text_Lambda_V2_10.Text = ini.ReadSingle(Variable, "Lambda-Variable-10", 0) / 1000

        ' Switches every following read to section Variable-3. This must come before the
        ' Variable-3 block, or those fields would show Variable-2 data.
        Variable = "Variable-3"

        'Variablen 3 - Anzahl und Baustofftabellennummer
        Text_Anzahl_V3.Text = ini.ReadSingle(Variable, "Anzahl", 0)
        ' Count and table number for Variable 3, unscaled.
        Text_Nummer_V3.Text = ini.ReadSingle(Variable, "BaustofftabellenNr", 0)

        'Varible 3 - Bezeichnung
        Text_Bezeichnung_V3_1.Text = ini.ReadString(Variable, "Name-Variable-1", "").ToString
        ' Ten name fields for Variable 3, with empty text when a key is missing.
        Text_Bezeichnung_V3_2.Text = ini.ReadString(Variable, "Name-Variable-2", "").ToString
        Text_Bezeichnung_V3_3.Text = ini.ReadString(Variable, "Name-Variable-3", "").ToString
        Text_Bezeichnung_V3_4.Text = ini.ReadString(Variable, "Name-Variable-4", "").ToString
        Text_Bezeichnung_V3_5.Text = ini.ReadString(Variable, "Name-Variable-5", "").ToString
        Text_Bezeichnung_V3_6.Text = ini.ReadString(Variable, "Name-Variable-6", "").ToString
        Text_Bezeichnung_V3_7.Text = ini.ReadString(Variable, "Name-Variable-7", "").ToString
        Text_Bezeichnung_V3_8.Text = ini.ReadString(Variable, "Name-Variable-8", "").ToString
        Text_Bezeichnung_V3_9.Text = ini.ReadString(Variable, "Name-Variable-9", "").ToString
        Text_Bezeichnung_V3_10.Text = ini.ReadString(Variable, "Name-Variable-10", "").ToString

        'Varible 3 - Dicke
        Text_Dicke_V3_1.Text = ini.ReadSingle(Variable, "Dicke-Variable-1", 0) / 1000
        ' Thickness for Variable 3, stored value / 1000.
        Text_Dicke_V3_2.Text = ini.ReadSingle(Variable, "Dicke-Variable-2", 0) / 1000
        Text_Dicke_V3_3.Text = ini.ReadSingle(Variable, "Dicke-Variable-3", 0) / 1000
        Text_Dicke_V3_4.Text = ini.ReadSingle(Variable, "Dicke-Variable-4", 0) / 1000
        Text_Dicke_V3_5.Text = ini.ReadSingle(Variable, "Dicke-Variable-5", 0) / 1000
        Text_Dicke_V3_6.Text = ini.ReadSingle(Variable, "Dicke-Variable-6", 0) / 1000
        Text_Dicke_V3_7.Text = ini.ReadSingle(Variable, "Dicke-Variable-7", 0) / 1000
        Text_Dicke_V3_8.Text = ini.ReadSingle(Variable, "Dicke-Variable-8", 0) / 1000
        Text_Dicke_V3_9.Text = ini.ReadSingle(Variable, "Dicke-Variable-9", 0) / 1000
        Text_Dicke_V3_10.Text = ini.ReadSingle(Variable, "Dicke-Variable-10", 0) / 1000

        'Varible 3 - Dichte
        Text_Dichte_V3_1.Text = ini.ReadSingle(Variable, "Dichte-Variable-1", 0) / 1000
        ' Density for Variable 3, stored value / 1000.
        Text_Dichte_V3_2.Text = ini.ReadSingle(Variable, "Dichte-Variable-2", 0) / 1000
        Text_Dichte_V3_3.Text = ini.ReadSingle(Variable, "Dichte-Variable-3", 0) / 1000
        Text_Dichte_V3_4.Text = ini.ReadSingle(Variable, "Dichte-Variable-4", 0) / 1000
        Text_Dichte_V3_5.Text = ini.ReadSingle(Variable, "Dichte-Variable-5", 0) / 1000
        Text_Dichte_V3_6.Text = ini.ReadSingle(Variable, "Dichte-Variable-6", 0) / 1000
        Text_Dichte_V3_7.Text = ini.ReadSingle(Variable, "Dichte-Variable-7", 0) / 1000
        Text_Dichte_V3_8.Text = ini.ReadSingle(Variable, "Dichte-Variable-8", 0) / 1000
        Text_Dichte_V3_9.Text = ini.ReadSingle(Variable, "Dichte-Variable-9", 0) / 1000
        Text_Dichte_V3_10.Text = ini.ReadSingle(Variable, "Dichte-Variable-10", 0) / 1000

        'Varible 3 - Lambda
        Text_Lambda_V3_1.Text = ini.ReadSingle(Variable, "Lambda-Variable-1", 0) / 1000
        ' Lambda for Variable 3, stored value / 1000.
        Text_Lambda_V3_2.Text = ini.ReadSingle(Variable, "Lambda-Variable-2", 0) / 1000
        Text_Lambda_V3_3.Text = ini.ReadSingle(Variable, "Lambda-Variable-3", 0) / 1000
        Text_Lambda_V3_4.Text = ini.ReadSingle(Variable, "Lambda-Variable-4", 0) / 1000
        Text_Lambda_V3_5.Text = ini.ReadSingle(Variable, "Lambda-Variable-5", 0) / 1000
        Text_Lambda_V3_6.Text = ini.ReadSingle(Variable, "Lambda-Variable-6", 0) / 1000
        Text_Lambda_V3_7.Text = ini.ReadSingle(Variable, "Lambda-Variable-7", 0) / 1000
        Text_Lambda_V3_8.Text = ini.ReadSingle(Variable, "Lambda-Variable-8", 0) / 1000
        Text_Lambda_V3_9.Text = ini.ReadSingle(Variable, "Lambda-Variable-9", 0) / 1000
        Text_Lambda_V3_10.Text = ini.ReadSingle(Variable, "Lambda-Variable-10", 0) / 1000

        ' Last section switch. Variable-4 is read with the same ten-entry layout as Variables 2
        ' and 3.
        Variable = "Variable-4"

        'Variablen 4 - Anzahl und Baustofftabellennummer
        Text_Anzahl_V4.Text = ini.ReadSingle(Variable, "Anzahl", 0)
        ' Count and table number for Variable 4, unscaled.
        Text_Nummer_V4.Text = ini.ReadSingle(Variable, "BaustofftabellenNr", 0)

        'Varible 4 - Bezeichnung
        Text_Bezeichnung_V4_1.Text = ini.ReadString(Variable, "Name-Variable-1", "").ToString
        ' Ten name fields for Variable 4.
        Text_Bezeichnung_V4_2.Text = ini.ReadString(Variable, "Name-Variable-2", "").ToString
        Text_Bezeichnung_V4_3.Text = ini.ReadString(Variable, "Name-Variable-3", "").ToString
        Text_Bezeichnung_V4_4.Text = ini.ReadString(Variable, "Name-Variable-4", "").ToString
        Text_Bezeichnung_V4_5.Text = ini.ReadString(Variable, "Name-Variable-5", "").ToString
        Text_Bezeichnung_V4_6.Text = ini.ReadString(Variable, "Name-Variable-6", "").ToString
        Text_Bezeichnung_V4_7.Text = ini.ReadString(Variable, "Name-Variable-7", "").ToString
        Text_Bezeichnung_V4_8.Text = ini.ReadString(Variable, "Name-Variable-8", "").ToString
        Text_Bezeichnung_V4_9.Text = ini.ReadString(Variable, "Name-Variable-9", "").ToString
        Text_Bezeichnung_V4_10.Text = ini.ReadString(Variable, "Name-Variable-10", "").ToString

        'Varible 4 - Dicke
        Text_Dicke_V4_1.Text = ini.ReadSingle(Variable, "Dicke-Variable-1", 0) / 1000
        ' Thickness for Variable 4, stored value / 1000.
        Text_Dicke_V4_2.Text = ini.ReadSingle(Variable, "Dicke-Variable-2", 0) / 1000
        Text_Dicke_V4_3.Text = ini.ReadSingle(Variable, "Dicke-Variable-3", 0) / 1000
        Text_Dicke_V4_4.Text = ini.ReadSingle(Variable, "Dicke-Variable-4", 0) / 1000
        Text_Dicke_V4_5.Text = ini.ReadSingle(Variable, "Dicke-Variable-5", 0) / 1000
        Text_Dicke_V4_6.Text = ini.ReadSingle(Variable, "Dicke-Variable-6", 0) / 1000
        Text_Dicke_V4_7.Text = ini.ReadSingle(Variable, "Dicke-Variable-7", 0) / 1000
        Text_Dicke_V4_8.Text = ini.ReadSingle(Variable, "Dicke-Variable-8", 0) / 1000
        Text_Dicke_V4_9.Text = ini.ReadSingle(Variable, "Dicke-Variable-9", 0) / 1000
        Text_Dicke_V4_10.Text = ini.ReadSingle(Variable, "Dicke-Variable-10", 0) / 1000

        'Varible 4 - Dichte
        Text_Dichte_V4_1.Text = ini.ReadSingle(Variable, "Dichte-Variable-1", 0) / 1000
        ' Density for Variable 4, stored value / 1000.
        Text_Dichte_V4_2.Text = ini.ReadSingle(Variable, "Dichte-Variable-2", 0) / 1000
        Text_Dichte_V4_3.Text = ini.ReadSingle(Variable, "Dichte-Variable-3", 0) / 1000
        Text_Dichte_V4_4.Text = ini.ReadSingle(Variable, "Dichte-Variable-4", 0) / 1000
        Text_Dichte_V4_5.Text = ini.ReadSingle(Variable, "Dichte-Variable-5", 0) / 1000
        Text_Dichte_V4_6.Text = ini.ReadSingle(Variable, "Dichte-Variable-6", 0) / 1000
        Text_Dichte_V4_7.Text = ini.ReadSingle(Variable, "Dichte-Variable-7", 0) / 1000
        Text_Dichte_V4_8.Text = ini.ReadSingle(Variable, "Dichte-Variable-8", 0) / 1000
        Text_Dichte_V4_9.Text = ini.ReadSingle(Variable, "Dichte-Variable-9", 0) / 1000
        Text_Dichte_V4_10.Text = ini.ReadSingle(Variable, "Dichte-Variable-10", 0) / 1000

        'Varible 4 - Lambda
        Text_Lambda_V4_1.Text = ini.ReadSingle(Variable, "Lambda-Variable-1", 0) / 1000
        ' Lambda for Variable 4, stored value / 1000. After index 10 the variable groups are
        ' complete.
        Text_Lambda_V4_2.Text = ini.ReadSingle(Variable, "Lambda-Variable-2", 0) / 1000
        Text_Lambda_V4_3.Text = ini.ReadSingle(Variable, "Lambda-Variable-3", 0) / 1000
        Text_Lambda_V4_4.Text = ini.ReadSingle(Variable, "Lambda-Variable-4", 0) / 1000
        Text_Lambda_V4_5.Text = ini.ReadSingle(Variable, "Lambda-Variable-5", 0) / 1000
        Text_Lambda_V4_6.Text = ini.ReadSingle(Variable, "Lambda-Variable-6", 0) / 1000
        Text_Lambda_V4_7.Text = ini.ReadSingle(Variable, "Lambda-Variable-7", 0) / 1000
        Text_Lambda_V4_8.Text = ini.ReadSingle(Variable, "Lambda-Variable-8", 0) / 1000
        Text_Lambda_V4_9.Text = ini.ReadSingle(Variable, "Lambda-Variable-9", 0) / 1000
        Text_Lambda_V4_10.Text = ini.ReadSingle(Variable, "Lambda-Variable-10", 0) / 1000

        'U-Wert_1    
        Text_UWert_1_RSI.Text = ini.ReadSingle("UWert-1", "UWert-RSI", 0) / 1000
        ' The surface resistances RSI and RSE of the first U-value set are scaled like the layer
        ' values. A stored 130 becomes 0.13, and a stored 40 becomes 0.04.
        Text_UWert_1_RSE.Text = ini.ReadSingle("UWert-1", "UWert-RSE", 0) / 1000

        ' Checked receives the Single through implicit conversion to Boolean. A value of 0, which
        ' is also the default for a missing key, leaves the box unchecked, and any other value,
        ' such as 1 or -1, checks it. Boxes 1 to 8 share their index with the eight component
        ' rows.
        Check_UWert_1_Bauteil_1.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-1", 0)
        Check_UWert_1_Bauteil_2.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-2", 0)
        Check_UWert_1_Bauteil_3.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-3", 0)
        Check_UWert_1_Bauteil_4.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-4", 0)
        Check_UWert_1_Bauteil_5.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-5", 0)
        Check_UWert_1_Bauteil_6.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-6", 0)
        Check_UWert_1_Bauteil_7.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-7", 0)
        ' Flag 8 ends the first U-value set; no ninth flag is read.
        Check_UWert_1_Bauteil_8.Checked = ini.ReadSingle("UWert-1", "UWert-Wert-8", 0)

        'U-Wert_2
        Text_UWert_2_RSI.Text = ini.ReadSingle("UWert-2", "UWert-RSI", 0) / 1000
        ' The second U-value set has its own RSI and RSE in section UWert-2, scaled by 1000 and
        ' independent of UWert-1.
        Text_UWert_2_RSE.Text = ini.ReadSingle("UWert-2", "UWert-RSE", 0) / 1000

        ' The eight flags of the second set follow the same zero/nonzero rule, so the two sets can
        ' mark different component rows.
        Check_UWert_2_Bauteil_1.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-1", 0)
        Check_UWert_2_Bauteil_2.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-2", 0)
        Check_UWert_2_Bauteil_3.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-3", 0)
        Check_UWert_2_Bauteil_4.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-4", 0)
        Check_UWert_2_Bauteil_5.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-5", 0)
        Check_UWert_2_Bauteil_6.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-6", 0)
        Check_UWert_2_Bauteil_7.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-7", 0)
        ' Flag 8 ends the second U-value set.
        Check_UWert_2_Bauteil_8.Checked = ini.ReadSingle("UWert-2", "UWert-Wert-8", 0)

        'Phi
        Text_Phi_Normvorgabe.Text = ini.ReadSingle("Allgemein", "Vorgabe_Phi", 0) / 1000
        ' The Phi standard value comes from section Allgemein, key Vorgabe_Phi, while the
        ' correction comes from section Phi, key Wert-Variable-0-0-0-0. Both are divided by 1000,
        ' so a stored 800 becomes 0.8.
        Text_Phi_Korrektur.Text = ini.ReadSingle("Phi", "Wert-Variable-0-0-0-0", 0) / 1000


        ' Runs only after every control above has been filled. Anything Phi_Laden reads from these
        ' controls or from VB_Verzeichnis therefore already belongs to the record loaded here.
        Phi_Laden()

    End Sub

End Class
End Namespace
