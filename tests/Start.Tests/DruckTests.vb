' Drives the program's print path through reflection. Each test points XDG_CONFIG_HOME at a fresh
' temp folder, rebuilds the program's global state and loads a project with Projekt_laden. Drucken
' then ticks sections on a new Form_Drucken and runs Ausdruck_starten, while a timer closes every
' other form that opens. The results are read back from the print form's private arrays
' (Datei_Vorlage, Datei_Ausgabe, Datei_Bezeichnung) and from the merged Ausgabe_*.pdf in the temp
' folder, which PdfSharp opens. Modul finds the program's types by name, and Version_aendern and
' Feld write and read their private fields.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports PdfSharp.Pdf.Content
Imports PdfSharp.Pdf.Content.Objects
Imports PdfSharp.Pdf.IO
Imports Xunit

' The tests of the program share its global state (settings, VB_Version): they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The print path (Form_Drucken.Ausdruck_starten) with a project of two bridges read by the program's own loader, and
' the PDF merge of CPDF. The program's modules are Friend: they are reached by name; a structure is changed in a
' ValueType box (an Object box would be copied on each pass).
Public Class DruckTests

    ''' <summary>
    ''' The shared constructor runs before the class's first test, so the X display is waited for
    ''' before any form here is created.
    ''' </summary>
    Shared Sub New()
        Anzeige.Warten()
    End Sub

    Private Shared ReadOnly App As Assembly = GetType(Start.Form_Zentrale).Assembly
    ''' <summary>
    ''' Alle covers static and instance members of any visibility, so the same flags reach module
    ''' fields and private form fields alike.
    ''' </summary>
    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Shared Function Modul(Name As String) As Type
        ' With True, GetType throws when the name is missing, so a renamed module fails the test
        ' at once instead of giving Nothing.
        Return App.GetType("Start." & Name, True)
    End Function

    Private Shared Sub Version_aendern(Name As String, Wert As Object)
        Dim Feld = Modul("Modul_Variablen").GetField("VB_Version")
        ' VB_Version is a structure, so GetValue gives a boxed copy; the field is set inside that
        ' box, and the box is written back to the module field, or the change would stay in the
        ' copy.
        Dim Box As ValueType = CType(Feld.GetValue(Nothing), ValueType)
        Box.GetType().GetField(Name).SetValue(Box, Wert)
        Feld.SetValue(Nothing, Box)
    End Sub

    Private Shared Function Feld(Ziel As Object, Name As String) As Object
        ' GetField gives Nothing for an unknown name, so a wrong field name ends in a
        ' NullReferenceException here.
        Return Ziel.GetType().GetField(Name, Alle).GetValue(Ziel)
    End Function

    ''' <summary>A fresh data and work folder (or the given folder), the project Datei (else one of two GWN bridges)
    ''' loaded by Daten_Laden.</summary>
    Private Shared Function Projekt_laden(Optional Datei As String = Nothing, Optional Ordner As String = Nothing) As String
        ' Without a folder from the caller, a unique one is made under the temp path from a GUID,
        ' so no two runs share files.
        If Ordner Is Nothing Then Ordner = Path.Combine(Path.GetTempPath(), "Start.DruckTests-" & Guid.NewGuid().ToString("N"))
        ' Set before Version_setzen, so the program's start settings are read from and written to
        ' this folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Ordner)
        Modul("Modul_Start").GetMethod("Version_setzen").Invoke(Nothing, Nothing)
        Directory.CreateDirectory(Path.Combine(Ordner, "Temp"))
        ' TempPfad gets a trailing separator and is set before Variablen_Zuruecksetzen and
        ' Daten_Laden run.
        Version_aendern("TempPfad", Path.Combine(Ordner, "Temp") & Path.DirectorySeparatorChar)
        Modul("Modul_Variablen").GetMethod("Variablen_Zuruecksetzen").Invoke(Nothing, Nothing)
        If Datei Is Nothing Then
            ' The default project has two active GWN bridges, each with a fresh GUID, and Testhaus
            ' under AG-001, which the demo test looks for on the cover.
            Datei = Path.Combine(Ordner, "Projekt.wbp")
            File.WriteAllText(Datei, "<?xml version=""1.0"" encoding=""utf-8""?><Projekt><Allgemein><AG-001>Testhaus</AG-001></Allgemein>" &
                "<Waermebruecke Nr=""1""><WB-001>" & Guid.NewGuid().ToString() & "</WB-001><WB-002>Bodenplatte</WB-002><WB-003>True</WB-003><WB-004>GWN</WB-004><WB-006>WB-1</WB-006></Waermebruecke>" &
                "<Waermebruecke Nr=""2""><WB-001>" & Guid.NewGuid().ToString() & "</WB-001><WB-002>Fenster</WB-002><WB-003>True</WB-003><WB-004>GWN</WB-004><WB-006>WB-2</WB-006></Waermebruecke></Projekt>")
        End If
        ' Daten_Laden reads the file into the module variables. No picture archive is loaded for
        ' the default project.
        Modul("Modul_Speichern_Laden").GetMethod("Daten_Laden").Invoke(Nothing, {Datei})
        Return Ordner
    End Function

    ''' <summary>Ticks the sections whose tags are given, prints, and returns the print form.</summary>
    Private Shared Function Drucken(ParamArray Abschnitte As String()) As Start.Form_Drucken
        ' A new print form each time. Its constructor already fills _ListView_Auswahl, whose item
        ' tags (PD, US, WB, DN, BT) name the sections.
        Dim Druck As New Start.Form_Drucken()
        Dim Auswahl = CType(Feld(Druck, "_ListView_Auswahl"), ListView)
        For Each Eintrag As ListViewItem In Auswahl.Items
            ' Every item is set, so a section left ticked by an earlier print is unticked unless
            ' it is named.
            Eintrag.Checked = Abschnitte.Contains(CStr(Eintrag.Tag))
        Next
        ' Index 0 picks the first entry of the style list, which the template names expected below
        ' assume.
        CType(Feld(Druck, "_Auswahl_Style"), ComboBox).SelectedIndex = 0
        ' Message boxes and the PDF window close as soon as they show.
        Dim Uhr As New Timer() With {.Interval = 200}
        ' A Windows Forms timer ticks through the message loop, so it only fires while
        ' Ausdruck_starten pumps messages, as a modal box or window does.
        AddHandler Uhr.Tick, Sub()
                                 ' ToList copies the collection first, because closing a form
                                 ' removes it from OpenForms while it is being walked.
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If F IsNot Druck Then F.Close()
                                 Next
                             End Sub
        Uhr.Start()
        ' Invoke runs the print synchronously. An exception inside comes out wrapped in a
        ' TargetInvocationException.
        GetType(Start.Form_Drucken).GetMethod("Ausdruck_starten", Alle).Invoke(Druck, Nothing)
        Uhr.Stop()
        Return Druck
    End Function

    <Fact>
    Public Sub Die_Auswahl_bestimmt_Vorlagen_und_Reihenfolge()
        Dim Ordner = Projekt_laden()
        Dim Druck = Drucken("PD", "US", "WB", "DN")
        ' Anzahl_Druckvorlagen is the last index used, so Take(Anzahl + 1) takes slots 0 to
        ' Anzahl. With PD, US, WB and DN on two bridges, Anzahl is 6, giving seven templates:
        ' cover, contents, project data, bridge overview, one page for each bridge, and standards.
        ' US adds no template of its own here.
        Dim Anzahl = CInt(Feld(Druck, "Anzahl_Druckvorlagen"))
        ' Only the text after the last backslash is compared, so the folder the templates come
        ' from does not matter.
        Dim Vorlagen = CType(Feld(Druck, "Datei_Vorlage"), String()).Take(Anzahl + 1).Select(Function(V) V.Substring(V.LastIndexOf("\"c) + 1))
        Assert.Equal({"Vorlage_Deckblatt_GWN.lst", "Vorlage_Inhaltsverzeichnis.lst", "Vorlage_Projektdaten.lst", "Vorlage_Waermebruecken_GWN_Anh_A.lst",
                      "PsiTherm_GWN_Anh_A.lst", "PsiTherm_GWN_Anh_A.lst", "Vorlage_Normen.lst"}, Vorlagen)
        ' The merged output: one page a section, one bookmark a section, in the same order.
        Dim Ausgabe = Directory.GetFiles(Path.Combine(Ordner, "Temp"), "Ausgabe_*.pdf").Single()
        Using Pdf = PdfReader.Open(Ausgabe, PdfDocumentOpenMode.ReadOnly)
            ' Seven templates give seven pages, so each template here prints exactly one page.
            Assert.Equal(7, Pdf.PageCount)
        End Using
        Dim Marken = CType(Feld(Druck, "Datei_Bezeichnung"), String()).Take(Anzahl + 1).ToArray()
        ' Index 5 is the second bridge's page, after cover, contents, project data, overview and
        ' the first bridge's page.
        Assert.Equal("Wärmebrücke Detail 2", Marken(5))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Im_Demomodus_traegt_der_Bericht_DEMOVERSION()
        ' Both modes in one test, each on a fresh folder. With Demo on, the cover carries
        ' DEMOVERSION in place of the project name Testhaus. With Demo off it is the other way
        ' round.
        For Each Demo As Boolean In {True, False}
            Dim Ordner = Projekt_laden()
            ' Set between loading and printing, so the print sees this value.
            Version_aendern("Demo", Demo)
            Dim Druck = Drucken("PD")
            ' Datei_Ausgabe(0) is the cover's output file, searched here as plain text.
            Dim Deckblatt = File.ReadAllText(CType(Feld(Druck, "Datei_Ausgabe"), String())(0))
            Assert.Equal(Demo, Deckblatt.Contains("DEMOVERSION"))
            Assert.Equal(Not Demo, Deckblatt.Contains("Testhaus"))
            Directory.Delete(Ordner, True)
        Next
    End Sub

    <Fact>
    Public Sub Die_Auswahl_gilt_beim_naechsten_Drucken_wieder()
        ' The ticks of one print are kept and restored by the next Form_Drucken. So a form made
        ' afterwards, without printing, comes up with exactly PD and DN ticked, in list order.
        Dim Ordner = Projekt_laden()
        Drucken("PD", "DN")
        Dim Auswahl = CType(Feld(New Start.Form_Drucken(), "_ListView_Auswahl"), ListView)
        Assert.Equal({"PD", "DN"}, Auswahl.Items.Cast(Of ListViewItem)().Where(Function(E) E.Checked).Select(Function(E) CStr(E.Tag)))
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Auf_Englisch_druckt_es_mit_den_englischen_Vorlagen()
        Dim Ordner = Projekt_laden()
        ' My.MySettings.Default is reached by name. Sprache 2 gives the English templates, and
        ' Finally puts back 1, the value the other tests print with, even when an assert fails.
        Dim Settings = App.GetType("My.MySettings", True).GetProperty("Default", Alle).GetValue(Nothing)
        Settings.GetType().GetProperty("Sprache").SetValue(Settings, 2)
        Try
            Dim Druck = Drucken("PD")
            Assert.Contains("EQUIVALENCE CHECK", File.ReadAllText(CType(Feld(Druck, "Datei_Ausgabe"), String())(0)))
            ' Index 2 is the project-data section after cover and contents, so its bookmark title
            ' must be the English one.
            Assert.Equal("Project data", CType(Feld(Druck, "Datei_Bezeichnung"), String())(2))
        Finally
            Settings.GetType().GetProperty("Sprache").SetValue(Settings, 1)
        End Try
        Directory.Delete(Ordner, True)
    End Sub

    <Fact>
    Public Sub Zwei_einseitige_PDFs_ergeben_zwei_Seiten_und_zwei_Lesezeichen()
        ' Rebuilds the merge of Ausdruck_starten on two one-page PDFs written by
        ' PdfEngine.TextPdf, apart from the rest of the print.
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "Start.DruckTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Ordner)
        Dim Teile = {Path.Combine(Ordner, "a.pdf"), Path.Combine(Ordner, "b.pdf")}
        PdfEngine.TextPdf.Write(Teile(0), {"Teil A"})
        PdfEngine.TextPdf.Write(Teile(1), {"Teil B"})
        Dim Ziel As String = Path.Combine(Ordner, "Ausgabe.pdf")

        ' The calls of Ausdruck_starten's merge, in its order.
        Dim CPDF = Modul("CPDF")
        ' The second argument True allows CPDF's non-public constructor.
        Dim Pdf As Object = Activator.CreateInstance(CPDF, True)
        ' Pdf is typed Object, so these calls are late bound and resolved at run time by name.
        Pdf.CreateNewPDFA(Nothing)
        For I As Integer = 0 To 1
            Pdf.OpenImportFileA(Teile(I), 0, "")
            ' K + 1 is both the import position and the bookmark target. It is 1 on the first pass
            ' and 2 on the second if GetPageCount gives the pages merged so far.
            Dim K As Integer = Pdf.GetPageCount()
            Pdf.ImportPDFFile(K + 1, 1.0, 1.0)
            ' The titles are Teil 0 and Teil 1, so Outlines(1) being Teil 1 shows the bookmarks
            ' keep their order.
            Pdf.AddBookmarkA("Teil " & I, -1, K + 1, True)
            Pdf.CloseImportFile()
        Next
        ' Writing happens only here, after both imports. The return values are checked as
        ' Booleans.
        Assert.True(CBool(Pdf.OpenOutputFileA(Ziel)))
        Assert.True(CBool(Pdf.CloseFile()))

        Using Ergebnis = PdfReader.Open(Ziel, PdfDocumentOpenMode.ReadOnly)
            Assert.Equal(2, Ergebnis.PageCount)
            Assert.Equal(2, Ergebnis.Outlines.Count)
            Assert.Equal("Teil 1", Ergebnis.Outlines(1).Title)
        End Using
        Directory.Delete(Ordner, True)
    End Sub

    ''' <summary>The sample project with its picture archive, its two bridges as Beiblatt 2 entries (GWN): maker 17's
    ''' printout gives a page to GWN bridges (psiValue ones are only rows of the overview).</summary>
    <Fact>
    Public Sub Der_Ausdruck_des_Beispielprojekts_hat_je_Bruecke_Zeile_und_Seite()
        ' The sample project and its picture archive ship under Daten beside the test binaries.
        ' Projekt_laden gets the file and makes a fresh folder.
        Dim Ordner = Projekt_laden(Path.Combine(AppContext.BaseDirectory, "Daten", "Beispiel.wbp"))
        Modul("Modul_Speichern_Laden").GetMethod("Bilder_Laden").Invoke(Nothing, {Path.Combine(AppContext.BaseDirectory, "Daten", "Beispiel.wbp.zip")})
        ' VB_Waermebruecke holds structures, counted from slot 1. Each slot is taken out as a box,
        ' its CalcType set to GWN and the box put back, or the array would keep the old value.
        Dim Bruecken = CType(Modul("Modul_Variablen").GetField("VB_Waermebruecke").GetValue(Nothing), Array)
        For Nr = 1 To 2
            Dim Box As ValueType = CType(Bruecken.GetValue(Nr), ValueType)
            Box.GetType().GetField("CalcType").SetValue(Box, "GWN")
            Bruecken.SetValue(Box, Nr)
        Next
        ' US gives the overview, which must list both bridges. WB gives one Druck_GWN_Anh_A_ file
        ' for each bridge, in slot order.
        Dim Druck = Drucken("US", "WB")
        Dim Ausgaben = CType(Feld(Druck, "Datei_Ausgabe"), String())
        ' Datei_Ausgabe may hold Nothing in unused entries, hence the null checks before Contains.
        Dim Uebersicht = File.ReadAllText(Ausgaben.First(Function(A) A IsNot Nothing AndAlso A.Contains("Druck_Waermebruecken_GWN_Anh_A_")))
        Assert.Contains("Sockel", Uebersicht)
        Assert.Contains("Fenster", Uebersicht)
        ' The overview's name Druck_Waermebruecken_GWN_Anh_A_ does not contain Druck_GWN_Anh_A_,
        ' so only the bridge pages are picked here.
        Dim Seiten = Ausgaben.Where(Function(A) A IsNot Nothing AndAlso A.Contains("Druck_GWN_Anh_A_")).Select(Function(A) File.ReadAllText(A)).ToArray()
        Assert.Equal(2, Seiten.Length)
        Assert.Contains("Wärmebrücke 1: Sockel", Seiten(0))
        Assert.Contains("Wärmebrücke 2: Fenster", Seiten(1))
        Directory.Delete(Ordner, True)
    End Sub

    ''' <summary>With psi and f-RSI both printed (Ausdruck_Was 2), an attached PDF bridge gets one page, not one in each
    ''' part.</summary>
    <Fact>
    Public Sub Ein_PDF_Anhang_steht_bei_Psi_und_fRSI_nur_einmal_im_Ausdruck()
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "Start.DruckTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Ordner)
        Dim Datei As String = Path.Combine(Ordner, "Projekt.wbp")
        ' A project of its own with RB-003 set to 2 and one bridge of type PDF. It is loaded into
        ' the same folder, so Projekt_laden writes no default project.
        File.WriteAllText(Datei, "<?xml version=""1.0"" encoding=""utf-8""?><Projekt><Allgemein><AG-001>Testhaus</AG-001></Allgemein><Randbedingungen><RB-003>2</RB-003></Randbedingungen>" &
            "<Waermebruecke Nr=""1""><WB-001>" & Guid.NewGuid().ToString() & "</WB-001><WB-002>Anlage</WB-002><WB-003>True</WB-003><WB-004>PDF</WB-004><WB-006>WB-1</WB-006></Waermebruecke></Projekt>")
        Projekt_laden(Datei, Ordner)
        ' Set after loading, so it holds when Drucken runs.
        Version_aendern("HerstellerNummer", 11)
        Dim Druck = Drucken("WB")
        ' Exactly one output file of the PDF bridge kind, not one for each printed part.
        Assert.Equal(1, CType(Feld(Druck, "Datei_Ausgabe"), String()).Count(Function(A) A IsNot Nothing AndAlso A.Contains("Druck_Waermebruecke_PDF_")))
        Directory.Delete(Ordner, True)
    End Sub

    ''' <summary>A report typed in the editor and kept on leaving it is packed with the saved project, opens again
    ''' from the reloaded one and is the printout's last page.</summary>
    <Fact>
    Public Sub Der_Bericht_aus_dem_Editor_steht_im_gespeicherten_Projekt_und_im_Ausdruck()
        Dim Ordner = Projekt_laden()
        Dim Editor As New Start.Form_Allgemeines_Bericht_2019()
        ' Shown first, so the editor's controls exist before text is typed and Beenden is clicked.
        Editor.Show()
        CType(Feld(Editor, "_RichEditControl1"), RichTextBox).Text = "Bericht zum Testhaus"
        ' PerformClick on the bar item raises its click as a user would, so the editor keeps the
        ' text in the project.
        CType(Feld(Editor, "_Button_Beenden"), DevExpress.XtraBars.BarItem).PerformClick()

        Dim Datei As String = Path.Combine(Ordner, "Gespeichert.wbp")
        ' Data and pictures are saved side by side, the archive under the project file's name plus
        ' .zip, the same name Bilder_Laden is given below.
        Modul("Modul_Speichern_Laden").GetMethod("Daten_Speichern").Invoke(Nothing, {Datei})
        Modul("Modul_Speichern_Laden").GetMethod("Bilder_Speichern").Invoke(Nothing, {Datei & ".zip"})
        ' The temp folder is removed, so the report read back can only come from the saved files.
        ' Projekt_laden makes the folder again.
        Directory.Delete(Path.Combine(Ordner, "Temp"), True)
        Projekt_laden(Datei, Ordner)
        Modul("Modul_Speichern_Laden").GetMethod("Bilder_Laden").Invoke(Nothing, {Datei & ".zip"})
        ' A second editor, opened after the reload, must show the saved report.
        Using Wieder As New Start.Form_Allgemeines_Bericht_2019()
            Wieder.Show()
            Assert.Equal("Bericht zum Testhaus", CType(Feld(Wieder, "_RichEditControl1"), RichTextBox).Text)
        End Using

        Drucken("BT")
        Using Pdf = PdfReader.Open(Directory.GetFiles(Path.Combine(Ordner, "Temp"), "Ausgabe_*.pdf").Single(), PdfDocumentOpenMode.ReadOnly)
            ' The last page's content stream is parsed. Text drawn on a page is a string operand
            ' of its operators, so the sentence is looked for among those strings.
            Dim Inhalt = ContentReader.ReadContent(Pdf.Pages(Pdf.PageCount - 1))
            Assert.Contains("Bericht zum Testhaus", Inhalt.OfType(Of COperator)().SelectMany(Function(O) O.Operands.OfType(Of CString)()).Select(Function(T) T.Value))
        End Using
        Directory.Delete(Ordner, True)
    End Sub

End Class
