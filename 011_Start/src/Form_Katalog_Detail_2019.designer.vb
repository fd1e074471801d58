Namespace Start
Partial Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"1", "Textzeile 1", "100", "0,300"}, -1)
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Berechnungsergebnis = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Uwert_3 = New System.Windows.Forms.Label()
        Me.Text_Uwert_3 = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Uwert_3 = New System.Windows.Forms.Label()
        Me.Label_Uwert_2 = New System.Windows.Forms.Label()
        Me.Text_Uwert_2 = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Uwert_2 = New System.Windows.Forms.Label()
        Me.Label_Uwert_1 = New System.Windows.Forms.Label()
        Me.Text_Uwert_1 = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Uwert_1 = New System.Windows.Forms.Label()
        Me.PDFSymbol = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Label_Kategorie = New System.Windows.Forms.Label()
        Me.Text_Kategorie = New System.Windows.Forms.TextBox()
        Me.Label_Psi_Referenz = New System.Windows.Forms.Label()
        Me.Text_Psi_Referenz = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Psi_Referenz = New System.Windows.Forms.Label()
        Me.RichTextBox_Ergebnis = New System.Windows.Forms.RichTextBox()
        Me.Label_Psi_Manuell = New System.Windows.Forms.Label()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Psi = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Psi_Manuell = New System.Windows.Forms.Label()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Einheit_Laenge = New System.Windows.Forms.Label()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Temperaturverlauf = New Infragistics.Win.Misc.UltraGroupBox()
        Me.RichTextBox_Bedingungen = New System.Windows.Forms.RichTextBox()
        Me.Text_Bemerkung_2 = New System.Windows.Forms.TextBox()
        Me.Text_Positionsbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Label_Positionsbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_1 = New System.Windows.Forms.TextBox()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_4 = New System.Windows.Forms.TextBox()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.Check_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Text_Bemerkung_3 = New System.Windows.Forms.TextBox()
        Me.Label_Aktiv = New System.Windows.Forms.Label()
        Me.Label_Position = New System.Windows.Forms.Label()
        Me.Text_Position = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Switch_Variante_2 = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Varianten_2 = New System.Windows.Forms.Label()
        Me.Switch_Variante_1 = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Varianten_1 = New System.Windows.Forms.Label()
        Me.Switch_Variante_0 = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Hauptvariante = New System.Windows.Forms.Label()
        Me.Switch_Variante_3 = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Varianten_3 = New System.Windows.Forms.Label()
        Me.Switch_Variante_4 = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Varianten_4 = New System.Windows.Forms.Label()
        Me.ListView_Konstruktion = New System.Windows.Forms.ListView()
        Me.Nr = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Bezeichnung = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Rohdichte = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Lambda = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Auswahl_Bauteil_4 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_4 = New System.Windows.Forms.Label()
        Me.Combo_Berechnungsart = New System.Windows.Forms.ComboBox()
        Me.Auswahl_Bauteil_3 = New System.Windows.Forms.ComboBox()
        Me.Label_Berechnungsart = New System.Windows.Forms.Label()
        Me.Label_Bauteil_3 = New System.Windows.Forms.Label()
        Me.Auswahl_Bauteil_2 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_2 = New System.Windows.Forms.Label()
        Me.Auswahl_Bauteil_1 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Datenbanklabel_3 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_1 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_2 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_0 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.Symbol_1 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Symbol_2 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Symbol_3 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Berechnungsergebnis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Berechnungsergebnis.SuspendLayout()
        CType(Me.Text_Uwert_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Uwert_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Uwert_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Psi_Referenz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Psi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.Group_Temperaturverlauf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Temperaturverlauf.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Berechnungsergebnis)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 42)
        Me.UltraTabPageControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(597, 583)
        '
        'Group_Berechnungsergebnis
        '
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Uwert_3)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Uwert_3)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Uwert_3)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Uwert_2)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Uwert_2)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Uwert_2)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Uwert_1)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Uwert_1)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Uwert_1)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.PDFSymbol)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Kategorie)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Kategorie)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Psi_Referenz)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Psi_Referenz)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Psi_Referenz)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.RichTextBox_Ergebnis)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Psi_Manuell)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Formel)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Psi)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Psi_Manuell)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Formel)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Laenge)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Label_Laenge)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Einheit_Laenge)
        Me.Group_Berechnungsergebnis.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Berechnungsergebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Berechnungsergebnis.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Berechnungsergebnis.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Berechnungsergebnis.Location = New System.Drawing.Point(0, 0)
        Me.Group_Berechnungsergebnis.Margin = New System.Windows.Forms.Padding(4)
        Me.Group_Berechnungsergebnis.Name = "Group_Berechnungsergebnis"
        Me.Group_Berechnungsergebnis.Size = New System.Drawing.Size(597, 583)
        Me.Group_Berechnungsergebnis.TabIndex = 104
        Me.Group_Berechnungsergebnis.Text = "Berechnungsergebnis"
        Me.Group_Berechnungsergebnis.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Label_Uwert_3
        '
        Me.Label_Uwert_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Uwert_3.Location = New System.Drawing.Point(20, 554)
        Me.Label_Uwert_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Uwert_3.Name = "Label_Uwert_3"
        Me.Label_Uwert_3.Size = New System.Drawing.Size(197, 21)
        Me.Label_Uwert_3.TabIndex = 237
        Me.Label_Uwert_3.Text = "U-Wert [U3]:"
        Me.Label_Uwert_3.Visible = False
        '
        'Text_Uwert_3
        '
        Me.Text_Uwert_3.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Uwert_3.DecimalPlaces = 3
        Me.Text_Uwert_3.Enabled = False
        Me.Text_Uwert_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Uwert_3.Location = New System.Drawing.Point(225, 551)
        Me.Text_Uwert_3.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Uwert_3.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Uwert_3.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Uwert_3.Name = "Text_Uwert_3"
        Me.Text_Uwert_3.Size = New System.Drawing.Size(131, 26)
        Me.Text_Uwert_3.TabIndex = 236
        Me.Text_Uwert_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_Uwert_3.Visible = False
        '
        'Einheit_Uwert_3
        '
        Me.Einheit_Uwert_3.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Uwert_3.Location = New System.Drawing.Point(364, 554)
        Me.Einheit_Uwert_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Uwert_3.Name = "Einheit_Uwert_3"
        Me.Einheit_Uwert_3.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Uwert_3.TabIndex = 238
        Me.Einheit_Uwert_3.Text = "[W/(m²K)]"
        Me.Einheit_Uwert_3.Visible = False
        '
        'Label_Uwert_2
        '
        Me.Label_Uwert_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Uwert_2.Location = New System.Drawing.Point(20, 518)
        Me.Label_Uwert_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Uwert_2.Name = "Label_Uwert_2"
        Me.Label_Uwert_2.Size = New System.Drawing.Size(197, 21)
        Me.Label_Uwert_2.TabIndex = 234
        Me.Label_Uwert_2.Text = "U-Wert [U2]:"
        Me.Label_Uwert_2.Visible = False
        '
        'Text_Uwert_2
        '
        Me.Text_Uwert_2.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Uwert_2.DecimalPlaces = 3
        Me.Text_Uwert_2.Enabled = False
        Me.Text_Uwert_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Uwert_2.Location = New System.Drawing.Point(225, 516)
        Me.Text_Uwert_2.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Uwert_2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Uwert_2.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Uwert_2.Name = "Text_Uwert_2"
        Me.Text_Uwert_2.Size = New System.Drawing.Size(131, 26)
        Me.Text_Uwert_2.TabIndex = 233
        Me.Text_Uwert_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_Uwert_2.Visible = False
        '
        'Einheit_Uwert_2
        '
        Me.Einheit_Uwert_2.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Uwert_2.Location = New System.Drawing.Point(364, 518)
        Me.Einheit_Uwert_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Uwert_2.Name = "Einheit_Uwert_2"
        Me.Einheit_Uwert_2.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Uwert_2.TabIndex = 235
        Me.Einheit_Uwert_2.Text = "[W/(m²K)]"
        Me.Einheit_Uwert_2.Visible = False
        '
        'Label_Uwert_1
        '
        Me.Label_Uwert_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Uwert_1.Location = New System.Drawing.Point(20, 482)
        Me.Label_Uwert_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Uwert_1.Name = "Label_Uwert_1"
        Me.Label_Uwert_1.Size = New System.Drawing.Size(197, 21)
        Me.Label_Uwert_1.TabIndex = 231
        Me.Label_Uwert_1.Text = "U-Wert [U1]:"
        '
        'Text_Uwert_1
        '
        Me.Text_Uwert_1.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Uwert_1.DecimalPlaces = 3
        Me.Text_Uwert_1.Enabled = False
        Me.Text_Uwert_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Uwert_1.Location = New System.Drawing.Point(225, 480)
        Me.Text_Uwert_1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Uwert_1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Uwert_1.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Uwert_1.Name = "Text_Uwert_1"
        Me.Text_Uwert_1.Size = New System.Drawing.Size(131, 26)
        Me.Text_Uwert_1.TabIndex = 230
        Me.Text_Uwert_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Uwert_1
        '
        Me.Einheit_Uwert_1.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Uwert_1.Location = New System.Drawing.Point(364, 482)
        Me.Einheit_Uwert_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Uwert_1.Name = "Einheit_Uwert_1"
        Me.Einheit_Uwert_1.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Uwert_1.TabIndex = 232
        Me.Einheit_Uwert_1.Text = "[W/(m²K)]"
        '
        'PDFSymbol
        '
        Me.PDFSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PDFSymbol.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.PDFSymbol.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PDFSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFSymbol.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PDFSymbol.ForeColor = System.Drawing.Color.Red
        Me.PDFSymbol.Location = New System.Drawing.Point(542, 33)
        Me.PDFSymbol.Margin = New System.Windows.Forms.Padding(4)
        Me.PDFSymbol.Name = "PDFSymbol"
        Me.PDFSymbol.Size = New System.Drawing.Size(43, 53)
        Me.PDFSymbol.Symbol = ChrW(&HF1C1)
        Me.PDFSymbol.TabIndex = 229
        Me.PDFSymbol.Text = "PDF öffnen"
        '
        'Label_Kategorie
        '
        Me.Label_Kategorie.BackColor = System.Drawing.Color.Transparent
        Me.Label_Kategorie.Location = New System.Drawing.Point(16, 108)
        Me.Label_Kategorie.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Kategorie.Name = "Label_Kategorie"
        Me.Label_Kategorie.Size = New System.Drawing.Size(201, 21)
        Me.Label_Kategorie.TabIndex = 228
        Me.Label_Kategorie.Text = "Kategorie:"
        '
        'Text_Kategorie
        '
        Me.Text_Kategorie.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Kategorie.Enabled = False
        Me.Text_Kategorie.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Kategorie.ForeColor = System.Drawing.Color.Gray
        Me.Text_Kategorie.Location = New System.Drawing.Point(225, 105)
        Me.Text_Kategorie.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Kategorie.Name = "Text_Kategorie"
        Me.Text_Kategorie.ReadOnly = True
        Me.Text_Kategorie.Size = New System.Drawing.Size(105, 26)
        Me.Text_Kategorie.TabIndex = 2
        Me.Text_Kategorie.TabStop = False
        Me.Text_Kategorie.Text = "A"
        Me.Text_Kategorie.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Psi_Referenz
        '
        Me.Label_Psi_Referenz.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Referenz.Location = New System.Drawing.Point(16, 71)
        Me.Label_Psi_Referenz.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Psi_Referenz.Name = "Label_Psi_Referenz"
        Me.Label_Psi_Referenz.Size = New System.Drawing.Size(197, 21)
        Me.Label_Psi_Referenz.TabIndex = 225
        Me.Label_Psi_Referenz.Text = "Psi-Referenz:"
        '
        'Text_Psi_Referenz
        '
        Me.Text_Psi_Referenz.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Psi_Referenz.DecimalPlaces = 2
        Me.Text_Psi_Referenz.Enabled = False
        Me.Text_Psi_Referenz.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi_Referenz.Location = New System.Drawing.Point(225, 69)
        Me.Text_Psi_Referenz.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Psi_Referenz.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi_Referenz.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi_Referenz.Name = "Text_Psi_Referenz"
        Me.Text_Psi_Referenz.Size = New System.Drawing.Size(131, 26)
        Me.Text_Psi_Referenz.TabIndex = 1
        Me.Text_Psi_Referenz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Psi_Referenz
        '
        Me.Einheit_Psi_Referenz.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Psi_Referenz.Location = New System.Drawing.Point(364, 71)
        Me.Einheit_Psi_Referenz.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Psi_Referenz.Name = "Einheit_Psi_Referenz"
        Me.Einheit_Psi_Referenz.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Psi_Referenz.TabIndex = 226
        Me.Einheit_Psi_Referenz.Text = "[W/(mK)]"
        '
        'RichTextBox_Ergebnis
        '
        Me.RichTextBox_Ergebnis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Ergebnis.BackColor = System.Drawing.Color.AliceBlue
        Me.RichTextBox_Ergebnis.Location = New System.Drawing.Point(15, 210)
        Me.RichTextBox_Ergebnis.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_Ergebnis.Name = "RichTextBox_Ergebnis"
        Me.RichTextBox_Ergebnis.Size = New System.Drawing.Size(569, 261)
        Me.RichTextBox_Ergebnis.TabIndex = 6
        Me.RichTextBox_Ergebnis.Text = ""
        Me.RichTextBox_Ergebnis.ZoomFactor = 0.8!
        '
        'Label_Psi_Manuell
        '
        Me.Label_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Manuell.Location = New System.Drawing.Point(16, 36)
        Me.Label_Psi_Manuell.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Psi_Manuell.Name = "Label_Psi_Manuell"
        Me.Label_Psi_Manuell.Size = New System.Drawing.Size(197, 21)
        Me.Label_Psi_Manuell.TabIndex = 216
        Me.Label_Psi_Manuell.Text = "Psi-Wert:"
        '
        'Label_Formel
        '
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(16, 178)
        Me.Label_Formel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(201, 21)
        Me.Label_Formel.TabIndex = 222
        Me.Label_Formel.Text = "Formel:"
        '
        'Text_Psi
        '
        Me.Text_Psi.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Psi.DecimalPlaces = 2
        Me.Text_Psi.Enabled = False
        Me.Text_Psi.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi.Location = New System.Drawing.Point(225, 33)
        Me.Text_Psi.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Psi.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi.Name = "Text_Psi"
        Me.Text_Psi.Size = New System.Drawing.Size(131, 26)
        Me.Text_Psi.TabIndex = 0
        Me.Text_Psi.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Psi_Manuell
        '
        Me.Einheit_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Psi_Manuell.Location = New System.Drawing.Point(364, 36)
        Me.Einheit_Psi_Manuell.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Psi_Manuell.Name = "Einheit_Psi_Manuell"
        Me.Einheit_Psi_Manuell.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Psi_Manuell.TabIndex = 217
        Me.Einheit_Psi_Manuell.Text = "[W/(mK)]"
        '
        'Text_Formel
        '
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(225, 175)
        Me.Text_Formel.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(358, 26)
        Me.Text_Formel.TabIndex = 4
        '
        'Text_Laenge
        '
        Me.Text_Laenge.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Laenge.DecimalPlaces = 2
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Location = New System.Drawing.Point(225, 139)
        Me.Text_Laenge.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(131, 26)
        Me.Text_Laenge.TabIndex = 3
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Laenge
        '
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(16, 142)
        Me.Label_Laenge.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(201, 21)
        Me.Label_Laenge.TabIndex = 207
        Me.Label_Laenge.Text = "Länge:"
        '
        'Einheit_Laenge
        '
        Me.Einheit_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Laenge.Location = New System.Drawing.Point(364, 142)
        Me.Einheit_Laenge.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Laenge.Name = "Einheit_Laenge"
        Me.Einheit_Laenge.Size = New System.Drawing.Size(57, 21)
        Me.Einheit_Laenge.TabIndex = 208
        Me.Einheit_Laenge.Text = "[m]"
        '
        'Text_Formel_Werte
        '
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(225, 192)
        Me.Text_Formel_Werte.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(332, 26)
        Me.Text_Formel_Werte.TabIndex = 5
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        Me.Text_Formel_Werte.Visible = False
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Group_Temperaturverlauf)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(587, 599)
        '
        'Group_Temperaturverlauf
        '
        Me.Group_Temperaturverlauf.Controls.Add(Me.RichTextBox_Bedingungen)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bemerkung_2)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Positionsbezeichnung)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Label_Positionsbezeichnung)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bemerkung_1)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Label_Name)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bemerkung_4)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bezeichnung)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Check_Aktiv)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bemerkung_3)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Label_Aktiv)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Label_Position)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Position)
        Me.Group_Temperaturverlauf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Temperaturverlauf.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Temperaturverlauf.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Temperaturverlauf.Location = New System.Drawing.Point(0, 0)
        Me.Group_Temperaturverlauf.Margin = New System.Windows.Forms.Padding(4)
        Me.Group_Temperaturverlauf.Name = "Group_Temperaturverlauf"
        Me.Group_Temperaturverlauf.Size = New System.Drawing.Size(587, 599)
        Me.Group_Temperaturverlauf.TabIndex = 10
        Me.Group_Temperaturverlauf.Text = "Beschreibung"
        Me.Group_Temperaturverlauf.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'RichTextBox_Bedingungen
        '
        Me.RichTextBox_Bedingungen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Bedingungen.BackColor = System.Drawing.Color.AliceBlue
        Me.RichTextBox_Bedingungen.Location = New System.Drawing.Point(15, 318)
        Me.RichTextBox_Bedingungen.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_Bedingungen.Name = "RichTextBox_Bedingungen"
        Me.RichTextBox_Bedingungen.Size = New System.Drawing.Size(559, 254)
        Me.RichTextBox_Bedingungen.TabIndex = 8
        Me.RichTextBox_Bedingungen.Text = ""
        Me.RichTextBox_Bedingungen.ZoomFactor = 1.3!
        '
        'Text_Bemerkung_2
        '
        Me.Text_Bemerkung_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(231, 210)
        Me.Text_Bemerkung_2.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(343, 26)
        Me.Text_Bemerkung_2.TabIndex = 5
        '
        'Text_Positionsbezeichnung
        '
        Me.Text_Positionsbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(231, 139)
        Me.Text_Positionsbezeichnung.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(343, 26)
        Me.Text_Positionsbezeichnung.TabIndex = 3
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(21, 178)
        Me.Label_Bemerkung.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(201, 21)
        Me.Label_Bemerkung.TabIndex = 196
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(21, 143)
        Me.Label_Positionsbezeichnung.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(201, 21)
        Me.Label_Positionsbezeichnung.TabIndex = 194
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Bemerkung_1
        '
        Me.Text_Bemerkung_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(231, 175)
        Me.Text_Bemerkung_1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(343, 26)
        Me.Text_Bemerkung_1.TabIndex = 4
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(21, 37)
        Me.Label_Name.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(201, 21)
        Me.Label_Name.TabIndex = 4
        Me.Label_Name.Text = "Name:"
        '
        'Text_Bemerkung_4
        '
        Me.Text_Bemerkung_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(231, 282)
        Me.Text_Bemerkung_4.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(343, 26)
        Me.Text_Bemerkung_4.TabIndex = 7
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(231, 33)
        Me.Text_Bezeichnung.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(343, 26)
        Me.Text_Bezeichnung.TabIndex = 0
        '
        'Check_Aktiv
        '
        '
        '
        '
        Me.Check_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Aktiv.Location = New System.Drawing.Point(231, 69)
        Me.Check_Aktiv.Margin = New System.Windows.Forms.Padding(4)
        Me.Check_Aktiv.Name = "Check_Aktiv"
        Me.Check_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OffText = "NEIN"
        Me.Check_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OnText = "JA"
        Me.Check_Aktiv.Size = New System.Drawing.Size(105, 27)
        Me.Check_Aktiv.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Check_Aktiv.TabIndex = 1
        '
        'Text_Bemerkung_3
        '
        Me.Text_Bemerkung_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(231, 246)
        Me.Text_Bemerkung_3.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(343, 26)
        Me.Text_Bemerkung_3.TabIndex = 6
        '
        'Label_Aktiv
        '
        Me.Label_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Aktiv.Location = New System.Drawing.Point(21, 70)
        Me.Label_Aktiv.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Aktiv.Name = "Label_Aktiv"
        Me.Label_Aktiv.Size = New System.Drawing.Size(201, 21)
        Me.Label_Aktiv.TabIndex = 219
        Me.Label_Aktiv.Text = "Aktiv:"
        '
        'Label_Position
        '
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(21, 107)
        Me.Label_Position.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(201, 21)
        Me.Label_Position.TabIndex = 192
        Me.Label_Position.Text = "Position:"
        '
        'Text_Position
        '
        Me.Text_Position.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Position.Location = New System.Drawing.Point(231, 103)
        Me.Text_Position.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(343, 26)
        Me.Text_Position.TabIndex = 2
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(587, 599)
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Controls.Add(Me.Label6)
        Me.UltraGroupBox1.Controls.Add(Me.Switch_Variante_2)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Varianten_2)
        Me.UltraGroupBox1.Controls.Add(Me.Switch_Variante_1)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Varianten_1)
        Me.UltraGroupBox1.Controls.Add(Me.Switch_Variante_0)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Hauptvariante)
        Me.UltraGroupBox1.Controls.Add(Me.Switch_Variante_3)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Varianten_3)
        Me.UltraGroupBox1.Controls.Add(Me.Switch_Variante_4)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Varianten_4)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(587, 599)
        Me.UltraGroupBox1.TabIndex = 11
        Me.UltraGroupBox1.Text = "Beschreibung"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(21, 44)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(435, 55)
        Me.Label6.TabIndex = 228
        Me.Label6.Text = "Dieses Bauteil soll in der folgenden Variante berücksichtigt werden."
        '
        'Switch_Variante_2
        '
        '
        '
        '
        Me.Switch_Variante_2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_2.Location = New System.Drawing.Point(231, 172)
        Me.Switch_Variante_2.Margin = New System.Windows.Forms.Padding(4)
        Me.Switch_Variante_2.Name = "Switch_Variante_2"
        Me.Switch_Variante_2.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OffText = "NEIN"
        Me.Switch_Variante_2.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OnText = "JA"
        Me.Switch_Variante_2.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Switch_Variante_2.TabIndex = 2
        '
        'Label_Varianten_2
        '
        Me.Label_Varianten_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_2.Location = New System.Drawing.Point(21, 174)
        Me.Label_Varianten_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_2.Name = "Label_Varianten_2"
        Me.Label_Varianten_2.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_2.TabIndex = 227
        Me.Label_Varianten_2.Text = "Variante 2:"
        '
        'Switch_Variante_1
        '
        '
        '
        '
        Me.Switch_Variante_1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_1.Location = New System.Drawing.Point(231, 138)
        Me.Switch_Variante_1.Margin = New System.Windows.Forms.Padding(4)
        Me.Switch_Variante_1.Name = "Switch_Variante_1"
        Me.Switch_Variante_1.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OffText = "NEIN"
        Me.Switch_Variante_1.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OnText = "JA"
        Me.Switch_Variante_1.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Switch_Variante_1.TabIndex = 1
        '
        'Label_Varianten_1
        '
        Me.Label_Varianten_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_1.Location = New System.Drawing.Point(21, 139)
        Me.Label_Varianten_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_1.Name = "Label_Varianten_1"
        Me.Label_Varianten_1.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_1.TabIndex = 225
        Me.Label_Varianten_1.Text = "Variante 1:"
        '
        'Switch_Variante_0
        '
        '
        '
        '
        Me.Switch_Variante_0.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_0.Location = New System.Drawing.Point(231, 103)
        Me.Switch_Variante_0.Margin = New System.Windows.Forms.Padding(4)
        Me.Switch_Variante_0.Name = "Switch_Variante_0"
        Me.Switch_Variante_0.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OffText = "NEIN"
        Me.Switch_Variante_0.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OnText = "JA"
        Me.Switch_Variante_0.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_0.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Switch_Variante_0.TabIndex = 0
        '
        'Label_Hauptvariante
        '
        Me.Label_Hauptvariante.BackColor = System.Drawing.Color.Transparent
        Me.Label_Hauptvariante.Location = New System.Drawing.Point(21, 105)
        Me.Label_Hauptvariante.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Hauptvariante.Name = "Label_Hauptvariante"
        Me.Label_Hauptvariante.Size = New System.Drawing.Size(201, 21)
        Me.Label_Hauptvariante.TabIndex = 223
        Me.Label_Hauptvariante.Text = "Hauptvariante:"
        '
        'Switch_Variante_3
        '
        '
        '
        '
        Me.Switch_Variante_3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_3.Location = New System.Drawing.Point(231, 207)
        Me.Switch_Variante_3.Margin = New System.Windows.Forms.Padding(4)
        Me.Switch_Variante_3.Name = "Switch_Variante_3"
        Me.Switch_Variante_3.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OffText = "NEIN"
        Me.Switch_Variante_3.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OnText = "JA"
        Me.Switch_Variante_3.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Switch_Variante_3.TabIndex = 3
        '
        'Label_Varianten_3
        '
        Me.Label_Varianten_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_3.Location = New System.Drawing.Point(21, 208)
        Me.Label_Varianten_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_3.Name = "Label_Varianten_3"
        Me.Label_Varianten_3.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_3.TabIndex = 221
        Me.Label_Varianten_3.Text = "Variante 3:"
        '
        'Switch_Variante_4
        '
        '
        '
        '
        Me.Switch_Variante_4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_4.Location = New System.Drawing.Point(231, 241)
        Me.Switch_Variante_4.Margin = New System.Windows.Forms.Padding(4)
        Me.Switch_Variante_4.Name = "Switch_Variante_4"
        Me.Switch_Variante_4.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OffText = "NEIN"
        Me.Switch_Variante_4.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OnText = "JA"
        Me.Switch_Variante_4.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Switch_Variante_4.TabIndex = 4
        '
        'Label_Varianten_4
        '
        Me.Label_Varianten_4.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_4.Location = New System.Drawing.Point(21, 242)
        Me.Label_Varianten_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_4.Name = "Label_Varianten_4"
        Me.Label_Varianten_4.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_4.TabIndex = 219
        Me.Label_Varianten_4.Text = "Variante 4:"
        '
        'ListView_Konstruktion
        '
        Me.ListView_Konstruktion.AllowDrop = True
        Me.ListView_Konstruktion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListView_Konstruktion.BackColor = System.Drawing.Color.White
        Me.ListView_Konstruktion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Nr, Me.Bezeichnung, Me.Rohdichte, Me.Lambda})
        Me.ListView_Konstruktion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Konstruktion.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        Me.ListView_Konstruktion.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        Me.ListView_Konstruktion.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Konstruktion.HideSelection = False
        Me.ListView_Konstruktion.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.ListView_Konstruktion.Location = New System.Drawing.Point(16, 602)
        Me.ListView_Konstruktion.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Konstruktion.MultiSelect = False
        Me.ListView_Konstruktion.Name = "ListView_Konstruktion"
        Me.ListView_Konstruktion.ShowGroups = False
        Me.ListView_Konstruktion.Size = New System.Drawing.Size(691, 290)
        Me.ListView_Konstruktion.TabIndex = 224
        Me.ListView_Konstruktion.UseCompatibleStateImageBehavior = False
        Me.ListView_Konstruktion.View = System.Windows.Forms.View.Details
        '
        'Nr
        '
        Me.Nr.Text = "Nr."
        Me.Nr.Width = 35
        '
        'Bezeichnung
        '
        Me.Bezeichnung.Text = "Bezeichnung"
        Me.Bezeichnung.Width = 300
        '
        'Rohdichte
        '
        Me.Rohdichte.Text = "Rohdichte"
        Me.Rohdichte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Rohdichte.Width = 90
        '
        'Lambda
        '
        Me.Lambda.Text = "Lambda"
        Me.Lambda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Lambda.Width = 90
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox1.BackColorInternal = System.Drawing.Color.White
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraPictureBox1.Location = New System.Drawing.Point(175, 100)
        Me.UltraPictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(533, 492)
        Me.UltraPictureBox1.TabIndex = 0
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox2.BackColorInternal = System.Drawing.Color.White
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox2.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraPictureBox2.Location = New System.Drawing.Point(175, 100)
        Me.UltraPictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Size = New System.Drawing.Size(533, 492)
        Me.UltraPictureBox2.TabIndex = 1
        Me.UltraPictureBox2.Visible = False
        '
        'UltraPictureBox3
        '
        Me.UltraPictureBox3.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox3.BackColorInternal = System.Drawing.Color.White
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox3.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraPictureBox3.Location = New System.Drawing.Point(175, 100)
        Me.UltraPictureBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.UltraPictureBox3.Size = New System.Drawing.Size(533, 492)
        Me.UltraPictureBox3.TabIndex = 2
        Me.UltraPictureBox3.Visible = False
        '
        'Auswahl_Bauteil_4
        '
        Me.Auswahl_Bauteil_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_4.FormattingEnabled = True
        Me.Auswahl_Bauteil_4.Location = New System.Drawing.Point(275, 119)
        Me.Auswahl_Bauteil_4.Margin = New System.Windows.Forms.Padding(4)
        Me.Auswahl_Bauteil_4.Name = "Auswahl_Bauteil_4"
        Me.Auswahl_Bauteil_4.Size = New System.Drawing.Size(327, 28)
        Me.Auswahl_Bauteil_4.TabIndex = 3
        Me.Auswahl_Bauteil_4.Visible = False
        '
        'Label_Bauteil_4
        '
        Me.Label_Bauteil_4.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_4.Location = New System.Drawing.Point(9, 123)
        Me.Label_Bauteil_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bauteil_4.Name = "Label_Bauteil_4"
        Me.Label_Bauteil_4.Size = New System.Drawing.Size(257, 20)
        Me.Label_Bauteil_4.TabIndex = 207
        Me.Label_Bauteil_4.Text = "Auswahl d4"
        Me.Label_Bauteil_4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_4.Visible = False
        '
        'Combo_Berechnungsart
        '
        Me.Combo_Berechnungsart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Berechnungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Berechnungsart.Enabled = False
        Me.Combo_Berechnungsart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo_Berechnungsart.FormattingEnabled = True
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(187, 12)
        Me.Combo_Berechnungsart.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(395, 28)
        Me.Combo_Berechnungsart.TabIndex = 198
        '
        'Auswahl_Bauteil_3
        '
        Me.Auswahl_Bauteil_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_3.FormattingEnabled = True
        Me.Auswahl_Bauteil_3.Location = New System.Drawing.Point(275, 82)
        Me.Auswahl_Bauteil_3.Margin = New System.Windows.Forms.Padding(4)
        Me.Auswahl_Bauteil_3.Name = "Auswahl_Bauteil_3"
        Me.Auswahl_Bauteil_3.Size = New System.Drawing.Size(327, 28)
        Me.Auswahl_Bauteil_3.TabIndex = 2
        Me.Auswahl_Bauteil_3.Visible = False
        '
        'Label_Berechnungsart
        '
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(17, 17)
        Me.Label_Berechnungsart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(161, 20)
        Me.Label_Berechnungsart.TabIndex = 199
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Bauteil_3
        '
        Me.Label_Bauteil_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_3.Location = New System.Drawing.Point(9, 86)
        Me.Label_Bauteil_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bauteil_3.Name = "Label_Bauteil_3"
        Me.Label_Bauteil_3.Size = New System.Drawing.Size(257, 20)
        Me.Label_Bauteil_3.TabIndex = 205
        Me.Label_Bauteil_3.Text = "Auswahl d3"
        Me.Label_Bauteil_3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_3.Visible = False
        '
        'Auswahl_Bauteil_2
        '
        Me.Auswahl_Bauteil_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_2.FormattingEnabled = True
        Me.Auswahl_Bauteil_2.Location = New System.Drawing.Point(275, 46)
        Me.Auswahl_Bauteil_2.Margin = New System.Windows.Forms.Padding(4)
        Me.Auswahl_Bauteil_2.Name = "Auswahl_Bauteil_2"
        Me.Auswahl_Bauteil_2.Size = New System.Drawing.Size(327, 28)
        Me.Auswahl_Bauteil_2.TabIndex = 1
        Me.Auswahl_Bauteil_2.Visible = False
        '
        'Label_Bauteil_2
        '
        Me.Label_Bauteil_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_2.Location = New System.Drawing.Point(9, 49)
        Me.Label_Bauteil_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bauteil_2.Name = "Label_Bauteil_2"
        Me.Label_Bauteil_2.Size = New System.Drawing.Size(257, 20)
        Me.Label_Bauteil_2.TabIndex = 203
        Me.Label_Bauteil_2.Text = "Auswahl d2"
        Me.Label_Bauteil_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_2.Visible = False
        '
        'Auswahl_Bauteil_1
        '
        Me.Auswahl_Bauteil_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_1.FormattingEnabled = True
        Me.Auswahl_Bauteil_1.Location = New System.Drawing.Point(275, 9)
        Me.Auswahl_Bauteil_1.Margin = New System.Windows.Forms.Padding(4)
        Me.Auswahl_Bauteil_1.Name = "Auswahl_Bauteil_1"
        Me.Auswahl_Bauteil_1.Size = New System.Drawing.Size(327, 28)
        Me.Auswahl_Bauteil_1.TabIndex = 0
        '
        'Label_Bauteil_1
        '
        Me.Label_Bauteil_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_1.Location = New System.Drawing.Point(9, 10)
        Me.Label_Bauteil_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bauteil_1.Name = "Label_Bauteil_1"
        Me.Label_Bauteil_1.Size = New System.Drawing.Size(257, 20)
        Me.Label_Bauteil_1.TabIndex = 201
        Me.Label_Bauteil_1.Text = "Auswahl d1"
        Me.Label_Bauteil_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Combo_Berechnungsart)
        Me.Panel2.Controls.Add(Me.Label_Berechnungsart)
        Me.Panel2.Location = New System.Drawing.Point(716, 15)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(611, 61)
        Me.Panel2.TabIndex = 208
        Me.Panel2.Visible = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Auswahl_Bauteil_1)
        Me.Panel3.Controls.Add(Me.Auswahl_Bauteil_4)
        Me.Panel3.Controls.Add(Me.Label_Bauteil_1)
        Me.Panel3.Controls.Add(Me.Label_Bauteil_4)
        Me.Panel3.Controls.Add(Me.Label_Bauteil_2)
        Me.Panel3.Controls.Add(Me.Auswahl_Bauteil_3)
        Me.Panel3.Controls.Add(Me.Auswahl_Bauteil_2)
        Me.Panel3.Controls.Add(Me.Label_Bauteil_3)
        Me.Panel3.Location = New System.Drawing.Point(716, 84)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(619, 164)
        Me.Panel3.TabIndex = 209
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl6)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl2)
        Me.TabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl.Location = New System.Drawing.Point(716, 256)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.ShowButtonSeparators = True
        Me.TabControl.Size = New System.Drawing.Size(619, 636)
        Me.TabControl.TabIndex = 210
        Me.TabControl.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.ScrollingWithAllTabsWithinBounds
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Berechnungsergebnis"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Berechnungsergebnis"
        UltraTab2.Key = "Beschreibung"
        UltraTab2.TabPage = Me.UltraTabPageControl6
        UltraTab2.Text = "Beschreibung"
        UltraTab3.Key = "Varianten"
        UltraTab3.TabPage = Me.UltraTabPageControl2
        UltraTab3.Text = "Varianten"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2005
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(597, 583)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Datenbanklabel_3)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_1)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_2)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_0)
        Me.Panel1.Location = New System.Drawing.Point(16, 15)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(691, 77)
        Me.Panel1.TabIndex = 213
        '
        'Datenbanklabel_3
        '
        Me.Datenbanklabel_3.AutoSize = True
        Me.Datenbanklabel_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_3.Location = New System.Drawing.Point(115, 41)
        Me.Datenbanklabel_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Datenbanklabel_3.Name = "Datenbanklabel_3"
        Me.Datenbanklabel_3.Size = New System.Drawing.Size(278, 19)
        Me.Datenbanklabel_3.TabIndex = 109
        Me.Datenbanklabel_3.Text = "Bild 2 - monolithisches Mauerwerk"
        '
        'Datenbanklabel_1
        '
        Me.Datenbanklabel_1.AutoSize = True
        Me.Datenbanklabel_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_1.Location = New System.Drawing.Point(115, 10)
        Me.Datenbanklabel_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Datenbanklabel_1.Name = "Datenbanklabel_1"
        Me.Datenbanklabel_1.Size = New System.Drawing.Size(154, 19)
        Me.Datenbanklabel_1.TabIndex = 108
        Me.Datenbanklabel_1.Text = "Bodenplatte/Keller"
        '
        'Datenbanklabel_2
        '
        Me.Datenbanklabel_2.AutoSize = True
        Me.Datenbanklabel_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_2.Location = New System.Drawing.Point(25, 41)
        Me.Datenbanklabel_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Datenbanklabel_2.Name = "Datenbanklabel_2"
        Me.Datenbanklabel_2.Size = New System.Drawing.Size(52, 19)
        Me.Datenbanklabel_2.TabIndex = 107
        Me.Datenbanklabel_2.Text = "1-M-2"
        '
        'Datenbanklabel_0
        '
        Me.Datenbanklabel_0.AutoSize = True
        Me.Datenbanklabel_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_0.Location = New System.Drawing.Point(25, 10)
        Me.Datenbanklabel_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Datenbanklabel_0.Name = "Datenbanklabel_0"
        Me.Datenbanklabel_0.Size = New System.Drawing.Size(18, 19)
        Me.Datenbanklabel_0.TabIndex = 106
        Me.Datenbanklabel_0.Text = "1"
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(1159, 14)
        Me.Button_OK.Margin = New System.Windows.Forms.Padding(4)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(168, 59)
        Me.Button_OK.TabIndex = 212
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(988, 14)
        Me.Button_Abbrechen.Margin = New System.Windows.Forms.Padding(4)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(163, 59)
        Me.Button_Abbrechen.TabIndex = 211
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Symbol_1
        '
        Me.Symbol_1.BackColor = System.Drawing.Color.White
        Me.Symbol_1.BackgroundImage = My.Resources.Resources.Icon_Konstruktion
        Me.Symbol_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        '
        '
        '
        Me.Symbol_1.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_1.ForeColor = System.Drawing.Color.Red
        Me.Symbol_1.Location = New System.Drawing.Point(4, 4)
        Me.Symbol_1.Margin = New System.Windows.Forms.Padding(4)
        Me.Symbol_1.Name = "Symbol_1"
        Me.Symbol_1.Size = New System.Drawing.Size(137, 127)
        Me.Symbol_1.Symbol = ""
        Me.Symbol_1.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_1.TabIndex = 225
        Me.Symbol_1.Text = "Konstruktion"
        '
        'Symbol_2
        '
        Me.Symbol_2.BackColor = System.Drawing.Color.White
        Me.Symbol_2.BackgroundImage = My.Resources.Resources.Icon_Isothermen
        Me.Symbol_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        '
        '
        '
        Me.Symbol_2.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_2.ForeColor = System.Drawing.Color.Red
        Me.Symbol_2.Location = New System.Drawing.Point(4, 150)
        Me.Symbol_2.Margin = New System.Windows.Forms.Padding(4)
        Me.Symbol_2.Name = "Symbol_2"
        Me.Symbol_2.Size = New System.Drawing.Size(137, 128)
        Me.Symbol_2.Symbol = ""
        Me.Symbol_2.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_2.TabIndex = 226
        Me.Symbol_2.Text = "Isothermen"
        '
        'Symbol_3
        '
        Me.Symbol_3.BackColor = System.Drawing.Color.White
        Me.Symbol_3.BackgroundImage = My.Resources.Resources.Icon_frsi
        Me.Symbol_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        '
        '
        '
        Me.Symbol_3.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_3.ForeColor = System.Drawing.Color.Red
        Me.Symbol_3.Location = New System.Drawing.Point(4, 297)
        Me.Symbol_3.Margin = New System.Windows.Forms.Padding(4)
        Me.Symbol_3.Name = "Symbol_3"
        Me.Symbol_3.Size = New System.Drawing.Size(137, 128)
        Me.Symbol_3.Symbol = ""
        Me.Symbol_3.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_3.TabIndex = 227
        Me.Symbol_3.Text = "fRSI"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.Symbol_1)
        Me.Panel4.Controls.Add(Me.Symbol_3)
        Me.Panel4.Controls.Add(Me.Symbol_2)
        Me.Panel4.Location = New System.Drawing.Point(16, 100)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(149, 491)
        Me.Panel4.TabIndex = 228
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 23)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(164, 37)
        Me.Button1.TabIndex = 239
        Me.Button1.Text = "Speichern"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(24, 68)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(49, 37)
        Me.Button2.TabIndex = 240
        Me.Button2.Text = "B"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(81, 68)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(49, 37)
        Me.Button3.TabIndex = 241
        Me.Button3.Text = "K"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(139, 68)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(49, 37)
        Me.Button4.TabIndex = 242
        Me.Button4.Text = "U"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Button1)
        Me.Panel5.Controls.Add(Me.Button4)
        Me.Panel5.Controls.Add(Me.Button2)
        Me.Panel5.Controls.Add(Me.Button3)
        Me.Panel5.Location = New System.Drawing.Point(477, 695)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(213, 127)
        Me.Panel5.TabIndex = 243
        Me.Panel5.Visible = False
        '
        'Form_Katalog_Detail_2019
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1348, 905)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.ListView_Konstruktion)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.UltraPictureBox1)
        Me.Controls.Add(Me.UltraPictureBox3)
        Me.Controls.Add(Me.UltraPictureBox2)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Katalog_Detail_2019"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Katalogdetail"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Berechnungsergebnis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Berechnungsergebnis.ResumeLayout(False)
        Me.Group_Berechnungsergebnis.PerformLayout()
        CType(Me.Text_Uwert_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Uwert_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Uwert_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Psi_Referenz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Psi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl6.ResumeLayout(False)
        CType(Me.Group_Temperaturverlauf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Temperaturverlauf.ResumeLayout(False)
        Me.Group_Temperaturverlauf.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
