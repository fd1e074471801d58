' Defines the designer half of a form that embeds a rich-text editor in a single-tab page, with a
' menu bar, toolbar, rulers, status bar and OK and Abbrechen buttons. InitializeComponent creates
' every control, suspends layout while it sets positions, anchors and menu hierarchies, then
' resumes layout in the reverse order. It links the editor to its toolbar, horizontal and vertical
' rulers and status bar through properties, so those bars follow the editor's state. Dispose
' releases the component container, which owns the context menu, before the base form cleans up.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Bericht
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base form disposal still runs if disposing the container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, not during finalization.
            ' The Nothing check covers a form whose InitializeComponent never ran.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call destroys the window handle and the child controls, including the
            ' editor and its bars.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Obermenu_Datei = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Laden = New System.Windows.Forms.ToolStripMenuItem()
        Me.Strip_Laden = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Speichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Speichern_DOC = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Speichern_DOCX = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Speichern_PDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Speichern_RTF = New System.Windows.Forms.ToolStripMenuItem()
        Me.Obermenu_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Ausschneiden = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Kopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Einfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Obermenu_Format = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Zeichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Absatz = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Bild = New System.Windows.Forms.ToolStripMenuItem()
        Me.Obermenu_Einfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Image = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Seitenumbruch = New System.Windows.Forms.ToolStripMenuItem()
        Me.Obermenu_Tabelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Einfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Einfuegen_Tabelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItem21 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Tabelle_Einfuegen_Spalte_Links = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Einfuegen_Spalte_Rechts = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItem24 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Tabelle_Einfuegen_Ueberhalb = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Einfuegen_Unterhalb = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Entfernen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Entfernen_Tabelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Entfernen_Spalte = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Entfernen_Zeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Teilen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Teilen_Oberhalb = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Teilen_Unterhalb = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Selektieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Selektieren_Tabelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Selektieren_Zeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Selektieren_Zelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Tabellenlinien = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Tabelle_Einstellungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar1 = New TXTextControl.StatusBar()
        Me.RulerBar1 = New TXTextControl.RulerBar()
        Me.TextControl1 = New TXTextControl.TextControl()
        Me.ButtonBar1 = New TXTextControl.ButtonBar()
        Me.RulerBar2 = New TXTextControl.RulerBar()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Menu_Undo_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Redo_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Ausschneiden_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Kopieren_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Einfuegen_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.MenuStrip1)
        Me.UltraTabPageControl1.Controls.Add(Me.StatusBar1)
        Me.UltraTabPageControl1.Controls.Add(Me.RulerBar1)
        Me.UltraTabPageControl1.Controls.Add(Me.TextControl1)
        Me.UltraTabPageControl1.Controls.Add(Me.ButtonBar1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(823, 535)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Obermenu_Datei, Me.Obermenu_Bearbeiten, Me.Obermenu_Format, Me.Obermenu_Einfuegen, Me.Obermenu_Tabelle})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(823, 24)
        Me.MenuStrip1.TabIndex = 100
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Obermenu_Datei
        '
        Me.Obermenu_Datei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Laden, Me.Strip_Laden, Me.Menu_Speichern})
        Me.Obermenu_Datei.Name = "Obermenu_Datei"
        Me.Obermenu_Datei.Size = New System.Drawing.Size(46, 20)
        Me.Obermenu_Datei.Text = "Datei"
        '
        'Menu_Laden
        '
        Me.Menu_Laden.Name = "Menu_Laden"
        Me.Menu_Laden.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Laden.Text = "Laden"
        '
        'Strip_Laden
        '
        Me.Strip_Laden.Name = "Strip_Laden"
        Me.Strip_Laden.Size = New System.Drawing.Size(149, 6)
        '
        'Menu_Speichern
        '
        Me.Menu_Speichern.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Speichern_DOC, Me.Menu_Speichern_DOCX, Me.Menu_Speichern_PDF, Me.Menu_Speichern_RTF})
        Me.Menu_Speichern.Name = "Menu_Speichern"
        Me.Menu_Speichern.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Speichern.Text = "Speichern"
        '
        'Menu_Speichern_DOC
        '
        Me.Menu_Speichern_DOC.Name = "Menu_Speichern_DOC"
        Me.Menu_Speichern_DOC.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Speichern_DOC.Text = "DOC"
        '
        'Menu_Speichern_DOCX
        '
        Me.Menu_Speichern_DOCX.Name = "Menu_Speichern_DOCX"
        Me.Menu_Speichern_DOCX.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Speichern_DOCX.Text = "DOCX"
        '
        'Menu_Speichern_PDF
        '
        Me.Menu_Speichern_PDF.Name = "Menu_Speichern_PDF"
        Me.Menu_Speichern_PDF.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Speichern_PDF.Text = "PDF"
        '
        'Menu_Speichern_RTF
        '
        Me.Menu_Speichern_RTF.Name = "Menu_Speichern_RTF"
        Me.Menu_Speichern_RTF.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Speichern_RTF.Text = "RTF"
        '
        'Obermenu_Bearbeiten
        '
        Me.Obermenu_Bearbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Undo, Me.Menu_Redo, Me.ToolStripMenuItem2, Me.Menu_Ausschneiden, Me.Menu_Kopieren, Me.Menu_Einfuegen})
        Me.Obermenu_Bearbeiten.Name = "Obermenu_Bearbeiten"
        Me.Obermenu_Bearbeiten.Size = New System.Drawing.Size(75, 20)
        Me.Obermenu_Bearbeiten.Text = "Bearbeiten"
        '
        'Menu_Undo
        '
        Me.Menu_Undo.Image = CType(resources.GetObject("Menu_Undo.Image"), System.Drawing.Image)
        Me.Menu_Undo.MergeIndex = 0
        Me.Menu_Undo.Name = "Menu_Undo"
        Me.Menu_Undo.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Undo.Text = "&Undo"
        '
        'Menu_Redo
        '
        Me.Menu_Redo.Image = CType(resources.GetObject("Menu_Redo.Image"), System.Drawing.Image)
        Me.Menu_Redo.MergeIndex = 1
        Me.Menu_Redo.Name = "Menu_Redo"
        Me.Menu_Redo.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Redo.Text = "&Redo"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(149, 6)
        '
        'Menu_Ausschneiden
        '
        Me.Menu_Ausschneiden.Name = "Menu_Ausschneiden"
        Me.Menu_Ausschneiden.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Ausschneiden.Text = "Ausschneiden"
        '
        'Menu_Kopieren
        '
        Me.Menu_Kopieren.Name = "Menu_Kopieren"
        Me.Menu_Kopieren.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Kopieren.Text = "Kopieren"
        '
        'Menu_Einfuegen
        '
        Me.Menu_Einfuegen.Name = "Menu_Einfuegen"
        Me.Menu_Einfuegen.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Einfuegen.Text = "Einfügen"
        '
        'Obermenu_Format
        '
        Me.Obermenu_Format.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Zeichen, Me.Menu_Absatz, Me.Menu_Bild})
        Me.Obermenu_Format.Name = "Obermenu_Format"
        Me.Obermenu_Format.Size = New System.Drawing.Size(57, 20)
        Me.Obermenu_Format.Text = "&Format"
        '
        'Menu_Zeichen
        '
        Me.Menu_Zeichen.Name = "Menu_Zeichen"
        Me.Menu_Zeichen.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Zeichen.Text = "Zeichen"
        '
        'Menu_Absatz
        '
        Me.Menu_Absatz.Name = "Menu_Absatz"
        Me.Menu_Absatz.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Absatz.Text = "Absatz"
        '
        'Menu_Bild
        '
        Me.Menu_Bild.Name = "Menu_Bild"
        Me.Menu_Bild.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Bild.Text = "Bild"
        '
        'Obermenu_Einfuegen
        '
        Me.Obermenu_Einfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Image, Me.Menu_Seitenumbruch})
        Me.Obermenu_Einfuegen.Name = "Obermenu_Einfuegen"
        Me.Obermenu_Einfuegen.Size = New System.Drawing.Size(66, 20)
        Me.Obermenu_Einfuegen.Text = "Einfügen"
        '
        'Menu_Image
        '
        Me.Menu_Image.Image = CType(resources.GetObject("Menu_Image.Image"), System.Drawing.Image)
        Me.Menu_Image.MergeIndex = 2
        Me.Menu_Image.Name = "Menu_Image"
        Me.Menu_Image.Size = New System.Drawing.Size(155, 22)
        Me.Menu_Image.Text = "Bild..."
        '
        'Menu_Seitenumbruch
        '
        Me.Menu_Seitenumbruch.Name = "Menu_Seitenumbruch"
        Me.Menu_Seitenumbruch.Size = New System.Drawing.Size(155, 22)
        Me.Menu_Seitenumbruch.Text = "Seitenumbruch"
        '
        'Obermenu_Tabelle
        '
        Me.Obermenu_Tabelle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tabelle_Einfuegen, Me.Menu_Tabelle_Entfernen, Me.Menu_Tabelle_Teilen, Me.Menu_Tabelle_Selektieren, Me.Menu_Tabelle_Tabellenlinien, Me.Menu_Tabelle_Einstellungen})
        Me.Obermenu_Tabelle.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.Obermenu_Tabelle.MergeIndex = 5
        Me.Obermenu_Tabelle.Name = "Obermenu_Tabelle"
        Me.Obermenu_Tabelle.Size = New System.Drawing.Size(56, 20)
        Me.Obermenu_Tabelle.Text = "Tabelle"
        '
        'Menu_Tabelle_Einfuegen
        '
        Me.Menu_Tabelle_Einfuegen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tabelle_Einfuegen_Tabelle, Me.menuItem21, Me.Menu_Tabelle_Einfuegen_Spalte_Links, Me.Menu_Tabelle_Einfuegen_Spalte_Rechts, Me.menuItem24, Me.Menu_Tabelle_Einfuegen_Ueberhalb, Me.Menu_Tabelle_Einfuegen_Unterhalb})
        Me.Menu_Tabelle_Einfuegen.Image = CType(resources.GetObject("Menu_Tabelle_Einfuegen.Image"), System.Drawing.Image)
        Me.Menu_Tabelle_Einfuegen.MergeIndex = 0
        Me.Menu_Tabelle_Einfuegen.Name = "Menu_Tabelle_Einfuegen"
        Me.Menu_Tabelle_Einfuegen.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Einfuegen.Text = "Einfügen"
        '
        'Menu_Tabelle_Einfuegen_Tabelle
        '
        Me.Menu_Tabelle_Einfuegen_Tabelle.MergeIndex = 0
        Me.Menu_Tabelle_Einfuegen_Tabelle.Name = "Menu_Tabelle_Einfuegen_Tabelle"
        Me.Menu_Tabelle_Einfuegen_Tabelle.Size = New System.Drawing.Size(153, 22)
        Me.Menu_Tabelle_Einfuegen_Tabelle.Text = "Tabelle"
        '
        'menuItem21
        '
        Me.menuItem21.MergeIndex = 1
        Me.menuItem21.Name = "menuItem21"
        Me.menuItem21.Size = New System.Drawing.Size(150, 6)
        '
        'Menu_Tabelle_Einfuegen_Spalte_Links
        '
        Me.Menu_Tabelle_Einfuegen_Spalte_Links.MergeIndex = 2
        Me.Menu_Tabelle_Einfuegen_Spalte_Links.Name = "Menu_Tabelle_Einfuegen_Spalte_Links"
        Me.Menu_Tabelle_Einfuegen_Spalte_Links.Size = New System.Drawing.Size(153, 22)
        Me.Menu_Tabelle_Einfuegen_Spalte_Links.Text = "Spalte Links"
        '
        'Menu_Tabelle_Einfuegen_Spalte_Rechts
        '
        Me.Menu_Tabelle_Einfuegen_Spalte_Rechts.MergeIndex = 3
        Me.Menu_Tabelle_Einfuegen_Spalte_Rechts.Name = "Menu_Tabelle_Einfuegen_Spalte_Rechts"
        Me.Menu_Tabelle_Einfuegen_Spalte_Rechts.Size = New System.Drawing.Size(153, 22)
        Me.Menu_Tabelle_Einfuegen_Spalte_Rechts.Text = "Spalte Rechts"
        '
        'menuItem24
        '
        Me.menuItem24.MergeIndex = 4
        Me.menuItem24.Name = "menuItem24"
        Me.menuItem24.Size = New System.Drawing.Size(150, 6)
        '
        'Menu_Tabelle_Einfuegen_Ueberhalb
        '
        Me.Menu_Tabelle_Einfuegen_Ueberhalb.MergeIndex = 5
        Me.Menu_Tabelle_Einfuegen_Ueberhalb.Name = "Menu_Tabelle_Einfuegen_Ueberhalb"
        Me.Menu_Tabelle_Einfuegen_Ueberhalb.Size = New System.Drawing.Size(153, 22)
        Me.Menu_Tabelle_Einfuegen_Ueberhalb.Text = "Zeile überhalb"
        '
        'Menu_Tabelle_Einfuegen_Unterhalb
        '
        Me.Menu_Tabelle_Einfuegen_Unterhalb.MergeIndex = 6
        Me.Menu_Tabelle_Einfuegen_Unterhalb.Name = "Menu_Tabelle_Einfuegen_Unterhalb"
        Me.Menu_Tabelle_Einfuegen_Unterhalb.Size = New System.Drawing.Size(153, 22)
        Me.Menu_Tabelle_Einfuegen_Unterhalb.Text = "Zeile unterhalb"
        '
        'Menu_Tabelle_Entfernen
        '
        Me.Menu_Tabelle_Entfernen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tabelle_Entfernen_Tabelle, Me.Menu_Tabelle_Entfernen_Spalte, Me.Menu_Tabelle_Entfernen_Zeile})
        Me.Menu_Tabelle_Entfernen.Image = CType(resources.GetObject("Menu_Tabelle_Entfernen.Image"), System.Drawing.Image)
        Me.Menu_Tabelle_Entfernen.MergeIndex = 1
        Me.Menu_Tabelle_Entfernen.Name = "Menu_Tabelle_Entfernen"
        Me.Menu_Tabelle_Entfernen.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Entfernen.Text = "Entfernen"
        '
        'Menu_Tabelle_Entfernen_Tabelle
        '
        Me.Menu_Tabelle_Entfernen_Tabelle.MergeIndex = 0
        Me.Menu_Tabelle_Entfernen_Tabelle.Name = "Menu_Tabelle_Entfernen_Tabelle"
        Me.Menu_Tabelle_Entfernen_Tabelle.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Entfernen_Tabelle.Text = "Tabelle"
        '
        'Menu_Tabelle_Entfernen_Spalte
        '
        Me.Menu_Tabelle_Entfernen_Spalte.MergeIndex = 1
        Me.Menu_Tabelle_Entfernen_Spalte.Name = "Menu_Tabelle_Entfernen_Spalte"
        Me.Menu_Tabelle_Entfernen_Spalte.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Entfernen_Spalte.Text = "Spalte"
        '
        'Menu_Tabelle_Entfernen_Zeile
        '
        Me.Menu_Tabelle_Entfernen_Zeile.MergeIndex = 2
        Me.Menu_Tabelle_Entfernen_Zeile.Name = "Menu_Tabelle_Entfernen_Zeile"
        Me.Menu_Tabelle_Entfernen_Zeile.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Entfernen_Zeile.Text = "Zeile"
        '
        'Menu_Tabelle_Teilen
        '
        Me.Menu_Tabelle_Teilen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tabelle_Teilen_Oberhalb, Me.Menu_Tabelle_Teilen_Unterhalb})
        Me.Menu_Tabelle_Teilen.Image = CType(resources.GetObject("Menu_Tabelle_Teilen.Image"), System.Drawing.Image)
        Me.Menu_Tabelle_Teilen.MergeIndex = 2
        Me.Menu_Tabelle_Teilen.Name = "Menu_Tabelle_Teilen"
        Me.Menu_Tabelle_Teilen.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Teilen.Text = "Teilen"
        '
        'Menu_Tabelle_Teilen_Oberhalb
        '
        Me.Menu_Tabelle_Teilen_Oberhalb.MergeIndex = 0
        Me.Menu_Tabelle_Teilen_Oberhalb.Name = "Menu_Tabelle_Teilen_Oberhalb"
        Me.Menu_Tabelle_Teilen_Oberhalb.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Teilen_Oberhalb.Text = "Oberhalb"
        '
        'Menu_Tabelle_Teilen_Unterhalb
        '
        Me.Menu_Tabelle_Teilen_Unterhalb.MergeIndex = 1
        Me.Menu_Tabelle_Teilen_Unterhalb.Name = "Menu_Tabelle_Teilen_Unterhalb"
        Me.Menu_Tabelle_Teilen_Unterhalb.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Teilen_Unterhalb.Text = "Unterhalb"
        '
        'Menu_Tabelle_Selektieren
        '
        Me.Menu_Tabelle_Selektieren.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Tabelle_Selektieren_Tabelle, Me.Menu_Tabelle_Selektieren_Zeile, Me.Menu_Tabelle_Selektieren_Zelle})
        Me.Menu_Tabelle_Selektieren.MergeIndex = 3
        Me.Menu_Tabelle_Selektieren.Name = "Menu_Tabelle_Selektieren"
        Me.Menu_Tabelle_Selektieren.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Selektieren.Text = "Selektieren"
        '
        'Menu_Tabelle_Selektieren_Tabelle
        '
        Me.Menu_Tabelle_Selektieren_Tabelle.MergeIndex = 0
        Me.Menu_Tabelle_Selektieren_Tabelle.Name = "Menu_Tabelle_Selektieren_Tabelle"
        Me.Menu_Tabelle_Selektieren_Tabelle.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Selektieren_Tabelle.Text = "Tabelle"
        '
        'Menu_Tabelle_Selektieren_Zeile
        '
        Me.Menu_Tabelle_Selektieren_Zeile.MergeIndex = 1
        Me.Menu_Tabelle_Selektieren_Zeile.Name = "Menu_Tabelle_Selektieren_Zeile"
        Me.Menu_Tabelle_Selektieren_Zeile.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Selektieren_Zeile.Text = "Zeile"
        '
        'Menu_Tabelle_Selektieren_Zelle
        '
        Me.Menu_Tabelle_Selektieren_Zelle.MergeIndex = 2
        Me.Menu_Tabelle_Selektieren_Zelle.Name = "Menu_Tabelle_Selektieren_Zelle"
        Me.Menu_Tabelle_Selektieren_Zelle.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Tabelle_Selektieren_Zelle.Text = "Zelle"
        '
        'Menu_Tabelle_Tabellenlinien
        '
        Me.Menu_Tabelle_Tabellenlinien.MergeIndex = 4
        Me.Menu_Tabelle_Tabellenlinien.Name = "Menu_Tabelle_Tabellenlinien"
        Me.Menu_Tabelle_Tabellenlinien.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Tabellenlinien.Text = "Tabellen Linien"
        '
        'Menu_Tabelle_Einstellungen
        '
        Me.Menu_Tabelle_Einstellungen.Image = CType(resources.GetObject("Menu_Tabelle_Einstellungen.Image"), System.Drawing.Image)
        Me.Menu_Tabelle_Einstellungen.MergeIndex = 5
        Me.Menu_Tabelle_Einstellungen.Name = "Menu_Tabelle_Einstellungen"
        Me.Menu_Tabelle_Einstellungen.Size = New System.Drawing.Size(154, 22)
        Me.Menu_Tabelle_Einstellungen.Text = "Einstellungen..."
        '
        'StatusBar1
        '
        Me.StatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusBar1.Location = New System.Drawing.Point(0, 515)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(823, 22)
        Me.StatusBar1.TabIndex = 3
        '
        'RulerBar1
        '
        Me.RulerBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulerBar1.Location = New System.Drawing.Point(23, 52)
        Me.RulerBar1.Name = "RulerBar1"
        Me.RulerBar1.Size = New System.Drawing.Size(800, 25)
        Me.RulerBar1.TabIndex = 2
        Me.RulerBar1.Text = "RulerBar1"
        '
        'TextControl1
        '
        Me.TextControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextControl1.ButtonBar = Me.ButtonBar1
        Me.TextControl1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.TextControl1.Location = New System.Drawing.Point(23, 77)
        Me.TextControl1.Name = "TextControl1"
        Me.TextControl1.RulerBar = Me.RulerBar1
        Me.TextControl1.Size = New System.Drawing.Size(800, 432)
        Me.TextControl1.StatusBar = Me.StatusBar1
        Me.TextControl1.TabIndex = 1
        Me.TextControl1.Text = "TextControl1"
        Me.TextControl1.VerticalRulerBar = Me.RulerBar2
        '
        'ButtonBar1
        '
        Me.ButtonBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonBar1.Location = New System.Drawing.Point(0, 24)
        Me.ButtonBar1.Name = "ButtonBar1"
        Me.ButtonBar1.Size = New System.Drawing.Size(823, 28)
        Me.ButtonBar1.TabIndex = 0
        Me.ButtonBar1.Text = "ButtonBar1"
        '
        'RulerBar2
        '
        Me.RulerBar2.Alignment = TXTextControl.RulerBarAlignment.Left
        Me.RulerBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RulerBar2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RulerBar2.Location = New System.Drawing.Point(19, 158)
        Me.RulerBar2.Name = "RulerBar2"
        Me.RulerBar2.Size = New System.Drawing.Size(25, 432)
        Me.RulerBar2.TabIndex = 28
        Me.RulerBar2.Text = "RulerBar2"
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(747, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 26
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(631, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 25
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 49)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(845, 578)
        Me.TabControl.TabIndex = 27
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Bericht"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Bericht"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(823, 535)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Undo_2, Me.Menu_Redo_2, Me.ToolStripMenuItem6, Me.Menu_Ausschneiden_2, Me.Menu_Kopieren_2, Me.Menu_Einfuegen_2})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(149, 120)
        '
        'Menu_Undo_2
        '
        Me.Menu_Undo_2.Image = CType(resources.GetObject("Menu_Undo_2.Image"), System.Drawing.Image)
        Me.Menu_Undo_2.MergeIndex = 0
        Me.Menu_Undo_2.Name = "Menu_Undo_2"
        Me.Menu_Undo_2.Size = New System.Drawing.Size(148, 22)
        Me.Menu_Undo_2.Text = "&Undo"
        '
        'Menu_Redo_2
        '
        Me.Menu_Redo_2.Image = CType(resources.GetObject("Menu_Redo_2.Image"), System.Drawing.Image)
        Me.Menu_Redo_2.MergeIndex = 1
        Me.Menu_Redo_2.Name = "Menu_Redo_2"
        Me.Menu_Redo_2.Size = New System.Drawing.Size(148, 22)
        Me.Menu_Redo_2.Text = "&Redo"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(145, 6)
        '
        'Menu_Ausschneiden_2
        '
        Me.Menu_Ausschneiden_2.Name = "Menu_Ausschneiden_2"
        Me.Menu_Ausschneiden_2.Size = New System.Drawing.Size(148, 22)
        Me.Menu_Ausschneiden_2.Text = "Ausschneiden"
        '
        'Menu_Kopieren_2
        '
        Me.Menu_Kopieren_2.Name = "Menu_Kopieren_2"
        Me.Menu_Kopieren_2.Size = New System.Drawing.Size(148, 22)
        Me.Menu_Kopieren_2.Text = "Kopieren"
        '
        'Menu_Einfuegen_2
        '
        Me.Menu_Einfuegen_2.Name = "Menu_Einfuegen_2"
        Me.Menu_Einfuegen_2.Size = New System.Drawing.Size(148, 22)
        Me.Menu_Einfuegen_2.Text = "Einfügen"
        '
        'Form_Allgemeines_Bericht
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(869, 639)
        Me.Controls.Add(Me.RulerBar2)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.TabControl)
        Me.Name = "Form_Allgemeines_Bericht"
        Me.Text = "Bericht"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Both buttons are anchored top-right, so they move with the right edge when the form is
    ''' resized.
    ''' </summary>
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds one tab, keyed and captioned "Bericht", whose page is UltraTabPageControl1.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    ''' <summary>
    ''' This page is placed at -10000,-10000 and receives no controls, so it stays off screen.
    ''' </summary>
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    ''' <summary>
    ''' Hosts the menu strip, button bar, horizontal ruler, editor and status bar as its children.
    ''' </summary>
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents RulerBar1 As TXTextControl.RulerBar
    ''' <summary>
    ''' The editor's ButtonBar, RulerBar, VerticalRulerBar and StatusBar properties point at the
    ''' fields below. Removing or renaming one of those controls breaks that link.
    ''' </summary>
    Friend WithEvents TextControl1 As TXTextControl.TextControl
    Friend WithEvents ButtonBar1 As TXTextControl.ButtonBar
    Friend WithEvents StatusBar1 As TXTextControl.StatusBar
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Unlike the other editor bars, this vertical ruler is added to the form itself rather than to
    ''' the tab page. It is anchored to the top, bottom and left edges.
    ''' </summary>
    Friend WithEvents RulerBar2 As TXTextControl.RulerBar
    Friend WithEvents Obermenu_Datei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Laden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Strip_Laden As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Obermenu_Bearbeiten As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared Private, unlike most menu fields, so it is visible only within this class.
    ''' </summary>
    Private WithEvents Menu_Undo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Ausschneiden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Kopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Einfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Obermenu_Format As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Zeichen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Absatz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Bild As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Obermenu_Einfuegen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Image As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Seitenumbruch As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' MergeAction Insert and MergeIndex 5 take effect only if this menu strip is merged into
    ''' another one.
    ''' </summary>
    Private WithEvents Obermenu_Tabelle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Einfuegen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Einfuegen_Tabelle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuItem21 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents Menu_Tabelle_Einfuegen_Spalte_Links As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Einfuegen_Spalte_Rechts As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuItem24 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents Menu_Tabelle_Einfuegen_Ueberhalb As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Einfuegen_Unterhalb As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Entfernen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Entfernen_Tabelle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Entfernen_Spalte As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Entfernen_Zeile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Teilen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Teilen_Oberhalb As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Teilen_Unterhalb As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Selektieren As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Selektieren_Tabelle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Selektieren_Zeile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Selektieren_Zelle As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Tabellenlinien As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Tabelle_Einstellungen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Created with the components container, so the Dispose override releases it.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private WithEvents Menu_Undo_2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Menu_Redo_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Ausschneiden_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Kopieren_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Einfuegen_2 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent gives these format items only captions and sizes. Any saving has to be
    ''' attached through their WithEvents fields.
    ''' </summary>
    Friend WithEvents Menu_Speichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Speichern_DOC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Speichern_DOCX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Speichern_PDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Speichern_RTF As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
