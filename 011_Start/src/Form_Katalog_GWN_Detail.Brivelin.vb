' Defines the layout of a detail editor window. `InitializeComponent` creates each control,
' suspends layout, sets each control's properties, nests it in its container and then resumes
' layout. The window has three tabs: general data, detail selection and variant switches. An OK
' button and a hidden label and read-only box sit outside the tabs, directly on the window.
' `Dispose` frees the component container, which owns `Timer1`, before the base form releases its
' window and child controls.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Katalog_GWN_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base disposal run even if disposing the container throws.
        Try
            ' `disposing` is False when called from the finalizer, and managed objects must not be
            ' touched then. `components` stays Nothing if `InitializeComponent` never ran.
            If disposing AndAlso components IsNot Nothing Then
                ' `Timer1` was created with this container, so it is disposed here.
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
        Dim ListViewItem108 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"1", "Textzeile 1", "100", "0,300"}, -1)
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Combo_Gleichwertigkeit = New System.Windows.Forms.ComboBox()
        Me.Label_Gleichwertigkeit = New System.Windows.Forms.Label()
        Me.Group_Bauteillaenge = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Einheit_Laenge = New System.Windows.Forms.Label()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Abschnitt_3 = New System.Windows.Forms.TextBox()
        Me.Text_Abschnitt_1 = New System.Windows.Forms.TextBox()
        Me.Text_Abschnitt_2 = New System.Windows.Forms.TextBox()
        Me.Label_Abschnitt = New System.Windows.Forms.Label()
        Me.Text_Abschnitt_0 = New System.Windows.Forms.TextBox()
        Me.Label_Beiblatt_2 = New System.Windows.Forms.Label()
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
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Detail = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Text_Ausfuehrung = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Symbol_1 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Symbol_3 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Symbol_2 = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.HTMLKatalogwerte = New WebBrowser()
        Me.UltraPictureBox4 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.ListView_Konstruktion = New System.Windows.Forms.ListView()
        Me.Nr = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Bezeichnung = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Lambda = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Datenbanklabel_3 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_1 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_2 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_0 = New System.Windows.Forms.Label()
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
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label_Bild_BB2 = New System.Windows.Forms.Label()
        Me.Text_Bild_BB2 = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.Group_Bauteillaenge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Bauteillaenge.SuspendLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.Group_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Detail.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        CType(Me.Group_Variante, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Variante.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Bauteillaenge)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(963, 651)
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGroupBox1.Controls.Add(Me.Combo_Gleichwertigkeit)
        Me.UltraGroupBox1.Controls.Add(Me.Label_Gleichwertigkeit)
        Me.UltraGroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopLeft
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 451)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(960, 68)
        Me.UltraGroupBox1.TabIndex = 10
        Me.UltraGroupBox1.Text = "Gleichwertigkeit"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010
        '
        'Combo_Gleichwertigkeit
        '
        Me.Combo_Gleichwertigkeit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Gleichwertigkeit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Gleichwertigkeit.FormattingEnabled = True
        Me.Combo_Gleichwertigkeit.Location = New System.Drawing.Point(317, 32)
        Me.Combo_Gleichwertigkeit.Name = "Combo_Gleichwertigkeit"
        Me.Combo_Gleichwertigkeit.Size = New System.Drawing.Size(624, 24)
        Me.Combo_Gleichwertigkeit.TabIndex = 0
        '
        'Label_Gleichwertigkeit
        '
        Me.Label_Gleichwertigkeit.BackColor = System.Drawing.Color.Transparent
        Me.Label_Gleichwertigkeit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Gleichwertigkeit.Location = New System.Drawing.Point(15, 32)
        Me.Label_Gleichwertigkeit.Name = "Label_Gleichwertigkeit"
        Me.Label_Gleichwertigkeit.Size = New System.Drawing.Size(236, 20)
        Me.Label_Gleichwertigkeit.TabIndex = 191
        Me.Label_Gleichwertigkeit.Text = "Gleichwertigkeit erfolgte..."
        Me.Label_Gleichwertigkeit.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Group_Bauteillaenge
        '
        Me.Group_Bauteillaenge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Bauteillaenge.Controls.Add(Me.Label_Formel)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Laenge)
        Me.Group_Bauteillaenge.Controls.Add(Me.Label_Laenge)
        Me.Group_Bauteillaenge.Controls.Add(Me.Text_Formel)
        Me.Group_Bauteillaenge.Controls.Add(Me.Einheit_Laenge)
        Me.Group_Bauteillaenge.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Bauteillaenge.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopLeft
        Me.Group_Bauteillaenge.Location = New System.Drawing.Point(0, 525)
        Me.Group_Bauteillaenge.Name = "Group_Bauteillaenge"
        Me.Group_Bauteillaenge.Size = New System.Drawing.Size(960, 126)
        Me.Group_Bauteillaenge.TabIndex = 9
        Me.Group_Bauteillaenge.Text = "Bauteillänge"
        Me.Group_Bauteillaenge.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010
        '
        'Label_Formel
        '
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(319, 24)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(151, 17)
        Me.Label_Formel.TabIndex = 222
        Me.Label_Formel.Text = "Formel:"
        '
        'Text_Formel_Werte
        '
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(317, 76)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(624, 23)
        Me.Text_Formel_Werte.TabIndex = 2
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        '
        'Text_Laenge
        '
        Me.Text_Laenge.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Laenge.DecimalPlaces = 2
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Location = New System.Drawing.Point(169, 48)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(98, 23)
        Me.Text_Laenge.TabIndex = 0
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Laenge
        '
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(15, 50)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(151, 17)
        Me.Label_Laenge.TabIndex = 207
        Me.Label_Laenge.Text = "Länge:"
        '
        'Text_Formel
        '
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(317, 47)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(624, 23)
        Me.Text_Formel.TabIndex = 1
        '
        'Einheit_Laenge
        '
        Me.Einheit_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Laenge.Location = New System.Drawing.Point(273, 50)
        Me.Einheit_Laenge.Name = "Einheit_Laenge"
        Me.Einheit_Laenge.Size = New System.Drawing.Size(43, 17)
        Me.Einheit_Laenge.TabIndex = 208
        Me.Einheit_Laenge.Text = "[m]"
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.Text_Abschnitt_3)
        Me.Group_Allgemein.Controls.Add(Me.Text_Abschnitt_1)
        Me.Group_Allgemein.Controls.Add(Me.Text_Abschnitt_2)
        Me.Group_Allgemein.Controls.Add(Me.Label_Abschnitt)
        Me.Group_Allgemein.Controls.Add(Me.Text_Abschnitt_0)
        Me.Group_Allgemein.Controls.Add(Me.Label_Beiblatt_2)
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
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopLeft
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(960, 445)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Allgemein"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010
        '
        'Text_Abschnitt_3
        '
        Me.Text_Abschnitt_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Abschnitt_3.Location = New System.Drawing.Point(257, 260)
        Me.Text_Abschnitt_3.Name = "Text_Abschnitt_3"
        Me.Text_Abschnitt_3.Size = New System.Drawing.Size(683, 23)
        Me.Text_Abschnitt_3.TabIndex = 8
        '
        'Text_Abschnitt_1
        '
        Me.Text_Abschnitt_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Abschnitt_1.Location = New System.Drawing.Point(257, 202)
        Me.Text_Abschnitt_1.Name = "Text_Abschnitt_1"
        Me.Text_Abschnitt_1.Size = New System.Drawing.Size(684, 23)
        Me.Text_Abschnitt_1.TabIndex = 6
        '
        'Text_Abschnitt_2
        '
        Me.Text_Abschnitt_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Abschnitt_2.Location = New System.Drawing.Point(257, 231)
        Me.Text_Abschnitt_2.Name = "Text_Abschnitt_2"
        Me.Text_Abschnitt_2.Size = New System.Drawing.Size(683, 23)
        Me.Text_Abschnitt_2.TabIndex = 7
        '
        'Label_Abschnitt
        '
        Me.Label_Abschnitt.BackColor = System.Drawing.Color.Transparent
        Me.Label_Abschnitt.Location = New System.Drawing.Point(15, 205)
        Me.Label_Abschnitt.Name = "Label_Abschnitt"
        Me.Label_Abschnitt.Size = New System.Drawing.Size(151, 17)
        Me.Label_Abschnitt.TabIndex = 223
        Me.Label_Abschnitt.Text = "Abschnitt:"
        '
        'Text_Abschnitt_0
        '
        Me.Text_Abschnitt_0.Location = New System.Drawing.Point(172, 202)
        Me.Text_Abschnitt_0.Name = "Text_Abschnitt_0"
        Me.Text_Abschnitt_0.Size = New System.Drawing.Size(79, 23)
        Me.Text_Abschnitt_0.TabIndex = 5
        Me.Text_Abschnitt_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Beiblatt_2
        '
        Me.Label_Beiblatt_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Beiblatt_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Beiblatt_2.Location = New System.Drawing.Point(15, 176)
        Me.Label_Beiblatt_2.Name = "Label_Beiblatt_2"
        Me.Label_Beiblatt_2.Size = New System.Drawing.Size(151, 17)
        Me.Label_Beiblatt_2.TabIndex = 221
        Me.Label_Beiblatt_2.Text = "DIN 4108 Beiblatt 2:"
        '
        'PDFSymbol
        '
        Me.PDFSymbol.BackColor = System.Drawing.Color.White
        Me.PDFSymbol.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PDFSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFSymbol.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PDFSymbol.ForeColor = System.Drawing.Color.Red
        Me.PDFSymbol.Location = New System.Drawing.Point(88, 347)
        Me.PDFSymbol.Name = "PDFSymbol"
        Me.PDFSymbol.Size = New System.Drawing.Size(75, 81)
        Me.PDFSymbol.Symbol = ChrW(&HF1C1)
        Me.PDFSymbol.TabIndex = 212
        Me.PDFSymbol.Text = "PDF öffnen"
        Me.PDFSymbol.Visible = False
        '
        'Label_Aktiv
        '
        Me.Label_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Aktiv.Location = New System.Drawing.Point(15, 88)
        Me.Label_Aktiv.Name = "Label_Aktiv"
        Me.Label_Aktiv.Size = New System.Drawing.Size(151, 17)
        Me.Label_Aktiv.TabIndex = 219
        Me.Label_Aktiv.Text = "Aktiv:"
        '
        'Check_Aktiv
        '
        '
        '
        '
        Me.Check_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Aktiv.Location = New System.Drawing.Point(172, 87)
        Me.Check_Aktiv.Name = "Check_Aktiv"
        Me.Check_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OffText = "NEIN"
        Me.Check_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OnText = "JA"
        Me.Check_Aktiv.Size = New System.Drawing.Size(79, 22)
        Me.Check_Aktiv.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Check_Aktiv.TabIndex = 2
        '
        'Text_Bemerkung_4
        '
        Me.Text_Bemerkung_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(172, 405)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(768, 23)
        Me.Text_Bemerkung_4.TabIndex = 12
        '
        'Text_Bemerkung_3
        '
        Me.Text_Bemerkung_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(172, 376)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(768, 23)
        Me.Text_Bemerkung_3.TabIndex = 11
        '
        'Text_Bemerkung_2
        '
        Me.Text_Bemerkung_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(172, 347)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(768, 23)
        Me.Text_Bemerkung_2.TabIndex = 10
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(15, 321)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bemerkung.TabIndex = 196
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Text_Bemerkung_1
        '
        Me.Text_Bemerkung_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(172, 318)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(768, 23)
        Me.Text_Bemerkung_1.TabIndex = 9
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(15, 147)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Positionsbezeichnung.TabIndex = 194
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Positionsbezeichnung
        '
        Me.Text_Positionsbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(172, 144)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(768, 23)
        Me.Text_Positionsbezeichnung.TabIndex = 4
        '
        'Label_Position
        '
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(15, 118)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(151, 17)
        Me.Label_Position.TabIndex = 192
        Me.Label_Position.Text = "Position:"
        '
        'Text_Position
        '
        Me.Text_Position.Location = New System.Drawing.Point(172, 115)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.ReadOnly = True
        Me.Text_Position.Size = New System.Drawing.Size(144, 23)
        Me.Text_Position.TabIndex = 3
        '
        'Combo_Berechnungsart
        '
        Me.Combo_Berechnungsart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Berechnungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Berechnungsart.Enabled = False
        Me.Combo_Berechnungsart.FormattingEnabled = True
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(172, 57)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(772, 24)
        Me.Combo_Berechnungsart.TabIndex = 1
        '
        'Label_Berechnungsart
        '
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(15, 61)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(148, 16)
        Me.Label_Berechnungsart.TabIndex = 189
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(15, 31)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(151, 17)
        Me.Label_Name.TabIndex = 4
        Me.Label_Name.Text = "Name:"
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(172, 28)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(772, 23)
        Me.Text_Bezeichnung.TabIndex = 0
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Group_Detail)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(963, 651)
        '
        'Group_Detail
        '
        Me.Group_Detail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Detail.Controls.Add(Me.Panel2)
        Me.Group_Detail.Controls.Add(Me.Panel4)
        Me.Group_Detail.Controls.Add(Me.HTMLKatalogwerte)
        Me.Group_Detail.Controls.Add(Me.UltraPictureBox4)
        Me.Group_Detail.Controls.Add(Me.ListView_Konstruktion)
        Me.Group_Detail.Controls.Add(Me.UltraPictureBox3)
        Me.Group_Detail.Controls.Add(Me.UltraPictureBox2)
        Me.Group_Detail.Controls.Add(Me.UltraPictureBox1)
        Me.Group_Detail.Controls.Add(Me.Panel1)
        Me.Group_Detail.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Detail.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopLeft
        Me.Group_Detail.Location = New System.Drawing.Point(0, 3)
        Me.Group_Detail.Name = "Group_Detail"
        Me.Group_Detail.Size = New System.Drawing.Size(963, 648)
        Me.Group_Detail.TabIndex = 10
        Me.Group_Detail.Text = "Auswahl Detail"
        Me.Group_Detail.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Text_Ausfuehrung)
        Me.Panel2.Location = New System.Drawing.Point(6, 502)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(519, 134)
        Me.Panel2.TabIndex = 237
        '
        'Text_Ausfuehrung
        '
        Me.Text_Ausfuehrung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text_Ausfuehrung.Location = New System.Drawing.Point(3, 3)
        Me.Text_Ausfuehrung.Multiline = True
        Me.Text_Ausfuehrung.Name = "Text_Ausfuehrung"
        Me.Text_Ausfuehrung.Size = New System.Drawing.Size(509, 124)
        Me.Text_Ausfuehrung.TabIndex = 0
        Me.Text_Ausfuehrung.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.Symbol_1)
        Me.Panel4.Controls.Add(Me.Symbol_3)
        Me.Panel4.Controls.Add(Me.Symbol_2)
        Me.Panel4.Location = New System.Drawing.Point(6, 96)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(113, 400)
        Me.Panel4.TabIndex = 236
        '
        'Symbol_1
        '
        Me.Symbol_1.BackColor = System.Drawing.Color.White
        Me.Symbol_1.BackgroundImage = My.Resources.Resources.Icon_Konstruktion
        Me.Symbol_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Symbol_1.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_1.ForeColor = System.Drawing.Color.Red
        Me.Symbol_1.Location = New System.Drawing.Point(3, 3)
        Me.Symbol_1.Name = "Symbol_1"
        Me.Symbol_1.Size = New System.Drawing.Size(103, 103)
        Me.Symbol_1.Symbol = ""
        Me.Symbol_1.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_1.TabIndex = 225
        Me.Symbol_1.Text = "Konstruktion"
        '
        'Symbol_3
        '
        Me.Symbol_3.BackColor = System.Drawing.Color.White
        Me.Symbol_3.BackgroundImage = My.Resources.Resources.Icon_frsi
        Me.Symbol_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Symbol_3.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_3.ForeColor = System.Drawing.Color.Red
        Me.Symbol_3.Location = New System.Drawing.Point(3, 241)
        Me.Symbol_3.Name = "Symbol_3"
        Me.Symbol_3.Size = New System.Drawing.Size(103, 104)
        Me.Symbol_3.Symbol = ""
        Me.Symbol_3.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_3.TabIndex = 227
        Me.Symbol_3.Text = "fRSI"
        '
        'Symbol_2
        '
        Me.Symbol_2.BackColor = System.Drawing.Color.White
        Me.Symbol_2.BackgroundImage = My.Resources.Resources.Icon_Isothermen
        Me.Symbol_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Symbol_2.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Symbol_2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Symbol_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Symbol_2.ForeColor = System.Drawing.Color.Red
        Me.Symbol_2.Location = New System.Drawing.Point(3, 122)
        Me.Symbol_2.Name = "Symbol_2"
        Me.Symbol_2.Size = New System.Drawing.Size(103, 104)
        Me.Symbol_2.Symbol = ""
        Me.Symbol_2.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.Symbol_2.TabIndex = 226
        Me.Symbol_2.Text = "Isothermen"
        '
        'HTMLKatalogwerte
        '
        Me.HTMLKatalogwerte.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HTMLKatalogwerte.Location = New System.Drawing.Point(533, 266)
        Me.HTMLKatalogwerte.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.HTMLKatalogwerte.MinimumSize = New System.Drawing.Size(30, 31)
        Me.HTMLKatalogwerte.Name = "HTMLKatalogwerte"
        Me.HTMLKatalogwerte.ScrollBarsEnabled = False
        Me.HTMLKatalogwerte.Size = New System.Drawing.Size(423, 370)
        Me.HTMLKatalogwerte.TabIndex = 235
        '
        'UltraPictureBox4
        '
        Me.UltraPictureBox4.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox4.BorderStyle = Infragistics.Win.UIElementBorderStyle.RoundedSolid
        Me.UltraPictureBox4.Location = New System.Drawing.Point(125, 96)
        Me.UltraPictureBox4.Name = "UltraPictureBox4"
        Me.UltraPictureBox4.Size = New System.Drawing.Size(400, 400)
        Me.UltraPictureBox4.TabIndex = 7
        Me.UltraPictureBox4.Visible = False
        '
        'ListView_Konstruktion
        '
        Me.ListView_Konstruktion.AllowDrop = True
        Me.ListView_Konstruktion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Konstruktion.BackColor = System.Drawing.Color.White
        Me.ListView_Konstruktion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Nr, Me.Bezeichnung, Me.Lambda})
        Me.ListView_Konstruktion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Konstruktion.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        Me.ListView_Konstruktion.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        Me.ListView_Konstruktion.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Konstruktion.HideSelection = False
        Me.ListView_Konstruktion.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem108})
        Me.ListView_Konstruktion.Location = New System.Drawing.Point(533, 27)
        Me.ListView_Konstruktion.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView_Konstruktion.MultiSelect = False
        Me.ListView_Konstruktion.Name = "ListView_Konstruktion"
        Me.ListView_Konstruktion.ShowGroups = False
        Me.ListView_Konstruktion.Size = New System.Drawing.Size(423, 229)
        Me.ListView_Konstruktion.TabIndex = 234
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
        'Lambda
        '
        Me.Lambda.Text = "Baustoff"
        Me.Lambda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Lambda.Width = 80
        '
        'UltraPictureBox3
        '
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox3.BorderStyle = Infragistics.Win.UIElementBorderStyle.RoundedSolid
        Me.UltraPictureBox3.Location = New System.Drawing.Point(125, 96)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.UltraPictureBox3.Size = New System.Drawing.Size(400, 400)
        Me.UltraPictureBox3.TabIndex = 6
        Me.UltraPictureBox3.Visible = False
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox2.BorderStyle = Infragistics.Win.UIElementBorderStyle.RoundedSolid
        Me.UltraPictureBox2.Location = New System.Drawing.Point(125, 96)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Size = New System.Drawing.Size(400, 400)
        Me.UltraPictureBox2.TabIndex = 5
        Me.UltraPictureBox2.Visible = False
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.BorderStyle = Infragistics.Win.UIElementBorderStyle.RoundedSolid
        Me.UltraPictureBox1.Location = New System.Drawing.Point(125, 96)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(400, 400)
        Me.UltraPictureBox1.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Datenbanklabel_3)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_1)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_2)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_0)
        Me.Panel1.Location = New System.Drawing.Point(6, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(519, 63)
        Me.Panel1.TabIndex = 214
        '
        'Datenbanklabel_3
        '
        Me.Datenbanklabel_3.AutoSize = True
        Me.Datenbanklabel_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_3.Location = New System.Drawing.Point(86, 33)
        Me.Datenbanklabel_3.Name = "Datenbanklabel_3"
        Me.Datenbanklabel_3.Size = New System.Drawing.Size(226, 16)
        Me.Datenbanklabel_3.TabIndex = 109
        Me.Datenbanklabel_3.Text = "Bild 2 - monolithisches Mauerwerk"
        '
        'Datenbanklabel_1
        '
        Me.Datenbanklabel_1.AutoSize = True
        Me.Datenbanklabel_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_1.Location = New System.Drawing.Point(86, 8)
        Me.Datenbanklabel_1.Name = "Datenbanklabel_1"
        Me.Datenbanklabel_1.Size = New System.Drawing.Size(127, 16)
        Me.Datenbanklabel_1.TabIndex = 108
        Me.Datenbanklabel_1.Text = "Bodenplatte/Keller"
        '
        'Datenbanklabel_2
        '
        Me.Datenbanklabel_2.AutoSize = True
        Me.Datenbanklabel_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_2.Location = New System.Drawing.Point(19, 33)
        Me.Datenbanklabel_2.Name = "Datenbanklabel_2"
        Me.Datenbanklabel_2.Size = New System.Drawing.Size(41, 16)
        Me.Datenbanklabel_2.TabIndex = 107
        Me.Datenbanklabel_2.Text = "1-M-2"
        '
        'Datenbanklabel_0
        '
        Me.Datenbanklabel_0.AutoSize = True
        Me.Datenbanklabel_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_0.Location = New System.Drawing.Point(19, 8)
        Me.Datenbanklabel_0.Name = "Datenbanklabel_0"
        Me.Datenbanklabel_0.Size = New System.Drawing.Size(15, 16)
        Me.Datenbanklabel_0.TabIndex = 106
        Me.Datenbanklabel_0.Text = "1"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.Group_Variante)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(963, 651)
        '
        'Group_Variante
        '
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
        Me.Group_Variante.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopLeft
        Me.Group_Variante.Location = New System.Drawing.Point(0, 0)
        Me.Group_Variante.Name = "Group_Variante"
        Me.Group_Variante.Size = New System.Drawing.Size(963, 651)
        Me.Group_Variante.TabIndex = 12
        Me.Group_Variante.Text = "Varianten"
        Me.Group_Variante.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010
        '
        'Label_Ueberschrift_Varianten
        '
        Me.Label_Ueberschrift_Varianten.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ueberschrift_Varianten.Location = New System.Drawing.Point(16, 36)
        Me.Label_Ueberschrift_Varianten.Name = "Label_Ueberschrift_Varianten"
        Me.Label_Ueberschrift_Varianten.Size = New System.Drawing.Size(611, 45)
        Me.Label_Ueberschrift_Varianten.TabIndex = 228
        Me.Label_Ueberschrift_Varianten.Text = "Dieses Bauteil soll in der folgenden Variante berücksichtigt werden."
        '
        'Switch_Variante_2
        '
        '
        '
        '
        Me.Switch_Variante_2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_2.Location = New System.Drawing.Point(173, 140)
        Me.Switch_Variante_2.Name = "Switch_Variante_2"
        Me.Switch_Variante_2.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OffText = "NEIN"
        Me.Switch_Variante_2.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_2.OnText = "JA"
        Me.Switch_Variante_2.Size = New System.Drawing.Size(79, 22)
        Me.Switch_Variante_2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Switch_Variante_2.TabIndex = 2
        '
        'Label_Varianten_2
        '
        Me.Label_Varianten_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_2.Location = New System.Drawing.Point(16, 141)
        Me.Label_Varianten_2.Name = "Label_Varianten_2"
        Me.Label_Varianten_2.Size = New System.Drawing.Size(151, 17)
        Me.Label_Varianten_2.TabIndex = 227
        Me.Label_Varianten_2.Text = "Variante 2:"
        '
        'Switch_Variante_1
        '
        '
        '
        '
        Me.Switch_Variante_1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_1.Location = New System.Drawing.Point(173, 112)
        Me.Switch_Variante_1.Name = "Switch_Variante_1"
        Me.Switch_Variante_1.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OffText = "NEIN"
        Me.Switch_Variante_1.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_1.OnText = "JA"
        Me.Switch_Variante_1.Size = New System.Drawing.Size(79, 22)
        Me.Switch_Variante_1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Switch_Variante_1.TabIndex = 1
        '
        'Label_Varianten_1
        '
        Me.Label_Varianten_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_1.Location = New System.Drawing.Point(16, 113)
        Me.Label_Varianten_1.Name = "Label_Varianten_1"
        Me.Label_Varianten_1.Size = New System.Drawing.Size(151, 17)
        Me.Label_Varianten_1.TabIndex = 225
        Me.Label_Varianten_1.Text = "Variante 1:"
        '
        'Switch_Variante_0
        '
        '
        '
        '
        Me.Switch_Variante_0.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_0.Location = New System.Drawing.Point(173, 84)
        Me.Switch_Variante_0.Name = "Switch_Variante_0"
        Me.Switch_Variante_0.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OffText = "NEIN"
        Me.Switch_Variante_0.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_0.OnText = "JA"
        Me.Switch_Variante_0.Size = New System.Drawing.Size(79, 22)
        Me.Switch_Variante_0.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Switch_Variante_0.TabIndex = 0
        '
        'Label_Hauptvariante
        '
        Me.Label_Hauptvariante.BackColor = System.Drawing.Color.Transparent
        Me.Label_Hauptvariante.Location = New System.Drawing.Point(16, 85)
        Me.Label_Hauptvariante.Name = "Label_Hauptvariante"
        Me.Label_Hauptvariante.Size = New System.Drawing.Size(151, 17)
        Me.Label_Hauptvariante.TabIndex = 223
        Me.Label_Hauptvariante.Text = "Hauptvariante:"
        '
        'Switch_Variante_3
        '
        '
        '
        '
        Me.Switch_Variante_3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_3.Location = New System.Drawing.Point(173, 168)
        Me.Switch_Variante_3.Name = "Switch_Variante_3"
        Me.Switch_Variante_3.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OffText = "NEIN"
        Me.Switch_Variante_3.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_3.OnText = "JA"
        Me.Switch_Variante_3.Size = New System.Drawing.Size(79, 22)
        Me.Switch_Variante_3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Switch_Variante_3.TabIndex = 3
        '
        'Label_Varianten_3
        '
        Me.Label_Varianten_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_3.Location = New System.Drawing.Point(16, 169)
        Me.Label_Varianten_3.Name = "Label_Varianten_3"
        Me.Label_Varianten_3.Size = New System.Drawing.Size(151, 17)
        Me.Label_Varianten_3.TabIndex = 221
        Me.Label_Varianten_3.Text = "Variante 3:"
        '
        'Switch_Variante_4
        '
        '
        '
        '
        Me.Switch_Variante_4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Switch_Variante_4.Location = New System.Drawing.Point(173, 196)
        Me.Switch_Variante_4.Name = "Switch_Variante_4"
        Me.Switch_Variante_4.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OffText = "NEIN"
        Me.Switch_Variante_4.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Switch_Variante_4.OnText = "JA"
        Me.Switch_Variante_4.Size = New System.Drawing.Size(79, 22)
        Me.Switch_Variante_4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Switch_Variante_4.TabIndex = 4
        '
        'Label_Varianten_4
        '
        Me.Label_Varianten_4.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_4.Location = New System.Drawing.Point(16, 197)
        Me.Label_Varianten_4.Name = "Label_Varianten_4"
        Me.Label_Varianten_4.Size = New System.Drawing.Size(151, 17)
        Me.Label_Varianten_4.TabIndex = 219
        Me.Label_Varianten_4.Text = "Variante 4:"
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl6)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl5)
        Me.TabControl.Location = New System.Drawing.Point(10, 55)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(985, 694)
        Me.TabControl.TabIndex = 10
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "allgemein"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Allgemein"
        UltraTab2.Key = "details"
        UltraTab2.TabPage = Me.UltraTabPageControl6
        UltraTab2.Text = "Auswahl Detail"
        UltraTab3.Key = "varianten"
        UltraTab3.TabPage = Me.UltraTabPageControl5
        UltraTab3.Text = "Variante"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2012
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(963, 651)
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(891, 14)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 9
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Label_Bild_BB2
        '
        Me.Label_Bild_BB2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bild_BB2.Location = New System.Drawing.Point(15, 15)
        Me.Label_Bild_BB2.Name = "Label_Bild_BB2"
        Me.Label_Bild_BB2.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bild_BB2.TabIndex = 6
        Me.Label_Bild_BB2.Text = "Bild-BB2"
        Me.Label_Bild_BB2.Visible = False
        '
        'Text_Bild_BB2
        '
        Me.Text_Bild_BB2.Location = New System.Drawing.Point(172, 12)
        Me.Text_Bild_BB2.Name = "Text_Bild_BB2"
        Me.Text_Bild_BB2.ReadOnly = True
        Me.Text_Bild_BB2.Size = New System.Drawing.Size(146, 20)
        Me.Text_Bild_BB2.TabIndex = 5
        Me.Text_Bild_BB2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_Bild_BB2.Visible = False
        '
        'Form_Katalog_GWN_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1009, 761)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Label_Bild_BB2)
        Me.Controls.Add(Me.Button_Speichern)
        Me.Controls.Add(Me.Text_Bild_BB2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Katalog_GWN_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_Korrektur_Zuschlag_Detail"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.Group_Bauteillaenge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Bauteillaenge.ResumeLayout(False)
        Me.Group_Bauteillaenge.PerformLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        Me.UltraTabPageControl6.ResumeLayout(False)
        CType(Me.Group_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Detail.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        CType(Me.Group_Variante, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Variante.ResumeLayout(False)
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' The tab keyed "allgemein" shows page 1, "details" shows page 6 and "varianten" shows page 5.
    ''' Pages that are not selected sit at -10000,-10000.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Bauteillaenge As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Formel As System.Windows.Forms.Label
    ''' <summary>
    ''' Disabled, read-only and skipped by Tab, so only code can change it. It starts at "0".
    ''' </summary>
    Friend WithEvents Text_Formel_Werte As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Disabled, with two decimals. Its range is 0 to 1000000, because the integer array
    ''' {1000000,0,0,0} encodes the Decimal 1000000.
    ''' </summary>
    Friend WithEvents Text_Laenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Laenge As System.Windows.Forms.Label
    Friend WithEvents Text_Formel As System.Windows.Forms.TextBox
    Friend WithEvents Einheit_Laenge As System.Windows.Forms.Label
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' Hidden at start. It shows a hand cursor to look clickable.
    ''' </summary>
    Friend WithEvents PDFSymbol As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Label_Aktiv As System.Windows.Forms.Label
    ''' <summary>
    ''' Shows JA when on and NEIN when off, with green and red backgrounds.
    ''' </summary>
    Friend WithEvents Check_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Text_Bemerkung_4 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bemerkung_3 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bemerkung_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Positionsbezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Positionsbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Position As System.Windows.Forms.Label
    Friend WithEvents Text_Position As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Disabled, and DropDownList allows only list entries, so the user cannot pick a calculation
    ''' type here.
    ''' </summary>
    Friend WithEvents Combo_Berechnungsart As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Berechnungsart As System.Windows.Forms.Label
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Variante As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Ueberschrift_Varianten As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_2 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_2 As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_1 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Labelled as the main variant. Switches 0 to 4 follow each other in tab order.
    ''' </summary>
    Friend WithEvents Switch_Variante_0 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Hauptvariante As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_3 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_3 As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_4 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its caption is "OK". Anchored top and right, so it stays in the upper right corner.
    ''' </summary>
    Friend WithEvents Button_Speichern As System.Windows.Forms.Button
    Friend WithEvents Group_Detail As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' All four picture boxes share position 125,96 and size 400 by 400, so they overlap. Only box
    ''' 1 is visible at start.
    ''' </summary>
    Friend WithEvents UltraPictureBox4 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraPictureBox3 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    ''' <summary>
    ''' No interval or Enabled value is set here, so the timer keeps the library defaults.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' This label and the box below are hidden and lie outside the tab control.
    ''' </summary>
    Friend WithEvents Label_Bild_BB2 As System.Windows.Forms.Label
    Friend WithEvents Text_Bild_BB2 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Datenbanklabel_3 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_1 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_2 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_0 As System.Windows.Forms.Label
    ''' <summary>
    ''' Details view with full-row, single selection and drop enabled. It starts with one item set
    ''' at design time; Group 1 exists but is not drawn because ShowGroups is False.
    ''' </summary>
    Friend WithEvents ListView_Konstruktion As System.Windows.Forms.ListView
    Friend WithEvents Nr As System.Windows.Forms.ColumnHeader
    Friend WithEvents Bezeichnung As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Its heading reads "Baustoff", centred, 80 pixels wide.
    ''' </summary>
    Friend WithEvents Lambda As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Anchored on all four sides, so it grows with the group. Its scroll bars are off.
    ''' </summary>
    Friend WithEvents HTMLKatalogwerte As WebBrowser
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The symbols draw zoomed resource images behind an empty symbol.
    ''' </summary>
    Friend WithEvents Symbol_1 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Symbol_3 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Symbol_2 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Text_Ausfuehrung As System.Windows.Forms.TextBox
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Combo_Gleichwertigkeit As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Gleichwertigkeit As System.Windows.Forms.Label
    Friend WithEvents Text_Abschnitt_3 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Abschnitt_1 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Abschnitt_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Abschnitt As System.Windows.Forms.Label
    ''' <summary>
    ''' A narrow centred box to the left of the three wide section boxes.
    ''' </summary>
    Friend WithEvents Text_Abschnitt_0 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Beiblatt_2 As System.Windows.Forms.Label
End Class
End Namespace
