Namespace Start
Partial Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup5 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup6 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup7 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup8 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup9 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup10 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup11 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup12 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup13 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup14 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Kategorie = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Abschnitt_Beiblatt_2_Nummer = New System.Windows.Forms.TextBox()
        Me.Combo_Abschnitt_Beiblatt_2 = New System.Windows.Forms.ComboBox()
        Me.Label_Kategorie = New System.Windows.Forms.Label()
        Me.Text_Abschnitt_Beiblatt_2_Text = New System.Windows.Forms.TextBox()
        Me.Group_Bauteillaenge = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Einheit_Laenge = New System.Windows.Forms.Label()
        Me.Label_Psi_Manuell = New System.Windows.Forms.Label()
        Me.Text_Psi_Manuell = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Psi_Manuell = New System.Windows.Forms.Label()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Quelle = New System.Windows.Forms.Label()
        Me.Combo_Quelle = New System.Windows.Forms.ComboBox()
        Me.Label_Lage = New System.Windows.Forms.Label()
        Me.Text_Lage = New System.Windows.Forms.TextBox()
        Me.Label_Kennung = New System.Windows.Forms.Label()
        Me.Text_Kennung = New System.Windows.Forms.TextBox()
        Me.PDFSymbol = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Label_Aktiv = New System.Windows.Forms.Label()
        Me.Check_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Text_Bemerkung_4 = New System.Windows.Forms.TextBox()
        Me.Text_Bemerkung_3 = New System.Windows.Forms.TextBox()
        Me.Text_Bemerkung_2 = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_1 = New System.Windows.Forms.TextBox()
        Me.Label_Positionsbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Positionsbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_Position = New System.Windows.Forms.Label()
        Me.Text_Position = New System.Windows.Forms.TextBox()
        Me.Combo_Berechnungsart = New System.Windows.Forms.ComboBox()
        Me.Label_Berechnungsart = New System.Windows.Forms.Label()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.UltraPictureBox4 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Psi_1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Text_Leitwert_L2D = New System.Windows.Forms.NumericUpDown()
        Me.Label_L2D = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Text_Psi_Wert = New System.Windows.Forms.NumericUpDown()
        Me.Label_Psi_Wert = New System.Windows.Forms.Label()
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Psi_Wert_Auswahl = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Auswahl_L2D_Psi_Wert = New System.Windows.Forms.ComboBox()
        Me.Label_Psi_Wert_2 = New System.Windows.Forms.Label()
        Me.Group_Psi_2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_L2D = New System.Windows.Forms.ListView()
        Me.MenuStrip4 = New System.Windows.Forms.MenuStrip()
        Me.Menu_L2D_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_L2D_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_L2D_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_L2D_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_L2D_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_f_RSI_Berechnung = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text_f_Rsi = New System.Windows.Forms.NumericUpDown()
        Me.Label_f_Rsi = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Text_CriticalTemperature = New System.Windows.Forms.NumericUpDown()
        Me.Label_CriticalTemperature = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_UWert = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_UWert = New System.Windows.Forms.ListView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_UWert_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_UWert_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_UWert_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_UWert_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_UWert_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Material = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Material = New System.Windows.Forms.ListView()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Material_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Material_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Material_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Material_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Material_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Module = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Module = New System.Windows.Forms.ListView()
        Me.MenuStrip5 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Module_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Module_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Module_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Module_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Module_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Berechnungen = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Berechnungen = New System.Windows.Forms.ListView()
        Me.MenuStrip6 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Berechnungen_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Berechnungen_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Berechnungen_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Berechnungen_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Berechnungen_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Randbedingungen = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Randbedingungen = New System.Windows.Forms.ListView()
        Me.MenuStrip3 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Randbedingungen_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl11 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Randbedingungen2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Randbedingungen2 = New System.Windows.Forms.ListView()
        Me.MenuStrip7 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Randbedingungen2_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen2_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen2_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen2_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Randbedingungen2_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Variante = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Ueberschrift_Varianten = New System.Windows.Forms.Label()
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
        Me.UltraTabPageControl12 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Datei = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Datei_Status = New System.Windows.Forms.TextBox()
        Me.Button_Neu_Laden = New System.Windows.Forms.Button()
        Me.Text_Datei_Datum = New System.Windows.Forms.TextBox()
        Me.Label_Datei_Datum = New System.Windows.Forms.Label()
        Me.Label_Datei_Name = New System.Windows.Forms.Label()
        Me.Text_Datei_Name = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Hinweistext_Datei_Status = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Kategorie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Kategorie.SuspendLayout()
        CType(Me.Group_Bauteillaenge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Bauteillaenge.SuspendLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Psi_Manuell, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.Group_Psi_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Psi_1.SuspendLayout()
        CType(Me.Text_Leitwert_L2D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Psi_Wert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl7.SuspendLayout()
        CType(Me.Group_Psi_Wert_Auswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Psi_Wert_Auswahl.SuspendLayout()
        CType(Me.Group_Psi_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Psi_2.SuspendLayout()
        Me.MenuStrip4.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        CType(Me.Group_f_RSI_Berechnung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_f_RSI_Berechnung.SuspendLayout()
        CType(Me.Text_f_Rsi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_CriticalTemperature, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.Group_UWert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_UWert.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.Group_Material, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Material.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        CType(Me.Group_Module, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Module.SuspendLayout()
        Me.MenuStrip5.SuspendLayout()
        Me.UltraTabPageControl10.SuspendLayout()
        CType(Me.Group_Berechnungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Berechnungen.SuspendLayout()
        Me.MenuStrip6.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.Group_Randbedingungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Randbedingungen.SuspendLayout()
        Me.MenuStrip3.SuspendLayout()
        Me.UltraTabPageControl11.SuspendLayout()
        CType(Me.Group_Randbedingungen2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Randbedingungen2.SuspendLayout()
        Me.MenuStrip7.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        CType(Me.Group_Variante, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Variante.SuspendLayout()
        Me.UltraTabPageControl12.SuspendLayout()
        CType(Me.Group_Datei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Datei.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        'UltraTabPageControl1
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Kategorie)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Bauteillaenge)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPictureBox4)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPictureBox1)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPictureBox2)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPictureBox3)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 33)
        Me.UltraTabPageControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(1290, 677)
        'Group_Kategorie
        Me.Group_Kategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Kategorie.Controls.Add(Me.Text_Abschnitt_Beiblatt_2_Nummer)
        Me.Group_Kategorie.Controls.Add(Me.Combo_Abschnitt_Beiblatt_2)
        Me.Group_Kategorie.Controls.Add(Me.Label_Kategorie)
        Me.Group_Kategorie.Controls.Add(Me.Text_Abschnitt_Beiblatt_2_Text)
        Me.Group_Kategorie.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Kategorie.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Kategorie.Location = New System.Drawing.Point(0, 368)
        Me.Group_Kategorie.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Kategorie.Name = "Group_Kategorie"
        Me.Group_Kategorie.Size = New System.Drawing.Size(1107, 116)
        Me.Group_Kategorie.TabIndex = 1
        Me.Group_Kategorie.Text = "Kategorie (DIN 4108 Bbl. 2)"
        Me.Group_Kategorie.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Text_Abschnitt_Beiblatt_2_Nummer
        Me.Text_Abschnitt_Beiblatt_2_Nummer.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Abschnitt_Beiblatt_2_Nummer.Enabled = False
        Me.Text_Abschnitt_Beiblatt_2_Nummer.Location = New System.Drawing.Point(229, 71)
        Me.Text_Abschnitt_Beiblatt_2_Nummer.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Abschnitt_Beiblatt_2_Nummer.Name = "Text_Abschnitt_Beiblatt_2_Nummer"
        Me.Text_Abschnitt_Beiblatt_2_Nummer.Size = New System.Drawing.Size(104, 26)
        Me.Text_Abschnitt_Beiblatt_2_Nummer.TabIndex = 1
        Me.Text_Abschnitt_Beiblatt_2_Nummer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Combo_Abschnitt_Beiblatt_2
        Me.Combo_Abschnitt_Beiblatt_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Abschnitt_Beiblatt_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Abschnitt_Beiblatt_2.FormattingEnabled = True
        Me.Combo_Abschnitt_Beiblatt_2.Location = New System.Drawing.Point(229, 34)
        Me.Combo_Abschnitt_Beiblatt_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Combo_Abschnitt_Beiblatt_2.Name = "Combo_Abschnitt_Beiblatt_2"
        Me.Combo_Abschnitt_Beiblatt_2.Size = New System.Drawing.Size(850, 28)
        Me.Combo_Abschnitt_Beiblatt_2.TabIndex = 0
        'Label_Kategorie
        Me.Label_Kategorie.BackColor = System.Drawing.Color.Transparent
        Me.Label_Kategorie.Location = New System.Drawing.Point(20, 38)
        Me.Label_Kategorie.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Kategorie.Name = "Label_Kategorie"
        Me.Label_Kategorie.Size = New System.Drawing.Size(201, 21)
        Me.Label_Kategorie.TabIndex = 207
        Me.Label_Kategorie.Text = "Kategorie:"
        'Text_Abschnitt_Beiblatt_2_Text
        Me.Text_Abschnitt_Beiblatt_2_Text.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Abschnitt_Beiblatt_2_Text.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Abschnitt_Beiblatt_2_Text.Enabled = False
        Me.Text_Abschnitt_Beiblatt_2_Text.Location = New System.Drawing.Point(343, 71)
        Me.Text_Abschnitt_Beiblatt_2_Text.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Abschnitt_Beiblatt_2_Text.Name = "Text_Abschnitt_Beiblatt_2_Text"
        Me.Text_Abschnitt_Beiblatt_2_Text.Size = New System.Drawing.Size(736, 26)
        Me.Text_Abschnitt_Beiblatt_2_Text.TabIndex = 2
        'Group_Bauteillaenge
        Me.Group_Bauteillaenge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Bauteillaenge.Controls.Add(Me.Label_Formel)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Laenge)
        Me.Group_Bauteillaenge.Controls.Add(Me.Label_Laenge)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Formel)
        Me.Group_Bauteillaenge.Controls.Add(Me.Einheit_Laenge)
        Me.Group_Bauteillaenge.Controls.Add(Me.Label_Psi_Manuell)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Psi_Manuell)
        Me.Group_Bauteillaenge.Controls.Add(Me.Einheit_Psi_Manuell)
        Me.Group_Bauteillaenge.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Bauteillaenge.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Bauteillaenge.Location = New System.Drawing.Point(0, 492)
        Me.Group_Bauteillaenge.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Bauteillaenge.Name = "Group_Bauteillaenge"
        Me.Group_Bauteillaenge.Size = New System.Drawing.Size(1107, 176)
        Me.Group_Bauteillaenge.TabIndex = 2
        Me.Group_Bauteillaenge.Text = "Bauteillänge"
        Me.Group_Bauteillaenge.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Label_Formel
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(425, 30)
        Me.Label_Formel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(201, 21)
        Me.Label_Formel.TabIndex = 222
        Me.Label_Formel.Text = "Formel:"
        'Text_Formel_Werte
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(423, 94)
        Me.Text_Formel_Werte.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(656, 26)
        Me.Text_Formel_Werte.TabIndex = 2
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        'Text_Laenge
        Me.Text_Laenge.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Laenge.DecimalPlaces = 2
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Location = New System.Drawing.Point(225, 59)
        Me.Text_Laenge.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(131, 26)
        Me.Text_Laenge.TabIndex = 0
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label_Laenge
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(20, 62)
        Me.Label_Laenge.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(201, 21)
        Me.Label_Laenge.TabIndex = 207
        Me.Label_Laenge.Text = "Länge:"
        'Text_Formel
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(423, 58)
        Me.Text_Formel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(656, 26)
        Me.Text_Formel.TabIndex = 1
        'Einheit_Laenge
        Me.Einheit_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Laenge.Location = New System.Drawing.Point(364, 62)
        Me.Einheit_Laenge.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Laenge.Name = "Einheit_Laenge"
        Me.Einheit_Laenge.Size = New System.Drawing.Size(57, 21)
        Me.Einheit_Laenge.TabIndex = 208
        Me.Einheit_Laenge.Text = "[m]"
        'Label_Psi_Manuell
        Me.Label_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Manuell.Location = New System.Drawing.Point(20, 140)
        Me.Label_Psi_Manuell.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Psi_Manuell.Name = "Label_Psi_Manuell"
        Me.Label_Psi_Manuell.Size = New System.Drawing.Size(197, 21)
        Me.Label_Psi_Manuell.TabIndex = 216
        Me.Label_Psi_Manuell.Text = "Psi-Wert:"
        Me.Label_Psi_Manuell.Visible = False
        'Text_Psi_Manuell
        Me.Text_Psi_Manuell.DecimalPlaces = 5
        Me.Text_Psi_Manuell.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi_Manuell.Location = New System.Drawing.Point(225, 138)
        Me.Text_Psi_Manuell.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Psi_Manuell.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi_Manuell.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi_Manuell.Name = "Text_Psi_Manuell"
        Me.Text_Psi_Manuell.Size = New System.Drawing.Size(131, 26)
        Me.Text_Psi_Manuell.TabIndex = 3
        Me.Text_Psi_Manuell.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_Psi_Manuell.Visible = False
        'Einheit_Psi_Manuell
        Me.Einheit_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Psi_Manuell.Location = New System.Drawing.Point(364, 140)
        Me.Einheit_Psi_Manuell.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Einheit_Psi_Manuell.Name = "Einheit_Psi_Manuell"
        Me.Einheit_Psi_Manuell.Size = New System.Drawing.Size(116, 21)
        Me.Einheit_Psi_Manuell.TabIndex = 217
        Me.Einheit_Psi_Manuell.Text = "[W/mK]"
        Me.Einheit_Psi_Manuell.Visible = False
        'Group_Allgemein
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.Label_Quelle)
        Me.Group_Allgemein.Controls.Add(Me.Combo_Quelle)
        Me.Group_Allgemein.Controls.Add(Me.Label_Lage)
        Me.Group_Allgemein.Controls.Add(Me.Text_Lage)
        Me.Group_Allgemein.Controls.Add(Me.Label_Kennung)
        Me.Group_Allgemein.Controls.Add(Me.Text_Kennung)
        Me.Group_Allgemein.Controls.Add(Me.PDFSymbol)
        Me.Group_Allgemein.Controls.Add(Me.Label_Aktiv)
        Me.Group_Allgemein.Controls.Add(Me.Check_Aktiv)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bemerkung_4)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bemerkung_3)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bemerkung_2)
        Me.Group_Allgemein.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bemerkung_1)
        Me.Group_Allgemein.Controls.Add(Me.Label_Positionsbezeichnung)
        Me.Group_Allgemein.Controls.Add(Me.Text_Positionsbezeichnung)
        Me.Group_Allgemein.Controls.Add(Me.Label_Position)
        Me.Group_Allgemein.Controls.Add(Me.Text_Position)
        Me.Group_Allgemein.Controls.Add(Me.Combo_Berechnungsart)
        Me.Group_Allgemein.Controls.Add(Me.Label_Berechnungsart)
        Me.Group_Allgemein.Controls.Add(Me.Label_Name)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bezeichnung)
        Me.Group_Allgemein.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(1107, 362)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Allgemein"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Label_Quelle
        Me.Label_Quelle.BackColor = System.Drawing.Color.Transparent
        Me.Label_Quelle.Location = New System.Drawing.Point(688, 145)
        Me.Label_Quelle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Quelle.Name = "Label_Quelle"
        Me.Label_Quelle.Size = New System.Drawing.Size(73, 21)
        Me.Label_Quelle.TabIndex = 225
        Me.Label_Quelle.Text = "Quelle:"
        'Combo_Quelle
        Me.Combo_Quelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Quelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Quelle.FormattingEnabled = True
        Me.Combo_Quelle.Location = New System.Drawing.Point(769, 142)
        Me.Combo_Quelle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Combo_Quelle.Name = "Combo_Quelle"
        Me.Combo_Quelle.Size = New System.Drawing.Size(310, 28)
        Me.Combo_Quelle.TabIndex = 6
        'Label_Lage
        Me.Label_Lage.BackColor = System.Drawing.Color.Transparent
        Me.Label_Lage.Location = New System.Drawing.Point(437, 145)
        Me.Label_Lage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Lage.Name = "Label_Lage"
        Me.Label_Lage.Size = New System.Drawing.Size(73, 21)
        Me.Label_Lage.TabIndex = 223
        Me.Label_Lage.Text = "Lage:"
        'Text_Lage
        Me.Text_Lage.Location = New System.Drawing.Point(519, 142)
        Me.Text_Lage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Lage.MaxLength = 15
        Me.Text_Lage.Name = "Text_Lage"
        Me.Text_Lage.Size = New System.Drawing.Size(159, 26)
        Me.Text_Lage.TabIndex = 5
        'Label_Kennung
        Me.Label_Kennung.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Kennung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Kennung.Location = New System.Drawing.Point(732, 38)
        Me.Label_Kennung.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Kennung.Name = "Label_Kennung"
        Me.Label_Kennung.Size = New System.Drawing.Size(109, 21)
        Me.Label_Kennung.TabIndex = 221
        Me.Label_Kennung.Text = "Kennung:"
        'Text_Kennung
        Me.Text_Kennung.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Kennung.Location = New System.Drawing.Point(896, 34)
        Me.Text_Kennung.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Kennung.MaxLength = 15
        Me.Text_Kennung.Name = "Text_Kennung"
        Me.Text_Kennung.Size = New System.Drawing.Size(187, 26)
        Me.Text_Kennung.TabIndex = 1
        'PDFSymbol
        Me.PDFSymbol.BackColor = System.Drawing.Color.White
        Me.PDFSymbol.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PDFSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFSymbol.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PDFSymbol.ForeColor = System.Drawing.Color.Red
        Me.PDFSymbol.Location = New System.Drawing.Point(117, 249)
        Me.PDFSymbol.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PDFSymbol.Name = "PDFSymbol"
        Me.PDFSymbol.Size = New System.Drawing.Size(100, 100)
        Me.PDFSymbol.Symbol = ChrW(&HF1C1)
        Me.PDFSymbol.TabIndex = 212
        Me.PDFSymbol.Text = "PDF öffnen"
        'Label_Aktiv
        Me.Label_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Aktiv.Location = New System.Drawing.Point(20, 108)
        Me.Label_Aktiv.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Aktiv.Name = "Label_Aktiv"
        Me.Label_Aktiv.Size = New System.Drawing.Size(201, 21)
        Me.Label_Aktiv.TabIndex = 219
        Me.Label_Aktiv.Text = "Aktiv:"
        'Check_Aktiv
        Me.Check_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Aktiv.Location = New System.Drawing.Point(229, 107)
        Me.Check_Aktiv.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Check_Aktiv.Name = "Check_Aktiv"
        Me.Check_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OffText = "NEIN"
        Me.Check_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OnText = "JA"
        Me.Check_Aktiv.Size = New System.Drawing.Size(105, 27)
        Me.Check_Aktiv.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Check_Aktiv.TabIndex = 3
        'Text_Bemerkung_4
        Me.Text_Bemerkung_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(229, 320)
        Me.Text_Bemerkung_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(850, 26)
        Me.Text_Bemerkung_4.TabIndex = 11
        'Text_Bemerkung_3
        Me.Text_Bemerkung_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(229, 284)
        Me.Text_Bemerkung_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(850, 26)
        Me.Text_Bemerkung_3.TabIndex = 10
        'Text_Bemerkung_2
        Me.Text_Bemerkung_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(229, 249)
        Me.Text_Bemerkung_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(850, 26)
        Me.Text_Bemerkung_2.TabIndex = 9
        'Label_Bemerkung
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(20, 217)
        Me.Label_Bemerkung.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(201, 21)
        Me.Label_Bemerkung.TabIndex = 196
        Me.Label_Bemerkung.Text = "Bemerkung:"
        'Text_Bemerkung_1
        Me.Text_Bemerkung_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(229, 213)
        Me.Text_Bemerkung_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(850, 26)
        Me.Text_Bemerkung_1.TabIndex = 8
        'Label_Positionsbezeichnung
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(20, 181)
        Me.Label_Positionsbezeichnung.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(201, 21)
        Me.Label_Positionsbezeichnung.TabIndex = 194
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        'Text_Positionsbezeichnung
        Me.Text_Positionsbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(229, 177)
        Me.Text_Positionsbezeichnung.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(850, 26)
        Me.Text_Positionsbezeichnung.TabIndex = 7
        'Label_Position
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(20, 145)
        Me.Label_Position.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(201, 21)
        Me.Label_Position.TabIndex = 192
        Me.Label_Position.Text = "Position:"
        'Text_Position
        Me.Text_Position.Location = New System.Drawing.Point(229, 142)
        Me.Text_Position.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(193, 26)
        Me.Text_Position.TabIndex = 4
        'Combo_Berechnungsart
        Me.Combo_Berechnungsart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Berechnungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Berechnungsart.Enabled = False
        Me.Combo_Berechnungsart.FormattingEnabled = True
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(229, 70)
        Me.Combo_Berechnungsart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(854, 28)
        Me.Combo_Berechnungsart.TabIndex = 2
        'Label_Berechnungsart
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(20, 75)
        Me.Label_Berechnungsart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(197, 20)
        Me.Label_Berechnungsart.TabIndex = 189
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'Label_Name
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(20, 38)
        Me.Label_Name.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(201, 21)
        Me.Label_Name.TabIndex = 4
        Me.Label_Name.Text = "Name:"
        'Text_Bezeichnung
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(229, 34)
        Me.Text_Bezeichnung.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(498, 26)
        Me.Text_Bezeichnung.TabIndex = 0
        'UltraPictureBox4
        Me.UltraPictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox4.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox4.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UltraPictureBox4.Location = New System.Drawing.Point(1119, 502)
        Me.UltraPictureBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraPictureBox4.Name = "UltraPictureBox4"
        Me.UltraPictureBox4.Size = New System.Drawing.Size(171, 160)
        Me.UltraPictureBox4.TabIndex = 3
        'UltraPictureBox1
        Me.UltraPictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UltraPictureBox1.Location = New System.Drawing.Point(1119, 0)
        Me.UltraPictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(171, 160)
        Me.UltraPictureBox1.TabIndex = 0
        'UltraPictureBox2
        Me.UltraPictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox2.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UltraPictureBox2.Location = New System.Drawing.Point(1119, 167)
        Me.UltraPictureBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Size = New System.Drawing.Size(171, 160)
        Me.UltraPictureBox2.TabIndex = 1
        'UltraPictureBox3
        Me.UltraPictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox3.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UltraPictureBox3.Location = New System.Drawing.Point(1119, 335)
        Me.UltraPictureBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.UltraPictureBox3.Size = New System.Drawing.Size(171, 160)
        Me.UltraPictureBox3.TabIndex = 2
        'UltraTabPageControl6
        Me.UltraTabPageControl6.Controls.Add(Me.Group_Psi_1)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(1290, 677)
        'Group_Psi_1
        Me.Group_Psi_1.Controls.Add(Me.Label6)
        Me.Group_Psi_1.Controls.Add(Me.Text_Leitwert_L2D)
        Me.Group_Psi_1.Controls.Add(Me.Label_L2D)
        Me.Group_Psi_1.Controls.Add(Me.Label5)
        Me.Group_Psi_1.Controls.Add(Me.Text_Psi_Wert)
        Me.Group_Psi_1.Controls.Add(Me.Label_Psi_Wert)
        Me.Group_Psi_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Psi_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Psi_1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Psi_1.Location = New System.Drawing.Point(0, 0)
        Me.Group_Psi_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Psi_1.Name = "Group_Psi_1"
        Me.Group_Psi_1.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Psi_1.TabIndex = 0
        Me.Group_Psi_1.Text = "Psi-Wert (<=2 Randbedingungen)"
        Me.Group_Psi_1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Label6
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(368, 71)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(201, 21)
        Me.Label6.TabIndex = 217
        Me.Label6.Text = "[W/mK]"
        'Text_Leitwert_L2D
        Me.Text_Leitwert_L2D.DecimalPlaces = 5
        Me.Text_Leitwert_L2D.Enabled = False
        Me.Text_Leitwert_L2D.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Leitwert_L2D.Location = New System.Drawing.Point(229, 69)
        Me.Text_Leitwert_L2D.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Leitwert_L2D.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Leitwert_L2D.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Leitwert_L2D.Name = "Text_Leitwert_L2D"
        Me.Text_Leitwert_L2D.Size = New System.Drawing.Size(131, 26)
        Me.Text_Leitwert_L2D.TabIndex = 1
        Me.Text_Leitwert_L2D.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label_L2D
        Me.Label_L2D.BackColor = System.Drawing.Color.Transparent
        Me.Label_L2D.Location = New System.Drawing.Point(20, 73)
        Me.Label_L2D.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_L2D.Name = "Label_L2D"
        Me.Label_L2D.Size = New System.Drawing.Size(201, 21)
        Me.Label_L2D.TabIndex = 216
        Me.Label_L2D.Text = "Leitwert L2D:"
        'Label5
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(368, 37)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(201, 21)
        Me.Label5.TabIndex = 214
        Me.Label5.Text = "[W/mK]"
        'Text_Psi_Wert
        Me.Text_Psi_Wert.DecimalPlaces = 5
        Me.Text_Psi_Wert.Enabled = False
        Me.Text_Psi_Wert.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi_Wert.Location = New System.Drawing.Point(229, 34)
        Me.Text_Psi_Wert.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Psi_Wert.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi_Wert.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi_Wert.Name = "Text_Psi_Wert"
        Me.Text_Psi_Wert.Size = New System.Drawing.Size(131, 26)
        Me.Text_Psi_Wert.TabIndex = 0
        Me.Text_Psi_Wert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label_Psi_Wert
        Me.Label_Psi_Wert.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Wert.Location = New System.Drawing.Point(20, 38)
        Me.Label_Psi_Wert.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Psi_Wert.Name = "Label_Psi_Wert"
        Me.Label_Psi_Wert.Size = New System.Drawing.Size(201, 21)
        Me.Label_Psi_Wert.TabIndex = 212
        Me.Label_Psi_Wert.Text = "Psi-Wert:"
        'UltraTabPageControl7
        Me.UltraTabPageControl7.Controls.Add(Me.Group_Psi_Wert_Auswahl)
        Me.UltraTabPageControl7.Controls.Add(Me.Group_Psi_2)
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(1290, 677)
        'Group_Psi_Wert_Auswahl
        Me.Group_Psi_Wert_Auswahl.Controls.Add(Me.Auswahl_L2D_Psi_Wert)
        Me.Group_Psi_Wert_Auswahl.Controls.Add(Me.Label_Psi_Wert_2)
        Me.Group_Psi_Wert_Auswahl.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_Psi_Wert_Auswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Psi_Wert_Auswahl.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Psi_Wert_Auswahl.Location = New System.Drawing.Point(0, 0)
        Me.Group_Psi_Wert_Auswahl.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Psi_Wert_Auswahl.Name = "Group_Psi_Wert_Auswahl"
        Me.Group_Psi_Wert_Auswahl.Size = New System.Drawing.Size(1290, 74)
        Me.Group_Psi_Wert_Auswahl.TabIndex = 3
        Me.Group_Psi_Wert_Auswahl.Text = "Auswahl Psi-Wert"
        Me.Group_Psi_Wert_Auswahl.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Auswahl_L2D_Psi_Wert
        Me.Auswahl_L2D_Psi_Wert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_L2D_Psi_Wert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_L2D_Psi_Wert.FormattingEnabled = True
        Me.Auswahl_L2D_Psi_Wert.Location = New System.Drawing.Point(229, 34)
        Me.Auswahl_L2D_Psi_Wert.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Auswahl_L2D_Psi_Wert.Name = "Auswahl_L2D_Psi_Wert"
        Me.Auswahl_L2D_Psi_Wert.Size = New System.Drawing.Size(632, 28)
        Me.Auswahl_L2D_Psi_Wert.TabIndex = 213
        'Label_Psi_Wert_2
        Me.Label_Psi_Wert_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Wert_2.Location = New System.Drawing.Point(20, 38)
        Me.Label_Psi_Wert_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Psi_Wert_2.Name = "Label_Psi_Wert_2"
        Me.Label_Psi_Wert_2.Size = New System.Drawing.Size(201, 21)
        Me.Label_Psi_Wert_2.TabIndex = 212
        Me.Label_Psi_Wert_2.Text = "Psi-Wert:"
        'Group_Psi_2
        Me.Group_Psi_2.Controls.Add(Me.ListView_L2D)
        Me.Group_Psi_2.Controls.Add(Me.MenuStrip4)
        Me.Group_Psi_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Psi_2.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Psi_2.Location = New System.Drawing.Point(0, 81)
        Me.Group_Psi_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Psi_2.Name = "Group_Psi_2"
        Me.Group_Psi_2.Size = New System.Drawing.Size(1283, 587)
        Me.Group_Psi_2.TabIndex = 2
        Me.Group_Psi_2.Text = "Psi-Werte"
        Me.Group_Psi_2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_L2D
        Me.ListView_L2D.AllowDrop = True
        Me.ListView_L2D.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_L2D.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_L2D.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        ListViewGroup2.Header = "Group 2"
        ListViewGroup2.Name = "Group2"
        ListViewGroup2.Tag = "2"
        Me.ListView_L2D.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.ListView_L2D.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_L2D.HideSelection = False
        Me.ListView_L2D.Location = New System.Drawing.Point(7, 62)
        Me.ListView_L2D.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_L2D.MultiSelect = False
        Me.ListView_L2D.Name = "ListView_L2D"
        Me.ListView_L2D.ShowGroups = False
        Me.ListView_L2D.Size = New System.Drawing.Size(1264, 515)
        Me.ListView_L2D.TabIndex = 102
        Me.ListView_L2D.UseCompatibleStateImageBehavior = False
        Me.ListView_L2D.View = System.Windows.Forms.View.Details
        'MenuStrip4
        Me.MenuStrip4.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_L2D_Neu, Me.Menu_L2D_Bearbeiten, Me.Menu_L2D_Loeschen, Me.Menu_L2D_Hochschieben, Me.Menu_L2D_Runterschieben})
        Me.MenuStrip4.Location = New System.Drawing.Point(3, 28)
        Me.MenuStrip4.Name = "MenuStrip4"
        Me.MenuStrip4.Size = New System.Drawing.Size(1277, 28)
        Me.MenuStrip4.TabIndex = 101
        Me.MenuStrip4.Text = "MenuStrip4"
        'Menu_L2D_Neu
        Me.Menu_L2D_Neu.Name = "Menu_L2D_Neu"
        Me.Menu_L2D_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_L2D_Neu.Text = "Neu"
        Me.Menu_L2D_Neu.Visible = False
        'Menu_L2D_Bearbeiten
        Me.Menu_L2D_Bearbeiten.Name = "Menu_L2D_Bearbeiten"
        Me.Menu_L2D_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_L2D_Bearbeiten.Text = "Anzeigen"
        'Menu_L2D_Loeschen
        Me.Menu_L2D_Loeschen.Name = "Menu_L2D_Loeschen"
        Me.Menu_L2D_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_L2D_Loeschen.Text = "Löschen"
        Me.Menu_L2D_Loeschen.Visible = False
        'Menu_L2D_Hochschieben
        Me.Menu_L2D_Hochschieben.Name = "Menu_L2D_Hochschieben"
        Me.Menu_L2D_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_L2D_Hochschieben.Text = "Hochschieben"
        Me.Menu_L2D_Hochschieben.Visible = False
        'Menu_L2D_Runterschieben
        Me.Menu_L2D_Runterschieben.Name = "Menu_L2D_Runterschieben"
        Me.Menu_L2D_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_L2D_Runterschieben.Text = "Runterschieben"
        Me.Menu_L2D_Runterschieben.Visible = False
        'UltraTabPageControl8
        Me.UltraTabPageControl8.Controls.Add(Me.Group_f_RSI_Berechnung)
        Me.UltraTabPageControl8.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        Me.UltraTabPageControl8.Size = New System.Drawing.Size(1290, 677)
        'Group_f_RSI_Berechnung
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Label7)
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Text_f_Rsi)
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Label_f_Rsi)
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Label9)
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Text_CriticalTemperature)
        Me.Group_f_RSI_Berechnung.Controls.Add(Me.Label_CriticalTemperature)
        Me.Group_f_RSI_Berechnung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_f_RSI_Berechnung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_f_RSI_Berechnung.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_f_RSI_Berechnung.Location = New System.Drawing.Point(0, 0)
        Me.Group_f_RSI_Berechnung.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_f_RSI_Berechnung.Name = "Group_f_RSI_Berechnung"
        Me.Group_f_RSI_Berechnung.Size = New System.Drawing.Size(1290, 677)
        Me.Group_f_RSI_Berechnung.TabIndex = 0
        Me.Group_f_RSI_Berechnung.Text = "f-RSI Berechnung"
        Me.Group_f_RSI_Berechnung.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Label7
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(443, 71)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(201, 21)
        Me.Label7.TabIndex = 223
        Me.Label7.Text = "[-]"
        'Text_f_Rsi
        Me.Text_f_Rsi.DecimalPlaces = 3
        Me.Text_f_Rsi.Enabled = False
        Me.Text_f_Rsi.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_f_Rsi.Location = New System.Drawing.Point(304, 69)
        Me.Text_f_Rsi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_f_Rsi.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_f_Rsi.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_f_Rsi.Name = "Text_f_Rsi"
        Me.Text_f_Rsi.Size = New System.Drawing.Size(131, 26)
        Me.Text_f_Rsi.TabIndex = 1
        Me.Text_f_Rsi.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label_f_Rsi
        Me.Label_f_Rsi.BackColor = System.Drawing.Color.Transparent
        Me.Label_f_Rsi.Location = New System.Drawing.Point(20, 73)
        Me.Label_f_Rsi.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_f_Rsi.Name = "Label_f_Rsi"
        Me.Label_f_Rsi.Size = New System.Drawing.Size(201, 21)
        Me.Label_f_Rsi.TabIndex = 222
        Me.Label_f_Rsi.Text = "f-RSI:"
        'Label9
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(443, 37)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(201, 21)
        Me.Label9.TabIndex = 220
        Me.Label9.Text = "[°C]"
        'Text_CriticalTemperature
        Me.Text_CriticalTemperature.DecimalPlaces = 2
        Me.Text_CriticalTemperature.Enabled = False
        Me.Text_CriticalTemperature.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_CriticalTemperature.Location = New System.Drawing.Point(304, 34)
        Me.Text_CriticalTemperature.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_CriticalTemperature.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.Text_CriticalTemperature.Name = "Text_CriticalTemperature"
        Me.Text_CriticalTemperature.Size = New System.Drawing.Size(131, 26)
        Me.Text_CriticalTemperature.TabIndex = 0
        Me.Text_CriticalTemperature.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label_CriticalTemperature
        Me.Label_CriticalTemperature.BackColor = System.Drawing.Color.Transparent
        Me.Label_CriticalTemperature.Location = New System.Drawing.Point(20, 38)
        Me.Label_CriticalTemperature.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_CriticalTemperature.Name = "Label_CriticalTemperature"
        Me.Label_CriticalTemperature.Size = New System.Drawing.Size(276, 21)
        Me.Label_CriticalTemperature.TabIndex = 219
        Me.Label_CriticalTemperature.Text = "Kritische Obeflächentemperatur:"
        'UltraTabPageControl4
        Me.UltraTabPageControl4.Controls.Add(Me.Group_UWert)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(1290, 677)
        'Group_UWert
        Me.Group_UWert.Controls.Add(Me.ListView_UWert)
        Me.Group_UWert.Controls.Add(Me.MenuStrip1)
        Me.Group_UWert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_UWert.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_UWert.Location = New System.Drawing.Point(0, 0)
        Me.Group_UWert.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_UWert.Name = "Group_UWert"
        Me.Group_UWert.Size = New System.Drawing.Size(1290, 677)
        Me.Group_UWert.TabIndex = 0
        Me.Group_UWert.Text = "ungestörte U-Werte"
        Me.Group_UWert.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_UWert
        Me.ListView_UWert.AllowDrop = True
        Me.ListView_UWert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_UWert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_UWert.FullRowSelect = True
        ListViewGroup3.Header = "Group 1"
        ListViewGroup3.Name = "Group1"
        ListViewGroup3.Tag = "1"
        ListViewGroup4.Header = "Group 2"
        ListViewGroup4.Name = "Group2"
        ListViewGroup4.Tag = "2"
        Me.ListView_UWert.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup3, ListViewGroup4})
        Me.ListView_UWert.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_UWert.HideSelection = False
        Me.ListView_UWert.Location = New System.Drawing.Point(7, 62)
        Me.ListView_UWert.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_UWert.MultiSelect = False
        Me.ListView_UWert.Name = "ListView_UWert"
        Me.ListView_UWert.ShowGroups = False
        Me.ListView_UWert.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_UWert.TabIndex = 99
        Me.ListView_UWert.UseCompatibleStateImageBehavior = False
        Me.ListView_UWert.View = System.Windows.Forms.View.Details
        'MenuStrip1
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_UWert_Neu, Me.Menu_UWert_Bearbeiten, Me.Menu_UWert_Loeschen, Me.Menu_UWert_Hochschieben, Me.Menu_UWert_Runterschieben})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1284, 28)
        Me.MenuStrip1.TabIndex = 100
        Me.MenuStrip1.Text = "MenuStrip1"
        'Menu_UWert_Neu
        Me.Menu_UWert_Neu.Name = "Menu_UWert_Neu"
        Me.Menu_UWert_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_UWert_Neu.Text = "Neu"
        Me.Menu_UWert_Neu.Visible = False
        'Menu_UWert_Bearbeiten
        Me.Menu_UWert_Bearbeiten.Name = "Menu_UWert_Bearbeiten"
        Me.Menu_UWert_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_UWert_Bearbeiten.Text = "Anzeigen"
        'Menu_UWert_Loeschen
        Me.Menu_UWert_Loeschen.Name = "Menu_UWert_Loeschen"
        Me.Menu_UWert_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_UWert_Loeschen.Text = "Löschen"
        Me.Menu_UWert_Loeschen.Visible = False
        'Menu_UWert_Hochschieben
        Me.Menu_UWert_Hochschieben.Name = "Menu_UWert_Hochschieben"
        Me.Menu_UWert_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_UWert_Hochschieben.Text = "Hochschieben"
        Me.Menu_UWert_Hochschieben.Visible = False
        'Menu_UWert_Runterschieben
        Me.Menu_UWert_Runterschieben.Name = "Menu_UWert_Runterschieben"
        Me.Menu_UWert_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_UWert_Runterschieben.Text = "Runterschieben"
        Me.Menu_UWert_Runterschieben.Visible = False
        'UltraTabPageControl2
        Me.UltraTabPageControl2.Controls.Add(Me.Group_Material)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(1290, 677)
        'Group_Material
        Me.Group_Material.Controls.Add(Me.ListView_Material)
        Me.Group_Material.Controls.Add(Me.MenuStrip2)
        Me.Group_Material.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Material.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Material.Location = New System.Drawing.Point(0, 0)
        Me.Group_Material.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Material.Name = "Group_Material"
        Me.Group_Material.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Material.TabIndex = 1
        Me.Group_Material.Text = "Material"
        Me.Group_Material.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_Material
        Me.ListView_Material.AllowDrop = True
        Me.ListView_Material.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Material.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Material.FullRowSelect = True
        ListViewGroup5.Header = "Group 1"
        ListViewGroup5.Name = "Group1"
        ListViewGroup5.Tag = "1"
        ListViewGroup6.Header = "Group 2"
        ListViewGroup6.Name = "Group2"
        ListViewGroup6.Tag = "2"
        Me.ListView_Material.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup5, ListViewGroup6})
        Me.ListView_Material.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Material.HideSelection = False
        Me.ListView_Material.Location = New System.Drawing.Point(7, 62)
        Me.ListView_Material.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Material.MultiSelect = False
        Me.ListView_Material.Name = "ListView_Material"
        Me.ListView_Material.ShowGroups = False
        Me.ListView_Material.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_Material.TabIndex = 99
        Me.ListView_Material.UseCompatibleStateImageBehavior = False
        Me.ListView_Material.View = System.Windows.Forms.View.Details
        'MenuStrip2
        Me.MenuStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Material_Neu, Me.Menu_Material_Bearbeiten, Me.Menu_Material_Loeschen, Me.Menu_Material_Hochschieben, Me.Menu_Material_Runterschieben})
        Me.MenuStrip2.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Size = New System.Drawing.Size(1284, 28)
        Me.MenuStrip2.TabIndex = 100
        Me.MenuStrip2.Text = "MenuStrip2"
        'Menu_Material_Neu
        Me.Menu_Material_Neu.Name = "Menu_Material_Neu"
        Me.Menu_Material_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_Material_Neu.Text = "Neu"
        Me.Menu_Material_Neu.Visible = False
        'Menu_Material_Bearbeiten
        Me.Menu_Material_Bearbeiten.Name = "Menu_Material_Bearbeiten"
        Me.Menu_Material_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_Material_Bearbeiten.Text = "Anzeigen"
        'Menu_Material_Loeschen
        Me.Menu_Material_Loeschen.Name = "Menu_Material_Loeschen"
        Me.Menu_Material_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_Material_Loeschen.Text = "Löschen"
        Me.Menu_Material_Loeschen.Visible = False
        'Menu_Material_Hochschieben
        Me.Menu_Material_Hochschieben.Name = "Menu_Material_Hochschieben"
        Me.Menu_Material_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_Material_Hochschieben.Text = "Hochschieben"
        Me.Menu_Material_Hochschieben.Visible = False
        'Menu_Material_Runterschieben
        Me.Menu_Material_Runterschieben.Name = "Menu_Material_Runterschieben"
        Me.Menu_Material_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_Material_Runterschieben.Text = "Runterschieben"
        Me.Menu_Material_Runterschieben.Visible = False
        'UltraTabPageControl9
        Me.UltraTabPageControl9.Controls.Add(Me.Group_Module)
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(1290, 677)
        'Group_Module
        Me.Group_Module.Controls.Add(Me.ListView_Module)
        Me.Group_Module.Controls.Add(Me.MenuStrip5)
        Me.Group_Module.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Module.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Module.Location = New System.Drawing.Point(0, 0)
        Me.Group_Module.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Module.Name = "Group_Module"
        Me.Group_Module.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Module.TabIndex = 2
        Me.Group_Module.Text = "Module"
        Me.Group_Module.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_Module
        Me.ListView_Module.AllowDrop = True
        Me.ListView_Module.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Module.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Module.FullRowSelect = True
        ListViewGroup7.Header = "Group 1"
        ListViewGroup7.Name = "Group1"
        ListViewGroup7.Tag = "1"
        ListViewGroup8.Header = "Group 2"
        ListViewGroup8.Name = "Group2"
        ListViewGroup8.Tag = "2"
        Me.ListView_Module.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup7, ListViewGroup8})
        Me.ListView_Module.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Module.HideSelection = False
        Me.ListView_Module.Location = New System.Drawing.Point(7, 62)
        Me.ListView_Module.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Module.MultiSelect = False
        Me.ListView_Module.Name = "ListView_Module"
        Me.ListView_Module.ShowGroups = False
        Me.ListView_Module.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_Module.TabIndex = 99
        Me.ListView_Module.UseCompatibleStateImageBehavior = False
        Me.ListView_Module.View = System.Windows.Forms.View.Details
        'MenuStrip5
        Me.MenuStrip5.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Module_Neu, Me.Menu_Module_Bearbeiten, Me.Menu_Module_Loeschen, Me.Menu_Module_Hochschieben, Me.Menu_Module_Runterschieben})
        Me.MenuStrip5.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip5.Name = "MenuStrip5"
        Me.MenuStrip5.Size = New System.Drawing.Size(1284, 24)
        Me.MenuStrip5.TabIndex = 100
        Me.MenuStrip5.Text = "MenuStrip5"
        'Menu_Module_Neu
        Me.Menu_Module_Neu.Name = "Menu_Module_Neu"
        Me.Menu_Module_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_Module_Neu.Text = "Neu"
        Me.Menu_Module_Neu.Visible = False
        'Menu_Module_Bearbeiten
        Me.Menu_Module_Bearbeiten.Name = "Menu_Module_Bearbeiten"
        Me.Menu_Module_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_Module_Bearbeiten.Text = "Anzeigen"
        Me.Menu_Module_Bearbeiten.Visible = False
        'Menu_Module_Loeschen
        Me.Menu_Module_Loeschen.Name = "Menu_Module_Loeschen"
        Me.Menu_Module_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_Module_Loeschen.Text = "Löschen"
        Me.Menu_Module_Loeschen.Visible = False
        'Menu_Module_Hochschieben
        Me.Menu_Module_Hochschieben.Name = "Menu_Module_Hochschieben"
        Me.Menu_Module_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_Module_Hochschieben.Text = "Hochschieben"
        Me.Menu_Module_Hochschieben.Visible = False
        'Menu_Module_Runterschieben
        Me.Menu_Module_Runterschieben.Name = "Menu_Module_Runterschieben"
        Me.Menu_Module_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_Module_Runterschieben.Text = "Runterschieben"
        Me.Menu_Module_Runterschieben.Visible = False
        'UltraTabPageControl10
        Me.UltraTabPageControl10.Controls.Add(Me.Group_Berechnungen)
        Me.UltraTabPageControl10.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        Me.UltraTabPageControl10.Size = New System.Drawing.Size(1290, 677)
        'Group_Berechnungen
        Me.Group_Berechnungen.Controls.Add(Me.ListView_Berechnungen)
        Me.Group_Berechnungen.Controls.Add(Me.MenuStrip6)
        Me.Group_Berechnungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Berechnungen.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Berechnungen.Location = New System.Drawing.Point(0, 0)
        Me.Group_Berechnungen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Berechnungen.Name = "Group_Berechnungen"
        Me.Group_Berechnungen.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Berechnungen.TabIndex = 3
        Me.Group_Berechnungen.Text = "Module"
        Me.Group_Berechnungen.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_Berechnungen
        Me.ListView_Berechnungen.AllowDrop = True
        Me.ListView_Berechnungen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Berechnungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Berechnungen.FullRowSelect = True
        ListViewGroup9.Header = "Group 1"
        ListViewGroup9.Name = "Group1"
        ListViewGroup9.Tag = "1"
        ListViewGroup10.Header = "Group 2"
        ListViewGroup10.Name = "Group2"
        ListViewGroup10.Tag = "2"
        Me.ListView_Berechnungen.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup9, ListViewGroup10})
        Me.ListView_Berechnungen.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Berechnungen.HideSelection = False
        Me.ListView_Berechnungen.Location = New System.Drawing.Point(7, 62)
        Me.ListView_Berechnungen.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Berechnungen.MultiSelect = False
        Me.ListView_Berechnungen.Name = "ListView_Berechnungen"
        Me.ListView_Berechnungen.ShowGroups = False
        Me.ListView_Berechnungen.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_Berechnungen.TabIndex = 99
        Me.ListView_Berechnungen.UseCompatibleStateImageBehavior = False
        Me.ListView_Berechnungen.View = System.Windows.Forms.View.Details
        'MenuStrip6
        Me.MenuStrip6.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Berechnungen_Neu, Me.Menu_Berechnungen_Bearbeiten, Me.Menu_Berechnungen_Loeschen, Me.Menu_Berechnungen_Hochschieben, Me.Menu_Berechnungen_Runterschieben})
        Me.MenuStrip6.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip6.Name = "MenuStrip6"
        Me.MenuStrip6.Size = New System.Drawing.Size(1284, 24)
        Me.MenuStrip6.TabIndex = 100
        Me.MenuStrip6.Text = "MenuStrip6"
        'Menu_Berechnungen_Neu
        Me.Menu_Berechnungen_Neu.Name = "Menu_Berechnungen_Neu"
        Me.Menu_Berechnungen_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_Berechnungen_Neu.Text = "Neu"
        Me.Menu_Berechnungen_Neu.Visible = False
        'Menu_Berechnungen_Bearbeiten
        Me.Menu_Berechnungen_Bearbeiten.Name = "Menu_Berechnungen_Bearbeiten"
        Me.Menu_Berechnungen_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_Berechnungen_Bearbeiten.Text = "Anzeigen"
        Me.Menu_Berechnungen_Bearbeiten.Visible = False
        'Menu_Berechnungen_Loeschen
        Me.Menu_Berechnungen_Loeschen.Name = "Menu_Berechnungen_Loeschen"
        Me.Menu_Berechnungen_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_Berechnungen_Loeschen.Text = "Löschen"
        Me.Menu_Berechnungen_Loeschen.Visible = False
        'Menu_Berechnungen_Hochschieben
        Me.Menu_Berechnungen_Hochschieben.Name = "Menu_Berechnungen_Hochschieben"
        Me.Menu_Berechnungen_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_Berechnungen_Hochschieben.Text = "Hochschieben"
        Me.Menu_Berechnungen_Hochschieben.Visible = False
        'Menu_Berechnungen_Runterschieben
        Me.Menu_Berechnungen_Runterschieben.Name = "Menu_Berechnungen_Runterschieben"
        Me.Menu_Berechnungen_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_Berechnungen_Runterschieben.Text = "Runterschieben"
        Me.Menu_Berechnungen_Runterschieben.Visible = False
        'UltraTabPageControl3
        Me.UltraTabPageControl3.Controls.Add(Me.Group_Randbedingungen)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(1290, 677)
        'Group_Randbedingungen
        Me.Group_Randbedingungen.Controls.Add(Me.ListView_Randbedingungen)
        Me.Group_Randbedingungen.Controls.Add(Me.MenuStrip3)
        Me.Group_Randbedingungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Randbedingungen.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Randbedingungen.Location = New System.Drawing.Point(0, 0)
        Me.Group_Randbedingungen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Randbedingungen.Name = "Group_Randbedingungen"
        Me.Group_Randbedingungen.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Randbedingungen.TabIndex = 1
        Me.Group_Randbedingungen.Text = "Randbedingungen"
        Me.Group_Randbedingungen.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_Randbedingungen
        Me.ListView_Randbedingungen.AllowDrop = True
        Me.ListView_Randbedingungen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Randbedingungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Randbedingungen.FullRowSelect = True
        ListViewGroup11.Header = "Group 1"
        ListViewGroup11.Name = "Group1"
        ListViewGroup11.Tag = "1"
        ListViewGroup12.Header = "Group 2"
        ListViewGroup12.Name = "Group2"
        ListViewGroup12.Tag = "2"
        Me.ListView_Randbedingungen.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup11, ListViewGroup12})
        Me.ListView_Randbedingungen.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Randbedingungen.HideSelection = False
        Me.ListView_Randbedingungen.Location = New System.Drawing.Point(7, 62)
        Me.ListView_Randbedingungen.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Randbedingungen.MultiSelect = False
        Me.ListView_Randbedingungen.Name = "ListView_Randbedingungen"
        Me.ListView_Randbedingungen.ShowGroups = False
        Me.ListView_Randbedingungen.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_Randbedingungen.TabIndex = 99
        Me.ListView_Randbedingungen.UseCompatibleStateImageBehavior = False
        Me.ListView_Randbedingungen.View = System.Windows.Forms.View.Details
        'MenuStrip3
        Me.MenuStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Randbedingungen_Neu, Me.Menu_Randbedingungen_Bearbeiten, Me.Menu_Randbedingungen_Loeschen, Me.Menu_Randbedingungen_Hochschieben, Me.Menu_Randbedingungen_Runterschieben})
        Me.MenuStrip3.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip3.Name = "MenuStrip3"
        Me.MenuStrip3.Size = New System.Drawing.Size(1284, 28)
        Me.MenuStrip3.TabIndex = 100
        Me.MenuStrip3.Text = "MenuStrip3"
        'Menu_Randbedingungen_Neu
        Me.Menu_Randbedingungen_Neu.Name = "Menu_Randbedingungen_Neu"
        Me.Menu_Randbedingungen_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_Randbedingungen_Neu.Text = "Neu"
        Me.Menu_Randbedingungen_Neu.Visible = False
        'Menu_Randbedingungen_Bearbeiten
        Me.Menu_Randbedingungen_Bearbeiten.Name = "Menu_Randbedingungen_Bearbeiten"
        Me.Menu_Randbedingungen_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_Randbedingungen_Bearbeiten.Text = "Anzeigen"
        'Menu_Randbedingungen_Loeschen
        Me.Menu_Randbedingungen_Loeschen.Name = "Menu_Randbedingungen_Loeschen"
        Me.Menu_Randbedingungen_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_Randbedingungen_Loeschen.Text = "Löschen"
        Me.Menu_Randbedingungen_Loeschen.Visible = False
        'Menu_Randbedingungen_Hochschieben
        Me.Menu_Randbedingungen_Hochschieben.Name = "Menu_Randbedingungen_Hochschieben"
        Me.Menu_Randbedingungen_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_Randbedingungen_Hochschieben.Text = "Hochschieben"
        Me.Menu_Randbedingungen_Hochschieben.Visible = False
        'Menu_Randbedingungen_Runterschieben
        Me.Menu_Randbedingungen_Runterschieben.Name = "Menu_Randbedingungen_Runterschieben"
        Me.Menu_Randbedingungen_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_Randbedingungen_Runterschieben.Text = "Runterschieben"
        Me.Menu_Randbedingungen_Runterschieben.Visible = False
        'UltraTabPageControl11
        Me.UltraTabPageControl11.Controls.Add(Me.Group_Randbedingungen2)
        Me.UltraTabPageControl11.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl11.Name = "UltraTabPageControl11"
        Me.UltraTabPageControl11.Size = New System.Drawing.Size(1290, 677)
        'Group_Randbedingungen2
        Me.Group_Randbedingungen2.Controls.Add(Me.ListView_Randbedingungen2)
        Me.Group_Randbedingungen2.Controls.Add(Me.MenuStrip7)
        Me.Group_Randbedingungen2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Randbedingungen2.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Randbedingungen2.Location = New System.Drawing.Point(0, 0)
        Me.Group_Randbedingungen2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Randbedingungen2.Name = "Group_Randbedingungen2"
        Me.Group_Randbedingungen2.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Randbedingungen2.TabIndex = 2
        Me.Group_Randbedingungen2.Text = "Randbedingungen"
        Me.Group_Randbedingungen2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'ListView_Randbedingungen2
        Me.ListView_Randbedingungen2.AllowDrop = True
        Me.ListView_Randbedingungen2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Randbedingungen2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Randbedingungen2.FullRowSelect = True
        ListViewGroup13.Header = "Group 1"
        ListViewGroup13.Name = "Group1"
        ListViewGroup13.Tag = "1"
        ListViewGroup14.Header = "Group 2"
        ListViewGroup14.Name = "Group2"
        ListViewGroup14.Tag = "2"
        Me.ListView_Randbedingungen2.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup13, ListViewGroup14})
        Me.ListView_Randbedingungen2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Randbedingungen2.HideSelection = False
        Me.ListView_Randbedingungen2.Location = New System.Drawing.Point(7, 62)
        Me.ListView_Randbedingungen2.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.ListView_Randbedingungen2.MultiSelect = False
        Me.ListView_Randbedingungen2.Name = "ListView_Randbedingungen2"
        Me.ListView_Randbedingungen2.ShowGroups = False
        Me.ListView_Randbedingungen2.Size = New System.Drawing.Size(1271, 605)
        Me.ListView_Randbedingungen2.TabIndex = 99
        Me.ListView_Randbedingungen2.UseCompatibleStateImageBehavior = False
        Me.ListView_Randbedingungen2.View = System.Windows.Forms.View.Details
        'MenuStrip7
        Me.MenuStrip7.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip7.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Randbedingungen2_Neu, Me.Menu_Randbedingungen2_Bearbeiten, Me.Menu_Randbedingungen2_Loeschen, Me.Menu_Randbedingungen2_Hochschieben, Me.Menu_Randbedingungen2_Runterschieben})
        Me.MenuStrip7.Location = New System.Drawing.Point(3, 24)
        Me.MenuStrip7.Name = "MenuStrip7"
        Me.MenuStrip7.Size = New System.Drawing.Size(1284, 28)
        Me.MenuStrip7.TabIndex = 100
        Me.MenuStrip7.Text = "MenuStrip7"
        'Menu_Randbedingungen2_Neu
        Me.Menu_Randbedingungen2_Neu.Name = "Menu_Randbedingungen2_Neu"
        Me.Menu_Randbedingungen2_Neu.Size = New System.Drawing.Size(50, 24)
        Me.Menu_Randbedingungen2_Neu.Text = "Neu"
        Me.Menu_Randbedingungen2_Neu.Visible = False
        'Menu_Randbedingungen2_Bearbeiten
        Me.Menu_Randbedingungen2_Bearbeiten.Name = "Menu_Randbedingungen2_Bearbeiten"
        Me.Menu_Randbedingungen2_Bearbeiten.Size = New System.Drawing.Size(85, 24)
        Me.Menu_Randbedingungen2_Bearbeiten.Text = "Anzeigen"
        'Menu_Randbedingungen2_Loeschen
        Me.Menu_Randbedingungen2_Loeschen.Name = "Menu_Randbedingungen2_Loeschen"
        Me.Menu_Randbedingungen2_Loeschen.Size = New System.Drawing.Size(76, 24)
        Me.Menu_Randbedingungen2_Loeschen.Text = "Löschen"
        Me.Menu_Randbedingungen2_Loeschen.Visible = False
        'Menu_Randbedingungen2_Hochschieben
        Me.Menu_Randbedingungen2_Hochschieben.Name = "Menu_Randbedingungen2_Hochschieben"
        Me.Menu_Randbedingungen2_Hochschieben.Size = New System.Drawing.Size(116, 24)
        Me.Menu_Randbedingungen2_Hochschieben.Text = "Hochschieben"
        Me.Menu_Randbedingungen2_Hochschieben.Visible = False
        'Menu_Randbedingungen2_Runterschieben
        Me.Menu_Randbedingungen2_Runterschieben.Name = "Menu_Randbedingungen2_Runterschieben"
        Me.Menu_Randbedingungen2_Runterschieben.Size = New System.Drawing.Size(124, 24)
        Me.Menu_Randbedingungen2_Runterschieben.Text = "Runterschieben"
        Me.Menu_Randbedingungen2_Runterschieben.Visible = False
        'UltraTabPageControl5
        Me.UltraTabPageControl5.Controls.Add(Me.Group_Variante)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(1290, 677)
        'Group_Variante
        Me.Group_Variante.Controls.Add(Me.Label_Ueberschrift_Varianten)
        Me.Group_Variante.Controls.Add(Me.Switch_Variante_2)
        Me.Group_Variante.Controls.Add(Me.Label_Varianten_2)
        Me.Group_Variante.Controls.Add(Me.Switch_Variante_1)
        Me.Group_Variante.Controls.Add(Me.Label_Varianten_1)
        Me.Group_Variante.Controls.Add(Me.Switch_Variante_0)
        Me.Group_Variante.Controls.Add(Me.Label_Hauptvariante)
        Me.Group_Variante.Controls.Add(Me.Switch_Variante_3)
        Me.Group_Variante.Controls.Add(Me.Label_Varianten_3)
        Me.Group_Variante.Controls.Add(Me.Switch_Variante_4)
        Me.Group_Variante.Controls.Add(Me.Label_Varianten_4)
        Me.Group_Variante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Variante.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Variante.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Variante.Location = New System.Drawing.Point(0, 0)
        Me.Group_Variante.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Variante.Name = "Group_Variante"
        Me.Group_Variante.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Variante.TabIndex = 12
        Me.Group_Variante.Text = "Beschreibung"
        Me.Group_Variante.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Label_Ueberschrift_Varianten
        Me.Label_Ueberschrift_Varianten.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ueberschrift_Varianten.Location = New System.Drawing.Point(21, 44)
        Me.Label_Ueberschrift_Varianten.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Ueberschrift_Varianten.Name = "Label_Ueberschrift_Varianten"
        Me.Label_Ueberschrift_Varianten.Size = New System.Drawing.Size(815, 55)
        Me.Label_Ueberschrift_Varianten.TabIndex = 228
        Me.Label_Ueberschrift_Varianten.Text = "Dieses Bauteil soll in der folgenden Variante berücksichtigt werden."
        'Switch_Variante_2
        Me.Switch_Variante_2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_2.Location = New System.Drawing.Point(231, 172)
        Me.Switch_Variante_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Switch_Variante_2.Name = "Switch_Variante_2"
        Me.Switch_Variante_2.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OffText = "NEIN"
        Me.Switch_Variante_2.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OnText = "JA"
        Me.Switch_Variante_2.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Switch_Variante_2.TabIndex = 2
        'Label_Varianten_2
        Me.Label_Varianten_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_2.Location = New System.Drawing.Point(21, 174)
        Me.Label_Varianten_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_2.Name = "Label_Varianten_2"
        Me.Label_Varianten_2.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_2.TabIndex = 227
        Me.Label_Varianten_2.Text = "Variante 2:"
        'Switch_Variante_1
        Me.Switch_Variante_1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_1.Location = New System.Drawing.Point(231, 138)
        Me.Switch_Variante_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Switch_Variante_1.Name = "Switch_Variante_1"
        Me.Switch_Variante_1.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OffText = "NEIN"
        Me.Switch_Variante_1.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OnText = "JA"
        Me.Switch_Variante_1.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Switch_Variante_1.TabIndex = 1
        'Label_Varianten_1
        Me.Label_Varianten_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_1.Location = New System.Drawing.Point(21, 139)
        Me.Label_Varianten_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_1.Name = "Label_Varianten_1"
        Me.Label_Varianten_1.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_1.TabIndex = 225
        Me.Label_Varianten_1.Text = "Variante 1:"
        'Switch_Variante_0
        Me.Switch_Variante_0.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_0.Location = New System.Drawing.Point(231, 103)
        Me.Switch_Variante_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Switch_Variante_0.Name = "Switch_Variante_0"
        Me.Switch_Variante_0.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OffText = "NEIN"
        Me.Switch_Variante_0.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OnText = "JA"
        Me.Switch_Variante_0.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_0.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Switch_Variante_0.TabIndex = 0
        'Label_Hauptvariante
        Me.Label_Hauptvariante.BackColor = System.Drawing.Color.Transparent
        Me.Label_Hauptvariante.Location = New System.Drawing.Point(21, 105)
        Me.Label_Hauptvariante.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Hauptvariante.Name = "Label_Hauptvariante"
        Me.Label_Hauptvariante.Size = New System.Drawing.Size(201, 21)
        Me.Label_Hauptvariante.TabIndex = 223
        Me.Label_Hauptvariante.Text = "Hauptvariante:"
        'Switch_Variante_3
        Me.Switch_Variante_3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_3.Location = New System.Drawing.Point(231, 207)
        Me.Switch_Variante_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Switch_Variante_3.Name = "Switch_Variante_3"
        Me.Switch_Variante_3.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OffText = "NEIN"
        Me.Switch_Variante_3.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OnText = "JA"
        Me.Switch_Variante_3.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Switch_Variante_3.TabIndex = 3
        'Label_Varianten_3
        Me.Label_Varianten_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_3.Location = New System.Drawing.Point(21, 208)
        Me.Label_Varianten_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_3.Name = "Label_Varianten_3"
        Me.Label_Varianten_3.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_3.TabIndex = 221
        Me.Label_Varianten_3.Text = "Variante 3:"
        'Switch_Variante_4
        Me.Switch_Variante_4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_4.Location = New System.Drawing.Point(231, 241)
        Me.Switch_Variante_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Switch_Variante_4.Name = "Switch_Variante_4"
        Me.Switch_Variante_4.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OffText = "NEIN"
        Me.Switch_Variante_4.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OnText = "JA"
        Me.Switch_Variante_4.Size = New System.Drawing.Size(105, 27)
        Me.Switch_Variante_4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Switch_Variante_4.TabIndex = 4
        'Label_Varianten_4
        Me.Label_Varianten_4.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_4.Location = New System.Drawing.Point(21, 242)
        Me.Label_Varianten_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Varianten_4.Name = "Label_Varianten_4"
        Me.Label_Varianten_4.Size = New System.Drawing.Size(201, 21)
        Me.Label_Varianten_4.TabIndex = 219
        Me.Label_Varianten_4.Text = "Variante 4:"
        'UltraTabPageControl12
        Me.UltraTabPageControl12.Controls.Add(Me.Group_Datei)
        Me.UltraTabPageControl12.Location = New System.Drawing.Point(-13333, -12308)
        Me.UltraTabPageControl12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabPageControl12.Name = "UltraTabPageControl12"
        Me.UltraTabPageControl12.Size = New System.Drawing.Size(1290, 677)
        'Group_Datei
        Me.Group_Datei.Controls.Add(Me.Text_Datei_Status)
        Me.Group_Datei.Controls.Add(Me.Button_Neu_Laden)
        Me.Group_Datei.Controls.Add(Me.Text_Datei_Datum)
        Me.Group_Datei.Controls.Add(Me.Label_Datei_Datum)
        Me.Group_Datei.Controls.Add(Me.Label_Datei_Name)
        Me.Group_Datei.Controls.Add(Me.Text_Datei_Name)
        Me.Group_Datei.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Datei.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Datei.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Datei.Location = New System.Drawing.Point(0, 0)
        Me.Group_Datei.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Datei.Name = "Group_Datei"
        Me.Group_Datei.Size = New System.Drawing.Size(1290, 677)
        Me.Group_Datei.TabIndex = 13
        Me.Group_Datei.Text = "Datei"
        Me.Group_Datei.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        'Text_Datei_Status
        Me.Text_Datei_Status.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Datei_Status.Enabled = False
        Me.Text_Datei_Status.Location = New System.Drawing.Point(229, 110)
        Me.Text_Datei_Status.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Datei_Status.Name = "Text_Datei_Status"
        Me.Text_Datei_Status.Size = New System.Drawing.Size(1004, 26)
        Me.Text_Datei_Status.TabIndex = 196
        'Button_Neu_Laden
        Me.Button_Neu_Laden.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Neu_Laden.Location = New System.Drawing.Point(236, 142)
        Me.Button_Neu_Laden.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button_Neu_Laden.Name = "Button_Neu_Laden"
        Me.Button_Neu_Laden.Size = New System.Drawing.Size(243, 43)
        Me.Button_Neu_Laden.TabIndex = 195
        Me.Button_Neu_Laden.Text = "Neu Laden"
        Me.Button_Neu_Laden.UseVisualStyleBackColor = True
        'Text_Datei_Datum
        Me.Text_Datei_Datum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Datei_Datum.Enabled = False
        Me.Text_Datei_Datum.Location = New System.Drawing.Point(229, 70)
        Me.Text_Datei_Datum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Datei_Datum.Name = "Text_Datei_Datum"
        Me.Text_Datei_Datum.Size = New System.Drawing.Size(1004, 26)
        Me.Text_Datei_Datum.TabIndex = 194
        'Label_Datei_Datum
        Me.Label_Datei_Datum.BackColor = System.Drawing.Color.Transparent
        Me.Label_Datei_Datum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Datei_Datum.Location = New System.Drawing.Point(20, 75)
        Me.Label_Datei_Datum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Datei_Datum.Name = "Label_Datei_Datum"
        Me.Label_Datei_Datum.Size = New System.Drawing.Size(197, 20)
        Me.Label_Datei_Datum.TabIndex = 193
        Me.Label_Datei_Datum.Text = "Datum"
        Me.Label_Datei_Datum.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'Label_Datei_Name
        Me.Label_Datei_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Datei_Name.Location = New System.Drawing.Point(20, 38)
        Me.Label_Datei_Name.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Datei_Name.Name = "Label_Datei_Name"
        Me.Label_Datei_Name.Size = New System.Drawing.Size(201, 21)
        Me.Label_Datei_Name.TabIndex = 192
        Me.Label_Datei_Name.Text = "Name:"
        'Text_Datei_Name
        Me.Text_Datei_Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Datei_Name.Enabled = False
        Me.Text_Datei_Name.Location = New System.Drawing.Point(229, 34)
        Me.Text_Datei_Name.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Text_Datei_Name.Name = "Text_Datei_Name"
        Me.Text_Datei_Name.Size = New System.Drawing.Size(1004, 26)
        Me.Text_Datei_Name.TabIndex = 190
        'Button_Speichern
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(1187, 15)
        Me.Button_Speichern.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(141, 43)
        Me.Button_Speichern.TabIndex = 6
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        'TabControl
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl4)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl2)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl3)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl6)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl7)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl8)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl5)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl9)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl10)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl11)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl12)
        Me.TabControl.Location = New System.Drawing.Point(16, 65)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(1312, 721)
        Me.TabControl.TabIndex = 8
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "allgemein"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Allgemein"
        UltraTab2.Key = "Psi-1"
        UltraTab2.TabPage = Me.UltraTabPageControl6
        UltraTab2.Text = "Psi-Wert (<=2 Randbed.)"
        UltraTab2.Visible = False
        UltraTab3.Key = "Psi-2"
        UltraTab3.TabPage = Me.UltraTabPageControl7
        UltraTab3.Text = "Psi-Wert (>2 Randbed.)"
        UltraTab3.Visible = False
        UltraTab4.Key = "fRSI"
        UltraTab4.TabPage = Me.UltraTabPageControl8
        UltraTab4.Text = "f-RSI Berechnung"
        UltraTab4.Visible = False
        UltraTab5.Key = "uwert"
        UltraTab5.TabPage = Me.UltraTabPageControl4
        UltraTab5.Text = "ungestörte U-Werte"
        UltraTab6.Key = "material"
        UltraTab6.TabPage = Me.UltraTabPageControl2
        UltraTab6.Text = "Material"
        UltraTab7.Key = "module"
        UltraTab7.TabPage = Me.UltraTabPageControl9
        UltraTab7.Text = "Bauelemente"
        UltraTab8.Key = "CalcTable"
        UltraTab8.TabPage = Me.UltraTabPageControl10
        UltraTab8.Text = "Berechnung"
        UltraTab9.Key = "randbedingungen"
        UltraTab9.TabPage = Me.UltraTabPageControl3
        UltraTab9.Text = "Randb. (Eingabe)"
        UltraTab10.Key = "randbedingungen2"
        UltraTab10.TabPage = Me.UltraTabPageControl11
        UltraTab10.Text = "Randb. (Auswertung)"
        UltraTab11.Key = "varianten"
        UltraTab11.TabPage = Me.UltraTabPageControl5
        UltraTab11.Text = "Variante"
        UltraTab12.Key = "datei"
        UltraTab12.TabPage = Me.UltraTabPageControl12
        UltraTab12.Text = "Datei"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        'UltraTabSharedControlsPage1
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(1290, 677)
        'Hinweistext_Datei_Status
        Me.Hinweistext_Datei_Status.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Hinweistext_Datei_Status.BackColor = System.Drawing.Color.Red
        Me.Hinweistext_Datei_Status.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hinweistext_Datei_Status.ForeColor = System.Drawing.Color.White
        Me.Hinweistext_Datei_Status.Location = New System.Drawing.Point(31, 799)
        Me.Hinweistext_Datei_Status.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Hinweistext_Datei_Status.Name = "Hinweistext_Datei_Status"
        Me.Hinweistext_Datei_Status.Size = New System.Drawing.Size(1281, 26)
        Me.Hinweistext_Datei_Status.TabIndex = 197
        Me.Hinweistext_Datei_Status.Text = "xx"
        Me.Hinweistext_Datei_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Hinweistext_Datei_Status.Visible = False
        'Form_Waermebruecke_Detail
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1344, 838)
        Me.Controls.Add(Me.Hinweistext_Datei_Status)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_Bauelemente_Detail"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Kategorie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Kategorie.ResumeLayout(False)
        Me.Group_Kategorie.PerformLayout()
        CType(Me.Group_Bauteillaenge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Bauteillaenge.ResumeLayout(False)
        Me.Group_Bauteillaenge.PerformLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Psi_Manuell, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        Me.UltraTabPageControl6.ResumeLayout(False)
        CType(Me.Group_Psi_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Psi_1.ResumeLayout(False)
        CType(Me.Text_Leitwert_L2D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Psi_Wert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl7.ResumeLayout(False)
        CType(Me.Group_Psi_Wert_Auswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Psi_Wert_Auswahl.ResumeLayout(False)
        CType(Me.Group_Psi_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Psi_2.ResumeLayout(False)
        Me.Group_Psi_2.PerformLayout()
        Me.MenuStrip4.ResumeLayout(False)
        Me.MenuStrip4.PerformLayout()
        Me.UltraTabPageControl8.ResumeLayout(False)
        CType(Me.Group_f_RSI_Berechnung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_f_RSI_Berechnung.ResumeLayout(False)
        CType(Me.Text_f_Rsi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_CriticalTemperature, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        CType(Me.Group_UWert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_UWert.ResumeLayout(False)
        Me.Group_UWert.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.Group_Material, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Material.ResumeLayout(False)
        Me.Group_Material.PerformLayout()
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.UltraTabPageControl9.ResumeLayout(False)
        CType(Me.Group_Module, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Module.ResumeLayout(False)
        Me.Group_Module.PerformLayout()
        Me.MenuStrip5.ResumeLayout(False)
        Me.MenuStrip5.PerformLayout()
        Me.UltraTabPageControl10.ResumeLayout(False)
        CType(Me.Group_Berechnungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Berechnungen.ResumeLayout(False)
        Me.Group_Berechnungen.PerformLayout()
        Me.MenuStrip6.ResumeLayout(False)
        Me.MenuStrip6.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.Group_Randbedingungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Randbedingungen.ResumeLayout(False)
        Me.Group_Randbedingungen.PerformLayout()
        Me.MenuStrip3.ResumeLayout(False)
        Me.MenuStrip3.PerformLayout()
        Me.UltraTabPageControl11.ResumeLayout(False)
        CType(Me.Group_Randbedingungen2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Randbedingungen2.ResumeLayout(False)
        Me.Group_Randbedingungen2.PerformLayout()
        Me.MenuStrip7.ResumeLayout(False)
        Me.MenuStrip7.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        CType(Me.Group_Variante, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Variante.ResumeLayout(False)
        Me.UltraTabPageControl12.ResumeLayout(False)
        CType(Me.Group_Datei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Datei.ResumeLayout(False)
        Me.Group_Datei.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
