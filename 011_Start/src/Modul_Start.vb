Imports System.IO
Imports Microsoft.Win32

Namespace Start
''' <summary>
''' Start-up settings of this build of the program: what VB_Version holds (names, numbers, paths, style) and the
''' file association of its project files.
''' </summary>
Module Modul_Start

    ''' <summary>
    ''' Fills VB_Version. The maker number 17 runs the licence check at the start and offers both catalogue tools in
    ''' the overview. Data and licence files live in the user's application data folder, work files in a folder of
    ''' their own under the temporary folder (the program empties it at the start).
    ''' </summary>
    Public Sub Version_setzen()
        Dim Programmordner As String = My.Application.Info.DirectoryPath
        Dim Datenordner As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Start")
        Dim Tempordner As String = Path.Combine(Path.GetTempPath(), "Start-" & Environment.UserName) & Path.DirectorySeparatorChar

        With VB_Version
            .Programmname = "Wärmebrückenkatalog Beiblatt 2"
            .Versionsnummer = My.Application.Info.Version.ToString()
            .Hersteller = "Hersteller 17"
            .HerstellerNummer = 17
            .SEVKennung = "GEG-PRO-13"
            .Kopfzeilename = .Programmname
            .Fusszeile = .Programmname & " " & .Versionsnummer
            .Projektname = "Wärmebrückenprojekt"
            .Dateiendung = "wbp"
            .Dateiname = ""
            .DatenPfad = Datenordner
            .DatenPfadLizenz = Datenordner
            .Datendatei = Path.Combine(Datenordner, "Start.ini")
            .Datendatei_XML = Path.Combine(Datenordner, "Start.xml")
            .TempPfad = Tempordner
            .VorlagenPfad = Path.Combine(Programmordner, "Vorlagen")
            .Style = Path.Combine(Programmordner, "Styles", "Office2010Blue.isl")
            .Optik = 1
            .CALNETRA_Logo = False
            .Entwicklung = False
            .Ausgabe_nicht_als_PDF = False
            .Demo = True
            .Druckstyle = 0
            .Bildnummer = 0
            .Calculation = 0
            .Calculation_Decimaltrennzeichen = 0
        End With

        Directory.CreateDirectory(Datenordner)
        Directory.CreateDirectory(Tempordner)

        Dim Datei_INI As Modul_INI = New Modul_INI(VB_Version.Datendatei)
        VB_Version.Decimaltrennzeichen = Datei_INI.ReadInteger("Daten", "Decimaltrennzeichen", 0)
        ' Picture scales in tenths (the company-data form offers 4 to 10); 10 keeps pictures at their size.
        VB_Version.Scale_Import = Datei_INI.ReadInteger("Daten", "Scale-Import", 10)
        VB_Version.Scale_Print = Datei_INI.ReadInteger("Daten", "Scale-Print", 10)
        VB_Version.Lizenzname = Datei_INI.ReadString("Daten", "Lizenzname", "")
        VB_Version.Lizenznummer = Datei_INI.ReadString("Daten", "Lizenznummer", "")
        ' Company data and folders as the company-data form writes them (an empty first name opens that form).
        With VB_Allgemein.Firmendaten
            .Name_1 = Datei_INI.ReadString("Firmendaten", "Name_1", "")
            .Name_2 = Datei_INI.ReadString("Firmendaten", "Name_2", "")
            .Strasse = Datei_INI.ReadString("Firmendaten", "Strasse", "")
            .PLZ = Datei_INI.ReadString("Firmendaten", "PLZ", "")
            .Ort = Datei_INI.ReadString("Firmendaten", "Ort", "")
            .Telefon = Datei_INI.ReadString("Firmendaten", "Telefon", "")
            .Fax = Datei_INI.ReadString("Firmendaten", "Fax", "")
            .Email = Datei_INI.ReadString("Firmendaten", "Email", "")
            .Buerozeile = Datei_INI.ReadString("Firmendaten", "Buerozeile", "")
            .dena = Datei_INI.ReadString("Firmendaten", "dena", "")
            .Bafa = Datei_INI.ReadString("Firmendaten", "Bafa", "")
        End With
        VB_Version.Verzeichnisse.Projekt_Laden = Datei_INI.ReadString("Verzeichnisse", "Projekt_Laden", "")
        VB_Version.Verzeichnisse.Projekt_Speichern = Datei_INI.ReadString("Verzeichnisse", "Projekt_Speichern", "")
        VB_Version.TempPfad = Datei_INI.ReadString("Verzeichnisse", "Projekt_Temp", VB_Version.TempPfad)
        Directory.CreateDirectory(VB_Version.TempPfad)
    End Sub

    ''' <summary>
    ''' Registers the project file extension for the current user so that a double click opens the file with this
    ''' program. Outside Windows there is nothing to register; a failure never stops the start.
    ''' </summary>
    Public Sub Verknuepfung_Setzen(ByVal Projektname As String, ByVal Dateiendung As String, ByVal Programmpfad As String)
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Exit Sub
        Try
            Dim Klasse As String = "Start." & Dateiendung
            Using Schluessel As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Classes\." & Dateiendung)
                Schluessel.SetValue("", Klasse)
            End Using
            Using Schluessel As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Classes\" & Klasse)
                Schluessel.SetValue("", Projektname)
            End Using
            Using Schluessel As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Classes\" & Klasse & "\shell\open\command")
                Schluessel.SetValue("", """" & Programmpfad & """ ""%1""")
            End Using
        Catch ex As Exception
            ' Without the association the program still starts; files are then opened from the menu.
        End Try
    End Sub

End Module
End Namespace
