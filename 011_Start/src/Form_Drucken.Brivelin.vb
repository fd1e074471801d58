Namespace Start
Partial Class Form_Drucken
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Auswahl_Style = New System.Windows.Forms.ComboBox()
        Me.Button_Aktualisieren = New System.Windows.Forms.Button()
        Me.ListView_Auswahl = New System.Windows.Forms.ListView()
        Me.Panel_Druckvorgang = New System.Windows.Forms.Panel()
        Me.Text_Druckvorgang = New System.Windows.Forms.TextBox()
        Me.Circular_Druckvorgang = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.PreviewControl = New combit.Reporting.ListLabelPreviewControl(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Obermenu_Vorlage = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Kopf_Fusszeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Kopf_Fusszeile_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Kopf_Fusszeile_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Kopf_Fusszeile_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_Vorlage_Deckblatt = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Deckblatt_Bericht = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Inhaltsverzeichnis = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Vorbemerkung = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Projektdaten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Berechnungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Bericht = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Uebersicht_Psi = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_Psi_Varianten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Uebersicht_f = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_A = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_C = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_Psi = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_Psi_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_Psi_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_f = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_L2D = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_Katalog = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_A = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_C = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menue_KFW_Formblatt_A = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menue_KFW_Formblatt_B = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menue_KFW_Formblatt_C = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_Normen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Obermenu_Export = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Deckblatt = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Vorbemerkung = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Projektdaten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Berechnungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Bericht = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Uebersicht_Psi = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Export_Uebersicht_f = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.ListLabel = New combit.Reporting.ListLabel(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.PageSlider1 = New DevComponents.DotNetBar.Controls.PageSlider()
        Me.Menu_Vorlage_PsiTherm_f_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Vorlage_PsiTherm_f_3 = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel_Druckvorgang.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Auswahl_Style)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_Aktualisieren)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_Auswahl)
        Me.SplitContainer1.Panel1MinSize = 100
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Druckvorgang)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PreviewControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(744, 416)
        Me.SplitContainer1.SplitterDistance = 146
        Me.SplitContainer1.TabIndex = 0
        '
        'Auswahl_Style
        '
        Me.Auswahl_Style.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Style.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Style.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Auswahl_Style.Location = New System.Drawing.Point(4, 43)
        Me.Auswahl_Style.Name = "Auswahl_Style"
        Me.Auswahl_Style.Size = New System.Drawing.Size(139, 21)
        Me.Auswahl_Style.TabIndex = 97
        '
        'Button_Aktualisieren
        '
        Me.Button_Aktualisieren.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Aktualisieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Aktualisieren.ForeColor = System.Drawing.Color.Red
        Me.Button_Aktualisieren.Location = New System.Drawing.Point(4, 7)
        Me.Button_Aktualisieren.Name = "Button_Aktualisieren"
        Me.Button_Aktualisieren.Size = New System.Drawing.Size(139, 30)
        Me.Button_Aktualisieren.TabIndex = 96
        Me.Button_Aktualisieren.Text = "Aktualisieren"
        Me.Button_Aktualisieren.UseVisualStyleBackColor = True
        '
        'ListView_Auswahl
        '
        Me.ListView_Auswahl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Auswahl.CheckBoxes = True
        Me.ListView_Auswahl.FullRowSelect = True
        Me.ListView_Auswahl.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView_Auswahl.HideSelection = False
        Me.ListView_Auswahl.Location = New System.Drawing.Point(4, 70)
        Me.ListView_Auswahl.MultiSelect = False
        Me.ListView_Auswahl.Name = "ListView_Auswahl"
        Me.ListView_Auswahl.Size = New System.Drawing.Size(139, 343)
        Me.ListView_Auswahl.TabIndex = 95
        Me.ListView_Auswahl.UseCompatibleStateImageBehavior = False
        Me.ListView_Auswahl.View = System.Windows.Forms.View.Details
        '
        'Panel_Druckvorgang
        '
        Me.Panel_Druckvorgang.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel_Druckvorgang.BackColor = System.Drawing.Color.White
        Me.Panel_Druckvorgang.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Druckvorgang.Controls.Add(Me.Text_Druckvorgang)
        Me.Panel_Druckvorgang.Controls.Add(Me.Circular_Druckvorgang)
        Me.Panel_Druckvorgang.Location = New System.Drawing.Point(162, 171)
        Me.Panel_Druckvorgang.Name = "Panel_Druckvorgang"
        Me.Panel_Druckvorgang.Size = New System.Drawing.Size(233, 75)
        Me.Panel_Druckvorgang.TabIndex = 111
        Me.Panel_Druckvorgang.Visible = False
        '
        'Text_Druckvorgang
        '
        Me.Text_Druckvorgang.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text_Druckvorgang.Location = New System.Drawing.Point(77, 13)
        Me.Text_Druckvorgang.Multiline = True
        Me.Text_Druckvorgang.Name = "Text_Druckvorgang"
        Me.Text_Druckvorgang.Size = New System.Drawing.Size(147, 54)
        Me.Text_Druckvorgang.TabIndex = 100
        '
        'Circular_Druckvorgang
        '
        Me.Circular_Druckvorgang.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Circular_Druckvorgang.BackColor = System.Drawing.Color.White
        Me.Circular_Druckvorgang.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Circular_Druckvorgang.Location = New System.Drawing.Point(3, 1)
        Me.Circular_Druckvorgang.Name = "Circular_Druckvorgang"
        Me.Circular_Druckvorgang.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Dot
        Me.Circular_Druckvorgang.ProgressColor = System.Drawing.Color.Gray
        Me.Circular_Druckvorgang.Size = New System.Drawing.Size(63, 69)
        Me.Circular_Druckvorgang.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.Circular_Druckvorgang.TabIndex = 98
        '
        'PreviewControl
        '
        Me.PreviewControl.AllowRbuttonUsage = True
        Me.PreviewControl.BackColor = System.Drawing.Color.AliceBlue
        Me.PreviewControl.CurrentPage = 0
        Me.PreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewControl.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreviewControl.ForceReadOnly = False
        Me.PreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.PreviewControl.Name = "PreviewControl"
        Me.PreviewControl.ShowThumbnails = False
        Me.PreviewControl.ShowToolbar = False
        Me.PreviewControl.Size = New System.Drawing.Size(594, 416)
        Me.PreviewControl.SlideshowMode = False
        Me.PreviewControl.TabIndex = 0
        Me.PreviewControl.Text = "ListLabelPreviewControl1"
        Me.PreviewControl.ToolbarButtons.Exit = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.GotoFirst = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.GotoLast = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.GotoNext = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.GotoPrev = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.MouseModeMove = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.MouseModeZoom = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.NextFile = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.PageRange = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.PreviousFile = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.PrintAllPages = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.PrintCurrentPage = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.PrintToFax = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SaveAs = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.SearchNext = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SearchOptions = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SearchStart = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SearchText = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SendTo = combit.Reporting.LlButtonState.Default
        Me.PreviewControl.ToolbarButtons.SlideshowMode = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.ZoomCombo = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.ZoomReset = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.ZoomRevert = combit.Reporting.LlButtonState.Enabled
        Me.PreviewControl.ToolbarButtons.ZoomTimes2 = combit.Reporting.LlButtonState.Enabled
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Obermenu_Vorlage, Me.Obermenu_Export})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(744, 24)
        Me.MenuStrip1.TabIndex = 110
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Obermenu_Vorlage
        '
        Me.Obermenu_Vorlage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Vorlage_Kopf_Fusszeile, Me.ToolStripMenuItem1, Me.Menu_Vorlage_Deckblatt, Me.Menu_Vorlage_Deckblatt_Bericht, Me.Menu_Vorlage_Inhaltsverzeichnis, Me.Menu_Vorlage_Vorbemerkung, Me.Menu_Vorlage_Projektdaten, Me.Menu_Vorlage_Berechnungen, Me.Menu_Vorlage_Bericht, Me.Menu_Vorlage_Uebersicht_Psi, Me.Menu_Vorlage_PsiTherm_Psi_Varianten, Me.Menu_Vorlage_Uebersicht_f, Me.Menu_Vorlage_Uebersicht_GWN_Anh_A, Me.Menu_Vorlage_Uebersicht_GWN_Anh_C, Me.Menu_Vorlage_PsiTherm_Psi, Me.Menu_Vorlage_PsiTherm_Psi_2, Me.Menu_Vorlage_PsiTherm_Psi_3, Me.Menu_Vorlage_PsiTherm_f, Me.Menu_Vorlage_PsiTherm_f_2, Me.Menu_Vorlage_PsiTherm_f_3, Me.Menu_Vorlage_PsiTherm_L2D, Me.Menu_Vorlage_PsiTherm_Katalog, Me.Menu_Vorlage_PsiTherm_GWN_Anh_A, Me.Menu_Vorlage_PsiTherm_GWN_Anh_C, Me.Menu_Vorlage_PDF, Me.Menue_KFW_Formblatt_A, Me.Menue_KFW_Formblatt_B, Me.Menue_KFW_Formblatt_C, Me.Menu_Vorlage_Normen})
        Me.Obermenu_Vorlage.Name = "Obermenu_Vorlage"
        Me.Obermenu_Vorlage.Size = New System.Drawing.Size(105, 20)
        Me.Obermenu_Vorlage.Text = "Vorlagen ändern"
        '
        'Menu_Vorlage_Kopf_Fusszeile
        '
        Me.Menu_Vorlage_Kopf_Fusszeile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Vorlage_Kopf_Fusszeile_0, Me.Menu_Vorlage_Kopf_Fusszeile_1, Me.Menu_Vorlage_Kopf_Fusszeile_2})
        Me.Menu_Vorlage_Kopf_Fusszeile.Name = "Menu_Vorlage_Kopf_Fusszeile"
        Me.Menu_Vorlage_Kopf_Fusszeile.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Kopf_Fusszeile.Text = "Kopf und Fußzeile"
        '
        'Menu_Vorlage_Kopf_Fusszeile_0
        '
        Me.Menu_Vorlage_Kopf_Fusszeile_0.Name = "Menu_Vorlage_Kopf_Fusszeile_0"
        Me.Menu_Vorlage_Kopf_Fusszeile_0.Size = New System.Drawing.Size(108, 22)
        Me.Menu_Vorlage_Kopf_Fusszeile_0.Text = "Style 0"
        Me.Menu_Vorlage_Kopf_Fusszeile_0.Visible = False
        '
        'Menu_Vorlage_Kopf_Fusszeile_1
        '
        Me.Menu_Vorlage_Kopf_Fusszeile_1.Name = "Menu_Vorlage_Kopf_Fusszeile_1"
        Me.Menu_Vorlage_Kopf_Fusszeile_1.Size = New System.Drawing.Size(108, 22)
        Me.Menu_Vorlage_Kopf_Fusszeile_1.Text = "Style 1"
        '
        'Menu_Vorlage_Kopf_Fusszeile_2
        '
        Me.Menu_Vorlage_Kopf_Fusszeile_2.Name = "Menu_Vorlage_Kopf_Fusszeile_2"
        Me.Menu_Vorlage_Kopf_Fusszeile_2.Size = New System.Drawing.Size(108, 22)
        Me.Menu_Vorlage_Kopf_Fusszeile_2.Text = "Style 2"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(245, 6)
        '
        'Menu_Vorlage_Deckblatt
        '
        Me.Menu_Vorlage_Deckblatt.Name = "Menu_Vorlage_Deckblatt"
        Me.Menu_Vorlage_Deckblatt.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Deckblatt.Text = "Deckblatt"
        '
        'Menu_Vorlage_Deckblatt_Bericht
        '
        Me.Menu_Vorlage_Deckblatt_Bericht.Name = "Menu_Vorlage_Deckblatt_Bericht"
        Me.Menu_Vorlage_Deckblatt_Bericht.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Deckblatt_Bericht.Text = "Deckblatt Bericht"
        '
        'Menu_Vorlage_Inhaltsverzeichnis
        '
        Me.Menu_Vorlage_Inhaltsverzeichnis.Name = "Menu_Vorlage_Inhaltsverzeichnis"
        Me.Menu_Vorlage_Inhaltsverzeichnis.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Inhaltsverzeichnis.Text = "Inhaltsverzeichnis"
        '
        'Menu_Vorlage_Vorbemerkung
        '
        Me.Menu_Vorlage_Vorbemerkung.Name = "Menu_Vorlage_Vorbemerkung"
        Me.Menu_Vorlage_Vorbemerkung.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Vorbemerkung.Text = "Vorbemerkung"
        '
        'Menu_Vorlage_Projektdaten
        '
        Me.Menu_Vorlage_Projektdaten.Name = "Menu_Vorlage_Projektdaten"
        Me.Menu_Vorlage_Projektdaten.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Projektdaten.Text = "Projektdaten"
        '
        'Menu_Vorlage_Berechnungen
        '
        Me.Menu_Vorlage_Berechnungen.Name = "Menu_Vorlage_Berechnungen"
        Me.Menu_Vorlage_Berechnungen.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Berechnungen.Text = "Berechnungen"
        '
        'Menu_Vorlage_Bericht
        '
        Me.Menu_Vorlage_Bericht.Name = "Menu_Vorlage_Bericht"
        Me.Menu_Vorlage_Bericht.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Bericht.Text = "Bericht"
        '
        'Menu_Vorlage_Uebersicht_Psi
        '
        Me.Menu_Vorlage_Uebersicht_Psi.Name = "Menu_Vorlage_Uebersicht_Psi"
        Me.Menu_Vorlage_Uebersicht_Psi.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Uebersicht_Psi.Text = "Übersicht Psi"
        '
        'Menu_Vorlage_PsiTherm_Psi_Varianten
        '
        Me.Menu_Vorlage_PsiTherm_Psi_Varianten.Name = "Menu_Vorlage_PsiTherm_Psi_Varianten"
        Me.Menu_Vorlage_PsiTherm_Psi_Varianten.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_Psi_Varianten.Text = "Übersicht Psi Varianten"
        '
        'Menu_Vorlage_Uebersicht_f
        '
        Me.Menu_Vorlage_Uebersicht_f.Name = "Menu_Vorlage_Uebersicht_f"
        Me.Menu_Vorlage_Uebersicht_f.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Uebersicht_f.Text = "Übersicht f"
        '
        'Menu_Vorlage_Uebersicht_GWN_Anh_A
        '
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_A.Name = "Menu_Vorlage_Uebersicht_GWN_Anh_A"
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_A.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_A.Text = "Übersicht Gleichwertigkeit Anh.A"
        '
        'Menu_Vorlage_Uebersicht_GWN_Anh_C
        '
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_C.Name = "Menu_Vorlage_Uebersicht_GWN_Anh_C"
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_C.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Uebersicht_GWN_Anh_C.Text = "Übersicht Gleichwertigkeit Anh.C"
        '
        'Menu_Vorlage_PsiTherm_Psi
        '
        Me.Menu_Vorlage_PsiTherm_Psi.Name = "Menu_Vorlage_PsiTherm_Psi"
        Me.Menu_Vorlage_PsiTherm_Psi.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_Psi.Text = "Psi-Therm (Psi) 1"
        '
        'Menu_Vorlage_PsiTherm_Psi_2
        '
        Me.Menu_Vorlage_PsiTherm_Psi_2.Name = "Menu_Vorlage_PsiTherm_Psi_2"
        Me.Menu_Vorlage_PsiTherm_Psi_2.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_Psi_2.Text = "Psi-Therm (Psi) 2"
        '
        'Menu_Vorlage_PsiTherm_Psi_3
        '
        Me.Menu_Vorlage_PsiTherm_Psi_3.Name = "Menu_Vorlage_PsiTherm_Psi_3"
        Me.Menu_Vorlage_PsiTherm_Psi_3.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_Psi_3.Text = "Psi-Therm (Psi) 3"
        '
        'Menu_Vorlage_PsiTherm_f
        '
        Me.Menu_Vorlage_PsiTherm_f.Name = "Menu_Vorlage_PsiTherm_f"
        Me.Menu_Vorlage_PsiTherm_f.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_f.Text = "Psi-Therm (f_RSI) 1"
        '
        'Menu_Vorlage_PsiTherm_L2D
        '
        Me.Menu_Vorlage_PsiTherm_L2D.Name = "Menu_Vorlage_PsiTherm_L2D"
        Me.Menu_Vorlage_PsiTherm_L2D.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_L2D.Text = "Psi-Therm (L2D)"
        '
        'Menu_Vorlage_PsiTherm_Katalog
        '
        Me.Menu_Vorlage_PsiTherm_Katalog.Name = "Menu_Vorlage_PsiTherm_Katalog"
        Me.Menu_Vorlage_PsiTherm_Katalog.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_Katalog.Text = "Psi-Therm (Katalog)"
        '
        'Menu_Vorlage_PsiTherm_GWN_Anh_A
        '
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_A.Name = "Menu_Vorlage_PsiTherm_GWN_Anh_A"
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_A.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_A.Text = "Psi-Therm (GWN Anh.A)"
        '
        'Menu_Vorlage_PsiTherm_GWN_Anh_C
        '
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_C.Name = "Menu_Vorlage_PsiTherm_GWN_Anh_C"
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_C.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_GWN_Anh_C.Text = "Psi-Therm (GWN Anh.C)"
        '
        'Menu_Vorlage_PDF
        '
        Me.Menu_Vorlage_PDF.Name = "Menu_Vorlage_PDF"
        Me.Menu_Vorlage_PDF.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PDF.Text = "PDF Dokument"
        '
        'Menue_KFW_Formblatt_A
        '
        Me.Menue_KFW_Formblatt_A.Name = "Menue_KFW_Formblatt_A"
        Me.Menue_KFW_Formblatt_A.Size = New System.Drawing.Size(248, 22)
        Me.Menue_KFW_Formblatt_A.Text = "KFW Formblatt A"
        '
        'Menue_KFW_Formblatt_B
        '
        Me.Menue_KFW_Formblatt_B.Name = "Menue_KFW_Formblatt_B"
        Me.Menue_KFW_Formblatt_B.Size = New System.Drawing.Size(248, 22)
        Me.Menue_KFW_Formblatt_B.Text = "KFW Formblatt B"
        '
        'Menue_KFW_Formblatt_C
        '
        Me.Menue_KFW_Formblatt_C.Name = "Menue_KFW_Formblatt_C"
        Me.Menue_KFW_Formblatt_C.Size = New System.Drawing.Size(248, 22)
        Me.Menue_KFW_Formblatt_C.Text = "KFW Formblatt C"
        '
        'Menu_Vorlage_Normen
        '
        Me.Menu_Vorlage_Normen.Name = "Menu_Vorlage_Normen"
        Me.Menu_Vorlage_Normen.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_Normen.Text = "Normen"
        '
        'Obermenu_Export
        '
        Me.Obermenu_Export.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Export_Deckblatt, Me.Menu_Export_Vorbemerkung, Me.Menu_Export_Projektdaten, Me.Menu_Export_Berechnungen, Me.Menu_Export_Bericht, Me.Menu_Export_Uebersicht_Psi, Me.Menu_Export_Uebersicht_f})
        Me.Obermenu_Export.Name = "Obermenu_Export"
        Me.Obermenu_Export.Size = New System.Drawing.Size(79, 20)
        Me.Obermenu_Export.Text = "Exportieren"
        Me.Obermenu_Export.Visible = False
        '
        'Menu_Export_Deckblatt
        '
        Me.Menu_Export_Deckblatt.Name = "Menu_Export_Deckblatt"
        Me.Menu_Export_Deckblatt.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Deckblatt.Text = "Deckblatt"
        '
        'Menu_Export_Vorbemerkung
        '
        Me.Menu_Export_Vorbemerkung.Name = "Menu_Export_Vorbemerkung"
        Me.Menu_Export_Vorbemerkung.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Vorbemerkung.Text = "Vorbemerkung"
        '
        'Menu_Export_Projektdaten
        '
        Me.Menu_Export_Projektdaten.Name = "Menu_Export_Projektdaten"
        Me.Menu_Export_Projektdaten.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Projektdaten.Text = "Projektdaten"
        '
        'Menu_Export_Berechnungen
        '
        Me.Menu_Export_Berechnungen.Name = "Menu_Export_Berechnungen"
        Me.Menu_Export_Berechnungen.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Berechnungen.Text = "Berechnungen"
        '
        'Menu_Export_Bericht
        '
        Me.Menu_Export_Bericht.Name = "Menu_Export_Bericht"
        Me.Menu_Export_Bericht.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Bericht.Text = "Bericht"
        '
        'Menu_Export_Uebersicht_Psi
        '
        Me.Menu_Export_Uebersicht_Psi.Name = "Menu_Export_Uebersicht_Psi"
        Me.Menu_Export_Uebersicht_Psi.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Uebersicht_Psi.Text = "Übersicht Psi"
        '
        'Menu_Export_Uebersicht_f
        '
        Me.Menu_Export_Uebersicht_f.Name = "Menu_Export_Uebersicht_f"
        Me.Menu_Export_Uebersicht_f.Size = New System.Drawing.Size(152, 22)
        Me.Menu_Export_Uebersicht_f.Text = "Übersicht f"
        '
        'Timer2
        '
        Me.Timer2.Interval = 1500
        '
        'Timer3
        '
        Me.Timer3.Interval = 200
        '
        'ListLabel
        '
        Me.ListLabel.AutoPrinterSettingsStream = Nothing
        Me.ListLabel.AutoProjectStream = Nothing
        Me.ListLabel.DataBindingMode = combit.Reporting.DataBindingMode.Generic
        Me.ListLabel.DrilldownAvailable = True
        Me.ListLabel.EMFResolution = 100
        Me.ListLabel.FileRepository = Nothing
        Me.ListLabel.GenericMaximumRecordCount = -1
        Me.ListLabel.LockNextChar = 8288
        Me.ListLabel.MaxRTFVersion = 65280
        Me.ListLabel.PhantomSpace = 8203
        Me.ListLabel.PreviewControl = Nothing
        Me.ListLabel.Printerless = False
        Me.ListLabel.Unit = combit.Reporting.LlUnits.Millimeter_1_100
        Me.ListLabel.UseHardwareCopiesForLabels = False
        Me.ListLabel.UseTableSchemaForDesignMode = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(150, 150)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(256, 256)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'PageSlider1
        '
        Me.PageSlider1.Location = New System.Drawing.Point(0, 0)
        Me.PageSlider1.Name = "PageSlider1"
        Me.PageSlider1.Size = New System.Drawing.Size(300, 200)
        Me.PageSlider1.TabIndex = 0
        '
        'Menu_Vorlage_PsiTherm_f_2
        '
        Me.Menu_Vorlage_PsiTherm_f_2.Name = "Menu_Vorlage_PsiTherm_f_2"
        Me.Menu_Vorlage_PsiTherm_f_2.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_f_2.Text = "Psi-Therm (f_RSI) 2"
        '
        'Menu_Vorlage_PsiTherm_f_3
        '
        Me.Menu_Vorlage_PsiTherm_f_3.Name = "Menu_Vorlage_PsiTherm_f_3"
        Me.Menu_Vorlage_PsiTherm_f_3.Size = New System.Drawing.Size(248, 22)
        Me.Menu_Vorlage_PsiTherm_f_3.Text = "Psi-Therm (f_RSI) 3"
        '
        'Form_Drucken
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(744, 440)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "Form_Drucken"
        Me.Text = "Form_Drucken"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel_Druckvorgang.ResumeLayout(False)
        Me.Panel_Druckvorgang.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
