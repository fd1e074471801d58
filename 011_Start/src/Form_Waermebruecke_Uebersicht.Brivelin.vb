' Lays out a window with a single-tab tab control whose page holds a group box containing a menu
' strip, a 32-pixel icon toolstrip and a details-view list, plus an OK button and an on/off switch
' with its label at the top right. InitializeComponent suspends layout on each container,
' configures and nests the controls, then resumes layout in reverse order. Dispose frees the
' components container, which owns the image list and the timer.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_Uebersicht
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base Form disposal runs even if releasing the container throws.
        Try
            ' Managed components are released only on explicit disposal (disposing True), because
            ' on the finalizer path they may already be collected; the Nothing check covers a form
            ' whose InitializeComponent never ran.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ToolStripUebersicht = New System.Windows.Forms.ToolStrip()
        Me.Tool_Katalog = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Beiblatt_2 = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Psi_Therm = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Manuell = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Textzeile = New System.Windows.Forms.ToolStripButton()
        Me.Tool_PDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Tool_Bearbeiten = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Aktualisieren = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Loeschen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Tool_Hochschieben = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Runterschieben = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Tool_Drucken = New System.Windows.Forms.ToolStripButton()
        Me.Tool_KfW = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Tool_Texte = New System.Windows.Forms.ToolStripButton()
        Me.MenuStripUebersicht = New System.Windows.Forms.MenuStrip()
        Me.Menue_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Importieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Neu_Katalog = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Neu_Manuell = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Neu_Textzeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Neu_PDF_Anhang = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Obermenu_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Aktualisieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_WB_Pruefen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Drucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Texte = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Check_Varianten = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Varianten = New System.Windows.Forms.Label()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        Me.ToolStripUebersicht.SuspendLayout()
        Me.MenuStripUebersicht.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(788, 353)
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.ToolStripUebersicht)
        Me.Group_Allgemein.Controls.Add(Me.MenuStripUebersicht)
        Me.Group_Allgemein.Controls.Add(Me.ListView1)
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(788, 363)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Übersicht der Wärmebrücken"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'ToolStripUebersicht
        '
        Me.ToolStripUebersicht.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripUebersicht.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tool_Beiblatt_2, Me.Tool_Katalog, Me.Tool_Psi_Therm, Me.Tool_Manuell, Me.Tool_Textzeile, Me.Tool_PDF, Me.ToolStripSeparator1, Me.Tool_Bearbeiten, Me.Tool_Aktualisieren, Me.Tool_Loeschen, Me.ToolStripSeparator2, Me.Tool_Hochschieben, Me.Tool_Runterschieben, Me.ToolStripSeparator3, Me.Tool_Drucken, Me.Tool_KfW, Me.ToolStripSeparator4, Me.Tool_Texte})
        Me.ToolStripUebersicht.Location = New System.Drawing.Point(3, 45)
        Me.ToolStripUebersicht.Name = "ToolStripUebersicht"
        Me.ToolStripUebersicht.Size = New System.Drawing.Size(782, 39)
        Me.ToolStripUebersicht.TabIndex = 100
        Me.ToolStripUebersicht.Text = "ToolStrip1"
        '
        'Tool_Katalog
        '
        Me.Tool_Katalog.Image = My.Resources.Resources.Button_katalog
        Me.Tool_Katalog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Katalog.Name = "Tool_Katalog"
        Me.Tool_Katalog.Size = New System.Drawing.Size(83, 36)
        Me.Tool_Katalog.Text = "Katalog"
        '
        'Tool_Beiblatt_2
        '
        Me.Tool_Beiblatt_2.Image = My.Resources.Resources.Button_katalog_2
        Me.Tool_Beiblatt_2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Beiblatt_2.Name = "Tool_Beiblatt_2"
        Me.Tool_Beiblatt_2.Size = New System.Drawing.Size(92, 36)
        Me.Tool_Beiblatt_2.Text = "Beiblatt 2"
        '
        'Tool_Psi_Therm
        '
        Me.Tool_Psi_Therm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Psi_Therm.Image = My.Resources.Resources.Button_Psi
        Me.Tool_Psi_Therm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Psi_Therm.Name = "Tool_Psi_Therm"
        Me.Tool_Psi_Therm.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Psi_Therm.Text = "ToolStripButton1"
        '
        'Tool_Manuell
        '
        Me.Tool_Manuell.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Manuell.Image = My.Resources.Resources.Button_import_text_2
        Me.Tool_Manuell.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Manuell.Name = "Tool_Manuell"
        Me.Tool_Manuell.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Manuell.Text = "ToolStripButton3"
        '
        'Tool_Textzeile
        '
        Me.Tool_Textzeile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Textzeile.Image = My.Resources.Resources.Button_textzeile
        Me.Tool_Textzeile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Textzeile.Name = "Tool_Textzeile"
        Me.Tool_Textzeile.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Textzeile.Text = "ToolStripButton4"
        '
        'Tool_PDF
        '
        Me.Tool_PDF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_PDF.Image = My.Resources.Resources.Button_import_pdf
        Me.Tool_PDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_PDF.Name = "Tool_PDF"
        Me.Tool_PDF.Size = New System.Drawing.Size(36, 36)
        Me.Tool_PDF.Text = "ToolStripButton5"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Tool_Bearbeiten
        '
        Me.Tool_Bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Bearbeiten.Image = My.Resources.Resources.Button_text_edit
        Me.Tool_Bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Bearbeiten.Name = "Tool_Bearbeiten"
        Me.Tool_Bearbeiten.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Bearbeiten.Text = "ToolStripButton6"
        '
        'Tool_Aktualisieren
        '
        Me.Tool_Aktualisieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Aktualisieren.Image = My.Resources.Resources.Button_refresh_2
        Me.Tool_Aktualisieren.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Aktualisieren.Name = "Tool_Aktualisieren"
        Me.Tool_Aktualisieren.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Aktualisieren.Text = "Aktualisieren"
        '
        'Tool_Loeschen
        '
        Me.Tool_Loeschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Loeschen.Image = My.Resources.Resources.Button_loeschen
        Me.Tool_Loeschen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Loeschen.Name = "Tool_Loeschen"
        Me.Tool_Loeschen.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Loeschen.Text = "ToolStripButton7"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Tool_Hochschieben
        '
        Me.Tool_Hochschieben.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Hochschieben.Image = My.Resources.Resources.Button_hoch
        Me.Tool_Hochschieben.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Hochschieben.Name = "Tool_Hochschieben"
        Me.Tool_Hochschieben.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Hochschieben.Text = "ToolStripButton8"
        '
        'Tool_Runterschieben
        '
        Me.Tool_Runterschieben.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Runterschieben.Image = My.Resources.Resources.Button_runter
        Me.Tool_Runterschieben.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Runterschieben.Name = "Tool_Runterschieben"
        Me.Tool_Runterschieben.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Runterschieben.Text = "ToolStripButton9"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'Tool_Drucken
        '
        Me.Tool_Drucken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Drucken.Image = My.Resources.Resources.Button_drucken
        Me.Tool_Drucken.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Drucken.Name = "Tool_Drucken"
        Me.Tool_Drucken.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Drucken.Text = "ToolStripButton10"
        '
        'Tool_KfW
        '
        Me.Tool_KfW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_KfW.Image = My.Resources.Resources.document_kfw
        Me.Tool_KfW.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_KfW.Name = "Tool_KfW"
        Me.Tool_KfW.Size = New System.Drawing.Size(36, 36)
        Me.Tool_KfW.Text = "ToolStripButton1"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'Tool_Texte
        '
        Me.Tool_Texte.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Tool_Texte.Image = My.Resources.Resources.Button_texte
        Me.Tool_Texte.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tool_Texte.Name = "Tool_Texte"
        Me.Tool_Texte.Size = New System.Drawing.Size(36, 36)
        Me.Tool_Texte.Text = "ToolStripButton11"
        '
        'MenuStripUebersicht
        '
        Me.MenuStripUebersicht.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStripUebersicht.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menue_Neu, Me.Obermenu_Bearbeiten, Me.Menu_Loeschen, Me.Menu_Hochschieben, Me.Menu_Runterschieben, Me.Menu_Drucken, Me.Menu_Texte})
        Me.MenuStripUebersicht.Location = New System.Drawing.Point(3, 21)
        Me.MenuStripUebersicht.Name = "MenuStripUebersicht"
        Me.MenuStripUebersicht.Size = New System.Drawing.Size(782, 24)
        Me.MenuStripUebersicht.TabIndex = 99
        Me.MenuStripUebersicht.Text = "MenuStrip1"
        '
        'Menue_Neu
        '
        Me.Menue_Neu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Importieren, Me.Menu_Neu_Katalog, Me.Menu_Neu_Manuell, Me.ToolStripMenuItem2, Me.Menu_Neu_Textzeile, Me.ToolStripMenuItem3, Me.Menu_Neu_PDF_Anhang, Me.ToolStripMenuItem4})
        Me.Menue_Neu.Name = "Menue_Neu"
        Me.Menue_Neu.Size = New System.Drawing.Size(41, 20)
        Me.Menue_Neu.Text = "Neu"
        '
        'Menu_Importieren
        '
        Me.Menu_Importieren.Name = "Menu_Importieren"
        Me.Menu_Importieren.Size = New System.Drawing.Size(140, 22)
        Me.Menu_Importieren.Text = "Importieren"
        '
        'Menu_Neu_Katalog
        '
        Me.Menu_Neu_Katalog.Name = "Menu_Neu_Katalog"
        Me.Menu_Neu_Katalog.Size = New System.Drawing.Size(140, 22)
        Me.Menu_Neu_Katalog.Text = "Katalog"
        '
        'Menu_Neu_Manuell
        '
        Me.Menu_Neu_Manuell.Name = "Menu_Neu_Manuell"
        Me.Menu_Neu_Manuell.Size = New System.Drawing.Size(140, 22)
        Me.Menu_Neu_Manuell.Text = "Manuell"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(137, 6)
        '
        'Menu_Neu_Textzeile
        '
        Me.Menu_Neu_Textzeile.Name = "Menu_Neu_Textzeile"
        Me.Menu_Neu_Textzeile.Size = New System.Drawing.Size(140, 22)
        Me.Menu_Neu_Textzeile.Text = "Textzeile"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(137, 6)
        '
        'Menu_Neu_PDF_Anhang
        '
        Me.Menu_Neu_PDF_Anhang.Name = "Menu_Neu_PDF_Anhang"
        Me.Menu_Neu_PDF_Anhang.Size = New System.Drawing.Size(140, 22)
        Me.Menu_Neu_PDF_Anhang.Text = "PDF Anhang"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(137, 6)
        '
        'Obermenu_Bearbeiten
        '
        Me.Obermenu_Bearbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Bearbeiten, Me.ToolStripMenuItem1, Me.Menu_Aktualisieren, Me.Menu_WB_Pruefen})
        Me.Obermenu_Bearbeiten.Name = "Obermenu_Bearbeiten"
        Me.Obermenu_Bearbeiten.Size = New System.Drawing.Size(75, 20)
        Me.Obermenu_Bearbeiten.Text = "Bearbeiten"
        '
        'Menu_Bearbeiten
        '
        Me.Menu_Bearbeiten.Name = "Menu_Bearbeiten"
        Me.Menu_Bearbeiten.Size = New System.Drawing.Size(240, 22)
        Me.Menu_Bearbeiten.Text = "Bearbeiten"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(237, 6)
        '
        'Menu_Aktualisieren
        '
        Me.Menu_Aktualisieren.Name = "Menu_Aktualisieren"
        Me.Menu_Aktualisieren.Size = New System.Drawing.Size(240, 22)
        Me.Menu_Aktualisieren.Text = "Aktualisieren"
        '
        'Menu_WB_Pruefen
        '
        Me.Menu_WB_Pruefen.Name = "Menu_WB_Pruefen"
        Me.Menu_WB_Pruefen.Size = New System.Drawing.Size(240, 22)
        Me.Menu_WB_Pruefen.Text = "Alle Wärmebrücken überprüfen"
        '
        'Menu_Loeschen
        '
        Me.Menu_Loeschen.Name = "Menu_Loeschen"
        Me.Menu_Loeschen.Size = New System.Drawing.Size(63, 20)
        Me.Menu_Loeschen.Text = "Löschen"
        '
        'Menu_Hochschieben
        '
        Me.Menu_Hochschieben.Name = "Menu_Hochschieben"
        Me.Menu_Hochschieben.Size = New System.Drawing.Size(95, 20)
        Me.Menu_Hochschieben.Text = "Hochschieben"
        '
        'Menu_Runterschieben
        '
        Me.Menu_Runterschieben.Name = "Menu_Runterschieben"
        Me.Menu_Runterschieben.Size = New System.Drawing.Size(101, 20)
        Me.Menu_Runterschieben.Text = "Runterschieben"
        '
        'Menu_Drucken
        '
        Me.Menu_Drucken.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Menu_Drucken.Name = "Menu_Drucken"
        Me.Menu_Drucken.Size = New System.Drawing.Size(63, 20)
        Me.Menu_Drucken.Text = "Drucken"
        '
        'Menu_Texte
        '
        Me.Menu_Texte.Name = "Menu_Texte"
        Me.Menu_Texte.Size = New System.Drawing.Size(46, 20)
        Me.Menu_Texte.Text = "Texte"
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        ListViewGroup2.Header = "Group 2"
        ListViewGroup2.Name = "Group2"
        ListViewGroup2.Tag = "2"
        Me.ListView1.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(8, 61)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowGroups = False
        Me.ListView1.Size = New System.Drawing.Size(772, 294)
        Me.ListView1.TabIndex = 98
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(50, 50)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(712, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 35)
        Me.Button_OK.TabIndex = 97
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 53)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(810, 396)
        Me.TabControl.TabIndex = 100
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Uebersicht"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Übersicht der Wärmebrücken"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(788, 353)
        '
        'Check_Varianten
        '
        Me.Check_Varianten.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Check_Varianten.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Varianten.Location = New System.Drawing.Point(635, 12)
        Me.Check_Varianten.Name = "Check_Varianten"
        Me.Check_Varianten.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Varianten.OffText = "AUS"
        Me.Check_Varianten.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Varianten.OnText = "EIN"
        Me.Check_Varianten.Size = New System.Drawing.Size(71, 35)
        Me.Check_Varianten.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Check_Varianten.TabIndex = 210
        '
        'Label_Varianten
        '
        Me.Label_Varianten.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Varianten.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Varianten.Location = New System.Drawing.Point(511, 21)
        Me.Label_Varianten.Name = "Label_Varianten"
        Me.Label_Varianten.Size = New System.Drawing.Size(118, 16)
        Me.Label_Varianten.TabIndex = 209
        Me.Label_Varianten.Text = "Variantendarstellung"
        Me.Label_Varianten.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Form_Waermebruecke_Uebersicht
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(834, 461)
        Me.Controls.Add(Me.Check_Varianten)
        Me.Controls.Add(Me.Label_Varianten)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_OK)
        Me.Name = "Form_Waermebruecke_Uebersicht"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Übersicht der Wärmebrücken"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        Me.ToolStripUebersicht.ResumeLayout(False)
        Me.ToolStripUebersicht.PerformLayout()
        Me.MenuStripUebersicht.ResumeLayout(False)
        Me.MenuStripUebersicht.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button_OK As Button
    ''' <summary>
    ''' Allows one selected row at a time (MultiSelect False) in Details view with full-row
    ''' selection. Its two groups exist but stay hidden because ShowGroups is False, and AllowDrop
    ''' lets it receive drag-and-drop.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MenuStripUebersicht As System.Windows.Forms.MenuStrip
    Friend WithEvents Obermenu_Bearbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Loeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Hochschieben As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Runterschieben As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' Created on the components container so Dispose frees it; nothing here sets Interval or
    ''' Enabled, so it keeps the WinForms defaults of 100 ms and stopped.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Owned by the components container; its 50×50 8-bit images serve as the list's
    ''' LargeImageList, which the list draws only in a large-icon view.
    ''' </summary>
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Menu_Drucken As ToolStripMenuItem
    Friend WithEvents Menu_Texte As ToolStripMenuItem
    Friend WithEvents Menu_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Aktualisieren As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents Menu_WB_Pruefen As ToolStripMenuItem
    Friend WithEvents Menue_Neu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Importieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Neu_Manuell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Neu_Textzeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Neu_PDF_Anhang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Neu_Katalog As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Buttons appear in AddRange order rather than creation order, so Beiblatt 2 sits left of
    ''' Katalog; only those two buttons show text beside their images.
    ''' </summary>
    Friend WithEvents ToolStripUebersicht As System.Windows.Forms.ToolStrip
    Friend WithEvents Tool_Psi_Therm As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Katalog As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Manuell As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Textzeile As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_PDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Tool_Bearbeiten As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Loeschen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Tool_Hochschieben As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_Runterschieben As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Tool_Drucken As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Tool_Texte As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label_Varianten As System.Windows.Forms.Label
    Friend WithEvents Tool_Aktualisieren As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Declared Private, unlike the other controls, so only code in this class can reach it; its
    ''' off and on states show AUS and EIN on reddish and greenish backgrounds.
    ''' </summary>
    Private WithEvents Check_Varianten As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Tool_Beiblatt_2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tool_KfW As System.Windows.Forms.ToolStripButton
End Class
End Namespace
