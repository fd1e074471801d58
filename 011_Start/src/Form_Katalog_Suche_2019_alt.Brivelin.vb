' Designer-built layout for a search dialog: two checkbox list views on the left, a tile tree in
' the middle, one large and three small stretched picture boxes, a label panel for details, two
' yes/no switches and three buttons. Dispose frees the component container, then the base form.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Katalog_Suche_2019_alt
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone.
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
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Me.NavViewTyp = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Button_Alle_Einschalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Alle_Ausschalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label_Anzahl = New System.Windows.Forms.Label()
        Me.Textfeld_Kategorie = New System.Windows.Forms.Label()
        Me.Textfeld_Ausfuehrungsart = New System.Windows.Forms.Label()
        Me.Textfeld_Referenzwert = New System.Windows.Forms.Label()
        Me.Textfeld_Bezeichnung = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BauteilTree = New DevComponents.AdvTree.AdvTree()
        Me.Node1 = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.NavView = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PDFSymbol = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Textfeld_Quelle = New System.Windows.Forms.Label()
        Me.Textfeld_Bemerkung = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label_Kategorie_A = New System.Windows.Forms.Label()
        Me.Check_Kategorie_A = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Kategorie_B = New System.Windows.Forms.Label()
        Me.Check_Kategorie_B = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Button_JPG_speichern = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BauteilTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NavViewTyp
        '
        Me.NavViewTyp.CheckBoxes = True
        Me.NavViewTyp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavViewTyp.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.NavViewTyp.HideSelection = False
        Me.NavViewTyp.Location = New System.Drawing.Point(12, 609)
        Me.NavViewTyp.MultiSelect = False
        Me.NavViewTyp.Name = "NavViewTyp"
        Me.NavViewTyp.Size = New System.Drawing.Size(240, 105)
        Me.NavViewTyp.TabIndex = 118
        Me.NavViewTyp.UseCompatibleStateImageBehavior = False
        Me.NavViewTyp.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Button_Alle_Einschalten, Me.Button_Alle_Ausschalten})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(162, 48)
        '
        'Button_Alle_Einschalten
        '
        Me.Button_Alle_Einschalten.Name = "Button_Alle_Einschalten"
        Me.Button_Alle_Einschalten.Size = New System.Drawing.Size(161, 22)
        Me.Button_Alle_Einschalten.Text = "Alle Einschalten"
        '
        'Button_Alle_Ausschalten
        '
        Me.Button_Alle_Ausschalten.Name = "Button_Alle_Ausschalten"
        Me.Button_Alle_Ausschalten.Size = New System.Drawing.Size(161, 22)
        Me.Button_Alle_Ausschalten.Text = "Alle Ausschalten"
        '
        'Label_Anzahl
        '
        Me.Label_Anzahl.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Anzahl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label_Anzahl.Location = New System.Drawing.Point(630, 14)
        Me.Label_Anzahl.Name = "Label_Anzahl"
        Me.Label_Anzahl.Size = New System.Drawing.Size(399, 27)
        Me.Label_Anzahl.TabIndex = 117
        Me.Label_Anzahl.Text = "-"
        Me.Label_Anzahl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Textfeld_Kategorie
        '
        Me.Textfeld_Kategorie.AutoSize = True
        Me.Textfeld_Kategorie.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Kategorie.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Kategorie.Location = New System.Drawing.Point(119, 177)
        Me.Textfeld_Kategorie.Name = "Textfeld_Kategorie"
        Me.Textfeld_Kategorie.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Kategorie.TabIndex = 116
        Me.Textfeld_Kategorie.Text = "-"
        '
        'Textfeld_Ausfuehrungsart
        '
        Me.Textfeld_Ausfuehrungsart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Ausfuehrungsart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Ausfuehrungsart.Location = New System.Drawing.Point(16, 10)
        Me.Textfeld_Ausfuehrungsart.Name = "Textfeld_Ausfuehrungsart"
        Me.Textfeld_Ausfuehrungsart.Size = New System.Drawing.Size(368, 82)
        Me.Textfeld_Ausfuehrungsart.TabIndex = 115
        Me.Textfeld_Ausfuehrungsart.Text = "-"
        Me.Textfeld_Ausfuehrungsart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Textfeld_Referenzwert
        '
        Me.Textfeld_Referenzwert.AutoSize = True
        Me.Textfeld_Referenzwert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Referenzwert.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Referenzwert.Location = New System.Drawing.Point(119, 149)
        Me.Textfeld_Referenzwert.Name = "Textfeld_Referenzwert"
        Me.Textfeld_Referenzwert.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Referenzwert.TabIndex = 114
        Me.Textfeld_Referenzwert.Text = "-"
        '
        'Textfeld_Bezeichnung
        '
        Me.Textfeld_Bezeichnung.AutoSize = True
        Me.Textfeld_Bezeichnung.BackColor = System.Drawing.Color.White
        Me.Textfeld_Bezeichnung.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Bezeichnung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Bezeichnung.Location = New System.Drawing.Point(640, 415)
        Me.Textfeld_Bezeichnung.Name = "Textfeld_Bezeichnung"
        Me.Textfeld_Bezeichnung.Size = New System.Drawing.Size(11, 16)
        Me.Textfeld_Bezeichnung.TabIndex = 113
        Me.Textfeld_Bezeichnung.Text = "-"
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(920, 668)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 46)
        Me.Button_OK.TabIndex = 112
        Me.Button_OK.Text = "Öffnen"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(630, 42)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(400, 400)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 111
        Me.PictureBox1.TabStop = False
        '
        'BauteilTree
        '
        Me.BauteilTree.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BauteilTree.BackColor = System.Drawing.SystemColors.Window
        Me.BauteilTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTree.DragDropEnabled = False
        Me.BauteilTree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.BauteilTree.Location = New System.Drawing.Point(261, 50)
        Me.BauteilTree.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTree.Name = "BauteilTree"
        Me.BauteilTree.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1})
        Me.BauteilTree.NodesConnector = Me.NodeConnector1
        Me.BauteilTree.NodeStyleMouseOver = Me.ElementStyle1
        Me.BauteilTree.PathSeparator = ";"
        Me.BauteilTree.Size = New System.Drawing.Size(364, 664)
        Me.BauteilTree.Styles.Add(Me.ElementStyle1)
        Me.BauteilTree.TabIndex = 110
        Me.BauteilTree.Text = "AdvTree1"
        Me.BauteilTree.View = DevComponents.AdvTree.eView.Tile
        '
        'Node1
        '
        Me.Node1.Expanded = True
        Me.Node1.Name = "Node1"
        Me.Node1.Text = "Node1"
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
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
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(804, 668)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 46)
        Me.Button_Abbrechen.TabIndex = 109
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'NavView
        '
        Me.NavView.CheckBoxes = True
        Me.NavView.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NavView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavView.FullRowSelect = True
        Me.NavView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.NavView.HideSelection = False
        ListViewItem10.Checked = True
        ListViewItem10.StateImageIndex = 1
        Me.NavView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem10})
        Me.NavView.Location = New System.Drawing.Point(12, 12)
        Me.NavView.MultiSelect = False
        Me.NavView.Name = "NavView"
        Me.NavView.Size = New System.Drawing.Size(240, 591)
        Me.NavView.TabIndex = 108
        Me.NavView.UseCompatibleStateImageBehavior = False
        Me.NavView.View = System.Windows.Forms.View.Details
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PDFSymbol)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Textfeld_Quelle)
        Me.Panel1.Controls.Add(Me.Textfeld_Bemerkung)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Textfeld_Ausfuehrungsart)
        Me.Panel1.Controls.Add(Me.Textfeld_Referenzwert)
        Me.Panel1.Controls.Add(Me.Textfeld_Kategorie)
        Me.Panel1.Location = New System.Drawing.Point(630, 448)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 214)
        Me.Panel1.TabIndex = 119
        '
        'PDFSymbol
        '
        Me.PDFSymbol.BackColor = System.Drawing.Color.White
        Me.PDFSymbol.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PDFSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFSymbol.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PDFSymbol.ForeColor = System.Drawing.Color.Red
        Me.PDFSymbol.Location = New System.Drawing.Point(361, 3)
        Me.PDFSymbol.Name = "PDFSymbol"
        Me.PDFSymbol.Size = New System.Drawing.Size(32, 43)
        Me.PDFSymbol.Symbol = ChrW(&HF1C1)
        Me.PDFSymbol.TabIndex = 212
        Me.PDFSymbol.Text = "PDF öffnen"
        Me.PDFSymbol.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(171, 177)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 15)
        Me.Label3.TabIndex = 121
        Me.Label3.Text = "Quelle:"
        '
        'Textfeld_Quelle
        '
        Me.Textfeld_Quelle.AutoSize = True
        Me.Textfeld_Quelle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Quelle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Quelle.Location = New System.Drawing.Point(232, 177)
        Me.Textfeld_Quelle.Name = "Textfeld_Quelle"
        Me.Textfeld_Quelle.Size = New System.Drawing.Size(11, 15)
        Me.Textfeld_Quelle.TabIndex = 120
        Me.Textfeld_Quelle.Text = "-"
        '
        'Textfeld_Bemerkung
        '
        Me.Textfeld_Bemerkung.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textfeld_Bemerkung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Textfeld_Bemerkung.Location = New System.Drawing.Point(14, 92)
        Me.Textfeld_Bemerkung.Name = "Textfeld_Bemerkung"
        Me.Textfeld_Bemerkung.Size = New System.Drawing.Size(368, 57)
        Me.Textfeld_Bemerkung.TabIndex = 119
        Me.Textfeld_Bemerkung.Text = "-"
        Me.Textfeld_Bemerkung.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(16, 149)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 15)
        Me.Label1.TabIndex = 117
        Me.Label1.Text = "Referenzwert:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(16, 177)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 15)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Kategorie:"
        '
        'Label_Kategorie_A
        '
        Me.Label_Kategorie_A.AutoSize = True
        Me.Label_Kategorie_A.Location = New System.Drawing.Point(283, 20)
        Me.Label_Kategorie_A.Name = "Label_Kategorie_A"
        Me.Label_Kategorie_A.Size = New System.Drawing.Size(65, 13)
        Me.Label_Kategorie_A.TabIndex = 121
        Me.Label_Kategorie_A.Text = "Kategorie A:"
        '
        'Check_Kategorie_A
        '
        Me.Check_Kategorie_A.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Kategorie_A.Location = New System.Drawing.Point(363, 12)
        Me.Check_Kategorie_A.Name = "Check_Kategorie_A"
        Me.Check_Kategorie_A.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_A.OffText = "NEIN"
        Me.Check_Kategorie_A.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_A.OnText = "JA"
        Me.Check_Kategorie_A.Size = New System.Drawing.Size(71, 29)
        Me.Check_Kategorie_A.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Check_Kategorie_A.TabIndex = 120
        Me.Check_Kategorie_A.Value = True
        Me.Check_Kategorie_A.ValueObject = "Y"
        '
        'Label_Kategorie_B
        '
        Me.Label_Kategorie_B.AutoSize = True
        Me.Label_Kategorie_B.Location = New System.Drawing.Point(446, 20)
        Me.Label_Kategorie_B.Name = "Label_Kategorie_B"
        Me.Label_Kategorie_B.Size = New System.Drawing.Size(65, 13)
        Me.Label_Kategorie_B.TabIndex = 123
        Me.Label_Kategorie_B.Text = "Kategorie B:"
        '
        'Check_Kategorie_B
        '
        Me.Check_Kategorie_B.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Kategorie_B.Location = New System.Drawing.Point(526, 12)
        Me.Check_Kategorie_B.Name = "Check_Kategorie_B"
        Me.Check_Kategorie_B.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_B.OffText = "NEIN"
        Me.Check_Kategorie_B.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Kategorie_B.OnText = "JA"
        Me.Check_Kategorie_B.Size = New System.Drawing.Size(71, 29)
        Me.Check_Kategorie_B.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Check_Kategorie_B.TabIndex = 122
        Me.Check_Kategorie_B.Value = True
        Me.Check_Kategorie_B.ValueObject = "Y"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(894, 50)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(131, 114)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 124
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.White
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Location = New System.Drawing.Point(894, 170)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(131, 114)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 125
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.White
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Location = New System.Drawing.Point(894, 290)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(131, 114)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 126
        Me.PictureBox4.TabStop = False
        '
        'Button_JPG_speichern
        '
        Me.Button_JPG_speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_JPG_speichern.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_JPG_speichern.Location = New System.Drawing.Point(688, 668)
        Me.Button_JPG_speichern.Name = "Button_JPG_speichern"
        Me.Button_JPG_speichern.Size = New System.Drawing.Size(110, 46)
        Me.Button_JPG_speichern.TabIndex = 127
        Me.Button_JPG_speichern.Text = "Jpg speichern"
        Me.Button_JPG_speichern.UseVisualStyleBackColor = True
        '
        'Form_Katalog_Suche_2019_alt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1039, 729)
        Me.Controls.Add(Me.Button_JPG_speichern)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label_Kategorie_B)
        Me.Controls.Add(Me.Check_Kategorie_B)
        Me.Controls.Add(Me.Label_Kategorie_A)
        Me.Controls.Add(Me.Check_Kategorie_A)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Textfeld_Bezeichnung)
        Me.Controls.Add(Me.NavViewTyp)
        Me.Controls.Add(Me.Label_Anzahl)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BauteilTree)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.NavView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Katalog_Suche_2019"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Katalogsuche"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BauteilTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, which stay Nothing until
    ''' InitializeComponent runs.
    ''' </summary>
    Friend WithEvents NavViewTyp As ListView
    Friend WithEvents Label_Anzahl As Label
    Friend WithEvents Textfeld_Kategorie As Label
    Friend WithEvents Textfeld_Ausfuehrungsart As Label
    Friend WithEvents Textfeld_Referenzwert As Label
    Friend WithEvents Textfeld_Bezeichnung As Label
    Friend WithEvents Button_OK As Button
    Friend WithEvents PictureBox1 As PictureBox
    ''' <summary>
    ''' Shows its nodes as tiles and joins node paths with ";".
    ''' </summary>
    Friend WithEvents BauteilTree As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node1 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents Button_Abbrechen As Button
    ''' <summary>
    ''' Holds the context menu with the all-on and all-off entries, and starts with one checked,
    ''' empty item.
    ''' </summary>
    Friend WithEvents NavView As ListView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents Button_Alle_Einschalten As ToolStripMenuItem
    Friend WithEvents Button_Alle_Ausschalten As ToolStripMenuItem
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Textfeld_Bemerkung As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Textfeld_Quelle As Label
    Friend WithEvents Label_Kategorie_A As Label
    ''' <summary>
    ''' Both switches start on, with ValueObject "Y".
    ''' </summary>
    Friend WithEvents Check_Kategorie_A As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Kategorie_B As Label
    Friend WithEvents Check_Kategorie_B As DevComponents.DotNetBar.Controls.SwitchButton
    ''' <summary>
    ''' Starts hidden.
    ''' </summary>
    Friend WithEvents PDFSymbol As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents Button_JPG_speichern As Button
End Class
End Namespace
