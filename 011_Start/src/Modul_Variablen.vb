' Holds the program's shared data model and the routines that reset it to defaults. The data is
' one structure each for version settings, general project data and boundary settings, plus
' fixed-size arrays of VarWaermebruecke records, VarBerechnungen rows and VarNav entries. Every
' VarWaermebruecke nests lists of U-values, materials, boundaries with geometry, modules, Psi
' tables, catalogue data, results and L2D tables. Variablen_Zuruecksetzen runs the four reset
' routines; the bridge and calculation resets take an inclusive index range, so a caller can clear
' one slot or the whole array. A bridge's nested arrays stay Nothing until its reset ReDims them,
' so that reset has to run for an index before its lists are used.
Imports DevComponents.DotNetBar
Imports System.Drawing.Printing

Namespace Start

''' <summary>
''' Public members of a VB Module are shared and reachable by unqualified name from the whole
''' project, so each field below exists once; a write to VB_Waermebruecke(i) anywhere is seen by all
''' other code.
''' </summary>
Module Modul_Variablen

    '###############################################################################################################
    '###############################################################################################################
    '########### Festlegen der statischen Arrays ###################################################################
    '###############################################################################################################
    '###############################################################################################################

    Public Const VB_Anzahl_Waermebruecke As Single = 200    'Die 1. Stelle wird bei 1 Beginnend benutzt, 0 ist der Datenträger
    ''' <summary>
    ''' Gives VB_Berechnungen 501 elements, indices 0 to 500, and Variablen_Zuruecksetzen clears
    ''' that whole range.
    ''' </summary>
    Public Const VB_Anzahl_Berechnungen As Single = 500    'Die 1. Stelle wird bei 1 Beginnend benutzt, 0 ist der Datenträger
    ''' <summary>
    ''' Upper bound for each bridge's InputDataUValueList, so every reset bridge carries 21 U-value
    ''' entries.
    ''' </summary>
    Public Const VB_Anzahl_UWert As Single = 20            'Die 1. Stelle wird bei 1 Beginnend benutzt
    ''' <summary>
    ''' Upper bound for each bridge's ModuleList, giving 21 entries after a reset.
    ''' </summary>
    Public Const VB_Anzahl_Module As Single = 20           'Die 1. Stelle wird bei 1 Beginnend benutzt
    ''' <summary>
    ''' Upper bound for each bridge's PsiValueCalcTable, giving 21 rows after a reset.
    ''' </summary>
    Public Const VB_Anzahl_CalcTable As Single = 20            'Die 1. Stelle wird bei 1 Beginnend benutzt
    ''' <summary>
    ''' Used as the bound for more than materials: the bridge reset sizes MaterialList,
    ''' InputDataAreaList, InputDataBoundaryList, BoundaryListPsiValues and every GeometryList in
    ''' area and boundary entries with it. Geometry grows with the square of this value; at 100,
    ''' each of the 101 area entries holds its own 101 coordinates.
    ''' </summary>
    Public Const VB_Anzahl_Material As Single = 100         'Die 1. Stelle wird bei 1 Beginnend benutzt
    Public Const VB_Anzahl_Randbedingungen As Single = 100  'Die 1. Stelle wird bei 1 Beginnend benutzt
    Public Const VB_Anzahl_Koordinaten As Integer = 100      'Die 1. Stelle wird bei 1 Beginnend benutzt
    ''' <summary>
    ''' Upper bound for L2dMatrixLineList, giving 11 matrix lines per bridge next to the separate
    ''' L2dMatrixHeader.
    ''' </summary>
    Public Const VB_Anzahl_Matrix As Integer = 10          'Die 1. Stelle wird bei 1 Beginnend benutzt   
    ''' <summary>
    ''' Upper bound for the room-to-room list inside every l2dPsiCalcList entry, so each entry gets
    ''' 11 lines.
    ''' </summary>
    Public Const VB_Anzahl_L2dRoomToRoomList As Integer = 10
    ''' <summary>
    ''' Upper bound for the U-value list inside every l2dPsiCalcList entry, 11 lines each.
    ''' </summary>
    Public Const VB_Anzahl_L2dUValueList As Integer = 10
    ''' <summary>
    ''' Upper bound for l2dPsiCalcList itself, 11 entries per bridge, each carrying its own two
    ''' sub-lists.
    ''' </summary>
    Public Const VB_Anzahl_L2dPsiCalcList As Integer = 10
    ''' <summary>
    ''' Sizes VB_NavLabel to 501 entries; none of the reset routines here touch that array.
    ''' </summary>
    Public Const VB_Anzahl_Nav As Single = 500


    Public Const Multiplikator As Single = 1000
    Public Const VB_Anzahl_Varianten As Single = 4

    ''' <summary>
    ''' Single global instance; Variablen_Zuruecksetzen does not reset it, so paths, licence data
    ''' and print settings in it survive a project reset.
    ''' </summary>
    Public VB_Version As VarVersion
    ''' <summary>
    ''' Reset by Variablen_Allgemein_Zuruecksetzen, which clears the remark, the report file and the
    ''' project addresses but leaves Firmendaten as it is.
    ''' </summary>
    Public VB_Allgemein As VarAllgemein
    ''' <summary>
    ''' Its two Single arrays are Nothing until Variablen_Randbedingungen_Zuruecksetzen ReDims them,
    ''' so indexing them before the first reset throws a NullReferenceException.
    ''' </summary>
    Public VB_Randbedingungen As VarRandbedingungen

    ''' <summary>
    ''' Allocated when the module loads, with every element a default structure whose strings and
    ''' arrays are Nothing; the nested lists of element i become usable only once
    ''' Variablen_Waermebruecke_Zuruecksetzen has covered i.
    ''' </summary>
    Public VB_Waermebruecke(VB_Anzahl_Waermebruecke) As VarWaermebruecke
    ''' <summary>
    ''' Elements start with Nothing strings; Variablen_Berechnungen_Zuruecksetzen turns them into ""
    ''' and zeroes Ergebnis.
    ''' </summary>
    Public VB_Berechnungen(VB_Anzahl_Berechnungen) As VarBerechnungen
    ''' <summary>
    ''' Entries start with Nothing strings and zero numbers, and nothing in this module initialises
    ''' them.
    ''' </summary>
    Public VB_NavLabel(VB_Anzahl_Nav) As VarNav


    ''' <summary>
    ''' Boolean switches held in VarVersion.Ausdruck; the reset routines never touch them, so the
    ''' choices persist across Variablen_Zuruecksetzen.
    ''' </summary>
    Public Structure VarAusdruck
        Dim Deckblatt As Boolean
        Dim Vorbemerkung As Boolean
        Dim Uebersicht As Boolean
        Dim Varianten As Boolean
        Dim Berechnungen As Boolean
        Dim Bericht As Boolean
        Dim Projektdaten As Boolean
        Dim Waermebruecken As Boolean
        Dim KFW_Formblatt As Boolean
        Dim Normen As Boolean   '< als PDF hinzufügen
    End Structure

    ''' <summary>
    ''' One row of VB_Berechnungen. Ergebnis is Single, so a stored result keeps about seven
    ''' significant digits, while most other numeric data in this module is Double.
    ''' </summary>
    Public Structure VarBerechnungen
        Dim GUID As String
        Dim Bezeichnung As String
        Dim Aktiv As Boolean
        Dim Variable As String
        Dim Formel As String
        Dim Ergebnis As Single
    End Structure

    ''' <summary>
    ''' Lives in VB_Allgemein.Firmendaten and is not cleared by Variablen_Allgemein_Zuruecksetzen.
    ''' </summary>
    Public Structure VarFirmendaten
        Dim Name_1 As String
        Dim Name_2 As String
        Dim Strasse As String
        Dim PLZ As String
        Dim Ort As String
        Dim Telefon As String
        Dim Fax As String
        Dim Handy As String
        Dim Email As String
        Dim Buerozeile As String
        Dim dena As String
        Dim Bafa As String
        Dim Anzahl_Start As Integer
        Dim Autoupdate As Integer
    End Structure

    ''' <summary>
    ''' Per-bridge free text held in VarWaermebruecke.Generell; the bridge reset sets all six fields
    ''' to "".
    ''' </summary>
    Public Structure VarGenerell
        Dim PositionName As String
        Dim PositionNum As String
        Dim Remark1 As String
        Dim Remark2 As String
        Dim Remark3 As String
        Dim Remark4 As String
    End Structure

    ''' <summary>
    ''' Element type of VB_NavLabel; its numeric fields are Single, so integer-like values such as
    ''' Aktiv or Anzahl are stored as floating point.
    ''' </summary>
    Public Structure VarNav
        Dim Bezeichnung As String
        Dim Verzeichnis As String
        Dim Gliederung1 As Single
        Dim Gliederung2 As Single
        Dim Gliederung3 As Single
        Dim BB2Nr As String
        Dim Quelle As String
        Dim Ausfuehrungsart1 As String
        Dim Ausfuehrungsart2 As String
        Dim Ausfuehrungsart3 As String
        Dim Bemerkung As String
        Dim Referenz As Single
        Dim Referenz2 As Single
        Dim Kategorie As String
        Dim Randbedingung As Single
        Dim Bereich As Single
        Dim Bauteil As Single
        Dim Art As String
        Dim Aktiv As Single
        Dim Anzahl As Single
        Dim Katalog As Single
    End Structure

    ''' <summary>
    ''' Element type of the GeometryList arrays in VarBoundary and VarMaterial; the bridge reset
    ''' allocates 101 of them per list and sets coordinates to 0.
    ''' </summary>
    Public Structure VarGeometryCoordinate
        Dim GUID As String
        Dim Name As String
        Dim Number As Integer
        Dim xCoord As Double
        Dim yCoord As Double
    End Structure

    ''' <summary>
    ''' VarUValue.UValuePositionList holds exactly one of these, not an array; the bridge reset
    ''' zeroes all three values.
    ''' </summary>
    Public Structure VarGeometryUValuePosition
        Dim Direction As Double
        Dim xPos As Double
        Dim yPos As Double
    End Structure

    ''' <summary>
    ''' Element of InputDataBoundaryList. The Rs, RsPsi, RsF and Temp, TempPsi, TempF fields keep
    ''' separate values per calculation method side by side, and GeometryList is a separate array
    ''' per boundary, allocated with 101 coordinates by the bridge reset.
    ''' </summary>
    Public Structure VarBoundary
        Dim GUID As String
        Dim Name As String
        Dim ShortName As String
        Dim Number As Integer
        Dim Typ As String
        Dim HeatFlow_q As Double
        Dim isAdiabat As Boolean
        Dim isInside As Boolean
        Dim Length As Double
        Dim Rs As Double                'rSI nach dem  PsiBB2 - Verfahren
        Dim RsPsi As Double             'rSI nach der Psi-Calculation
        Dim RsF As Double               'rSI nach der fRsi-Calculation
        Dim Temp As Double
        Dim TempPsi As Double
        Dim TempF As Double
        Dim GeometryList() As VarGeometryCoordinate
    End Structure

    ''' <summary>
    ''' Element of BoundaryListPsiValues, sized with VB_Anzahl_Material. Number is a String here
    ''' while VarBoundary.Number is an Integer, so copying between the two lists goes through a
    ''' conversion.
    ''' </summary>
    Public Structure VarBoundaryListPsiValues
        Dim GUID As String
        Dim Number As String
        Dim Typ As String
        Dim Temperature As Double   'Bei Innen==>Temperatur / Bei Aussen Temperaturdifferenz dT
        Dim RS As Double            'Limitierung Wärmeinput siehe Beiblatt 1
        Dim Length As Double
        Dim HeatFlow_q As Double    'Ist nur für das Ergebnis aktiv  (q.WS x Länge)
        Dim IsAdiabat As Boolean
    End Structure

    Public Structure VarVerzeichnisse
        Dim Projekt_Laden As String
        Dim Projekt_Speichern As String
    End Structure

    ''' <summary>
    ''' Shared by MaterialList and InputDataAreaList. The bridge reset allocates GeometryList only
    ''' for InputDataAreaList entries, so a MaterialList entry's GeometryList stays Nothing.
    ''' </summary>
    Public Structure VarMaterial
        Dim GUID As String
        Dim Name As String
        Dim ShortName As String
        Dim Lambda As Double
        Dim LambdaY As Double
        Dim PictureMaterial As String
        Dim GeometryList() As VarGeometryCoordinate
    End Structure

    ''' <summary>
    ''' Element of Katalog_MaterialList, which the bridge reset sizes to 11 entries with a literal
    ''' bound.
    ''' </summary>
    Public Structure VarKatalogMaterial
        Dim GUID As String
        Dim Name As String
        Dim ShortName As String
        Dim Lambda As Double
        Dim Rohdichte As Double
        Dim Dicke As Double
        Dim BB2Nummer As String
    End Structure

    ''' <summary>
    ''' Element of Katalog_UValueList, which the bridge reset sizes to 3 entries with a literal
    ''' bound.
    ''' </summary>
    Public Structure VarKatalogUValue
        Dim GUID As String
        Dim Name As String
        Dim ShortName As String
        Dim ValueU As Double
    End Structure

    ''' <summary>
    ''' Element of ModuleList; the bridge reset clears strings to "", IsAttachment to False and the
    ''' three lengths to 0.
    ''' </summary>
    Public Structure VarModule
        Dim GUID As String
        Dim Name As String
        Dim Nr As String
        Dim Description As String
        Dim IsAttachment As Boolean
        Dim L_mod As Double
        Dim L_x As Double
        Dim L2D_mod As Double
        Dim TypeName As String          '< Ist ein reines Mapping für den Typ des Dialoges
    End Structure

    ''' <summary>
    ''' Row of PsiValueCalcTable, 21 rows per bridge after reset, holding a Formula string next to
    ''' its numeric Value.
    ''' </summary>
    Public Structure VarPsiValueCalcTable
        Dim GUID As String
        Dim Nr As String
        Dim Formula As String
        Dim ShortName As String
        Dim Value As Double
    End Structure

    Public Structure VarSystemPictures
        Dim PictureBoundary As String
        Dim PictureGradient As String
        Dim PictureHatched As String
        Dim PictureHeatFlow As String
        Dim PictureIsotherm As String
        Dim PictureTemTable As String
    End Structure

    ''' <summary>
    ''' Element of InputDataUValueList; the bridge reset clears every field, including the nested
    ''' position.
    ''' </summary>
    Public Structure VarUValue
        Dim GUID As String
        Dim Name As String
        Dim ShortName As String
        Dim Fx As Double
        Dim FxLongName As String
        Dim FxName As String
        Dim ValueLength As Double
        Dim ValueU As Double
        Dim UValuePositionList As VarGeometryUValuePosition
    End Structure

    ''' <summary>
    ''' Keeps the header line apart from the body lines; only L2dMatrixLineList is an array, 11
    ''' lines after a reset.
    ''' </summary>
    Public Structure Varl2dMatrix
        Dim L2dMatrixHeader As VarL2DMatrixLine
        Dim L2dMatrixLineList() As VarL2DMatrixLine
    End Structure

    ''' <summary>
    ''' All eight values are Strings, so numbers in a matrix line are kept as text and need
    ''' converting before arithmetic.
    ''' </summary>
    Public Structure VarL2DMatrixLine
        Dim GUID As String
        Dim Name As String
        Dim Picture As String
        Dim Value1 As String
        Dim Value2 As String
        Dim Value3 As String
        Dim Value4 As String
        Dim Value5 As String
        Dim Value6 As String
        Dim Value7 As String
        Dim Value8 As String
    End Structure

    ''' <summary>
    ''' Line of a room-to-room list inside Varl2dPsiCalcList; the bridge reset zeroes its four
    ''' Double fields.
    ''' </summary>
    Public Structure VarL2DRoomToRoomLine
        Dim GUID As String
        Dim Name As String
        Dim DeltaT As Double
        Dim Factor As Double
        Dim L2dValue As Double
        Dim Q As Double
    End Structure

    ''' <summary>
    ''' Line of an L2D U-value list; the length field is spelled Lenght, and code has to use that
    ''' spelling.
    ''' </summary>
    Public Structure VarL2DUValueLine
        Dim GUID As String
        Dim Name As String
        Dim Factor As Double
        Dim Lenght As Double
        Dim UValue As Double
    End Structure

    ''' <summary>
    ''' Three levels of nested arrays: the matrix lines, the Psi calc list, and two line lists in
    ''' each Psi calc entry, all allocated by the bridge reset.
    ''' </summary>
    Public Structure VarL2dCalculation
        Dim Picture As String
        Dim Auswahl_PsiValue As Integer
        Dim l2dMatrix As Varl2dMatrix
        Dim l2dPsiCalcList() As Varl2dPsiCalcList
    End Structure

    ''' <summary>
    ''' Entry of l2dPsiCalcList. Laenge_Formel is reset to "0" like the bridge-level formula, and
    ''' its two line lists get 11 entries each.
    ''' </summary>
    Public Structure Varl2dPsiCalcList
        Dim GUID As String
        Dim Name As String
        Dim Number As Integer
        Dim PsiValue As Double
        Dim Suml2D As Double
        Dim SumQ As Double
        Dim SumUValue As Double
        Dim L2dRoomToRoomList() As VarL2DRoomToRoomLine
        Dim L2dUValueList() As VarL2DUValueLine
        Dim Laenge As Single
        Dim Laenge_Formel As String
    End Structure

    ''' <summary>
    ''' Result block of a Psi value calculation; the bridge reset zeroes every numeric and text
    ''' field except GUID.
    ''' </summary>
    Public Structure VarPsiValueCalculation
        Dim GUID As String
        Dim ConvergenzInPerCent As Double
        Dim MaxDeltaTemperature As Double
        Dim TextKindOfHeatflows As String
        Dim TotalHeatFlowBase As Double
        Dim TotalHeatFlowConvergence As Double
        Dim Value_f_L2D As Double
        Dim Value_L2D As Double
        Dim Value_Psi As Double
        Dim Value_Psi_rechn_ers As Double
        Dim Value_Psi_ref_det As Double
        Dim Value_Psi_ref_Ers As Double
    End Structure

    ''' <summary>
    ''' Result block of an f-value calculation; the bridge reset zeroes every numeric and text field
    ''' except GUID.
    ''' </summary>
    Public Structure VarFValueCalculation
        Dim GUID As String
        Dim ConvergenzInPerCent As Double
        Dim CriticalTemperature As Double
        Dim MinTemperatureInside As Double
        Dim MinTemperatureOutside As Double
        Dim OutsideTemperature As Double
        Dim RoomTemperature As Double
        Dim TextKindOfHeatflows As String
        Dim TotalHeatFlowBase As Double
        Dim TotalHeatFlowConvergence As Double
        Dim Value_f_Rsi As Double
        Dim Value_Tab1 As Double
        Dim Str_Tab1Corr As String
        Dim Str_Tab1Mate As String
        Dim Str_Tab1Place As String
    End Structure

    ''' <summary>
    ''' Catalogue selection per bridge; the bridge reset sets the four choices to 0 and the strings
    ''' to "".
    ''' </summary>
    Public Structure VarKatalog
        Dim Verzeichnis As String
        Dim Auswahl_1 As Integer
        Dim Auswahl_2 As Integer
        Dim Auswahl_3 As Integer
        Dim Auswahl_4 As Integer
        Dim Gleichwertigkeit As String
    End Structure

    ''' <summary>
    ''' Central per-bridge record. Being a Structure with array fields, assigning one element to
    ''' another, e.g. VB_Waermebruecke(2) = VB_Waermebruecke(1), copies the scalar fields but makes
    ''' both share the same list arrays, so edits to one list show in the other until a reset ReDims
    ''' fresh arrays.
    ''' </summary>
    Public Structure VarWaermebruecke
        Dim GUID As String
        Dim Bezeichnung As String
        Dim Aktiv As Boolean
        Dim CalcType As String
        Dim CalcWithMultiTemp As Boolean
        Dim Bb2ModuleCalcModus As String
        Dim Lage As String
        Dim Kennung As String
        Dim Quelle As Integer
        Dim Abschnitt_Beiblatt_2 As Integer
        Dim Abschnitt_Beiblatt_2_Nummer As String
        Dim Abschnitt_Beiblatt_2_Text As String
        Dim Laenge As Single
        Dim Laenge_Formel As String
        Dim Psi_Manuell As Single
        Dim Psi_Referenz As Single
        Dim Kategorie As String
        ''' <summary>
        ''' Five flags matching the five slots 0 to 4 of Waermebrueckenzuschlag_Variante; the reset
        ''' sets all to True, so a new record counts in every variant.
        ''' </summary>
        Dim Variante_0 As Boolean
        Dim Variante_1 As Boolean
        Dim Variante_2 As Boolean
        Dim Variante_3 As Boolean
        Dim Variante_4 As Boolean
        Dim Geladene_Datei_Pruefung As Boolean
        Dim Geladene_Datei_Name As String
        Dim Geladene_Datei_Datum As Date
        Dim Generell As VarGenerell
        Dim InputDataUValueList() As VarUValue
        Dim InputDataAreaList() As VarMaterial
        Dim InputDataBoundaryList() As VarBoundary
        Dim ModuleList() As VarModule
        Dim MaterialList() As VarMaterial
        Dim BoundaryListPsiValues() As VarBoundaryListPsiValues
        Dim PsiValueCalcTable() As VarPsiValueCalcTable
        Dim Katalog As VarKatalog
        Dim Gleichwertigkeit As VarGleichwertigkeit
        Dim Katalog_UValueList() As VarKatalogUValue
        Dim Katalog_MaterialList() As VarKatalogMaterial
        Dim ResultsPsiValueCalculation As VarPsiValueCalculation
        Dim ResultsFValueCalculation As VarFValueCalculation
        Dim L2dCalculation As VarL2dCalculation
        Dim SystemPictures As VarSystemPictures
        Dim ProtocolTextList As String
        Dim Berechnung_Verlust As Single
        Dim Bilddatei As Integer
        Dim Fehler As Boolean
    End Structure

    ''' <summary>
    ''' Equivalence data per bridge; the bridge reset clears every field of it.
    ''' </summary>
    Public Structure VarGleichwertigkeit
        Dim Verzeichnis As String
        Dim Art As Integer
        Dim Gliederung_1 As String
        Dim Gliederung_2 As String
        Dim Gliederung_3 As String
        Dim Bauteilname_1 As String
        Dim Bauteilname_2 As String
        Dim Bauteilname_3 As String
        Dim Bauteilname_4 As String
        Dim Abschnitt_1 As String
        Dim Abschnitt_2 As String
        Dim Abschnitt_3 As String
        Dim Abschnitt_4 As String
        Dim Ausfuehrung_1 As String
        Dim Ausfuehrung_2 As String
        Dim Ausfuehrung_3 As String
        Dim Bemerkung As String
        Dim Bauelement_Typ As Integer
        Dim Bauelement_Referenzwert_Ersatz As Single
        Dim Bauelement_Referenzwert_Detailliert As Single
        Dim Bauelement_Referenzwert_Korrekturwert As Single
        Dim Kategorie_Beiblatt As String
        Dim Kategorie_B As String
        Dim Kategorie_B_Referenzwert_Ersatz As Single
        Dim Kategorie_B_Referenzwert_Detailliert As Single
        Dim Randbedingung As Integer
        Dim Gleichwertigkeit As String
        Dim Zuschlag_HT As Single
        Dim Wert_A_B As Single
    End Structure

    ''' <summary>
    ''' Single global instance of general settings, reset by
    ''' Variablen_Randbedingungen_Zuruecksetzen; its two surcharge arrays get slots 0 to 4.
    ''' </summary>
    Public Structure VarRandbedingungen
        Dim Umfassungsflaeche As Single
        Dim Ausdruck_Wie As Integer
        Dim Ausdruck_Was As Integer
        Dim Vorlage_Psi_Ausdruck As Integer        '< PDF / Excel / Word
        Dim Vorlage_fRSI_Ausdruck As Integer        '< PDF / Excel / Word
        Dim Varianten_Aktiv As Boolean
        Dim Varianten_Anzahl As Integer
        Dim Waermebrueckenzuschlag_Variante() As Single
        Dim Waermebrueckenzuschlag_Delta_Variante() As Single
        Dim Gleichwertigkeit_Art As Integer
        Dim KFW_Sachverstaendiger_Name As String
        Dim KFW_Sachverstaendiger_Strasse As String
        Dim KFW_Sachverstaendiger_Strasse_Nr As String
        Dim KFW_Sachverstaendiger_PLZ As String
        Dim KFW_Sachverstaendiger_Ort As String
        Dim KFW_Bauvorhaben_Objekt As String
        Dim KFW_Bauvorhaben_Baujahr As String
        Dim KFW_Bauvorhaben_Strasse As String
        Dim KFW_Bauvorhaben_Strasse_Nr As String
        Dim KFW_Bauvorhaben_PLZ As String
        Dim KFW_Bauvorhaben_Ort As String
        Dim KFW_Ausstellungsdatum As Date
        Dim KFW_Energieeffizienzstufe As Integer
        Dim KFW_Basis As Integer
    End Structure

    ''' <summary>
    ''' Program-wide settings in VB_Version; none of the reset routines in this module write to it.
    ''' </summary>
    Public Structure VarVersion
        Dim DatenPfad As String
        Dim Datendatei As String
        Dim Datendatei_XML As String
        Dim DatenPfadLizenz As String
        Dim TempPfad As String
        Dim VorlagenPfad As String
        Dim Style As String
        Dim Optik As Integer
        Dim Hersteller As String
        Dim HerstellerNummer As Integer
        Dim Programmname As String
        Dim Kopfzeilename As String
        Dim Fusszeile As String
        Dim CALNETRA_Logo As Boolean
        Dim Versionsnummer As String
        Dim Projektname As String
        Dim Dateiendung As String
        Dim Dateiname As String
        Dim SEVKennung As String
        Dim Entwicklung As Boolean
        Dim Ausgabe_nicht_als_PDF As Boolean
        Dim Demo As Boolean     '< Soll das Programm als Demo laufen
        Dim Druckstyle As Integer
        Dim Bildnummer As Integer
        Dim Lizenzname As String
        Dim Lizenznummer As String
        Dim Ausdruck As VarAusdruck
        Dim Verzeichnisse As VarVerzeichnisse
        Dim Scale_Import As Single
        Dim Scale_Print As Single
        Dim Decimaltrennzeichen As Integer
        Dim Calculation As Integer
        Dim Calculation_Decimaltrennzeichen As Integer
    End Structure

    ''' <summary>
    ''' Held in VB_Allgemein; only the remark fields, the report file and Projektadressen are reset.
    ''' </summary>
    Public Structure VarAllgemein
        Dim Firmendaten As VarFirmendaten
        Dim Vorbemerkung As String
        Dim Vorbemerkung_Ausdruck As Boolean
        Dim Bericht_Datei As String
        Dim Projektadressen As VarProjektadressen
    End Structure

    ''' <summary>
    ''' Project addresses as text, except Ausstellungsdatum, which is a Date and takes the current
    ''' time on reset.
    ''' </summary>
    Public Structure VarProjektadressen
        Dim Bezeichnung As String
        Dim Bauvorhaben As String
        Dim Kurzbezeichnung As String
        Dim Bearbeiter As String
        Dim ProjektNr As String
        Dim Datum_Erstellt As String
        Dim Datum_Bearbeitet As String
        Dim Ausstellungsdatum As Date
        Dim Objekt_Strasse As String
        Dim Objekt_PLZ As String
        Dim Objekt_Ort As String
        Dim Objekt_Gemarkung As String
        Dim Objekt_Flurstueck As String
        Dim Objekt_Gebaeudeteil As String
        Dim Objekt_Bemerkung As String
        Dim Eigentuemer_Name_1 As String
        Dim Eigentuemer_Name_2 As String
        Dim Eigentuemer_Strasse As String
        Dim Eigentuemer_PLZ As String
        Dim Eigentuemer_Ort As String
        Dim Eigentuemer_Telefon As String
        Dim Eigentuemer_Fax As String
        Dim Eigentuemer_Handy As String
        Dim Eigentuemer_Email As String
        Dim Architekt_Name_1 As String
        Dim Architekt_Name_2 As String
        Dim Architekt_Strasse As String
        Dim Architekt_PLZ As String
        Dim Architekt_Ort As String
        Dim Architekt_Telefon As String
        Dim Architekt_Fax As String
        Dim Architekt_Handy As String
        Dim Architekt_Email As String
        Dim Fachplaner_1_Bezeichnung As String
        Dim Fachplaner_1_Name_1 As String
        Dim Fachplaner_1_Name_2 As String
        Dim Fachplaner_1_Strasse As String
        Dim Fachplaner_1_PLZ As String
        Dim Fachplaner_1_Ort As String
        Dim Fachplaner_1_Telefon As String
        Dim Fachplaner_1_Fax As String
        Dim Fachplaner_1_Handy As String
        Dim Fachplaner_1_Email As String
        Dim Fachplaner_2_Bezeichnung As String
        Dim Fachplaner_2_Name_1 As String
        Dim Fachplaner_2_Name_2 As String
        Dim Fachplaner_2_Strasse As String
        Dim Fachplaner_2_PLZ As String
        Dim Fachplaner_2_Ort As String
        Dim Fachplaner_2_Telefon As String
        Dim Fachplaner_2_Fax As String
        Dim Fachplaner_2_Handy As String
        Dim Fachplaner_2_Email As String
    End Structure

    ''' <summary>
    ''' Hier werden alle Variablen Zurückgesetzt, die momentan benutzt werden.
    ''' Sollten zusätzliche Variablen benutzt werden, dann dürfen diese nicht einfach genutzt werden, sondern Müssen immer initialisiert werden
    ''' </summary>
    Public Sub Variablen_Zuruecksetzen()
        ' Each call resets a separate global, so their order does not change the outcome. The
        ' bridge and calculation ranges start at 0, so slot 0 is cleared too: a full reset clears
        ' 201 bridge records and 501 calculation rows.
        Variablen_Allgemein_Zuruecksetzen()
        Variablen_Randbedingungen_Zuruecksetzen()
        ' The heaviest call here: per bridge it allocates 2 × 101 × 101 = 20,402 coordinate
        ' structures for area and boundary geometry alone, about 4.1 million for all 201 bridges.
        Variablen_Waermebruecke_Zuruecksetzen(0, VB_Anzahl_Waermebruecke)
        Variablen_Berechnungen_Zuruecksetzen(0, VB_Anzahl_Berechnungen)
    End Sub


    ''' <summary>
    ''' Writes into VB_Allgemein in place; because VB_Allgemein is a variable, the nested With on
    ''' Projektadressen also changes the stored field rather than a copy.
    ''' </summary>
    Public Sub Variablen_Allgemein_Zuruecksetzen()
        With VB_Allgemein
            ' Vorbemerkung holds RTF markup, so its empty default is a minimal RTF document with
            ' one blank Arial paragraph, not ""; a test against "" does not see a freshly reset
            ' remark as empty.
            .Vorbemerkung = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Arial;}}\viewkind4\uc1\pard\fs24\par}"
            .Vorbemerkung_Ausdruck = False
            .Bericht_Datei = ""
            With .Projektadressen
                .Bezeichnung = ""
                .Bauvorhaben = ""
                .Kurzbezeichnung = ""
                .Bearbeiter = ""
                .ProjektNr = ""
                .Datum_Erstellt = ""
                .Datum_Bearbeitet = ""
                ' Takes the clock time of the reset, so a freshly reset project already carries an
                ' issue date, and two resets yield different dates.
                .Ausstellungsdatum = Date.Now
                .Objekt_Strasse = ""
                .Objekt_PLZ = ""
                .Objekt_Ort = ""
                .Objekt_Gemarkung = ""
                .Objekt_Flurstueck = ""
                .Objekt_Gebaeudeteil = ""
                .Objekt_Bemerkung = ""
                .Eigentuemer_Name_1 = ""
                .Eigentuemer_Name_2 = ""
                .Eigentuemer_Strasse = ""
                .Eigentuemer_PLZ = ""
                .Eigentuemer_Ort = ""
                .Eigentuemer_Telefon = ""
                .Eigentuemer_Fax = ""
                .Eigentuemer_Handy = ""
                .Eigentuemer_Email = ""
                .Architekt_Name_1 = ""
                .Architekt_Name_2 = ""
                .Architekt_Strasse = ""
                .Architekt_PLZ = ""
                .Architekt_Ort = ""
                .Architekt_Telefon = ""
                .Architekt_Fax = ""
                .Architekt_Handy = ""
                .Architekt_Email = ""
                .Fachplaner_1_Bezeichnung = ""
                .Fachplaner_1_Name_1 = ""
                .Fachplaner_1_Name_2 = ""
                .Fachplaner_1_Strasse = ""
                .Fachplaner_1_PLZ = ""
                .Fachplaner_1_Ort = ""
                .Fachplaner_1_Telefon = ""
                .Fachplaner_1_Fax = ""
                .Fachplaner_1_Handy = ""
                .Fachplaner_1_Email = ""
                .Fachplaner_2_Bezeichnung = ""
                .Fachplaner_2_Name_1 = ""
                .Fachplaner_2_Name_2 = ""
                .Fachplaner_2_Strasse = ""
                .Fachplaner_2_PLZ = ""
                .Fachplaner_2_Ort = ""
                .Fachplaner_2_Telefon = ""
                .Fachplaner_2_Fax = ""
                .Fachplaner_2_Handy = ""
                .Fachplaner_2_Email = ""
            End With
        End With

    End Sub


    ''' <summary>
    ''' Resets the global boundary settings and reallocates the two surcharge arrays; it must run
    ''' before anything indexes those arrays.
    ''' </summary>
    Public Sub Variablen_Randbedingungen_Zuruecksetzen()

        Dim i As Integer

        With VB_Randbedingungen
            .Ausdruck_Was = 0
            .Ausdruck_Wie = 0
            .Umfassungsflaeche = 0
            .Varianten_Aktiv = False
            ' One variant by default while Varianten_Aktiv is False.
            .Varianten_Anzahl = 1
            .Gleichwertigkeit_Art = 0
            .Vorlage_Psi_Ausdruck = 0
            .Vorlage_fRSI_Ausdruck = 0
            ' ReDim without Preserve discards the previous array, so earlier surcharge values are
            ' lost; bound 4 gives slots 0 to 4, matching Variante_0 to Variante_4 on each bridge.
            ' The loop after it writes 0 into slots that ReDim has already zeroed.
            ReDim .Waermebrueckenzuschlag_Variante(4)
            For i = 0 To 4
                .Waermebrueckenzuschlag_Variante(i) = 0
            Next
            ' Same treatment for the delta array: fresh five-slot array, then an explicit zero
            ' loop.
            ReDim .Waermebrueckenzuschlag_Delta_Variante(4)
            For i = 0 To 4
                .Waermebrueckenzuschlag_Delta_Variante(i) = 0
            Next
            .KFW_Sachverstaendiger_Name = ""
            .KFW_Sachverstaendiger_Strasse = ""
            .KFW_Sachverstaendiger_Strasse_Nr = ""
            .KFW_Sachverstaendiger_PLZ = ""
            .KFW_Sachverstaendiger_Ort = ""
            .KFW_Bauvorhaben_Objekt = ""
            .KFW_Bauvorhaben_Baujahr = ""
            .KFW_Bauvorhaben_Strasse = ""
            .KFW_Bauvorhaben_Strasse_Nr = ""
            .KFW_Bauvorhaben_PLZ = ""
            .KFW_Bauvorhaben_Ort = ""
            ' Set to the current time, like the project issue date in
            ' Variablen_Allgemein_Zuruecksetzen.
            .KFW_Ausstellungsdatum = Date.Now
            .KFW_Energieeffizienzstufe = 0
            .KFW_Basis = 0
        End With
    End Sub


    ''' <summary>
    ''' Clears bridges von to bis, both inclusive. The Single bounds are stepped by 1 and converted
    ''' to Integer when indexing; if von is greater than bis the loop does nothing, and a bis above
    ''' VB_Anzahl_Waermebruecke throws IndexOutOfRangeException once i passes 200.
    ''' </summary>
    Public Sub Variablen_Waermebruecke_Zuruecksetzen(von As Single, bis As Single)

        '######################################################################
        '### Setzen aller Funktionen für Wärmebrücken auf 0 bzw. Default ######
        '######################################################################

        Dim i As Single
        Dim j As Single
        Dim ii As Single

        ' With whole-number bounds a Single counter steps exactly, e.g. 3 to 5 visits 3, 4, 5.
        For i = von To bis
            ' With on an array element binds to the element itself, so every assignment below
            ' lands in VB_Waermebruecke(i); a With on a copy, such as a function result, would
            ' change nothing stored.
            With VB_Waermebruecke(i)
                ' The ReDims have to precede the clearing loops: in a never-reset element these
                ' arrays are Nothing, and writing .InputDataUValueList(j) would throw. ReDim also
                ' gives fresh arrays, detaching this element from any other structure that shared
                ' the old ones.
                ReDim .InputDataUValueList(VB_Anzahl_UWert)
                ReDim .ModuleList(VB_Anzahl_Module)
                ReDim .MaterialList(VB_Anzahl_Material)
                ReDim .PsiValueCalcTable(VB_Anzahl_CalcTable)
                ' Sized by VB_Anzahl_Material, so BoundaryListPsiValues has 101 entries, matching
                ' InputDataBoundaryList.
                ReDim .BoundaryListPsiValues(VB_Anzahl_Material)
                ReDim .InputDataAreaList(VB_Anzahl_Material)
                ' Each area entry gets its own 101-element GeometryList; ii is a Single converted
                ' to an Integer index.
                For ii = 0 To VB_Anzahl_Material
                    ReDim .InputDataAreaList(ii).GeometryList(VB_Anzahl_Material)
                Next
                ' Boundary entries get the same 101 × 101 geometry layout as the area entries.
                ReDim .InputDataBoundaryList(VB_Anzahl_Material)
                For ii = 0 To VB_Anzahl_Material
                    ReDim .InputDataBoundaryList(ii).GeometryList(VB_Anzahl_Material)
                Next
                ' Allocates three levels of L2D arrays: 11 matrix lines, 11 Psi calc entries, and
                ' inside each entry 11 room-to-room and 11 U-value lines, i.e. 242 sub-lines per
                ' bridge.
                With .L2dCalculation
                    With .l2dMatrix
                        ReDim .L2dMatrixLineList(VB_Anzahl_Matrix)
                    End With
                    ReDim .l2dPsiCalcList(VB_Anzahl_L2dPsiCalcList)
                    For ii = 0 To VB_Anzahl_L2dPsiCalcList
                        With .l2dPsiCalcList(ii)
                            ReDim .L2dRoomToRoomList(VB_Anzahl_L2dRoomToRoomList)
                            ReDim .L2dUValueList(VB_Anzahl_L2dUValueList)
                        End With

                    Next
                End With

                .GUID = ""
                .Bezeichnung = ""
                .Lage = ""
                .Kennung = ""
                .Quelle = 0
                .Aktiv = False
                ' New records default to CalcType "psiValue" with the multi-temperature option
                ' off.
                .CalcType = "psiValue"
                .CalcWithMultiTemp = False
                .Bb2ModuleCalcModus = ""
                .Laenge = 0
                .Laenge_Formel = "0"    '< Sonst gibt es Fehler
                .Psi_Manuell = 0
                .Psi_Referenz = 0
                .Kategorie = ""
                .Abschnitt_Beiblatt_2 = 0
                ' A reset record falls into section number "-" with the text "Sonstige Details"
                ' and section index 0.
                .Abschnitt_Beiblatt_2_Nummer = "-"
                .Abschnitt_Beiblatt_2_Text = "Sonstige Details"
                .Geladene_Datei_Pruefung = False
                .Geladene_Datei_Name = ""
                ' Set to the current time even though no file is recorded, since
                ' Geladene_Datei_Name is "" and the check flag is False.
                .Geladene_Datei_Datum = Date.Now
                ' All five variant flags start True.
                .Variante_0 = True
                .Variante_1 = True
                .Variante_2 = True
                .Variante_3 = True
                .Variante_4 = True
                .Fehler = False
                .Berechnung_Verlust = 0
                .Bilddatei = 0

                'Das Ausfüllen der unterstehenden "Generellen Daten" ist erst mal uninteressant
                .Generell.PositionNum = ""
                ' These fields are still cleared, so stale text from an earlier record in this
                ' slot does not remain.
                .Generell.PositionName = ""
                .Generell.Remark1 = ""
                .Generell.Remark2 = ""
                .Generell.Remark3 = ""
                .Generell.Remark4 = ""

                .Katalog.Verzeichnis = ""
                .Katalog.Auswahl_1 = 0
                .Katalog.Auswahl_2 = 0
                .Katalog.Auswahl_3 = 0
                .Katalog.Auswahl_4 = 0
                .Katalog.Gleichwertigkeit = ""

                ' Clears every equivalence field of the record.
                With .Gleichwertigkeit
                    .Verzeichnis = ""
                    .Art = 0
                    .Gliederung_1 = ""
                    .Gliederung_2 = ""
                    .Gliederung_3 = ""
                    .Bauteilname_1 = ""
                    .Bauteilname_2 = ""
                    .Bauteilname_3 = ""
                    .Bauteilname_4 = ""
                    .Abschnitt_1 = ""
                    .Abschnitt_2 = ""
                    .Abschnitt_3 = ""
                    .Abschnitt_4 = ""
                    .Ausfuehrung_1 = ""
                    .Ausfuehrung_2 = ""
                    .Ausfuehrung_3 = ""
                    .Bemerkung = ""
                    .Bauelement_Typ = 0
                    .Bauelement_Referenzwert_Ersatz = 0
                    .Bauelement_Referenzwert_Detailliert = 0
                    .Bauelement_Referenzwert_Korrekturwert = 0
                    .Kategorie_Beiblatt = ""
                    .Kategorie_B = 0
                    .Kategorie_B_Referenzwert_Ersatz = 0
                    .Kategorie_B_Referenzwert_Detailliert = 0
                    .Randbedingung = 0
                    .Gleichwertigkeit = ""
                    .Zuschlag_HT = 0
                    .Wert_A_B = 0
                End With



                'Input-Daten
                '#################################################################################################################
                'U-Value Parameters
                For j = 0 To VB_Anzahl_UWert
                    With .InputDataUValueList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .Fx = 0
                        .FxLongName = ""
                        .FxName = ""
                        .ValueLength = 0
                        .ValueU = 0
                        With .UValuePositionList
                            .Direction = 0
                            .xPos = 0
                            .yPos = 0
                        End With
                    End With
                Next


                'Material
                For j = 0 To VB_Anzahl_Material
                    With .InputDataAreaList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .Lambda = 0
                        .LambdaY = 0
                        .PictureMaterial = ""
                        ' Relies on GeometryList having been ReDimmed above for this same j;
                        ' without that it would be Nothing here.
                        For ii = 0 To VB_Anzahl_Material
                            With .GeometryList(ii)
                                .GUID = ""
                                .Name = ""
                                .Number = 0
                                .xCoord = 0
                                .yCoord = 0
                            End With
                        Next
                    End With
                Next

                'Module
                For j = 0 To VB_Anzahl_Module
                    With .ModuleList(j)
                        .GUID = ""
                        .Name = ""
                        .Nr = ""
                        .Description = ""
                        .IsAttachment = False
                        .L_mod = 0
                        .L_x = 0
                        .L2D_mod = 0
                        .TypeName = ""
                    End With

                Next

                'Material (Referenz - Katalog - Liste)
                For j = 0 To VB_Anzahl_Material
                    ' Clears only the scalar fields; GeometryList of MaterialList entries is never
                    ' allocated, so it is not walked here.
                    With .MaterialList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .Lambda = 0
                        .LambdaY = 0
                        .PictureMaterial = ""
                    End With

                Next

                'PsiValue - Calculation Table List
                For j = 0 To VB_Anzahl_CalcTable
                    With .PsiValueCalcTable(j)
                        .GUID = ""
                        .Nr = ""
                        .Formula = ""
                        .ShortName = ""
                        .Value = 0
                    End With
                Next

                'PsiValues
                For j = 0 To VB_Anzahl_Material
                    With .BoundaryListPsiValues(j)
                        .GUID = ""
                        .Number = ""
                        .Typ = ""
                        .Temperature = 0
                        .RS = 0
                        .Length = 0
                        .HeatFlow_q = 0
                        .IsAdiabat = False
                    End With
                Next


                'Boundary List
                '-------------------------------------------------
                For j = 0 To VB_Anzahl_Material
                    With .InputDataBoundaryList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .Number = 0
                        .Typ = ""
                        .HeatFlow_q = 0
                        .isAdiabat = False
                        .Length = 0
                        .Rs = 0
                        .Temp = 0
                        .isInside = False
                        .RsPsi = 0
                        .RsF = 0
                        .TempPsi = 0
                        .TempF = 0
                        For ii = 0 To VB_Anzahl_Material
                            With .GeometryList(ii)
                                .GUID = ""
                                .Name = ""
                                .Number = 0
                                .xCoord = 0
                                .yCoord = 0
                            End With
                        Next
                    End With
                Next


                'Ergebnisse
                '#################################################################################################################
                With .ResultsPsiValueCalculation
                    .ConvergenzInPerCent = 0
                    .MaxDeltaTemperature = 0
                    .TextKindOfHeatflows = ""
                    .TotalHeatFlowBase = 0
                    .TotalHeatFlowConvergence = 0
                    .Value_f_L2D = 0
                    .Value_L2D = 0
                    .Value_Psi = 0
                    .Value_Psi_rechn_ers = 0
                    .Value_Psi_ref_det = 0
                    .Value_Psi_ref_Ers = 0
                End With

                ' Zeroes the f-value result block in place.
                With .ResultsFValueCalculation
                    .ConvergenzInPerCent = 0
                    .CriticalTemperature = 0
                    .MinTemperatureInside = 0
                    .MinTemperatureOutside = 0
                    .OutsideTemperature = 0
                    .RoomTemperature = 0
                    .TextKindOfHeatflows = ""
                    .TotalHeatFlowBase = 0
                    .TotalHeatFlowConvergence = 0
                    .Value_f_Rsi = 0
                    .Value_Tab1 = 0
                    .Str_Tab1Corr = ""
                    .Str_Tab1Mate = ""
                    .Str_Tab1Place = ""
                End With

                '### Katalog - Daten
                ReDim .Katalog_UValueList(2)
                ReDim .Katalog_MaterialList(10)
                For j = 0 To 2
                    With .Katalog_UValueList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .ValueU = 0
                    End With
                Next
                ' Clears Name, ShortName, Lambda and Rohdichte of each of the 11 catalogue
                ' materials.
                For j = 0 To 10
                    With .Katalog_MaterialList(j)
                        .GUID = ""
                        .Name = ""
                        .ShortName = ""
                        .Lambda = 0
                        .Rohdichte = 0
                    End With
                Next


                'L2D - Daten
                '#################################################################################################################
                With .L2dCalculation
                    .Picture = ""
                    ' The Psi value selection starts at 1, unlike most counters here, which start
                    ' at 0.
                    .Auswahl_PsiValue = 1
                    With .l2dMatrix
                        ' The header is a single structure, not part of L2dMatrixLineList, so it
                        ' is cleared on its own.
                        With .L2dMatrixHeader
                            .GUID = ""
                            .Name = ""
                            .Picture = ""
                            .Value1 = ""
                            .Value2 = ""
                            .Value3 = ""
                            .Value4 = ""
                            .Value5 = ""
                            .Value6 = ""
                            .Value7 = ""
                            .Value8 = ""

                        End With
                        ' Walks all 11 matrix lines allocated above.
                        For j = 0 To VB_Anzahl_Matrix
                            With .L2dMatrixLineList(j)
                                .GUID = ""
                                .Name = ""
                                .Picture = ""
                                .Value1 = ""
                                .Value2 = ""
                                .Value3 = ""
                                .Value4 = ""
                                .Value5 = ""
                                .Value6 = ""
                                .Value7 = ""
                                .Value8 = ""

                            End With
                        Next
                    End With

                    ' Clears each Psi calc entry and then both of its 11-line sub-lists.
                    For j = 0 To VB_Anzahl_L2dPsiCalcList
                        With .l2dPsiCalcList(j)
                            .GUID = ""
                            .Name = ""
                            .Number = 0
                            .PsiValue = 0
                            .Suml2D = 0
                            .SumQ = 0
                            .SumUValue = 0
                            .Laenge = 0
                            ' Same "0" default as the bridge-level Laenge_Formel.
                            .Laenge_Formel = "0"
                            For ii = 0 To VB_Anzahl_L2dRoomToRoomList
                                With .L2dRoomToRoomList(ii)
                                    .GUID = ""
                                    .Name = ""
                                    .DeltaT = 0
                                    .Factor = 0
                                    .L2dValue = 0
                                    .Q = 0
                                End With
                            Next
                            For ii = 0 To VB_Anzahl_L2dUValueList
                                With .L2dUValueList(ii)
                                    .GUID = ""
                                    .Name = ""
                                    .Factor = 0
                                    .Lenght = 0
                                    .UValue = 0
                                End With
                            Next
                        End With
                    Next

                End With

                'Ausdruck
                .ProtocolTextList = ""

                ' Picture references for the result views are cleared to "".
                With .SystemPictures
                    .PictureBoundary = ""
                    .PictureGradient = ""
                    .PictureHatched = ""
                    .PictureHeatFlow = ""
                    .PictureIsotherm = ""
                    .PictureTemTable = ""
                End With
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Clears calculation rows von to bis inclusive, with the same Single counter and range rules
    ''' as the bridge reset; it allocates nothing, so it is cheap.
    ''' </summary>
    Public Sub Variablen_Berechnungen_Zuruecksetzen(von As Single, bis As Single)

        '######################################################################
        '### Setzen aller Berechnungen auf 0 bzw. Default #####################
        '######################################################################

        Dim i As Single

        For i = von To bis
            ' Works on the array element in place through With, so the cleared values persist.
            With VB_Berechnungen(i)
                .GUID = ""
                .Bezeichnung = ""
                .Aktiv = False
                .Variable = ""
                .Formel = ""
                .Ergebnis = 0
            End With
        Next i

    End Sub

End Module
End Namespace
