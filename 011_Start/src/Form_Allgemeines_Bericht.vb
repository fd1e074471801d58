' Hosts a report editor built on a TX Text Control, with menus for files, editing, formatting,
' inserting and tables. The constructor wires the control to its button, ruler and status bars and
' sets every caption through MySprache. On load the editor opens either the last report saved by
' this form or a language-specific template. OK saves the document as DOCX and PDF under a new
' name in the temp folder and records that name in the shared VB_Allgemein.Bericht_Datei, which
' the next load reads. Each table submenu enables its items when it opens, based on the current
' input position, and the click handlers act on the table found there.
Imports TXTextControl
Namespace Start
Public Class Form_Allgemeines_Bericht
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        TextControl1.EditMode = EditMode.Edit
        TextControl1.ButtonBar = ButtonBar1
        TextControl1.RulerBar = RulerBar1
        TextControl1.StatusBar = StatusBar1
        TextControl1.VerticalRulerBar = RulerBar2
        'Hintergrundfarbe
        FormHintergrundFarbe(VB_Version.Optik, Me)
        ' The window title and the "Bericht" tab share one translated caption, looked up through
        ' MySprache from a settings key.
        Me.Text = MySprache(My.Settings.Beschriftung_Bericht)
        TabControl.Tabs("Bericht").Text = MySprache(My.Settings.Beschriftung_Bericht)
        'Menüpunkte
        Menu_Laden.Text = MySprache(My.Settings.Beschriftung_Laden)
        Obermenu_Datei.Text = MySprache(My.Settings.Beschriftung_Datei)
        Menu_Speichern.Text = MySprache(My.Settings.Beschriftung_Speichern)
        Menu_Speichern_DOC.Text = MySprache(My.Settings.Beschriftung_Speichern_DOC)
        Menu_Speichern_DOCX.Text = MySprache(My.Settings.Beschriftung_Speichern_DOCX)
        Menu_Speichern_RTF.Text = MySprache(My.Settings.Beschriftung_Speichern_RTF)
        Menu_Speichern_PDF.Text = MySprache(My.Settings.Beschriftung_Speichern_PDF)
        Obermenu_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Bearbeiten)
        Menu_Undo.Text = MySprache(My.Settings.Beschriftung_Undo)
        Menu_Redo.Text = MySprache(My.Settings.Beschriftung_Redo)
        Menu_Ausschneiden.Text = MySprache(My.Settings.Beschriftung_Ausschneiden)
        Menu_Kopieren.Text = MySprache(My.Settings.Beschriftung_Kopieren)
        Menu_Einfuegen.Text = MySprache(My.Settings.Beschriftung_Einfuegen)
        Obermenu_Format.Text = MySprache(My.Settings.Beschriftung_Format)
        Menu_Zeichen.Text = MySprache(My.Settings.Beschriftung_Zeichen)
        Menu_Absatz.Text = MySprache(My.Settings.Beschriftung_Absatz)
        Menu_Bild.Text = MySprache(My.Settings.Beschriftung_Bild)
        Obermenu_Einfuegen.Text = MySprache(My.Settings.Beschriftung_Einfuegen)
        ' This Insert menu entry reuses the caption key of the Format menu's picture entry; the
        ' appended ellipsis tells the two apart.
        Menu_Image.Text = MySprache(My.Settings.Beschriftung_Bild) + "..."
        Menu_Seitenumbruch.Text = MySprache(My.Settings.Beschriftung_Seitenumbruch)
        Obermenu_Tabelle.Text = MySprache(My.Settings.Beschriftung_Tabelle)
        ' The table submenus reuse generic captions such as Insert, Table, Above and Below, so one
        ' settings key labels several items in different submenus.
        Menu_Tabelle_Einfuegen.Text = MySprache(My.Settings.Beschriftung_Einfuegen)
        Menu_Tabelle_Einfuegen_Tabelle.Text = MySprache(My.Settings.Beschriftung_Tabelle)
        Menu_Tabelle_Einfuegen_Spalte_Links.Text = MySprache(My.Settings.Beschriftung_Spalte_Links)
        Menu_Tabelle_Einfuegen_Spalte_Rechts.Text = MySprache(My.Settings.Beschriftung_Spalte_Rechts)
        Menu_Tabelle_Einfuegen_Ueberhalb.Text = MySprache(My.Settings.Beschriftung_Oberhalb)
        Menu_Tabelle_Einfuegen_Unterhalb.Text = MySprache(My.Settings.Beschriftung_Unterhalb)
        Menu_Tabelle_Entfernen.Text = MySprache(My.Settings.Beschriftung_Entfernen)
        Menu_Tabelle_Entfernen_Tabelle.Text = MySprache(My.Settings.Beschriftung_Tabelle)
        Menu_Tabelle_Entfernen_Spalte.Text = MySprache(My.Settings.Beschriftung_Spalte)
        Menu_Tabelle_Entfernen_Zeile.Text = MySprache(My.Settings.Beschriftung_Zeile)
        Menu_Tabelle_Teilen.Text = MySprache(My.Settings.Beschriftung_Teilen)
        Menu_Tabelle_Teilen_Oberhalb.Text = MySprache(My.Settings.Beschriftung_Oberhalb)
        Menu_Tabelle_Teilen_Unterhalb.Text = MySprache(My.Settings.Beschriftung_Unterhalb)
        Menu_Tabelle_Selektieren.Text = MySprache(My.Settings.Beschriftung_Selektieren)
        Menu_Tabelle_Selektieren_Tabelle.Text = MySprache(My.Settings.Beschriftung_Tabelle)
        Menu_Tabelle_Selektieren_Zeile.Text = MySprache(My.Settings.Beschriftung_Zeile)
        Menu_Tabelle_Selektieren_Zelle.Text = MySprache(My.Settings.Beschriftung_Zelle)
        Menu_Tabelle_Tabellenlinien.Text = MySprache(My.Settings.Beschriftung_Tabellenlinien)
        Menu_Tabelle_Einstellungen.Text = MySprache(My.Settings.Beschriftung_Einstellungen) + "..."
        'Buttons
        Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
        Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)
    End Sub
    ''' <summary>
    ''' Picks the template folder for the configured language, then loads either the report saved
    ''' earlier by this form or the blank template.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try


            ' Only the values 1, 2 and 3 set the path. Any other value leaves VorlagenPfad as it
            ' was, so the template is looked up in whatever folder it already held.
            Select Case My.Settings.Sprache
                Case 1
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath + "\Vorlagen"
                Case 2
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath + "\Vorlagen\en-GB"
                Case 3
                    VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath + "\Vorlagen\pl-pl"
            End Select

            Dim Datei = VB_Version.VorlagenPfad + "\Bericht.docx"
            ' For example, if Bericht_Datei is "abc.Bericht", the file tried is TempPfad +
            ' "abc.Bericht.docx". This is exactly the name that Button_OK_Click writes.
            Dim DateiTMP = VB_Version.TempPfad + VB_Allgemein.Bericht_Datei + ".docx"
            ' An empty Bericht_Datei means no report has been saved yet, so the template is
            ' loaded. When a name is set but its temp file no longer exists, the template is also
            ' used.
            If VB_Allgemein.Bericht_Datei <> "" Then
                If IO.File.Exists(DateiTMP) Then
                    TextControl1.Load(DateiTMP, StreamType.WordprocessingML)
                Else
                    TextControl1.Load(Datei, StreamType.WordprocessingML)
                End If
            Else
                TextControl1.Load(Datei, StreamType.WordprocessingML)
            End If

        Catch ex As Exception
            ' Any failure, such as a missing template or an unreadable file, is only shown to the
            ' user. The form stays open with whatever the control already contains.
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Cancel closes the form without saving, so Bericht_Datei and any earlier temp files stay
    ''' unchanged.
    ''' </summary>
    Private Sub Menu_Beenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' OK takes a fresh GUID-based name on every click, so the files of an earlier report are not
    ''' overwritten. It stores the name in Bericht_Datei before saving, which is where Form_Load
    ''' looks for it next time.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' For example, this gives "3f2a…-….Bericht". The ".docx" and ".pdf" extensions are
        ' appended below, so both files share one base name.
        VB_Allgemein.Bericht_Datei = Guid.NewGuid.ToString() + ".Bericht"
        Dim Datei = VB_Version.TempPfad + VB_Allgemein.Bericht_Datei + ".docx"
        Dim PDF = VB_Version.TempPfad + VB_Allgemein.Bericht_Datei + ".pdf"
        ' The DOCX copy is the one Form_Load reopens. The PDF is written from the same content
        ' right after it, and the form closes only once both saves return.
        TextControl1.Save(Datei, StreamType.WordprocessingML)
        TextControl1.Save(PDF, StreamType.AdobePDF)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The overloads that take only a StreamType show the control's own file dialog. StreamType.All
    ''' lets the user open any format the control can read.
    ''' </summary>
    Private Sub OpenFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Laden.Click
        TextControl1.Load(StreamType.All)
    End Sub
    ''' <summary>
    ''' Each save menu item writes the current document in one fixed format through the control's
    ''' save dialog. These saves do not touch Bericht_Datei or the temp files.
    ''' </summary>
    Private Sub Menu_Speichern_DOC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Speichern_DOC.Click
        TextControl1.Save(StreamType.MSWord)
    End Sub
    Private Sub Menu_Speichern_DOCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Speichern_DOCX.Click
        TextControl1.Save(StreamType.WordprocessingML)
    End Sub
    Private Sub Menu_Speichern_PDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Speichern_PDF.Click
        TextControl1.Save(StreamType.AdobePDF)
    End Sub
    Private Sub Menu_Speichern_RTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Speichern_RTF.Click
        TextControl1.Save(StreamType.RichTextFormat)
    End Sub

    ''' <summary>
    ''' Each editing handler serves both the Edit menu entry and its duplicate with the "_2" suffix,
    ''' so both call the same control method.
    ''' </summary>
    Private Sub Menu_Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Undo.Click, Menu_Undo_2.Click
        TextControl1.Undo()
    End Sub
    Private Sub Menu_Redo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Redo.Click, Menu_Redo_2.Click
        TextControl1.Redo()
    End Sub
    Private Sub Menu_Ausschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Ausschneiden.Click, Menu_Ausschneiden_2.Click
        TextControl1.Cut()
    End Sub
    Private Sub Menu_Kopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Kopieren.Click, Menu_Kopieren_2.Click
        TextControl1.Copy()
    End Sub
    Private Sub Menu_Einfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Einfuegen.Click, Menu_Einfuegen_2.Click
        TextControl1.Paste()
    End Sub

    Private Sub Menu_Zeichen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Zeichen.Click
        TextControl1.FontDialog()
    End Sub
    Private Sub Menu_Absatz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Absatz.Click
        TextControl1.ParagraphFormatDialog()
    End Sub
    Private Sub Menu_Bild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Bild.Click
        TextControl1.ImageAttributesDialog()
    End Sub

    ''' <summary>
    ''' Runs each time the Format menu opens. Image attributes can only be edited when an image is
    ''' currently selected, which GetItem() reports by returning a non-null image.
    ''' </summary>
    Private Sub mnuFormat_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Obermenu_Format.DropDownOpening
        Menu_Bild.Enabled = (TextControl1.Images.GetItem() IsNot Nothing)
    End Sub

    Private Sub mnuInsert_Image_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Image.Click
        ' A new Image created without a file is passed to Images.Add, which inserts it
        ' left-aligned and lets surrounding text move out of its way.
        Dim image1 As New TXTextControl.Image()
        TextControl1.Images.Add(image1, TXTextControl.HorizontalAlignment.Left, -1, TXTextControl.ImageInsertionMode.DisplaceText)
    End Sub
    Private Sub SeitenumbruchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Seitenumbruch.Click
        ' Replaces the selection with a form-feed character, which the control treats as a page
        ' break. Any selected text is overwritten.
        TextControl1.Selection.Text = ChrW(12)
    End Sub

    ''' <summary>
    ''' GetItem() returns the table at the current input position, or Nothing when the cursor is
    ''' outside a table. The item states below are refreshed from it each time the menu opens.
    ''' </summary>
    Private Sub mnuTable_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Obermenu_Tabelle.DropDownOpening
        Dim table As TXTextControl.Table = TextControl1.Tables.GetItem()

        Menu_Tabelle_Einstellungen.Enabled = (table IsNot Nothing)

        ' The check mark is read from the control every time, so it always matches the gridline
        ' state even after a toggle.
        Menu_Tabelle_Tabellenlinien.Checked = TextControl1.Tables.GridLines
        If table IsNot Nothing Then
            Menu_Tabelle_Teilen.Enabled = table.CanSplit
        Else
            Menu_Tabelle_Teilen.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Inserting a new table depends only on Tables.CanAdd. Column and row insertion also need a
    ''' table at the cursor, and then depend on that table's own CanAdd flags.
    ''' </summary>
    Private Sub mnuTable_Insert_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen.DropDownOpening
        Menu_Tabelle_Einfuegen_Tabelle.Enabled = TextControl1.Tables.CanAdd
        Dim table As TXTextControl.Table = TextControl1.Tables.GetItem()
        If table Is Nothing Then
            Menu_Tabelle_Einfuegen_Spalte_Links.Enabled = False
            Menu_Tabelle_Einfuegen_Spalte_Rechts.Enabled = False
            Menu_Tabelle_Einfuegen_Ueberhalb.Enabled = False
            Menu_Tabelle_Einfuegen_Unterhalb.Enabled = False
        Else
            Menu_Tabelle_Einfuegen_Spalte_Links.Enabled = table.Columns.CanAdd
            Menu_Tabelle_Einfuegen_Spalte_Rechts.Enabled = table.Columns.CanAdd
            Menu_Tabelle_Einfuegen_Ueberhalb.Enabled = table.Rows.CanAdd
            Menu_Tabelle_Einfuegen_Unterhalb.Enabled = table.Rows.CanAdd
        End If
    End Sub

    ''' <summary>
    ''' Tables.Add() without arguments inserts a table at the current input position.
    ''' </summary>
    Private Sub mnuTable_Insert_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen_Tabelle.Click
        TextControl1.Tables.Add()

    End Sub

    ''' <summary>
    ''' The insert, delete, split and select handlers call GetItem() without a null check. They rely
    ''' on their submenu's DropDownOpening handler having enabled the item only while the cursor was
    ''' inside a table.
    ''' </summary>
    Private Sub mnuTable_Insert_ColumnToTheLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen_Spalte_Links.Click
        TextControl1.Tables.GetItem().Columns.Add(TXTextControl.TableAddPosition.Before)
    End Sub

    Private Sub mnuTable_Insert_ColumnToTheRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen_Spalte_Rechts.Click
        TextControl1.Tables.GetItem().Columns.Add(TXTextControl.TableAddPosition.After)

    End Sub

    Private Sub mnuTable_Insert_RowAbove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen_Ueberhalb.Click
        TextControl1.Tables.GetItem().Rows.Add(TXTextControl.TableAddPosition.Before, 1)

    End Sub
    Private Sub mnuTable_Insert_RowBelow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einfuegen_Unterhalb.Click
        TextControl1.Tables.GetItem().Rows.Add(TXTextControl.TableAddPosition.After, 1)
    End Sub

    ''' <summary>
    ''' Removing the whole table is always allowed when one is found. Removing a column or row
    ''' follows the table's CanRemove flags.
    ''' </summary>
    Private Sub mnuTable_Delete_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Entfernen.DropDownOpening
        Dim table As TXTextControl.Table = TextControl1.Tables.GetItem()

        If table Is Nothing Then
            Menu_Tabelle_Entfernen_Tabelle.Enabled = False
            Menu_Tabelle_Entfernen_Spalte.Enabled = False
            Menu_Tabelle_Entfernen_Zeile.Enabled = False
        Else
            Menu_Tabelle_Entfernen_Tabelle.Enabled = True
            Menu_Tabelle_Entfernen_Spalte.Enabled = table.Columns.CanRemove
            Menu_Tabelle_Entfernen_Zeile.Enabled = table.Rows.CanRemove
        End If
    End Sub

    Private Sub mnuTable_Delete_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Entfernen_Tabelle.Click
        ' Without arguments, Remove() deletes the table at the current input position.
        TextControl1.Tables.Remove()

    End Sub

    Private Sub mnuTable_Delete_Column_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Entfernen_Spalte.Click
        TextControl1.Tables.GetItem().Columns.Remove()

    End Sub

    Private Sub mnuTable_Delete_Rows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Entfernen_Zeile.Click
        TextControl1.Tables.GetItem().Rows.Remove()

    End Sub

    Private Sub mnuTable_Split_Above_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Teilen_Oberhalb.Click
        ' The split position is given relative to the row at the cursor: Before splits above it,
        ' After splits below it. Both are reachable only when CanSplit was true as the Table menu
        ' opened.
        TextControl1.Tables.GetItem().Split(TXTextControl.TableAddPosition.Before)

    End Sub

    Private Sub mnuTable_Split_Below_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Teilen_Unterhalb.Click
        TextControl1.Tables.GetItem().Split(TXTextControl.TableAddPosition.After)

    End Sub

    ''' <summary>
    ''' The variables start as Nothing, so a missing table also disables the row and cell entries.
    ''' </summary>
    Private Sub mnuTable_Select_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Selektieren.DropDownOpening
        Dim table As TXTextControl.Table = Nothing
        Dim row As TXTextControl.TableRow = Nothing
        Dim cell As TXTextControl.TableCell = Nothing

        table = TextControl1.Tables.GetItem()

        If table IsNot Nothing Then
            ' A row and a cell are looked up only inside a found table. Each can still be Nothing,
            ' for example when the selection spans several rows or cells.
            row = table.Rows.GetItem()
            cell = table.Cells.GetItem()
        End If

        Menu_Tabelle_Selektieren_Tabelle.Enabled = (table IsNot Nothing)
        Menu_Tabelle_Selektieren_Zeile.Enabled = (row IsNot Nothing)
        Menu_Tabelle_Selektieren_Zelle.Enabled = (cell IsNot Nothing)
    End Sub

    Private Sub mnuTable_Select_Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Selektieren_Tabelle.Click
        TextControl1.Tables.GetItem().Select()

    End Sub
    Private Sub mnuTable_Select_Row_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Selektieren_Zeile.Click
        ' This follows the same chain of lookups as mnuTable_Select_Popup and depends on that
        ' handler having found a row.
        TextControl1.Tables.GetItem().Rows.GetItem().Select()

    End Sub

    Private Sub mnuTable_Select_Cell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Selektieren_Zelle.Click
        TextControl1.Tables.GetItem().Cells.GetItem().Select()

    End Sub

    Private Sub mnuTable_GridLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Tabellenlinien.Click
        ' Toggles gridline display for all tables in the control. The check mark is updated the
        ' next time the Table menu opens.
        TextControl1.Tables.GridLines = (Not TextControl1.Tables.GridLines)

    End Sub

    Private Sub mnuTable_Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Tabelle_Einstellungen.Click
        ' Opens the control's table formatting dialog for the table at the cursor. The entry is
        ' enabled only when mnuTable_Popup found one.
        TextControl1.TableFormatDialog()

    End Sub
End Class
End Namespace
