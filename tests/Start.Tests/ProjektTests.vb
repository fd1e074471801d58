' Runs the program's project jobs through reflection on its module variables. Temp_Ordner gives
' each test fresh settings, a temp folder and an empty project. Eintrag and Setze_Variable write
' fields into the arrays VB_Waermebruecke and VB_Berechnungen and into single structure variables,
' and Wert and Lies read them back by dotted paths. Jobs that may show message boxes run inside
' Meldungen, whose timer closes every modal form and counts it, so a test can require no message
' or exactly one. Ordner is the only instance state: Temp_Ordner sets it, and each test deletes it
' as its last step.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The project jobs (save and load, length formulas, picture archive, list of bridges) through the program's own
' code. Modules, variables and structures are Friend: they are reached by name.
Public Class ProjektTests

    Shared Sub New()
        ' Waits for the X display before the first form of this class is made.
        Anzeige.Warten()
    End Sub

    Private Shared ReadOnly App As Assembly = GetType(Start.Form_Zentrale).Assembly
    Private Const Alle As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Set by Temp_Ordner. xunit makes a new instance for each test, so the value never carries
    ''' over between tests.
    ''' </summary>
    Private Ordner As String

    Private Shared Function Rufe(Modul As String, Name As String, ParamArray Werte() As Object) As Object
        ' Unlike the other classes' helpers, this Rufe also finds non-public methods and returns
        ' the method's result.
        Return App.GetType("Start." & Modul, True).GetMethod(Name, Alle).Invoke(Nothing, Werte)
    End Function

    Private Shared Function Variable(Name As String) As FieldInfo
        Return App.GetType("Start.Modul_Variablen", True).GetField(Name, Alle)
    End Function

    ' A field of a structure value, nested fields as "Generell.PositionName".
    Private Shared Function Lies(Wert As Object, Pfad As String) As Object
        For Each Teil In Pfad.Split("."c)
            ' Each GetValue on a structure gives a copy. That is enough for reading, but writing
            ' needs Setze.
            Wert = Wert.GetType().GetField(Teil, Alle).GetValue(Wert)
        Next
        Return Wert
    End Function

    ' Sets a (nested) field of a boxed structure. Held as ValueType: Visual Basic copies a boxed structure held as
    ' Object when it passes it on.
    Private Shared Sub Setze(Box As ValueType, Pfad As String, Neu As Object)
        ' The path is split once. Each recursion takes the first name and passes the rest on, so a
        ' path of n names goes n levels deep.
        Dim Teile = Pfad.Split("."c)
        Dim Feld = Box.GetType().GetField(Teile(0), Alle)
        If Teile.Length = 1 Then
            Feld.SetValue(Box, Neu)
        Else
            ' The inner structure comes out as a copy. For Generell.PositionName, Generell is
            ' copied, its PositionName set, and the copy stored back into Box, or the outer box
            ' would keep the old inner value.
            Dim Innen As ValueType = Feld.GetValue(Box)
            Setze(Innen, String.Join(".", Teile.Skip(1)), Neu)
            Feld.SetValue(Box, Innen)
        End If
    End Sub

    ' Sets fields (name, value, name, value ...) of entry Nr of VB_Waermebruecke or VB_Berechnungen.
    Private Shared Sub Eintrag(Liste As String, Nr As Integer, ParamArray Paare() As Object)
        ' The array is not copied, but its slot is: the structure is taken out as a box, changed
        ' pair by pair and put back into slot Nr.
        Dim Feld As Array = Variable(Liste).GetValue(Nothing)
        Dim Box As ValueType = Feld.GetValue(Nr)
        ' Step 2 walks the pairs: Paare(k) is a path for Setze and Paare(k + 1) its value. Paare
        ' must have an even count, or the last k + 1 runs past the end.
        For k = 0 To Paare.Length - 1 Step 2
            Setze(Box, Paare(k), Paare(k + 1))
        Next
        Feld.SetValue(Box, Nr)
    End Sub

    Private Shared Function Wert(Liste As String, Nr As Integer, Pfad As String) As Object
        Return Lies(CType(Variable(Liste).GetValue(Nothing), Array).GetValue(Nr), Pfad)
    End Function

    ' Sets a (nested) field of a structure variable of Modul_Variablen, such as VB_Randbedingungen.
    Private Shared Sub Setze_Variable(Name As String, Pfad As String, Neu As Object)
        ' A module's structure variable only changes through SetValue, so the box is read, changed
        ' and written back.
        Dim Box As ValueType = Variable(Name).GetValue(Nothing)
        Setze(Box, Pfad, Neu)
        Variable(Name).SetValue(Nothing, Box)
    End Sub

    ' The start settings in a data folder of the test's own, a temp folder in it, and an empty project.
    Private Function Temp_Ordner() As String
        ' The settings land under this folder, as the checks of Ordner/Start/Start.ini show.
        Ordner = Path.Combine(Path.GetTempPath(), "Start.Tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Ordner)
        Rufe("Modul_Start", "Version_setzen")
        Dim Temp As String = Path.Combine(Ordner, "Temp") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Temp)
        ' TempPfad is set with a trailing separator before Variablen_Zuruecksetzen empties the
        ' project.
        Setze_Variable("VB_Version", "TempPfad", Temp)
        Rufe("Modul_Variablen", "Variablen_Zuruecksetzen")
        Return Temp
    End Function

    ' Runs a job and closes each message box it shows; gives the number of boxes.
    Private Shared Function Meldungen(Job As Action) As Integer
        Dim Anzahl As Integer = 0
        Dim Uhr As New Timer() With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     ' In a one-line If, every statement after Then belongs to it,
                                     ' so Anzahl only rises when a modal form is closed. The
                                     ' lambda changes the captured local directly.
                                     If F.Modal Then F.Close() : Anzahl += 1
                                 Next
                             End Sub
        Uhr.Start()
        ' The job runs on the test thread, so the timer ticks only inside the message loops the
        ' job's boxes and dialogs run.
        Job()
        Uhr.Stop()
        Return Anzahl
    End Function

    ''' <summary>
    ''' Fills slots 1 to n with active psiValue bridges named Brücke 1, Brücke 2 and so on, with
    ''' GUIDs g1, g2 and so on and one formula each. Later slots keep what they hold.
    ''' </summary>
    Private Sub Brueckenliste(ParamArray Formeln() As String)
        For Nr = 1 To Formeln.Length
            Eintrag("VB_Waermebruecke", Nr, "GUID", "g" & Nr, "Aktiv", True, "CalcType", "psiValue", "Bezeichnung", "Brücke " & Nr, "Laenge_Formel", Formeln(Nr - 1))
        Next
    End Sub

    <Fact>
    Public Sub Speichern_und_Laden_gibt_dasselbe_Projekt()
        Dim Temp = Temp_Ordner()
        ' Umfang is 2*6.25 = 12.5, so the first bridge's formula [Umfang]*2 would give 25.
        Eintrag("VB_Berechnungen", 1, "GUID", "b1", "Aktiv", True, "Variable", "Umfang", "Formel", "2*6.25")
        Brueckenliste("[Umfang]*2", "3")
        For Nr = 1 To 2
            ' Each bridge's boundary picture in the temp folder, under the name the program looks up.
            Eintrag("VB_Waermebruecke", Nr, "SystemPictures.PictureBoundary", "g" & Nr & ".PictureBoundary.Png", "Generell.PositionName", "Position " & Nr)
            ' The last byte is the bridge number, so each picture's bytes differ and a swapped
            ' picture fails the check below.
            File.WriteAllBytes(Temp & "\" & "g" & Nr & ".PictureBoundary.Png", {1, 2, 3, CByte(Nr)})
        Next
        Dim Datei As String = Path.Combine(Ordner, "Projekt.wbp")

        ' Zero boxes: any message during saving or loading fails the test.
        Assert.Equal(0, Meldungen(Sub()
                                      Rufe("Modul_Speichern_Laden", "Bilder_Speichern", Datei & ".zip")
                                      Rufe("Modul_Speichern_Laden", "Daten_Speichern", Datei)
                                      ' The reset between save and load makes every value checked
                                      ' below come from the files.
                                      Rufe("Modul_Variablen", "Variablen_Zuruecksetzen")
                                      Rufe("Modul_Speichern_Laden", "Daten_Laden", Datei)
                                      Rufe("Modul_Speichern_Laden", "Bilder_Laden", Datei & ".zip")
                                  End Sub))

        For Nr = 1 To 2
            Assert.Equal("g" & Nr, Wert("VB_Waermebruecke", Nr, "GUID"))
            Assert.Equal("Brücke " & Nr, Wert("VB_Waermebruecke", Nr, "Bezeichnung"))
            Assert.Equal("psiValue", Wert("VB_Waermebruecke", Nr, "CalcType"))
            Assert.Equal("Position " & Nr, Wert("VB_Waermebruecke", Nr, "Generell.PositionName"))
            Assert.Equal({1, 2, 3, CByte(Nr)}, File.ReadAllBytes(Temp & "\" & Wert("VB_Waermebruecke", Nr, "SystemPictures.PictureBoundary")))
        Next
        Assert.Equal("[Umfang]*2", Wert("VB_Waermebruecke", 1, "Laenge_Formel"))
        ' Slot 3 was never filled and must come back empty, so loading adds no entries.
        Assert.Equal("", Wert("VB_Waermebruecke", 3, "GUID"))
        Assert.Equal("Umfang", Wert("VB_Berechnungen", 1, "Variable"))
        Assert.Equal("2*6.25", Wert("VB_Berechnungen", 1, "Formel"))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Laengenformel_mit_Variable_wird_berechnet()
        Temp_Ordner()
        Eintrag("VB_Berechnungen", 1, "GUID", "b1", "Aktiv", True, "Variable", "Umfang", "Formel", "2*6.25")
        Brueckenliste("[Umfang]*2+1")
        Assert.Equal(0, Meldungen(Sub() Rufe("Modul_Berechnen", "Alles_Berechnen")))
        ' Worked: Umfang = 2*6.25 = 12.5, and [Umfang]*2+1 = 12.5*2+1 = 26.
        Assert.Equal(26.0F, CSng(Wert("VB_Waermebruecke", 1, "Laenge")))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Unbekannte_Variable_meldet_die_fehlerhafte_Formel()
        Temp_Ordner()
        ' No calculation defines Breite, so the variable cannot be resolved.
        Brueckenliste("[Breite]*2")
        ' The formula stays as written, the length is 0 and the program says the formula is faulty.
        Assert.Equal(1, Meldungen(Sub() Rufe("Modul_Berechnen", "Alles_Berechnen")))
        Assert.Equal(0.0F, CSng(Wert("VB_Waermebruecke", 1, "Laenge")))
        Assert.Equal("[Breite]*2", Wert("VB_Waermebruecke", 1, "Laenge_Formel"))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Beispielprojekt_mit_zwei_Bruecken_wird_geladen_und_berechnet()
        Temp_Ordner()
        Dim Datei As String = Path.Combine(AppContext.BaseDirectory, "Daten", "Beispiel.wbp")
        ' Loading, picture unpacking and calculation of the sample project must run without a
        ' single message.
        Assert.Equal(0, Meldungen(Sub()
                                      Rufe("Modul_Speichern_Laden", "Daten_Laden", Datei)
                                      Rufe("Modul_Speichern_Laden", "Bilder_Laden", Datei & ".zip")
                                      Rufe("Modul_Berechnen", "Alles_Berechnen")
                                  End Sub))
        Assert.Equal("Wand - Bodenplatte", Wert("VB_Waermebruecke", 1, "Bezeichnung"))
        Assert.Equal("Fensterlaibung", Wert("VB_Waermebruecke", 2, "Bezeichnung"))
        Assert.Equal("", Wert("VB_Waermebruecke", 3, "GUID"))
        ' The calculation must give the sample bridges' lengths as 25 and 14.
        Assert.Equal(25.0F, CSng(Wert("VB_Waermebruecke", 1, "Laenge")))
        Assert.Equal(14.0F, CSng(Wert("VB_Waermebruecke", 2, "Laenge")))
        ' Bridge 2's isotherm picture must have been unpacked from Beispiel.wbp.zip into the temp
        ' folder.
        Assert.True(File.Exists(CStr(Lies(Variable("VB_Version").GetValue(Nothing), "TempPfad")) & "\" & Wert("VB_Waermebruecke", 2, "SystemPictures.PictureIsotherm")))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Menue_Testlizenz_prueft_die_Lizenz_erneut_und_bleibt_Demo()
        Temp_Ordner()
        ' Geklickt makes sure the dialog is filled and saved only once, though the timer may still
        ' see it on later ticks.
        Dim Geklickt As Boolean = False
        Dim Uhr As New Timer() With {.Interval = 200}
        ' In the trial-licence dialog a code is typed and saved (once); the refusing check's message box is closed.
        AddHandler Uhr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If TypeOf F Is Start.Form_Allgemeines_Testlizenz Then
                                         ' Later ticks leave the dialog alone while the queued
                                         ' click runs.
                                         If Geklickt Then Continue For
                                         Geklickt = True
                                         F.Controls.Find("Text_Lizenzcode", True)(0).Text = "ABC-123"
                                         Dim Speichern = CType(F.Controls.Find("Button_OK", True)(0), Button)
                                         ' Queued with BeginInvoke, so the save runs after this
                                         ' tick handler has returned.
                                         F.BeginInvoke(New Action(AddressOf Speichern.PerformClick))
                                     ElseIf F.Modal Then
                                         F.Close()
                                     End If
                                 Next
                             End Sub
        Using Zentrale As New Start.Form_Zentrale()
            Uhr.Start()
            ' The handler is invoked directly with a ToolClickEventArgs whose button tool has the
            ' key Menue_Testlizenz.
            Dim Klick As New Infragistics.Win.UltraWinToolbars.ToolClickEventArgs(New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Testlizenz"), Nothing)
            Zentrale.GetType().GetMethod("UltraToolbarsManager1_ToolClick", Alle).Invoke(Zentrale, {Zentrale, Klick})
            Uhr.Stop()
        End Using
        ' The dialog must have appeared, or the checks of Start.ini below would test nothing.
        Assert.True(Geklickt)
        ' The typed code is written to Start.ini under the test's folder, the licence name stays
        ' Demoversion, and VB_Version.Demo remains True after the refused check.
        Dim INI As String() = File.ReadAllLines(Path.Combine(Ordner, "Start", "Start.ini"))
        Assert.Contains("Testlizenz=ABC-123", INI)
        Assert.Contains("Lizenzname=Demoversion", INI)
        Assert.True(CBool(Lies(Variable("VB_Version").GetValue(Nothing), "Demo")))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub PictureReader_liest_ein_Archiv_mit_zwei_Bildern()
        Temp_Ordner()
        Dim Archiv As String = Path.Combine(AppContext.BaseDirectory, "Daten", "Beispiel.C1WBpic")
        ' The archive path goes to the constructor. GetPicture takes a picture's name and gives a
        ' Bitmap, or Nothing when the archive has no such picture.
        Dim Leser = Activator.CreateInstance(App.GetType("Start.PictureReader", True), Archiv)
        Dim Bild = Function(Name As String) CType(Leser.GetType().GetMethod("GetPicture").Invoke(Leser, {Name}), Drawing.Bitmap)
        ' The sample archive holds Schnitt and Temperatur at 60 by 40 pixels and no Isothermen.
        Assert.Equal(New Drawing.Size(60, 40), Bild("Schnitt").Size)
        Assert.Equal(New Drawing.Size(60, 40), Bild("Temperatur").Size)
        Assert.Null(Bild("Isothermen"))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Firmendaten_werden_ohne_gewaehltes_Dezimaltrennzeichen_gespeichert()
        Temp_Ordner()
        ' A stored separator that no list entry carries: the dialog opens with none chosen.
        Setze_Variable("VB_Version", "Decimaltrennzeichen", 7)
        Using Firmendaten As New Start.Form_Allgemeines_Firmendaten()
            ' Shown, so the dialog's load code runs with the stored separator 7 and selects
            ' nothing.
            Firmendaten.Show()
            For Each Name In {"Text_Name_1", "Text_Name_2", "Text_Strasse", "Text_PLZ", "Text_Ort"}
                Firmendaten.Controls.Find(Name, True)(0).Text = "Muster"
            Next
            Dim OK = CType(Firmendaten.Controls.Find("Button_OK", True)(0), Button)
            ' OK must save without a single message box, although no separator is chosen.
            Assert.Equal(0, Meldungen(Sub() OK.PerformClick()))
        End Using
        Assert.Contains("Name_1=Muster", File.ReadAllLines(Path.Combine(Ordner, "Start", "Start.ini")))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Eine_Berechnung_hinter_Platz_200_wird_geloescht()
        Temp_Ordner()
        ' 201 calculations, one more than slot 200.
        For Nr = 1 To 201
            Eintrag("VB_Berechnungen", Nr, "GUID", "b" & Nr, "Aktiv", True, "Variable", "V" & Nr, "Formel", "1")
        Next
        Using Uebersicht As New Start.Form_Berechnungen_Uebersicht()
            Dim Liste As ListView = Uebersicht.GetType().GetProperty("ListView1", Alle).GetValue(Uebersicht)
            ' Filling must show all 201 calculations without a message. Row 200 is the 201st.
            Assert.Equal(0, Meldungen(Sub() Uebersicht.ListView_Berechnungen_fuellen()))
            Liste.Items(200).Selected = True
            Uebersicht.GetType().GetMethod("Menu_Loeschen_Click", Alle).Invoke(Uebersicht, {Nothing, EventArgs.Empty})
            ' Deleting row 200 leaves 200 rows, empties slot 201 and keeps slot 200 as it was.
            Assert.Equal(200, Liste.Items.Count)
        End Using
        Assert.Equal("", Wert("VB_Berechnungen", 201, "GUID"))
        Assert.Equal("b200", Wert("VB_Berechnungen", 200, "GUID"))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Loeschen_und_Verschieben_halten_die_Liste_stimmig()
        Temp_Ordner()
        Brueckenliste("1", "2", "3")
        Using Uebersicht As New Start.Form_Waermebruecke_Uebersicht()
            Dim Liste As ListView = Uebersicht.GetType().GetProperty("ListView1", Alle).GetValue(Uebersicht)
            Dim Aktion = Sub(Name As String, Zeile As Integer)
                             Liste.SelectedItems.Clear()
                             Liste.Items(Zeile).Selected = True
                             Uebersicht.GetType().GetMethod(Name, Alle).Invoke(Uebersicht, {Nothing, EventArgs.Empty})
                         End Sub
            ' The slots 1, 2, ... and the rows of the list hold the same bridges in the same order.
            Dim Stimmt = Sub(Folge As String)
                             Dim GUIDs = Folge.Split(" "c)
                             ' Rows with an empty Tag are skipped, so only bridge rows are
                             ' compared.
                             Dim Zeilen = Liste.Items.Cast(Of ListViewItem)().Select(Function(z) CStr(z.Tag)).Where(Function(t) t <> "").ToArray()
                             Assert.Equal(GUIDs, Zeilen)
                             ' Slots 1 to 4 are checked: the used ones must match the rows in
                             ' order, and the others must have an empty GUID.
                             For Nr = 1 To 4
                                 Assert.Equal(If(Nr <= GUIDs.Length, GUIDs(Nr - 1), ""), Wert("VB_Waermebruecke", Nr, "GUID"))
                             Next
                         End Sub
            Meldungen(Sub() Uebersicht.ListView_Waermebruecken_fuellen())
            Stimmt("g1 g2 g3")
            ' Worked: moving row 2 (g3) up gives g1 g3 g2, moving row 0 (g1) down gives g3 g1 g2,
            ' and deleting row 1 (g1) gives g3 g2 with the freed slot 3 left inactive.
            Aktion("Menu_Hochschieben_Click", 2)
            Stimmt("g1 g3 g2")
            Aktion("Menu_Runterschieben_Click", 0)
            Stimmt("g3 g1 g2")
            Aktion("Menu_Loeschen_Click", 1)
            Stimmt("g3 g2")
            Assert.False(CBool(Wert("VB_Waermebruecke", 3, "Aktiv")))
            ' The first row cannot move up, the last not down.
            Aktion("Menu_Hochschieben_Click", 0)
            Aktion("Menu_Runterschieben_Click", 1)
            Stimmt("g3 g2")
        End Using
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Gleichwertigkeit_ohne_Differenz_behaelt_keinen_alten_Zuschlag()
        Temp_Ordner()
        ' Gleichwertigkeit_Art is set to 1 before the bridge is filled and the calculation runs.
        Setze_Variable("VB_Randbedingungen", "Gleichwertigkeit_Art", 1)
        Eintrag("VB_Waermebruecke", 1, "GUID", "g1", "Aktiv", True, "CalcType", "GWN", "Laenge_Formel", "10",
                "Gleichwertigkeit.Kategorie_Beiblatt", "A", "Gleichwertigkeit.Bauelement_Referenzwert_Ersatz", 0.5F,
                "Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz", 0.3F)
        Rufe("Modul_Berechnen", "Alles_Berechnen")
        ' The expected 2 matches (0.5 - 0.3) * 10: the bridge's reference value less category B's,
        ' times length 10, checked to three decimal places.
        Assert.Equal(2.0, CSng(Wert("VB_Waermebruecke", 1, "Gleichwertigkeit.Zuschlag_HT")), 3)
        ' The reference value of category B now lies above the bridge's own: no difference, no surcharge.
        Eintrag("VB_Waermebruecke", 1, "Gleichwertigkeit.Kategorie_B_Referenzwert_Ersatz", 0.6F)
        Rufe("Modul_Berechnen", "Alles_Berechnen")
        ' The second run must set the surcharge to 0 and not keep the 2 from the first run.
        Assert.Equal(0.0F, CSng(Wert("VB_Waermebruecke", 1, "Gleichwertigkeit.Zuschlag_HT")))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Letzte_Bruecke_geht_nicht_unter_die_Summenzeile()
        Temp_Ordner()
        ' Equivalence proof C with an enclosing area: the list ends with a sum row.
        Setze_Variable("VB_Randbedingungen", "Gleichwertigkeit_Art", 1)
        Setze_Variable("VB_Randbedingungen", "Umfassungsflaeche", 400.0F)
        Brueckenliste("1", "2")
        Using Uebersicht As New Start.Form_Waermebruecke_Uebersicht()
            Dim Liste As ListView = Uebersicht.GetType().GetProperty("ListView1", Alle).GetValue(Uebersicht)
            Meldungen(Sub() Uebersicht.ListView_Waermebruecken_fuellen())
            ' Two bridges and the sum row make three rows.
            Assert.Equal(3, Liste.Items.Count)
            Liste.Items(1).Selected = True
            ' Row 1 is the last bridge. Moving it down must not swap it with the sum row, so slots
            ' 1 to 3 stay g1, g2 and empty.
            Uebersicht.GetType().GetMethod("Menu_Runterschieben_Click", Alle).Invoke(Uebersicht, {Nothing, EventArgs.Empty})
        End Using
        Assert.Equal("g1", Wert("VB_Waermebruecke", 1, "GUID"))
        Assert.Equal("g2", Wert("VB_Waermebruecke", 2, "GUID"))
        Assert.Equal("", Wert("VB_Waermebruecke", 3, "GUID"))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Neues_Projekt_uebernimmt_keine_Verluste_des_alten()
        Temp_Ordner()
        ' A loss and an A/B value are set on slot 1, to see that the reset clears computed values,
        ' not only the GUID.
        Eintrag("VB_Waermebruecke", 1, "GUID", "g1", "Berechnung_Verlust", 5.0F, "Gleichwertigkeit.Wert_A_B", 0.2F)
        Rufe("Modul_Variablen", "Variablen_Zuruecksetzen")
        Assert.Equal(0.0F, CSng(Wert("VB_Waermebruecke", 1, "Berechnung_Verlust")))
        Assert.Equal(0.0F, CSng(Wert("VB_Waermebruecke", 1, "Gleichwertigkeit.Wert_A_B")))
        Directory.Delete(Ordner, True)
    End Sub

End Class
