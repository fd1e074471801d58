' Sets up the print dialog: it loads translated labels, offers three header and footer styles, and
' shows a checkable list of report sections whose on or off states come from the INI data file.
' Generation does not start in the constructor. Form_Load starts Timer1, which asks the user once
' before starting, and the refresh button starts it directly; both paths show the progress panel
' and then start Timer3. The chosen style is read from the INI file on load and written back on
' closing, keyed by item data rather than list position.
Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-element arrays, since VB array bounds are upper indices, so (0) gives exactly one slot
    ''' at index 0.
    ''' </summary>
    Private Druck_Vorlage(0) As Class_Druck
    Private Druck_PsiTherm(0) As PsiThermItem
    ''' <summary>
    ''' Each of these parallel string arrays holds 301 entries, indices 0 to 300, so a single index
    ''' describes one file across all of them.
    ''' </summary>
    Private Datei_Vorlage(300), Datei_Ausgabe(300), PDF_Ausgabe(300) As String
    Private Datei_Seitenzahl(300), Datei_Seitennummer(300), Datei_Bezeichnung(300) As String
    ''' <summary>
    ''' One Boolean per file slot, with the same 0 to 300 range as the string arrays above.
    ''' </summary>
    Private Datei_Aktiv(300) As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Any exception is shown in a message box and swallowed, so the form is still created,
        ' possibly with an unfilled list or style box.
        Try
            Text = MySprache(My.Settings.Beschriftung_Drucken)

            BackColor = FormHintergrundFarbe(VB_Version.Optik)

            ' The second Collect reclaims objects whose finalizers ran during
            ' WaitForPendingFinalizers, which a single pass would leave in memory.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()

            ' In demo mode the preview toolbar loses its save and both print buttons, so output
            ' can only be viewed.
            If VB_Version.Demo = True Then
                PreviewControl.ToolbarButtons.SaveAs = combit.Reporting.LlButtonState.Hidden
                PreviewControl.ToolbarButtons.PrintAllPages = combit.Reporting.LlButtonState.Hidden
                PreviewControl.ToolbarButtons.PrintCurrentPage = combit.Reporting.LlButtonState.Hidden
            End If

            VB_Version.Ausgabe_nicht_als_PDF = False
            VB_Version.Entwicklung = False

            If VB_Version.Entwicklung = True Then
                Obermenu_Vorlage.Visible = True
                Menu_Vorlage_Deckblatt.Visible = True
                Menu_Vorlage_Deckblatt_Bericht.Visible = True
                Menu_Vorlage_Inhaltsverzeichnis.Visible = True
                Menu_Vorlage_Vorbemerkung.Visible = True
                Menu_Vorlage_Projektdaten.Visible = True
                Menu_Vorlage_Berechnungen.Visible = True
                Menu_Vorlage_Bericht.Visible = True
                Menu_Vorlage_Uebersicht_Psi.Visible = True
                Menu_Vorlage_Uebersicht_f.Visible = True
                Menu_Vorlage_Uebersicht_GWN_Anh_A.Visible = True
                Menu_Vorlage_Uebersicht_GWN_Anh_C.Visible = True
                Menu_Vorlage_PsiTherm_Psi.Visible = True
                Menu_Vorlage_PsiTherm_Psi_2.Visible = True
                Menu_Vorlage_PsiTherm_Psi_3.Visible = True
                Menu_Vorlage_PsiTherm_Psi_Varianten.Visible = True
                Menu_Vorlage_PsiTherm_f.Visible = True
                Menu_Vorlage_PsiTherm_f_2.Visible = True
                Menu_Vorlage_PsiTherm_f_3.Visible = True
                Menu_Vorlage_PsiTherm_L2D.Visible = True
                Menu_Vorlage_PsiTherm_Katalog.Visible = True
                Menu_Vorlage_PsiTherm_GWN_Anh_A.Visible = True
                Menu_Vorlage_PsiTherm_GWN_Anh_C.Visible = True
                Menu_Vorlage_PDF.Visible = True
                Menue_KFW_Formblatt_A.Visible = True
                Menue_KFW_Formblatt_B.Visible = True
                Menue_KFW_Formblatt_C.Visible = True
                Menu_Vorlage_Normen.Visible = True
                Obermenu_Export.Visible = True
            Else
                Menu_Vorlage_Deckblatt.Visible = False
                Menu_Vorlage_Deckblatt_Bericht.Visible = False
                Menu_Vorlage_Inhaltsverzeichnis.Visible = False
                Menu_Vorlage_Vorbemerkung.Visible = False
                Menu_Vorlage_Projektdaten.Visible = False
                Menu_Vorlage_Berechnungen.Visible = False
                Menu_Vorlage_Bericht.Visible = False
                Menu_Vorlage_Uebersicht_Psi.Visible = False
                Menu_Vorlage_Uebersicht_f.Visible = False
                Menu_Vorlage_Uebersicht_GWN_Anh_A.Visible = False
                Menu_Vorlage_Uebersicht_GWN_Anh_C.Visible = False
                Menu_Vorlage_PsiTherm_Psi.Visible = False
                Menu_Vorlage_PsiTherm_Psi_2.Visible = False
                Menu_Vorlage_PsiTherm_Psi_3.Visible = False
                Menu_Vorlage_PsiTherm_Psi_Varianten.Visible = False
                Menu_Vorlage_PsiTherm_f.Visible = False
                Menu_Vorlage_PsiTherm_f_2.Visible = False
                Menu_Vorlage_PsiTherm_f_3.Visible = False
                Menu_Vorlage_PsiTherm_L2D.Visible = False
                Menu_Vorlage_PsiTherm_Katalog.Visible = False
                Menu_Vorlage_PsiTherm_GWN_Anh_A.Visible = False
                Menu_Vorlage_PsiTherm_GWN_Anh_C.Visible = False
                Menu_Vorlage_PDF.Visible = False
                Menue_KFW_Formblatt_A.Visible = False
                Menue_KFW_Formblatt_B.Visible = False
                Menue_KFW_Formblatt_C.Visible = False
                Menu_Vorlage_Normen.Visible = False
                Obermenu_Export.Visible = False
            End If

            ' Each style carries item data that differs from its position: index 0 stores 1, index
            ' 1 stores 0, index 2 stores 2. All style lookups go through this item data, so the
            ' display order can change without breaking stored INI values.
            Auswahl_Style.Items.Add(MySprache(My.Settings.Beschriftung_Style_1))
            SetItemData(Auswahl_Style, 0, 1)

            Auswahl_Style.Items.Add(MySprache(My.Settings.Beschriftung_Style_2))
            SetItemData(Auswahl_Style, 1, 0)

            Auswahl_Style.Items.Add(MySprache(My.Settings.Beschriftung_Style_3))
            SetItemData(Auswahl_Style, 2, 2)

            Me.Text = MySprache(My.Settings.Beschriftung_Drucken)

            Obermenu_Vorlage.Text = MySprache(My.Settings.Beschriftung_Vorlage_aendern)
            Menu_Vorlage_Kopf_Fusszeile.Text = MySprache(My.Settings.Beschriftung_Kopf_Fusszeile)
            Menu_Vorlage_Kopf_Fusszeile_0.Text = MySprache(My.Settings.Beschriftung_Style_1)
            Menu_Vorlage_Kopf_Fusszeile_1.Text = MySprache(My.Settings.Beschriftung_Style_2)
            Menu_Vorlage_Kopf_Fusszeile_2.Text = MySprache(My.Settings.Beschriftung_Style_3)

            Button_Aktualisieren.Text = MySprache(My.Settings.Beschriftung_Aktualisieren)

            ' Builds the section list now, so the checkboxes exist before the form is shown.
            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Visible = True
            Cursor.Current = Cursors.Default

            Dim IniFile As New Modul_INI(VB_Version.Datendatei)
            ' A missing key yields "0", which matches the item data at index 1, so the second
            ' style label is selected by default.
            VB_Version.Druckstyle = CInt(IniFile.ReadSingle("Daten", "Style", "0"))

            ' Manufacturer number 16 always gets the first style, whatever the INI file says. For
            ' everyone else, the loop selects the item whose data equals the stored style; if none
            ' matches, no selection is made.
            Select Case VB_Version.HerstellerNummer
                Case 16
                    Auswahl_Style.SelectedIndex = 0
                Case Else
                    Dim i As Integer
                    For i = 0 To Auswahl_Style.Items.Count - 1
                        If GetItemData(Auswahl_Style, i) = VB_Version.Druckstyle Then
                            Auswahl_Style.SelectedIndex = i
                        End If
                    Next
            End Select

            ' The minimum size is set before the splitter distance, so the left panel starts at
            ' exactly its 100-pixel minimum.
            SplitContainer1.Panel1MinSize = 100
            SplitContainer1.SplitterDistance = 100

            ' Starting a timer here lets the load handler return first, so the form is visible
            ' before Timer1 asks its question.
            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Stopping first makes this a one-shot tick, so the question is asked only once per
            ' form instance.
            Timer1.Stop()

            Dim Antwort As Single
            Antwort = MsgBox(MySprache(My.Settings.Meldung_Drucken_1), MsgBoxStyle.YesNo, MySprache(My.Settings.Beschriftung_Achtung))
            ' Answering No leaves the form open with nothing generated. The refresh button can
            ' still start the run later.
            If Antwort = vbNo Then
                Exit Sub
            End If

            Panel_Druckvorgang.Visible = True
            Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_2)
            Circular_Druckvorgang.IsRunning = True

            ' The actual work happens in Timer3's tick handler, after the progress panel and
            ' spinner have had a chance to paint.
            Timer3.Start()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        ' The base handler runs first, and the style is saved even if a handler cancels the close.
        MyBase.OnClosing(e)
        Try
            'Druckstyle einlesen
            VB_Version.Druckstyle = GetItemData(Auswahl_Style, Auswahl_Style.SelectedIndex)
            Dim IniFile As New Modul_INI(VB_Version.Datendatei)
            IniFile.Write("Daten", "Style", VB_Version.Druckstyle.ToString)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the Yes branch of Timer1_Tick without asking, so the user can rerun generation after
    ''' changing the style or the checked sections.
    ''' </summary>
    Private Sub Button_Aktualisieren_Click(sender As Object, e As EventArgs) Handles Button_Aktualisieren.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            Panel_Druckvorgang.Visible = True
            Text_Druckvorgang.Text = MySprache(My.Settings.Meldung_Drucken_2)
            Circular_Druckvorgang.IsRunning = True

            Timer3.Start()

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each flag defaults to True when its INI key is missing, so on first use every section is
    ''' checked. Items are rebuilt from scratch on each call.
    ''' </summary>
    Private Sub ListView_fuellen()
        Try
            Dim IniFile As New Modul_INI(VB_Version.Datendatei)
            VB_Version.Ausdruck.Deckblatt = IniFile.ReadBoolean("Ausdruck", "Deckblatt", True)
            VB_Version.Ausdruck.Vorbemerkung = IniFile.ReadBoolean("Ausdruck", "Vorbemerkung", True)
            VB_Version.Ausdruck.Projektdaten = IniFile.ReadBoolean("Ausdruck", "Projektdaten", True)
            VB_Version.Ausdruck.Berechnungen = IniFile.ReadBoolean("Ausdruck", "Berechnungen", True)
            VB_Version.Ausdruck.Uebersicht = IniFile.ReadBoolean("Ausdruck", "Uebersicht", True)
            VB_Version.Ausdruck.Waermebruecken = IniFile.ReadBoolean("Ausdruck", "Waermebruecken", True)
            ' The INI key here is "KFW", not the field name, so renaming it would drop any saved
            ' setting.
            VB_Version.Ausdruck.KFW_Formblatt = IniFile.ReadBoolean("Ausdruck", "KFW", True)
            VB_Version.Ausdruck.Normen = IniFile.ReadBoolean("Ausdruck", "Normen", True)
            VB_Version.Ausdruck.Bericht = IniFile.ReadBoolean("Ausdruck", "Bericht", True)
            VB_Version.Ausdruck.Varianten = IniFile.ReadBoolean("Ausdruck", "Varianten", True)

            ' Clear removes both items and columns, so the column and the single group are added
            ' again before any item is inserted.
            ListView_Auswahl.Clear()
            ListView_Auswahl.Columns.Clear()
            ListView_Auswahl.Columns.Add("Auswahl", 180, HorizontalAlignment.Left)

            ListView_Auswahl.Groups.Clear()
            ListView_Auswahl.Groups.Add("Key1", "Auswahl")

            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Vorbemerkung), "V", VB_Version.Ausdruck.Vorbemerkung))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Projektdaten), "PD", VB_Version.Ausdruck.Projektdaten))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Berechnungen), "BR", VB_Version.Ausdruck.Berechnungen))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Uebersicht), "US", VB_Version.Ausdruck.Uebersicht))
            ' The variants entry exists only while variants are active, so item positions shift;
            ' the tag, not the index, identifies each section.
            If VB_Randbedingungen.Varianten_Aktiv = True Then
                ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Varianten), "VA", VB_Version.Ausdruck.Varianten))
            End If
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Waermebruecken), "WB", VB_Version.Ausdruck.Waermebruecken))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_KFW_Formblatt), "KFW", VB_Version.Ausdruck.KFW_Formblatt))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_DIN_Normen), "DN", VB_Version.Ausdruck.Normen))
            ListView_Auswahl.Items.Add(Eintrag_setzen(MySprache(My.Settings.Beschriftung_Bericht), "BT", VB_Version.Ausdruck.Bericht))

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one checked or unchecked entry. It must be called after the list has a group, because
    ''' it assigns Groups(0) and would fail on an empty group collection.
    ''' </summary>
    Public Function Eintrag_setzen(Text As String, Tag As String, Checked As Boolean) As ListViewItem
        Dim Eintrag As New ListViewItem()
        Eintrag.Text = Text
        ' The short tag stays the same whatever the translated text is, so it gives a
        ' language-independent key for the section.
        Eintrag.Tag = Tag
        Eintrag.Group = ListView_Auswahl.Groups(0)
        Eintrag.ForeColor = Color.DarkBlue
        Eintrag.Checked = Checked
        Return Eintrag
    End Function

End Class
End Namespace
