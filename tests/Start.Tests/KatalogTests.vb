' Tests the two catalogue searches through reflection on private controls and handlers. Auswaehlen
' shows a search, ticks both categories and selects the first detail of a named tree. The tests
' then read the detail's fields or call Button_OK_Click and check which slot of VB_Waermebruecke
' got the entry. Slot_1_belegen resets slots 0 to 5 and marks slot 1, so an insert must land in
' slot 2. The constructor starts a timer that closes modal forms, and Dispose stops it.
' Katalog_2019_einfuegen builds a whole entry through its detail dialog for the overview and
' save-and-reload tests.
Imports System.Reflection
Imports System.Windows.Forms
Imports DevComponents.AdvTree
Imports Xunit

' The catalogue searches (Katalog 2019, Beiblatt 2) on the sample data that ships beside Start.exe. The forms'
' controls and handlers are private: they are reached by name.
<Collection("Start")>
Public Class KatalogTests
    Implements IDisposable

    Shared Sub New()
        ' Waits for the X display before this class makes its first form.
        Anzeige.Warten()
    End Sub

    Private Shared ReadOnly App As Assembly = GetType(Start.Form_Zentrale).Assembly
    ''' <summary>
    ''' This Alle has no Static flag: Teil and Aufrufen only reach instance members.
    ''' </summary>
    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Shared Function Teil(Form As Object, Name As String) As Object
        ' Teil reads a property and gives Object. The tests use the result late bound, as with
        ' .Value, .Text and .Image.
        Return Form.GetType().GetProperty(Name, Alle).GetValue(Form)
    End Function

    Private Shared Sub Aufrufen(Form As Object, Name As String, ParamArray Werte() As Object)
        ' Werte is passed as the handler's arguments, for a click Nothing and EventArgs.Empty.
        Form.GetType().GetMethod(Name, Alle).Invoke(Form, Werte)
    End Sub

    Private Shared ReadOnly Property Waermebruecken As Array
        Get
            Return CType(App.GetType("Start.Modul_Variablen", True).GetField("VB_Waermebruecke").GetValue(Nothing), Array)
        End Get
    End Property

    ''' <summary>
    ''' Follows field names into a slot. For example, Wert(2, "Katalog", "Verzeichnis") reads slot
    ''' 2, then its Katalog structure, then Verzeichnis.
    ''' </summary>
    Private Shared Function Wert(Slot As Integer, ParamArray Namen() As String) As Object
        Dim W As Object = Waermebruecken.GetValue(Slot)
        For Each N In Namen
            W = W.GetType().GetField(N).GetValue(W)
        Next
        Return W
    End Function

    ''' <summary>Empty slots 0 to 5, slot 1 taken: the first free slot is 2.</summary>
    Private Shared Sub Slot_1_belegen()
        App.GetType("Start.Modul_Variablen", True).GetMethod("Variablen_Waermebruecke_Zuruecksetzen").Invoke(Nothing, {0.0F, 5.0F})
        Dim W As ValueType = Waermebruecken.GetValue(1)     ' ValueType: VB copies a boxed structure held as Object
        ' A non-empty GUID marks the slot as used. The tests below expect an insert to skip it and
        ' take slot 2.
        W.GetType().GetField("GUID").SetValue(W, "belegt")
        Waermebruecken.SetValue(W, 1)
    End Sub

    ' While a test runs, a timer closes every dialog the program opens (the detail form, message boxes).
    Private ReadOnly Uhr As New Timer() With {.Interval = 300}

    Public Sub New()
        AddHandler Uhr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     ' Close ends the dialog's ShowDialog, so the code that opened
                                     ' it goes on. The shown search form is not modal and stays
                                     ' open.
                                     If F.Modal Then F.Close()
                                 Next
                             End Sub
        Uhr.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Stop()
    End Sub

    ''' <summary>Shows the search with both categories on and selects the first detail of a tree.</summary>
    Private Shared Function Auswaehlen(Suche As Form, Baum As String) As Node
        ' Shown first, so the form's load code has filled the trees before a node is picked.
        Suche.Show()
        ' Both categories on, so a tree lists the details of A and B.
        Teil(Suche, "Check_Kategorie_A").Value = True
        Teil(Suche, "Check_Kategorie_B").Value = True
        Dim B As AdvTree = Teil(Suche, Baum)
        Dim Griff = B.Handle        ' a tree on a page not shown yet has no window: its selection raises nothing
        ' Nodes(0) is the tree's first group and Nodes(0).Nodes(0) its first detail. Setting
        ' SelectedNode runs the form's selection handling, which fills the fields read below.
        B.SelectedNode = B.Nodes(0).Nodes(0)
        Return B.SelectedNode
    End Function

    <Fact>
    Public Sub Auswahl_zeigt_die_Daten_des_Details()
        Using Suche As New Start.Form_Gleichwertig_Suche()
            Dim Knoten = Auswaehlen(Suche, "BauteilTreeAussengedaemmt")
            ' In the sample data, the first outer-insulated detail is bild-003. Its name, kind,
            ' category, source and picture must all be shown.
            Assert.Equal("bild-003", Knoten.Name)
            Assert.Equal("Kellerboden, außengedämmt (Beispiel 3)", Teil(Suche, "Textfeld_Bezeichnung").Text)
            Assert.Equal("Beispielausführung außengedämmt", Teil(Suche, "Textfeld_Ausfuehrungsart").Text)
            Assert.Equal("A", Teil(Suche, "Textfeld_Kategorie").Text)
            Assert.Equal("DIN 4108 Bbl.2 Nr. 3", Teil(Suche, "Textfeld_Quelle").Text)
            Assert.NotNull(Teil(Suche, "PictureBox1").Image)
        End Using
    End Sub

    <Fact>
    Public Sub Kategorie_B_aus_blendet_ihre_Details_aus()
        Using Suche As New Start.Form_Katalog_GWN_Suche()
            Auswaehlen(Suche, "BauteilTreeZweischalig")
            Dim B As AdvTree = Teil(Suche, "BauteilTreeZweischalig")
            ' With both categories on, the first group of the two-shell tree holds bild-005 and
            ' bild-006. Unticking B must refill the tree with bild-005 alone.
            Assert.Equal({"bild-005", "bild-006"}, B.Nodes(0).Nodes.Cast(Of Node)().Select(Function(N) N.Name))
            Teil(Suche, "Check_Kategorie_B").Value = False
            Assert.Equal({"bild-005"}, B.Nodes(0).Nodes.Cast(Of Node)().Select(Function(N) N.Name))
        End Using
    End Sub

    <Fact>
    Public Sub OK_fuegt_das_Detail_in_den_ersten_freien_Platz_ein()
        Slot_1_belegen()
        Using Suche As New Start.Form_Gleichwertig_Suche()
            Auswaehlen(Suche, "BauteilTreeHolzbauweise")
            ' The handler is called directly with a Nothing sender. It copies the selected detail
            ' into the first free slot.
            Aufrufen(Suche, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        ' Slot 2 gets CalcType Katalog2019 and the detail's folder bild-007 under Katalog. Slot 3
        ' stays empty, so exactly one slot was filled.
        Assert.Equal("Katalog2019", Wert(2, "CalcType"))
        Assert.Equal("bild-007", Wert(2, "Katalog", "Verzeichnis"))
        Assert.Equal("", Wert(3, "GUID"))
    End Sub

    <Fact>
    Public Sub Einfuegen_aus_Beiblatt_2_nimmt_den_ersten_freien_Platz()
        Slot_1_belegen()
        Using Suche As New Start.Form_Katalog_GWN_Suche()
            Auswaehlen(Suche, "BauteilTreeInnenwand")
            Aufrufen(Suche, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        ' The Beiblatt 2 search writes GWN, keeps the folder under Gleichwertigkeit instead of
        ' Katalog, and stores the detail's source as Bezeichnung.
        Assert.Equal("GWN", Wert(2, "CalcType"))
        Assert.Equal("bild-009", Wert(2, "Gleichwertigkeit", "Verzeichnis"))
        Assert.Equal("DIN 4108 Bbl.2 Nr. 9", Wert(2, "Bezeichnung"))
    End Sub

    <Fact>
    Public Sub OK_ohne_Auswahl_fuegt_nichts_ein()
        Slot_1_belegen()
        Using Suche As New Start.Form_Gleichwertig_Suche()
            ' Neither form has a node selected, so OK must leave slot 2 empty. Any message the
            ' forms show is closed by the timer.
            Aufrufen(Suche, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        Using Suche As New Start.Form_Katalog_GWN_Suche()
            Aufrufen(Suche, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal("", Wert(2, "GUID"))
    End Sub

    Private Shared Sub Rufe(Modul As String, Name As String, ParamArray Werte() As Object)
        ' GetMethod without binding flags only finds public methods, and the result is dropped.
        App.GetType("Start." & Modul, True).GetMethod(Name).Invoke(Nothing, Werte)
    End Sub

    ''' <summary>A new project in a data folder of its own, a Katalog 2019 entry inserted into slot 2 and its detail
    ''' confirmed with a name and a length. Gives the data folder.</summary>
    Private Shared Function Katalog_2019_einfuegen() As String
        ' A fresh data folder from a GUID. No temp folder is made or set here, so TempPfad stays
        ' as Version_setzen sets it.
        Dim Ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "Start.KatalogTests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Ordner)
        Rufe("Modul_Start", "Version_setzen")
        Rufe("Modul_Variablen", "Variablen_Zuruecksetzen")
        Slot_1_belegen()
        Using Suche As New Start.Form_Gleichwertig_Suche()
            Auswaehlen(Suche, "BauteilTreeHolzbauweise")
            Aufrufen(Suche, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        ' The detail dialog opens on slot 2's new GUID. Name, formula and length are filled, and
        ' its OK stores them in the entry.
        Using Detail As New Start.Form_Katalog_Detail_2019(CStr(Wert(2, "GUID")))
            Detail.Show()
            Teil(Detail, "Text_Bezeichnung").Text = "Kellerboden"
            Teil(Detail, "Text_Formel").Text = "12"
            Teil(Detail, "Text_Laenge").Text = "12"
            Aufrufen(Detail, "Button_OK_Click", Nothing, EventArgs.Empty)
        End Using
        Return Ordner
    End Function

    ''' <summary>The entry's overview row shows its category and reference value.</summary>
    Private Shared Sub Zeile_zeigt_Kategorie_und_Referenzwert()
        Using Uebersicht As New Start.Form_Waermebruecke_Uebersicht()
            ' Called without showing the form, it fills ListView1 from the module variables.
            Uebersicht.ListView_Waermebruecken_fuellen()
            ' Single fails unless exactly one row carries the name Kellerboden given in the detail
            ' dialog.
            Dim Zeile = CType(Teil(Uebersicht, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Single(Function(Z) Z.Text = "Kellerboden")
            ' Sub-item 3 holds the category and sub-item 4 the reference value text.
            Assert.Equal("A", Zeile.SubItems(3).Text)
            Assert.Equal("≤ 0.06 W/(mK)", Zeile.SubItems(4).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Referenzwert_und_Kategorie_des_Katalog_2019_Details_stehen_in_der_Uebersicht()
        Dim Ordner = Katalog_2019_einfuegen()
        Zeile_zeigt_Kategorie_und_Referenzwert()
        IO.Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Katalog_2019_Detail_behaelt_Werte_und_Bilder_nach_Speichern_und_Oeffnen()
        Dim Ordner = Katalog_2019_einfuegen()
        Dim Datei As String = IO.Path.Combine(Ordner, "Projekt.wbp")
        ' Read after the insert, so TempPfad is the temp folder this run's settings use.
        Dim Version = App.GetType("Start.Modul_Variablen", True).GetField("VB_Version").GetValue(Nothing)
        Dim Temp As String = Version.GetType().GetField("TempPfad").GetValue(Version)
        ' Slot 2's three stored picture names, joined to the temp path. They are deleted below and
        ' must be restored by Bilder_Laden.
        Dim Bilder = {"PictureBoundary", "PictureGradient", "PictureHatched"}.Select(Function(B) IO.Path.Combine(Temp, CStr(Wert(2, "SystemPictures", B)))).ToArray()
        ' The archive is written before the project file, both under one base name, with .zip for
        ' the archive.
        Rufe("Modul_Speichern_Laden", "Bilder_Speichern", Datei & ".zip")
        Rufe("Modul_Speichern_Laden", "Daten_Speichern", Datei)
        ' Closed and opened again: the detail's pictures come back from the project's picture archive.
        Array.ForEach(Bilder, AddressOf IO.File.Delete)
        ' After the reset slot 2 is empty, so the overview row and the pictures can only come from
        ' the saved files.
        Rufe("Modul_Variablen", "Variablen_Zuruecksetzen")
        Rufe("Modul_Speichern_Laden", "Daten_Laden", Datei)
        Rufe("Modul_Speichern_Laden", "Bilder_Laden", Datei & ".zip")
        Zeile_zeigt_Kategorie_und_Referenzwert()
        ' Every picture must be back in the temp folder, and its path is the failure message.
        Assert.All(Bilder, Sub(B) Assert.True(IO.File.Exists(B), B))
        IO.Directory.Delete(Ordner, True)
    End Sub

End Class
