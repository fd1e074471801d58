Namespace Start
Partial Class Form_Gleichwertig_Suche
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Gleichwertig_Suche))
        Me.ImageListExplorer = New System.Windows.Forms.ImageList(Me.components)
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SideBar1 = New DevComponents.DotNetBar.SideBar()
        Me.SideBarGruppeDach = New DevComponents.DotNetBar.SideBarPanelItem()
        Me.Button_7_18 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_19 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_20 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_21 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_22 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_23 = New DevComponents.DotNetBar.ButtonItem()
        Me.SideBarGruppeGruendung = New DevComponents.DotNetBar.SideBarPanelItem()
        Me.Button_7_2 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_3 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_4 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_5 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_6 = New DevComponents.DotNetBar.ButtonItem()
        Me.SideBarGruppeInnenwand = New DevComponents.DotNetBar.SideBarPanelItem()
        Me.Button_7_7_1 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_2 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_3 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_4 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_5 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_6 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_7_7 = New DevComponents.DotNetBar.ButtonItem()
        Me.SideBarGruppeDecken = New DevComponents.DotNetBar.SideBarPanelItem()
        Me.Button_7_8 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_9 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_10 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_11 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_12 = New DevComponents.DotNetBar.ButtonItem()
        Me.SideBarGruppeFensterTueren = New DevComponents.DotNetBar.SideBarPanelItem()
        Me.Button_7_13 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_14 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_15 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_16 = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_7_17 = New DevComponents.DotNetBar.ButtonItem()
        Me.Label_Kategorie = New System.Windows.Forms.Label()
        Me.Label_Kategorie_B = New System.Windows.Forms.Label()
        Me.Check_Kategorie_B = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Kategorie_A = New System.Windows.Forms.Label()
        Me.Check_Kategorie_A = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.TabControlBauweise = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BauteilTreeInnenwand = New DevComponents.AdvTree.AdvTree()
        Me.Node5 = New DevComponents.AdvTree.Node()
        Me.NodeConnector5 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle9 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle10 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabInnenwand = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BauteilTreeHolzbauweise = New DevComponents.AdvTree.AdvTree()
        Me.Node4 = New DevComponents.AdvTree.Node()
        Me.NodeConnector4 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle7 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle8 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabHolzbauweise = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BauteilTreeZweischalig = New DevComponents.AdvTree.AdvTree()
        Me.Node3 = New DevComponents.AdvTree.Node()
        Me.NodeConnector3 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle5 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle6 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabZweischalig = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BauteilTreeAussengedaemmt = New DevComponents.AdvTree.AdvTree()
        Me.Node2 = New DevComponents.AdvTree.Node()
        Me.NodeConnector2 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle3 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle4 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabAussengedaemmt = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BauteilTreeMonolitisch = New DevComponents.AdvTree.AdvTree()
        Me.Node1 = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.TabMonolithisch = New DevComponents.DotNetBar.SuperTabItem()
        Me.Textfeld_Bezeichnung = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Textfeld_Quelle = New System.Windows.Forms.Label()
        Me.Textfeld_Bemerkung = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Textfeld_Ausfuehrungsart = New System.Windows.Forms.Label()
        Me.Textfeld_Referenzwert = New System.Windows.Forms.Label()
        Me.Textfeld_Kategorie = New System.Windows.Forms.Label()
        CType(Me.TabControlBauweise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlBauweise.SuspendLayout()
        Me.SuperTabControlPanel5.SuspendLayout()
        CType(Me.BauteilTreeInnenwand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel4.SuspendLayout()
        CType(Me.BauteilTreeHolzbauweise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel3.SuspendLayout()
        CType(Me.BauteilTreeZweischalig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel2.SuspendLayout()
        CType(Me.BauteilTreeAussengedaemmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.BauteilTreeMonolitisch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        'ImageListExplorer
        Me.ImageListExplorer.ImageStream = CType(resources.GetObject("ImageListExplorer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        If Me.ImageListExplorer.Images.Count = 0 Then Me.ImageListExplorer.Images.AddRange(Enumerable.Range(0, 28).Select(Function(i) CType(New System.Drawing.Bitmap(16, 16), System.Drawing.Image)).ToArray())
        Me.ImageListExplorer.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListExplorer.Images.SetKeyName(0, "7_2 Kellerboden.png")
        Me.ImageListExplorer.Images.SetKeyName(1, "7_3 Bodenplatte auf Erdreich.png")
        Me.ImageListExplorer.Images.SetKeyName(2, "7_4 Kellerwandeinbindung.png")
        Me.ImageListExplorer.Images.SetKeyName(3, "7_5 Kellerdecke.png")
        Me.ImageListExplorer.Images.SetKeyName(4, "7_6 Tiefgaragendecke.png")
        Me.ImageListExplorer.Images.SetKeyName(5, "7_7_1.png")
        Me.ImageListExplorer.Images.SetKeyName(6, "7_7_2.png")
        Me.ImageListExplorer.Images.SetKeyName(7, "7_7_3.png")
        Me.ImageListExplorer.Images.SetKeyName(8, "7_7_4.png")
        Me.ImageListExplorer.Images.SetKeyName(9, "7_7_5.png")
        Me.ImageListExplorer.Images.SetKeyName(10, "7_7_6.png")
        Me.ImageListExplorer.Images.SetKeyName(11, "7_7_7.png")
        Me.ImageListExplorer.Images.SetKeyName(12, "7_8 Terrasse.png")
        Me.ImageListExplorer.Images.SetKeyName(13, "7_9 Geschossdecke.png")
        Me.ImageListExplorer.Images.SetKeyName(14, "7_10 Auskragende Geschossdecke.png")
        Me.ImageListExplorer.Images.SetKeyName(15, "7_11 zurueckspringende Geschossdecke.png")
        Me.ImageListExplorer.Images.SetKeyName(16, "7_12 Balkonplatte.png")
        Me.ImageListExplorer.Images.SetKeyName(17, "7_13 Fensterbruestung.png")
        Me.ImageListExplorer.Images.SetKeyName(18, "7_14 Fensterlaibung.png")
        Me.ImageListExplorer.Images.SetKeyName(19, "7_15 Fenstersturz.png")
        Me.ImageListExplorer.Images.SetKeyName(20, "7_16 Rollladenkasten Wand.png")
        Me.ImageListExplorer.Images.SetKeyName(21, "7_17 Rollladenkasten Fenster.png")
        Me.ImageListExplorer.Images.SetKeyName(22, "7_18 Giebelwand.png")
        Me.ImageListExplorer.Images.SetKeyName(23, "7_19 Ortgang.png")
        Me.ImageListExplorer.Images.SetKeyName(24, "7_20 Flachdach.png")
        Me.ImageListExplorer.Images.SetKeyName(25, "7_21 Pfettendach.png")
        Me.ImageListExplorer.Images.SetKeyName(26, "7_22 Sparrendach.png")
        Me.ImageListExplorer.Images.SetKeyName(27, "7_23 Pultdach.png")
        'StyleManager1
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007VistaGlass
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        'ImageList1
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        If Me.ImageList1.Images.Count = 0 Then Me.ImageList1.Images.AddRange(Enumerable.Range(0, 2).Select(Function(i) CType(New System.Drawing.Bitmap(16, 16), System.Drawing.Image)).ToArray())
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Layerbild-003.png")
        Me.ImageList1.Images.SetKeyName(1, "Layerbild-001.png")
        'SideBar1
        Me.SideBar1.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.SideBar1.BorderStyle = DevComponents.DotNetBar.eBorderType.None
        Me.SideBar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SideBar1.ExpandedPanel = Me.SideBarGruppeGruendung
        Me.SideBar1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SideBar1.Images = Me.ImageListExplorer
        Me.SideBar1.Location = New System.Drawing.Point(0, 0)
        Me.SideBar1.Name = "SideBar1"
        Me.SideBar1.Panels.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SideBarGruppeGruendung, Me.SideBarGruppeInnenwand, Me.SideBarGruppeDecken, Me.SideBarGruppeFensterTueren, Me.SideBarGruppeDach})
        Me.SideBar1.Size = New System.Drawing.Size(207, 729)
        Me.SideBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SideBar1.TabIndex = 2
        Me.SideBar1.Text = "Gründung"
        'SideBarGruppeDach
        Me.SideBarGruppeDach.FontBold = True
        Me.SideBarGruppeDach.Name = "SideBarGruppeDach"
        Me.SideBarGruppeDach.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_7_18, Me.Button_7_19, Me.Button_7_20, Me.Button_7_21, Me.Button_7_22, Me.Button_7_23})
        Me.SideBarGruppeDach.Text = "Dach"
        'Button_7_18
        Me.Button_7_18.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_18.ImageIndex = 22
        Me.Button_7_18.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_18.Name = "Button_7_18"
        Me.Button_7_18.Text = "7.18 Giebelwand"
        'Button_7_19
        Me.Button_7_19.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_19.ImageIndex = 23
        Me.Button_7_19.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_19.Name = "Button_7_19"
        Me.Button_7_19.Text = "7.19 Ortgang"
        'Button_7_20
        Me.Button_7_20.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_20.ImageIndex = 24
        Me.Button_7_20.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_20.Name = "Button_7_20"
        Me.Button_7_20.Text = "7.20 Flachdach"
        'Button_7_21
        Me.Button_7_21.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_21.ImageIndex = 25
        Me.Button_7_21.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_21.Name = "Button_7_21"
        Me.Button_7_21.Text = "7.21 Pfettendach"
        'Button_7_22
        Me.Button_7_22.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_22.ImageIndex = 26
        Me.Button_7_22.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_22.Name = "Button_7_22"
        Me.Button_7_22.Text = "7.22 Sparrendach"
        'Button_7_23
        Me.Button_7_23.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_23.ImageIndex = 27
        Me.Button_7_23.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_23.Name = "Button_7_23"
        Me.Button_7_23.Text = "7.23 Pultdach"
        'SideBarGruppeGruendung
        Me.SideBarGruppeGruendung.FontBold = True
        Me.SideBarGruppeGruendung.Name = "SideBarGruppeGruendung"
        Me.SideBarGruppeGruendung.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_7_2, Me.Button_7_3, Me.Button_7_4, Me.Button_7_5, Me.Button_7_6})
        Me.SideBarGruppeGruendung.Text = "Gründung"
        'Button_7_2
        Me.Button_7_2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_2.ImageIndex = 0
        Me.Button_7_2.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_2.Name = "Button_7_2"
        Me.Button_7_2.Text = "7.2 Kellerboden"
        'Button_7_3
        Me.Button_7_3.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_3.ImageIndex = 1
        Me.Button_7_3.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_3.Name = "Button_7_3"
        Me.Button_7_3.Text = "7.3 Bodenplatte auf Erdreich"
        'Button_7_4
        Me.Button_7_4.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_4.ImageIndex = 2
        Me.Button_7_4.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_4.Name = "Button_7_4"
        Me.Button_7_4.Text = "7.4 Kellerwandeinbindung"
        'Button_7_5
        Me.Button_7_5.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_5.ImageIndex = 3
        Me.Button_7_5.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_5.Name = "Button_7_5"
        Me.Button_7_5.Text = "7.5 Kellerdecke"
        'Button_7_6
        Me.Button_7_6.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_6.ImageIndex = 4
        Me.Button_7_6.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_6.Name = "Button_7_6"
        Me.Button_7_6.Text = "7.6 Tiefgaragendecke"
        'SideBarGruppeInnenwand
        Me.SideBarGruppeInnenwand.FontBold = True
        Me.SideBarGruppeInnenwand.Name = "SideBarGruppeInnenwand"
        Me.SideBarGruppeInnenwand.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_7_7_1, Me.Button_7_7_2, Me.Button_7_7_3, Me.Button_7_7_4, Me.Button_7_7_5, Me.Button_7_7_6, Me.Button_7_7_7})
        Me.SideBarGruppeInnenwand.Text = "Innenwand"
        'Button_7_7_1
        Me.Button_7_7_1.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_1.ImageIndex = 5
        Me.Button_7_7_1.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_1.Name = "Button_7_7_1"
        Me.Button_7_7_1.Text = "7.7.1 auf Bodenplatte"
        'Button_7_7_2
        Me.Button_7_7_2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_2.ImageIndex = 6
        Me.Button_7_7_2.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_2.Name = "Button_7_7_2"
        Me.Button_7_7_2.Text = "7.7.2 an Kellerdecke"
        'Button_7_7_3
        Me.Button_7_7_3.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_3.ImageIndex = 7
        Me.Button_7_7_3.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_3.Name = "Button_7_7_3"
        Me.Button_7_7_3.Text = "7.7.3 an Tiefgaragendecke"
        'Button_7_7_4
        Me.Button_7_7_4.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_4.ImageIndex = 8
        Me.Button_7_7_4.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_4.Name = "Button_7_7_4"
        Me.Button_7_7_4.Text = "7.7.4 Horizontalschnitt"
        'Button_7_7_5
        Me.Button_7_7_5.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_5.ImageIndex = 9
        Me.Button_7_7_5.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_5.Name = "Button_7_7_5"
        Me.Button_7_7_5.Text = "7.7.5 an Außenwand"
        'Button_7_7_6
        Me.Button_7_7_6.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_6.ImageIndex = 10
        Me.Button_7_7_6.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_6.Name = "Button_7_7_6"
        Me.Button_7_7_6.Text = "7.7.6 an Geschossdecke"
        'Button_7_7_7
        Me.Button_7_7_7.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_7_7.ImageIndex = 11
        Me.Button_7_7_7.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_7_7.Name = "Button_7_7_7"
        Me.Button_7_7_7.Text = "7.7.7 an Dach"
        'SideBarGruppeDecken
        Me.SideBarGruppeDecken.FontBold = True
        Me.SideBarGruppeDecken.Name = "SideBarGruppeDecken"
        Me.SideBarGruppeDecken.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_7_8, Me.Button_7_9, Me.Button_7_10, Me.Button_7_11, Me.Button_7_12})
        Me.SideBarGruppeDecken.Text = "Decken"
        'Button_7_8
        Me.Button_7_8.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_8.ImageIndex = 12
        Me.Button_7_8.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_8.Name = "Button_7_8"
        Me.Button_7_8.Text = "7.8 Terrasse"
        'Button_7_9
        Me.Button_7_9.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_9.ImageIndex = 13
        Me.Button_7_9.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_9.Name = "Button_7_9"
        Me.Button_7_9.Text = "7.9 Geschossdecke"
        'Button_7_10
        Me.Button_7_10.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_10.ImageIndex = 14
        Me.Button_7_10.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_10.Name = "Button_7_10"
        Me.Button_7_10.Text = "7.10 Auskragende Decke"
        'Button_7_11
        Me.Button_7_11.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_11.ImageIndex = 15
        Me.Button_7_11.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_11.Name = "Button_7_11"
        Me.Button_7_11.Text = "7.11 Zurückspringende Decke"
        'Button_7_12
        Me.Button_7_12.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_12.ImageIndex = 16
        Me.Button_7_12.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_12.Name = "Button_7_12"
        Me.Button_7_12.Text = "7.12 Balkonplatte"
        'SideBarGruppeFensterTueren
        Me.SideBarGruppeFensterTueren.FontBold = True
        Me.SideBarGruppeFensterTueren.Name = "SideBarGruppeFensterTueren"
        Me.SideBarGruppeFensterTueren.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_7_13, Me.Button_7_14, Me.Button_7_15, Me.Button_7_16, Me.Button_7_17})
        Me.SideBarGruppeFensterTueren.Text = "Fenster und Türen"
        'Button_7_13
        Me.Button_7_13.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_13.ImageIndex = 17
        Me.Button_7_13.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_13.Name = "Button_7_13"
        Me.Button_7_13.Text = "7.13 Fensterbrüstung"
        'Button_7_14
        Me.Button_7_14.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_14.ImageIndex = 18
        Me.Button_7_14.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_14.Name = "Button_7_14"
        Me.Button_7_14.Text = "7.14 Fensterlaibung"
        'Button_7_15
        Me.Button_7_15.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_15.ImageIndex = 19
        Me.Button_7_15.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_15.Name = "Button_7_15"
        Me.Button_7_15.Text = "7.15 Fenstersturz"
        'Button_7_16
        Me.Button_7_16.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_16.ImageIndex = 20
        Me.Button_7_16.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_16.Name = "Button_7_16"
        Me.Button_7_16.Text = "7.16 Rollladenkasten (Wand)"
        'Button_7_17
        Me.Button_7_17.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Button_7_17.ImageIndex = 21
        Me.Button_7_17.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Button_7_17.Name = "Button_7_17"
        Me.Button_7_17.Text = "7.17 Rollladenkasten (Fenster)"
        'Label_Kategorie
        Me.Label_Kategorie.AutoSize = True
        Me.Label_Kategorie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Kategorie.Location = New System.Drawing.Point(213, 12)
        Me.Label_Kategorie.Name = "Label_Kategorie"
        Me.Label_Kategorie.Size = New System.Drawing.Size(14, 19)
        Me.Label_Kategorie.TabIndex = 129
        Me.Label_Kategorie.Text = "-"
        'Label_Kategorie_B
        Me.Label_Kategorie_B.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Kategorie_B.AutoSize = True
        Me.Label_Kategorie_B.Location = New System.Drawing.Point(675, 16)
        Me.Label_Kategorie_B.Name = "Label_Kategorie_B"
        Me.Label_Kategorie_B.Size = New System.Drawing.Size(65, 13)
        Me.Label_Kategorie_B.TabIndex = 133
        Me.Label_Kategorie_B.Text = "Kategorie B:"
        'Check_Kategorie_B
        Me.Check_Kategorie_B.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Check_Kategorie_B.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Kategorie_B.Location = New System.Drawing.Point(744, 8)
        Me.Check_Kategorie_B.Name = "Check_Kategorie_B"
        Me.Check_Kategorie_B.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_B.OffText = "NEIN"
        Me.Check_Kategorie_B.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_B.OnText = "JA"
        Me.Check_Kategorie_B.Size = New System.Drawing.Size(71, 29)
        Me.Check_Kategorie_B.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Check_Kategorie_B.TabIndex = 132
        Me.Check_Kategorie_B.Value = True
        Me.Check_Kategorie_B.ValueObject = "Y"
        'Label_Kategorie_A
        Me.Label_Kategorie_A.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Kategorie_A.AutoSize = True
        Me.Label_Kategorie_A.Location = New System.Drawing.Point(528, 16)
        Me.Label_Kategorie_A.Name = "Label_Kategorie_A"
        Me.Label_Kategorie_A.Size = New System.Drawing.Size(65, 13)
        Me.Label_Kategorie_A.TabIndex = 131
        Me.Label_Kategorie_A.Text = "Kategorie A:"
        'Check_Kategorie_A
        Me.Check_Kategorie_A.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Check_Kategorie_A.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Kategorie_A.Location = New System.Drawing.Point(597, 8)
        Me.Check_Kategorie_A.Name = "Check_Kategorie_A"
        Me.Check_Kategorie_A.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_A.OffText = "NEIN"
        Me.Check_Kategorie_A.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_A.OnText = "JA"
        Me.Check_Kategorie_A.Size = New System.Drawing.Size(71, 29)
        Me.Check_Kategorie_A.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Check_Kategorie_A.TabIndex = 130
        Me.Check_Kategorie_A.Value = True
        Me.Check_Kategorie_A.ValueObject = "Y"
        'TabControlBauweise
        Me.TabControlBauweise.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlBauweise.ControlBox.CloseBox.Name = ""
        Me.TabControlBauweise.ControlBox.MenuBox.Name = ""
        Me.TabControlBauweise.ControlBox.Name = ""
        Me.TabControlBauweise.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TabControlBauweise.ControlBox.MenuBox, Me.TabControlBauweise.ControlBox.CloseBox})
        Me.TabControlBauweise.Controls.Add(Me.SuperTabControlPanel5)
        Me.TabControlBauweise.Controls.Add(Me.SuperTabControlPanel4)
        Me.TabControlBauweise.Controls.Add(Me.SuperTabControlPanel3)
        Me.TabControlBauweise.Controls.Add(Me.SuperTabControlPanel2)
        Me.TabControlBauweise.Controls.Add(Me.SuperTabControlPanel1)
        Me.TabControlBauweise.Location = New System.Drawing.Point(207, 43)
        Me.TabControlBauweise.Name = "TabControlBauweise"
        Me.TabControlBauweise.ReorderTabsEnabled = True
        Me.TabControlBauweise.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControlBauweise.SelectedTabIndex = -1
        Me.TabControlBauweise.Size = New System.Drawing.Size(609, 674)
        Me.TabControlBauweise.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlBauweise.TabIndex = 128
        Me.TabControlBauweise.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TabInnenwand, Me.TabMonolithisch, Me.TabAussengedaemmt, Me.TabZweischalig, Me.TabHolzbauweise})
        Me.TabControlBauweise.Text = "SuperTabControl1"
        'SuperTabControlPanel5
        Me.SuperTabControlPanel5.Controls.Add(Me.BauteilTreeInnenwand)
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 27)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(609, 647)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.TabInnenwand
        'BauteilTreeInnenwand
        Me.BauteilTreeInnenwand.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTreeInnenwand.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTreeInnenwand.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTreeInnenwand.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTreeInnenwand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BauteilTreeInnenwand.DragDropEnabled = False
        Me.BauteilTreeInnenwand.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTreeInnenwand.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTreeInnenwand.Location = New System.Drawing.Point(0, 0)
        Me.BauteilTreeInnenwand.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTreeInnenwand.Name = "BauteilTreeInnenwand"
        Me.BauteilTreeInnenwand.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node5})
        Me.BauteilTreeInnenwand.NodesConnector = Me.NodeConnector5
        Me.BauteilTreeInnenwand.NodeStyleMouseOver = Me.ElementStyle9
        Me.BauteilTreeInnenwand.PathSeparator = ";"
        Me.BauteilTreeInnenwand.Size = New System.Drawing.Size(609, 647)
        Me.BauteilTreeInnenwand.Styles.Add(Me.ElementStyle10)
        Me.BauteilTreeInnenwand.Styles.Add(Me.ElementStyle9)
        Me.BauteilTreeInnenwand.TabIndex = 114
        Me.BauteilTreeInnenwand.Text = "AdvTree1"
        Me.BauteilTreeInnenwand.View = DevComponents.AdvTree.eView.Tile
        'Node5
        Me.Node5.Expanded = True
        Me.Node5.Name = "Node5"
        Me.Node5.Text = "Node1"
        'NodeConnector5
        Me.NodeConnector5.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle9
        Me.ElementStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.ElementStyle9.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.ElementStyle9.BackColorGradientAngle = 90
        Me.ElementStyle9.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle9.BorderBottomWidth = 1
        Me.ElementStyle9.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle9.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle9.BorderLeftWidth = 1
        Me.ElementStyle9.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle9.BorderRightWidth = 1
        Me.ElementStyle9.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle9.BorderTopWidth = 1
        Me.ElementStyle9.CornerDiameter = 4
        Me.ElementStyle9.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle9.Description = "OrangeLight"
        Me.ElementStyle9.Name = "ElementStyle9"
        Me.ElementStyle9.PaddingBottom = 1
        Me.ElementStyle9.PaddingLeft = 1
        Me.ElementStyle9.PaddingRight = 1
        Me.ElementStyle9.PaddingTop = 1
        Me.ElementStyle9.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
        'ElementStyle10
        Me.ElementStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle10.BackColorGradientAngle = 90
        Me.ElementStyle10.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle10.BorderBottomWidth = 1
        Me.ElementStyle10.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle10.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle10.BorderLeftWidth = 1
        Me.ElementStyle10.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle10.BorderRightWidth = 1
        Me.ElementStyle10.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle10.BorderTopWidth = 1
        Me.ElementStyle10.CornerDiameter = 4
        Me.ElementStyle10.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle10.Description = "BlueLight"
        Me.ElementStyle10.Name = "ElementStyle10"
        Me.ElementStyle10.PaddingBottom = 1
        Me.ElementStyle10.PaddingLeft = 1
        Me.ElementStyle10.PaddingRight = 1
        Me.ElementStyle10.PaddingTop = 1
        Me.ElementStyle10.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        'TabInnenwand
        Me.TabInnenwand.AttachedControl = Me.SuperTabControlPanel5
        Me.TabInnenwand.Enabled = False
        Me.TabInnenwand.GlobalItem = False
        Me.TabInnenwand.Name = "TabInnenwand"
        Me.TabInnenwand.SelectedTabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabInnenwand.TabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabInnenwand.Text = "Innenwand"
        Me.TabInnenwand.TextAlignment = CType(DevComponents.DotNetBar.eItemAlignment.Far, DevComponents.DotNetBar.eItemAlignment)
        'SuperTabControlPanel4
        Me.SuperTabControlPanel4.Controls.Add(Me.BauteilTreeHolzbauweise)
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(609, 674)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.TabHolzbauweise
        'BauteilTreeHolzbauweise
        Me.BauteilTreeHolzbauweise.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTreeHolzbauweise.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTreeHolzbauweise.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTreeHolzbauweise.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTreeHolzbauweise.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BauteilTreeHolzbauweise.DragDropEnabled = False
        Me.BauteilTreeHolzbauweise.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTreeHolzbauweise.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTreeHolzbauweise.Location = New System.Drawing.Point(0, 0)
        Me.BauteilTreeHolzbauweise.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTreeHolzbauweise.Name = "BauteilTreeHolzbauweise"
        Me.BauteilTreeHolzbauweise.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node4})
        Me.BauteilTreeHolzbauweise.NodesConnector = Me.NodeConnector4
        Me.BauteilTreeHolzbauweise.NodeStyleMouseOver = Me.ElementStyle7
        Me.BauteilTreeHolzbauweise.PathSeparator = ";"
        Me.BauteilTreeHolzbauweise.Size = New System.Drawing.Size(609, 674)
        Me.BauteilTreeHolzbauweise.Styles.Add(Me.ElementStyle8)
        Me.BauteilTreeHolzbauweise.Styles.Add(Me.ElementStyle7)
        Me.BauteilTreeHolzbauweise.TabIndex = 113
        Me.BauteilTreeHolzbauweise.Text = "AdvTree1"
        Me.BauteilTreeHolzbauweise.View = DevComponents.AdvTree.eView.Tile
        'Node4
        Me.Node4.Expanded = True
        Me.Node4.Name = "Node4"
        Me.Node4.Text = "Node1"
        'NodeConnector4
        Me.NodeConnector4.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle7
        Me.ElementStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.ElementStyle7.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.ElementStyle7.BackColorGradientAngle = 90
        Me.ElementStyle7.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle7.BorderBottomWidth = 1
        Me.ElementStyle7.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle7.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle7.BorderLeftWidth = 1
        Me.ElementStyle7.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle7.BorderRightWidth = 1
        Me.ElementStyle7.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle7.BorderTopWidth = 1
        Me.ElementStyle7.CornerDiameter = 4
        Me.ElementStyle7.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle7.Description = "OrangeLight"
        Me.ElementStyle7.Name = "ElementStyle7"
        Me.ElementStyle7.PaddingBottom = 1
        Me.ElementStyle7.PaddingLeft = 1
        Me.ElementStyle7.PaddingRight = 1
        Me.ElementStyle7.PaddingTop = 1
        Me.ElementStyle7.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
        'ElementStyle8
        Me.ElementStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle8.BackColorGradientAngle = 90
        Me.ElementStyle8.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle8.BorderBottomWidth = 1
        Me.ElementStyle8.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle8.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle8.BorderLeftWidth = 1
        Me.ElementStyle8.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle8.BorderRightWidth = 1
        Me.ElementStyle8.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle8.BorderTopWidth = 1
        Me.ElementStyle8.CornerDiameter = 4
        Me.ElementStyle8.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle8.Description = "BlueLight"
        Me.ElementStyle8.Name = "ElementStyle8"
        Me.ElementStyle8.PaddingBottom = 1
        Me.ElementStyle8.PaddingLeft = 1
        Me.ElementStyle8.PaddingRight = 1
        Me.ElementStyle8.PaddingTop = 1
        Me.ElementStyle8.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        'TabHolzbauweise
        Me.TabHolzbauweise.AttachedControl = Me.SuperTabControlPanel4
        Me.TabHolzbauweise.Enabled = False
        Me.TabHolzbauweise.GlobalItem = False
        Me.TabHolzbauweise.Name = "TabHolzbauweise"
        Me.TabHolzbauweise.SelectedTabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabHolzbauweise.TabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabHolzbauweise.Text = "Holzbauweise"
        Me.TabHolzbauweise.TextAlignment = CType(DevComponents.DotNetBar.eItemAlignment.Far, DevComponents.DotNetBar.eItemAlignment)
        'SuperTabControlPanel3
        Me.SuperTabControlPanel3.Controls.Add(Me.BauteilTreeZweischalig)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(609, 674)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.TabZweischalig
        'BauteilTreeZweischalig
        Me.BauteilTreeZweischalig.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTreeZweischalig.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTreeZweischalig.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTreeZweischalig.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTreeZweischalig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BauteilTreeZweischalig.DragDropEnabled = False
        Me.BauteilTreeZweischalig.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTreeZweischalig.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTreeZweischalig.Location = New System.Drawing.Point(0, 0)
        Me.BauteilTreeZweischalig.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTreeZweischalig.Name = "BauteilTreeZweischalig"
        Me.BauteilTreeZweischalig.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node3})
        Me.BauteilTreeZweischalig.NodesConnector = Me.NodeConnector3
        Me.BauteilTreeZweischalig.NodeStyleMouseOver = Me.ElementStyle5
        Me.BauteilTreeZweischalig.PathSeparator = ";"
        Me.BauteilTreeZweischalig.Size = New System.Drawing.Size(609, 674)
        Me.BauteilTreeZweischalig.Styles.Add(Me.ElementStyle6)
        Me.BauteilTreeZweischalig.Styles.Add(Me.ElementStyle5)
        Me.BauteilTreeZweischalig.TabIndex = 113
        Me.BauteilTreeZweischalig.Text = "AdvTree1"
        Me.BauteilTreeZweischalig.View = DevComponents.AdvTree.eView.Tile
        'Node3
        Me.Node3.Expanded = True
        Me.Node3.Name = "Node3"
        Me.Node3.Text = "Node1"
        'NodeConnector3
        Me.NodeConnector3.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle5
        Me.ElementStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.ElementStyle5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.ElementStyle5.BackColorGradientAngle = 90
        Me.ElementStyle5.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle5.BorderBottomWidth = 1
        Me.ElementStyle5.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle5.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle5.BorderLeftWidth = 1
        Me.ElementStyle5.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle5.BorderRightWidth = 1
        Me.ElementStyle5.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle5.BorderTopWidth = 1
        Me.ElementStyle5.CornerDiameter = 4
        Me.ElementStyle5.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle5.Description = "OrangeLight"
        Me.ElementStyle5.Name = "ElementStyle5"
        Me.ElementStyle5.PaddingBottom = 1
        Me.ElementStyle5.PaddingLeft = 1
        Me.ElementStyle5.PaddingRight = 1
        Me.ElementStyle5.PaddingTop = 1
        Me.ElementStyle5.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
        'ElementStyle6
        Me.ElementStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle6.BackColorGradientAngle = 90
        Me.ElementStyle6.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderBottomWidth = 1
        Me.ElementStyle6.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle6.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderLeftWidth = 1
        Me.ElementStyle6.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderRightWidth = 1
        Me.ElementStyle6.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderTopWidth = 1
        Me.ElementStyle6.CornerDiameter = 4
        Me.ElementStyle6.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle6.Description = "BlueLight"
        Me.ElementStyle6.Name = "ElementStyle6"
        Me.ElementStyle6.PaddingBottom = 1
        Me.ElementStyle6.PaddingLeft = 1
        Me.ElementStyle6.PaddingRight = 1
        Me.ElementStyle6.PaddingTop = 1
        Me.ElementStyle6.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        'TabZweischalig
        Me.TabZweischalig.AttachedControl = Me.SuperTabControlPanel3
        Me.TabZweischalig.Enabled = False
        Me.TabZweischalig.GlobalItem = False
        Me.TabZweischalig.Name = "TabZweischalig"
        Me.TabZweischalig.SelectedTabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabZweischalig.TabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabZweischalig.Text = "Zweischalig"
        Me.TabZweischalig.TextAlignment = CType(DevComponents.DotNetBar.eItemAlignment.Far, DevComponents.DotNetBar.eItemAlignment)
        'SuperTabControlPanel2
        Me.SuperTabControlPanel2.Controls.Add(Me.BauteilTreeAussengedaemmt)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(609, 674)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.TabAussengedaemmt
        'BauteilTreeAussengedaemmt
        Me.BauteilTreeAussengedaemmt.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTreeAussengedaemmt.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTreeAussengedaemmt.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTreeAussengedaemmt.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTreeAussengedaemmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BauteilTreeAussengedaemmt.DragDropEnabled = False
        Me.BauteilTreeAussengedaemmt.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTreeAussengedaemmt.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTreeAussengedaemmt.Location = New System.Drawing.Point(0, 0)
        Me.BauteilTreeAussengedaemmt.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTreeAussengedaemmt.Name = "BauteilTreeAussengedaemmt"
        Me.BauteilTreeAussengedaemmt.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node2})
        Me.BauteilTreeAussengedaemmt.NodesConnector = Me.NodeConnector2
        Me.BauteilTreeAussengedaemmt.NodeStyleMouseOver = Me.ElementStyle3
        Me.BauteilTreeAussengedaemmt.PathSeparator = ";"
        Me.BauteilTreeAussengedaemmt.Size = New System.Drawing.Size(609, 674)
        Me.BauteilTreeAussengedaemmt.Styles.Add(Me.ElementStyle4)
        Me.BauteilTreeAussengedaemmt.Styles.Add(Me.ElementStyle3)
        Me.BauteilTreeAussengedaemmt.TabIndex = 112
        Me.BauteilTreeAussengedaemmt.Text = "AdvTree1"
        Me.BauteilTreeAussengedaemmt.View = DevComponents.AdvTree.eView.Tile
        'Node2
        Me.Node2.Expanded = True
        Me.Node2.Name = "Node2"
        Me.Node2.Text = "Node1"
        'NodeConnector2
        Me.NodeConnector2.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle3
        Me.ElementStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.ElementStyle3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.ElementStyle3.BackColorGradientAngle = 90
        Me.ElementStyle3.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle3.BorderBottomWidth = 1
        Me.ElementStyle3.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle3.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle3.BorderLeftWidth = 1
        Me.ElementStyle3.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle3.BorderRightWidth = 1
        Me.ElementStyle3.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle3.BorderTopWidth = 1
        Me.ElementStyle3.CornerDiameter = 4
        Me.ElementStyle3.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle3.Description = "OrangeLight"
        Me.ElementStyle3.Name = "ElementStyle3"
        Me.ElementStyle3.PaddingBottom = 1
        Me.ElementStyle3.PaddingLeft = 1
        Me.ElementStyle3.PaddingRight = 1
        Me.ElementStyle3.PaddingTop = 1
        Me.ElementStyle3.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
        'ElementStyle4
        Me.ElementStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle4.BackColorGradientAngle = 90
        Me.ElementStyle4.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderBottomWidth = 1
        Me.ElementStyle4.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle4.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderLeftWidth = 1
        Me.ElementStyle4.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderRightWidth = 1
        Me.ElementStyle4.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderTopWidth = 1
        Me.ElementStyle4.CornerDiameter = 4
        Me.ElementStyle4.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle4.Description = "BlueLight"
        Me.ElementStyle4.Name = "ElementStyle4"
        Me.ElementStyle4.PaddingBottom = 1
        Me.ElementStyle4.PaddingLeft = 1
        Me.ElementStyle4.PaddingRight = 1
        Me.ElementStyle4.PaddingTop = 1
        Me.ElementStyle4.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        'TabAussengedaemmt
        Me.TabAussengedaemmt.AttachedControl = Me.SuperTabControlPanel2
        Me.TabAussengedaemmt.Enabled = False
        Me.TabAussengedaemmt.GlobalItem = False
        Me.TabAussengedaemmt.Name = "TabAussengedaemmt"
        Me.TabAussengedaemmt.SelectedTabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabAussengedaemmt.TabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.TabAussengedaemmt.Text = "Außengedämmt"
        Me.TabAussengedaemmt.TextAlignment = CType(DevComponents.DotNetBar.eItemAlignment.Far, DevComponents.DotNetBar.eItemAlignment)
        'SuperTabControlPanel1
        Me.SuperTabControlPanel1.Controls.Add(Me.BauteilTreeMonolitisch)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(609, 674)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.TabMonolithisch
        'BauteilTreeMonolitisch
        Me.BauteilTreeMonolitisch.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTreeMonolitisch.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTreeMonolitisch.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTreeMonolitisch.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTreeMonolitisch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BauteilTreeMonolitisch.DragDropEnabled = False
        Me.BauteilTreeMonolitisch.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTreeMonolitisch.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTreeMonolitisch.Location = New System.Drawing.Point(0, 0)
        Me.BauteilTreeMonolitisch.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTreeMonolitisch.Name = "BauteilTreeMonolitisch"
        Me.BauteilTreeMonolitisch.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1})
        Me.BauteilTreeMonolitisch.NodesConnector = Me.NodeConnector1
        Me.BauteilTreeMonolitisch.NodeStyleMouseOver = Me.ElementStyle2
        Me.BauteilTreeMonolitisch.PathSeparator = ";"
        Me.BauteilTreeMonolitisch.Size = New System.Drawing.Size(609, 674)
        Me.BauteilTreeMonolitisch.Styles.Add(Me.ElementStyle1)
        Me.BauteilTreeMonolitisch.Styles.Add(Me.ElementStyle2)
        Me.BauteilTreeMonolitisch.TabIndex = 111
        Me.BauteilTreeMonolitisch.Text = "AdvTree1"
        Me.BauteilTreeMonolitisch.View = DevComponents.AdvTree.eView.Tile
        'Node1
        Me.Node1.Expanded = True
        Me.Node1.Name = "Node1"
        Me.Node1.Text = "Node1"
        'NodeConnector1
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle2
        Me.ElementStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.ElementStyle2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.ElementStyle2.BackColorGradientAngle = 90
        Me.ElementStyle2.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderBottomWidth = 1
        Me.ElementStyle2.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle2.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderLeftWidth = 1
        Me.ElementStyle2.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderRightWidth = 1
        Me.ElementStyle2.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderTopWidth = 1
        Me.ElementStyle2.CornerDiameter = 4
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Description = "OrangeLight"
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.PaddingBottom = 1
        Me.ElementStyle2.PaddingLeft = 1
        Me.ElementStyle2.PaddingRight = 1
        Me.ElementStyle2.PaddingTop = 1
        Me.ElementStyle2.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
        'ElementStyle1
        Me.ElementStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle1.BackColorGradientAngle = 90
        Me.ElementStyle1.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderBottomWidth = 1
        Me.ElementStyle1.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle1.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderLeftWidth = 1
        Me.ElementStyle1.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderRightWidth = 1
        Me.ElementStyle1.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderTopWidth = 1
        Me.ElementStyle1.CornerDiameter = 4
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Description = "BlueLight"
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.PaddingBottom = 1
        Me.ElementStyle1.PaddingLeft = 1
        Me.ElementStyle1.PaddingRight = 1
        Me.ElementStyle1.PaddingTop = 1
        Me.ElementStyle1.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        'TabMonolithisch
        Me.TabMonolithisch.AttachedControl = Me.SuperTabControlPanel1
        Me.TabMonolithisch.Enabled = False
        Me.TabMonolithisch.GlobalItem = False
        Me.TabMonolithisch.Name = "TabMonolithisch"
        Me.TabMonolithisch.SelectedTabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabMonolithisch.TabFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabMonolithisch.Text = "Monolithisch"
        Me.TabMonolithisch.TextAlignment = CType(DevComponents.DotNetBar.eItemAlignment.Far, DevComponents.DotNetBar.eItemAlignment)
        'Textfeld_Bezeichnung
        Me.Textfeld_Bezeichnung.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Bezeichnung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Bezeichnung.Location = New System.Drawing.Point(822, 8)
        Me.Textfeld_Bezeichnung.Name = "Textfeld_Bezeichnung"
        Me.Textfeld_Bezeichnung.Size = New System.Drawing.Size(350, 27)
        Me.Textfeld_Bezeichnung.TabIndex = 139
        Me.Textfeld_Bezeichnung.Text = "-"
        Me.Textfeld_Bezeichnung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'PictureBox1
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(822, 38)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(350, 350)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 137
        Me.PictureBox1.TabStop = False
        'Button_OK
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(1062, 671)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 46)
        Me.Button_OK.TabIndex = 138
        Me.Button_OK.Text = "Öffnen"
        Me.Button_OK.UseVisualStyleBackColor = True
        'Button_Abbrechen
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(946, 671)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 46)
        Me.Button_Abbrechen.TabIndex = 136
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        'Panel1
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Textfeld_Quelle)
        Me.Panel1.Controls.Add(Me.Textfeld_Bemerkung)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Textfeld_Ausfuehrungsart)
        Me.Panel1.Controls.Add(Me.Textfeld_Referenzwert)
        Me.Panel1.Controls.Add(Me.Textfeld_Kategorie)
        Me.Panel1.Location = New System.Drawing.Point(822, 392)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(350, 273)
        Me.Panel1.TabIndex = 140
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(7, 237)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 15)
        Me.Label3.TabIndex = 121
        Me.Label3.Text = "Quelle:"
        'Textfeld_Quelle
        Me.Textfeld_Quelle.AutoSize = True
        Me.Textfeld_Quelle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Quelle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Quelle.Location = New System.Drawing.Point(110, 237)
        Me.Textfeld_Quelle.Name = "Textfeld_Quelle"
        Me.Textfeld_Quelle.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Quelle.TabIndex = 120
        Me.Textfeld_Quelle.Text = "-"
        'Textfeld_Bemerkung
        Me.Textfeld_Bemerkung.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Bemerkung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Bemerkung.Location = New System.Drawing.Point(6, 90)
        Me.Textfeld_Bemerkung.Name = "Textfeld_Bemerkung"
        Me.Textfeld_Bemerkung.Size = New System.Drawing.Size(335, 80)
        Me.Textfeld_Bemerkung.TabIndex = 119
        Me.Textfeld_Bemerkung.Text = "-"
        Me.Textfeld_Bemerkung.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(7, 181)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 15)
        Me.Label1.TabIndex = 117
        Me.Label1.Text = "Referenzwert:"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(7, 209)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 15)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Kategorie:"
        'Textfeld_Ausfuehrungsart
        Me.Textfeld_Ausfuehrungsart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Ausfuehrungsart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Ausfuehrungsart.Location = New System.Drawing.Point(6, 10)
        Me.Textfeld_Ausfuehrungsart.Name = "Textfeld_Ausfuehrungsart"
        Me.Textfeld_Ausfuehrungsart.Size = New System.Drawing.Size(335, 80)
        Me.Textfeld_Ausfuehrungsart.TabIndex = 115
        Me.Textfeld_Ausfuehrungsart.Text = "-"
        Me.Textfeld_Ausfuehrungsart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Textfeld_Referenzwert
        Me.Textfeld_Referenzwert.AutoSize = True
        Me.Textfeld_Referenzwert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Referenzwert.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Referenzwert.Location = New System.Drawing.Point(110, 181)
        Me.Textfeld_Referenzwert.Name = "Textfeld_Referenzwert"
        Me.Textfeld_Referenzwert.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Referenzwert.TabIndex = 114
        Me.Textfeld_Referenzwert.Text = "-"
        'Textfeld_Kategorie
        Me.Textfeld_Kategorie.AutoSize = True
        Me.Textfeld_Kategorie.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Kategorie.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Kategorie.Location = New System.Drawing.Point(110, 209)
        Me.Textfeld_Kategorie.Name = "Textfeld_Kategorie"
        Me.Textfeld_Kategorie.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Kategorie.TabIndex = 116
        Me.Textfeld_Kategorie.Text = "-"
        'Form_Gleichwertig_Suche
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1184, 729)
        Me.Controls.Add(Me.Textfeld_Bezeichnung)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label_Kategorie)
        Me.Controls.Add(Me.Label_Kategorie_B)
        Me.Controls.Add(Me.Check_Kategorie_B)
        Me.Controls.Add(Me.Label_Kategorie_A)
        Me.Controls.Add(Me.Check_Kategorie_A)
        Me.Controls.Add(Me.TabControlBauweise)
        Me.Controls.Add(Me.SideBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Gleichwertig_Suche"
        Me.Text = "Form_Katalog_Suche_2019"
        CType(Me.TabControlBauweise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlBauweise.ResumeLayout(False)
        Me.SuperTabControlPanel5.ResumeLayout(False)
        CType(Me.BauteilTreeInnenwand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel4.ResumeLayout(False)
        CType(Me.BauteilTreeHolzbauweise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel3.ResumeLayout(False)
        CType(Me.BauteilTreeZweischalig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel2.ResumeLayout(False)
        CType(Me.BauteilTreeAussengedaemmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        CType(Me.BauteilTreeMonolitisch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
