' Builds a fixed-size, centred dialog for one catalog entry: a white header panel with four bold
' labels, up to four selection combo boxes of which only the first starts visible, a hidden
' calculation-type box, OK and Abbrechen buttons, and a three-tab control below them.
' InitializeComponent creates every control, suspends layout and calls BeginInit on the
' containers, sets properties and nests the children, then ends init and resumes layout. Dispose
' releases the components container, which owns the image list, before the base form disposes the
' controls.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Katalog_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' When disposing is False, as during finalization, the managed container is left
            ' untouched.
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
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"1", "Textzeile 1", "100", "0,300"}, -1)
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Konstruktionsaufbau = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Konstruktion = New System.Windows.Forms.ListView()
        Me.Nr = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Bezeichnung = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Rohdichte = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Lambda = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label_Uwert_2 = New System.Windows.Forms.Label()
        Me.Text_Uwert_2 = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Uwert_2 = New System.Windows.Forms.Label()
        Me.Label_Uwert_1 = New System.Windows.Forms.Label()
        Me.Text_Uwert_1 = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Uwert_1 = New System.Windows.Forms.Label()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Temperaturverlauf = New Infragistics.Win.Misc.UltraGroupBox()
        Me.RichTextBox_Bedingungen = New System.Windows.Forms.RichTextBox()
        Me.Text_Bemerkung_2 = New System.Windows.Forms.TextBox()
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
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
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.RichTextBox_Ergebnis = New System.Windows.Forms.RichTextBox()
        Me.Label_Psi_Manuell = New System.Windows.Forms.Label()
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Psi = New System.Windows.Forms.NumericUpDown()
        Me.Einheit_Psi_Manuell = New System.Windows.Forms.Label()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Einheit_Laenge = New System.Windows.Forms.Label()
        Me.Combo_Berechnungsart = New System.Windows.Forms.ComboBox()
        Me.Label_Berechnungsart = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.Auswahl_Bauteil_1 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_1 = New System.Windows.Forms.Label()
        Me.Auswahl_Bauteil_2 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_2 = New System.Windows.Forms.Label()
        Me.Auswahl_Bauteil_3 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_3 = New System.Windows.Forms.Label()
        Me.Auswahl_Bauteil_4 = New System.Windows.Forms.ComboBox()
        Me.Label_Bauteil_4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Datenbanklabel_3 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_1 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_2 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_0 = New System.Windows.Forms.Label()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Konstruktionsaufbau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Konstruktionsaufbau.SuspendLayout()
        CType(Me.Text_Uwert_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Uwert_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.Group_Temperaturverlauf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Temperaturverlauf.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        CType(Me.Text_Psi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Konstruktionsaufbau)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 37)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(993, 474)
        '
        'Group_Konstruktionsaufbau
        '
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.ListView_Konstruktion)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Label_Uwert_2)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Text_Uwert_2)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Einheit_Uwert_2)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Label_Uwert_1)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Text_Uwert_1)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.Einheit_Uwert_1)
        Me.Group_Konstruktionsaufbau.Controls.Add(Me.UltraPictureBox1)
        Me.Group_Konstruktionsaufbau.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Konstruktionsaufbau.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Konstruktionsaufbau.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Konstruktionsaufbau.Location = New System.Drawing.Point(0, 0)
        Me.Group_Konstruktionsaufbau.Name = "Group_Konstruktionsaufbau"
        Me.Group_Konstruktionsaufbau.Size = New System.Drawing.Size(993, 474)
        Me.Group_Konstruktionsaufbau.TabIndex = 9
        Me.Group_Konstruktionsaufbau.Text = "Konstruktionsaufbau"
        Me.Group_Konstruktionsaufbau.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'ListView_Konstruktion
        '
        Me.ListView_Konstruktion.AllowDrop = True
        Me.ListView_Konstruktion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView_Konstruktion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Nr, Me.Bezeichnung, Me.Rohdichte, Me.Lambda})
        Me.ListView_Konstruktion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Konstruktion.FullRowSelect = True
        ListViewGroup3.Header = "Group 1"
        ListViewGroup3.Name = "Group1"
        ListViewGroup3.Tag = "1"
        Me.ListView_Konstruktion.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup3})
        Me.ListView_Konstruktion.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Konstruktion.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem3})
        Me.ListView_Konstruktion.Location = New System.Drawing.Point(8, 27)
        Me.ListView_Konstruktion.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView_Konstruktion.MultiSelect = False
        Me.ListView_Konstruktion.Name = "ListView_Konstruktion"
        Me.ListView_Konstruktion.ShowGroups = False
        Me.ListView_Konstruktion.Size = New System.Drawing.Size(486, 373)
        Me.ListView_Konstruktion.SmallImageList = Me.ImageList1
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
        Me.Bezeichnung.Width = 260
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
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(1, 41)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label_Uwert_2
        '
        Me.Label_Uwert_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Uwert_2.Location = New System.Drawing.Point(79, 439)
        Me.Label_Uwert_2.Name = "Label_Uwert_2"
        Me.Label_Uwert_2.Size = New System.Drawing.Size(148, 17)
        Me.Label_Uwert_2.TabIndex = 222
        Me.Label_Uwert_2.Text = "U-Wert 2:"
        '
        'Text_Uwert_2
        '
        Me.Text_Uwert_2.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Uwert_2.DecimalPlaces = 3
        Me.Text_Uwert_2.Enabled = False
        Me.Text_Uwert_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Uwert_2.Location = New System.Drawing.Point(233, 437)
        Me.Text_Uwert_2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Uwert_2.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Uwert_2.Name = "Text_Uwert_2"
        Me.Text_Uwert_2.Size = New System.Drawing.Size(98, 23)
        Me.Text_Uwert_2.TabIndex = 221
        Me.Text_Uwert_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Uwert_2
        '
        Me.Einheit_Uwert_2.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Uwert_2.Location = New System.Drawing.Point(337, 439)
        Me.Einheit_Uwert_2.Name = "Einheit_Uwert_2"
        Me.Einheit_Uwert_2.Size = New System.Drawing.Size(87, 17)
        Me.Einheit_Uwert_2.TabIndex = 223
        Me.Einheit_Uwert_2.Text = "[W/(m²K)]"
        '
        'Label_Uwert_1
        '
        Me.Label_Uwert_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Uwert_1.Location = New System.Drawing.Point(79, 410)
        Me.Label_Uwert_1.Name = "Label_Uwert_1"
        Me.Label_Uwert_1.Size = New System.Drawing.Size(148, 17)
        Me.Label_Uwert_1.TabIndex = 219
        Me.Label_Uwert_1.Text = "U-Wert 1:"
        '
        'Text_Uwert_1
        '
        Me.Text_Uwert_1.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Uwert_1.DecimalPlaces = 3
        Me.Text_Uwert_1.Enabled = False
        Me.Text_Uwert_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Uwert_1.Location = New System.Drawing.Point(233, 408)
        Me.Text_Uwert_1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Uwert_1.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Uwert_1.Name = "Text_Uwert_1"
        Me.Text_Uwert_1.Size = New System.Drawing.Size(98, 23)
        Me.Text_Uwert_1.TabIndex = 218
        Me.Text_Uwert_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Uwert_1
        '
        Me.Einheit_Uwert_1.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Uwert_1.Location = New System.Drawing.Point(337, 410)
        Me.Einheit_Uwert_1.Name = "Einheit_Uwert_1"
        Me.Einheit_Uwert_1.Size = New System.Drawing.Size(87, 17)
        Me.Einheit_Uwert_1.TabIndex = 220
        Me.Einheit_Uwert_1.Text = "[W/(m²K)]"
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.UltraPictureBox1.Location = New System.Drawing.Point(502, 27)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(485, 441)
        Me.UltraPictureBox1.TabIndex = 0
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Group_Temperaturverlauf)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(993, 474)
        '
        'Group_Temperaturverlauf
        '
        Me.Group_Temperaturverlauf.Controls.Add(Me.RichTextBox_Bedingungen)
        Me.Group_Temperaturverlauf.Controls.Add(Me.Text_Bemerkung_2)
        Me.Group_Temperaturverlauf.Controls.Add(Me.UltraPictureBox2)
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
        Me.Group_Temperaturverlauf.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Temperaturverlauf.Location = New System.Drawing.Point(0, 0)
        Me.Group_Temperaturverlauf.Name = "Group_Temperaturverlauf"
        Me.Group_Temperaturverlauf.Size = New System.Drawing.Size(993, 474)
        Me.Group_Temperaturverlauf.TabIndex = 10
        Me.Group_Temperaturverlauf.Text = "Temperaturverlauf"
        Me.Group_Temperaturverlauf.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'RichTextBox_Bedingungen
        '
        Me.RichTextBox_Bedingungen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Bedingungen.BackColor = System.Drawing.Color.AliceBlue
        Me.RichTextBox_Bedingungen.Location = New System.Drawing.Point(11, 258)
        Me.RichTextBox_Bedingungen.Name = "RichTextBox_Bedingungen"
        Me.RichTextBox_Bedingungen.Size = New System.Drawing.Size(485, 210)
        Me.RichTextBox_Bedingungen.TabIndex = 224
        Me.RichTextBox_Bedingungen.Text = ""
        Me.RichTextBox_Bedingungen.ZoomFactor = 1.3!
        '
        'Text_Bemerkung_2
        '
        Me.Text_Bemerkung_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(173, 171)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(323, 23)
        Me.Text_Bemerkung_2.TabIndex = 6
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox2.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.UltraPictureBox2.Location = New System.Drawing.Point(502, 27)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Size = New System.Drawing.Size(485, 441)
        Me.UltraPictureBox2.TabIndex = 1
        '
        'Text_Positionsbezeichnung
        '
        Me.Text_Positionsbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(173, 113)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(323, 23)
        Me.Text_Positionsbezeichnung.TabIndex = 4
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(16, 145)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bemerkung.TabIndex = 196
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(16, 116)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Positionsbezeichnung.TabIndex = 194
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Bemerkung_1
        '
        Me.Text_Bemerkung_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(173, 142)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(323, 23)
        Me.Text_Bemerkung_1.TabIndex = 5
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(16, 30)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(151, 17)
        Me.Label_Name.TabIndex = 4
        Me.Label_Name.Text = "Name:"
        '
        'Text_Bemerkung_4
        '
        Me.Text_Bemerkung_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(173, 229)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(323, 23)
        Me.Text_Bemerkung_4.TabIndex = 8
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(173, 27)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(323, 23)
        Me.Text_Bezeichnung.TabIndex = 0
        '
        'Check_Aktiv
        '
        '
        '
        '
        Me.Check_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Aktiv.Location = New System.Drawing.Point(173, 56)
        Me.Check_Aktiv.Name = "Check_Aktiv"
        Me.Check_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OffText = "NEIN"
        Me.Check_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OnText = "JA"
        Me.Check_Aktiv.Size = New System.Drawing.Size(79, 22)
        Me.Check_Aktiv.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Check_Aktiv.TabIndex = 2
        '
        'Text_Bemerkung_3
        '
        Me.Text_Bemerkung_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(173, 200)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(323, 23)
        Me.Text_Bemerkung_3.TabIndex = 7
        '
        'Label_Aktiv
        '
        Me.Label_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Aktiv.Location = New System.Drawing.Point(16, 57)
        Me.Label_Aktiv.Name = "Label_Aktiv"
        Me.Label_Aktiv.Size = New System.Drawing.Size(151, 17)
        Me.Label_Aktiv.TabIndex = 219
        Me.Label_Aktiv.Text = "Aktiv:"
        '
        'Label_Position
        '
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(16, 87)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(151, 17)
        Me.Label_Position.TabIndex = 192
        Me.Label_Position.Text = "Position:"
        '
        'Text_Position
        '
        Me.Text_Position.Location = New System.Drawing.Point(173, 84)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(146, 23)
        Me.Text_Position.TabIndex = 3
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(993, 474)
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Controls.Add(Me.RichTextBox_Ergebnis)
        Me.Group_Allgemein.Controls.Add(Me.Label_Psi_Manuell)
        Me.Group_Allgemein.Controls.Add(Me.UltraPictureBox3)
        Me.Group_Allgemein.Controls.Add(Me.Label_Formel)
        Me.Group_Allgemein.Controls.Add(Me.Text_Psi)
        Me.Group_Allgemein.Controls.Add(Me.Einheit_Psi_Manuell)
        Me.Group_Allgemein.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Allgemein.Controls.Add(Me.Text_Formel)
        Me.Group_Allgemein.Controls.Add(Me.Text_Laenge)
        Me.Group_Allgemein.Controls.Add(Me.Label_Laenge)
        Me.Group_Allgemein.Controls.Add(Me.Einheit_Laenge)
        Me.Group_Allgemein.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Allgemein.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Allgemein.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(993, 474)
        Me.Group_Allgemein.TabIndex = 104
        Me.Group_Allgemein.Text = "Allgemein"
        Me.Group_Allgemein.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'RichTextBox_Ergebnis
        '
        Me.RichTextBox_Ergebnis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Ergebnis.BackColor = System.Drawing.Color.AliceBlue
        Me.RichTextBox_Ergebnis.Location = New System.Drawing.Point(11, 27)
        Me.RichTextBox_Ergebnis.Name = "RichTextBox_Ergebnis"
        Me.RichTextBox_Ergebnis.ReadOnly = True
        Me.RichTextBox_Ergebnis.Size = New System.Drawing.Size(485, 322)
        Me.RichTextBox_Ergebnis.TabIndex = 223
        Me.RichTextBox_Ergebnis.Text = ""
        '
        'Label_Psi_Manuell
        '
        Me.Label_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Manuell.Location = New System.Drawing.Point(16, 357)
        Me.Label_Psi_Manuell.Name = "Label_Psi_Manuell"
        Me.Label_Psi_Manuell.Size = New System.Drawing.Size(148, 17)
        Me.Label_Psi_Manuell.TabIndex = 216
        Me.Label_Psi_Manuell.Text = "Psi-Wert:"
        '
        'UltraPictureBox3
        '
        Me.UltraPictureBox3.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox3.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.UltraPictureBox3.Location = New System.Drawing.Point(502, 27)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.UltraPictureBox3.Size = New System.Drawing.Size(485, 441)
        Me.UltraPictureBox3.TabIndex = 2
        '
        'Label_Formel
        '
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(16, 416)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(151, 17)
        Me.Label_Formel.TabIndex = 222
        Me.Label_Formel.Text = "Formel:"
        '
        'Text_Psi
        '
        Me.Text_Psi.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Psi.DecimalPlaces = 5
        Me.Text_Psi.Enabled = False
        Me.Text_Psi.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi.Location = New System.Drawing.Point(173, 355)
        Me.Text_Psi.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi.Name = "Text_Psi"
        Me.Text_Psi.Size = New System.Drawing.Size(98, 23)
        Me.Text_Psi.TabIndex = 3
        Me.Text_Psi.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Einheit_Psi_Manuell
        '
        Me.Einheit_Psi_Manuell.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Psi_Manuell.Location = New System.Drawing.Point(277, 357)
        Me.Einheit_Psi_Manuell.Name = "Einheit_Psi_Manuell"
        Me.Einheit_Psi_Manuell.Size = New System.Drawing.Size(87, 17)
        Me.Einheit_Psi_Manuell.TabIndex = 217
        Me.Einheit_Psi_Manuell.Text = "[W/mK]"
        '
        'Text_Formel_Werte
        '
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(173, 442)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(323, 23)
        Me.Text_Formel_Werte.TabIndex = 2
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        '
        'Text_Formel
        '
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(173, 413)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(323, 23)
        Me.Text_Formel.TabIndex = 1
        '
        'Text_Laenge
        '
        Me.Text_Laenge.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Laenge.DecimalPlaces = 2
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Location = New System.Drawing.Point(173, 384)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(98, 23)
        Me.Text_Laenge.TabIndex = 0
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Laenge
        '
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(16, 386)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(151, 17)
        Me.Label_Laenge.TabIndex = 207
        Me.Label_Laenge.Text = "Länge:"
        '
        'Einheit_Laenge
        '
        Me.Einheit_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Einheit_Laenge.Location = New System.Drawing.Point(277, 386)
        Me.Einheit_Laenge.Name = "Einheit_Laenge"
        Me.Einheit_Laenge.Size = New System.Drawing.Size(43, 17)
        Me.Einheit_Laenge.TabIndex = 208
        Me.Einheit_Laenge.Text = "[m]"
        '
        'Combo_Berechnungsart
        '
        Me.Combo_Berechnungsart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Berechnungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Berechnungsart.Enabled = False
        Me.Combo_Berechnungsart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo_Berechnungsart.FormattingEnabled = True
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(635, 135)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(392, 24)
        Me.Combo_Berechnungsart.TabIndex = 1
        Me.Combo_Berechnungsart.Visible = False
        '
        'Label_Berechnungsart
        '
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(508, 139)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(121, 16)
        Me.Label_Berechnungsart.TabIndex = 189
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Berechnungsart.Visible = False
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(12, 140)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(238, 35)
        Me.Button_OK.TabIndex = 103
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(256, 140)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(236, 35)
        Me.Button_Abbrechen.TabIndex = 102
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Auswahl_Bauteil_1
        '
        Me.Auswahl_Bauteil_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_1.FormattingEnabled = True
        Me.Auswahl_Bauteil_1.Location = New System.Drawing.Point(635, 15)
        Me.Auswahl_Bauteil_1.Name = "Auswahl_Bauteil_1"
        Me.Auswahl_Bauteil_1.Size = New System.Drawing.Size(392, 24)
        Me.Auswahl_Bauteil_1.TabIndex = 190
        '
        'Label_Bauteil_1
        '
        Me.Label_Bauteil_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_1.Location = New System.Drawing.Point(510, 16)
        Me.Label_Bauteil_1.Name = "Label_Bauteil_1"
        Me.Label_Bauteil_1.Size = New System.Drawing.Size(119, 16)
        Me.Label_Bauteil_1.TabIndex = 191
        Me.Label_Bauteil_1.Text = "Auswahl d1"
        Me.Label_Bauteil_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Auswahl_Bauteil_2
        '
        Me.Auswahl_Bauteil_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_2.FormattingEnabled = True
        Me.Auswahl_Bauteil_2.Location = New System.Drawing.Point(635, 45)
        Me.Auswahl_Bauteil_2.Name = "Auswahl_Bauteil_2"
        Me.Auswahl_Bauteil_2.Size = New System.Drawing.Size(392, 24)
        Me.Auswahl_Bauteil_2.TabIndex = 192
        Me.Auswahl_Bauteil_2.Visible = False
        '
        'Label_Bauteil_2
        '
        Me.Label_Bauteil_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_2.Location = New System.Drawing.Point(510, 48)
        Me.Label_Bauteil_2.Name = "Label_Bauteil_2"
        Me.Label_Bauteil_2.Size = New System.Drawing.Size(119, 16)
        Me.Label_Bauteil_2.TabIndex = 193
        Me.Label_Bauteil_2.Text = "Auswahl d2"
        Me.Label_Bauteil_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_2.Visible = False
        '
        'Auswahl_Bauteil_3
        '
        Me.Auswahl_Bauteil_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_3.FormattingEnabled = True
        Me.Auswahl_Bauteil_3.Location = New System.Drawing.Point(635, 75)
        Me.Auswahl_Bauteil_3.Name = "Auswahl_Bauteil_3"
        Me.Auswahl_Bauteil_3.Size = New System.Drawing.Size(392, 24)
        Me.Auswahl_Bauteil_3.TabIndex = 194
        Me.Auswahl_Bauteil_3.Visible = False
        '
        'Label_Bauteil_3
        '
        Me.Label_Bauteil_3.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_3.Location = New System.Drawing.Point(510, 78)
        Me.Label_Bauteil_3.Name = "Label_Bauteil_3"
        Me.Label_Bauteil_3.Size = New System.Drawing.Size(119, 16)
        Me.Label_Bauteil_3.TabIndex = 195
        Me.Label_Bauteil_3.Text = "Auswahl d3"
        Me.Label_Bauteil_3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_3.Visible = False
        '
        'Auswahl_Bauteil_4
        '
        Me.Auswahl_Bauteil_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Auswahl_Bauteil_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Bauteil_4.FormattingEnabled = True
        Me.Auswahl_Bauteil_4.Location = New System.Drawing.Point(635, 105)
        Me.Auswahl_Bauteil_4.Name = "Auswahl_Bauteil_4"
        Me.Auswahl_Bauteil_4.Size = New System.Drawing.Size(392, 24)
        Me.Auswahl_Bauteil_4.TabIndex = 196
        Me.Auswahl_Bauteil_4.Visible = False
        '
        'Label_Bauteil_4
        '
        Me.Label_Bauteil_4.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Bauteil_4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauteil_4.Location = New System.Drawing.Point(510, 108)
        Me.Label_Bauteil_4.Name = "Label_Bauteil_4"
        Me.Label_Bauteil_4.Size = New System.Drawing.Size(119, 16)
        Me.Label_Bauteil_4.TabIndex = 197
        Me.Label_Bauteil_4.Text = "Auswahl d4"
        Me.Label_Bauteil_4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label_Bauteil_4.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Datenbanklabel_3)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_1)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_2)
        Me.Panel1.Controls.Add(Me.Datenbanklabel_0)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(480, 122)
        Me.Panel1.TabIndex = 198
        '
        'Datenbanklabel_3
        '
        Me.Datenbanklabel_3.AutoSize = True
        Me.Datenbanklabel_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_3.Location = New System.Drawing.Point(86, 74)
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
        Me.Datenbanklabel_1.Location = New System.Drawing.Point(86, 27)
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
        Me.Datenbanklabel_2.Location = New System.Drawing.Point(19, 74)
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
        Me.Datenbanklabel_0.Location = New System.Drawing.Point(19, 27)
        Me.Datenbanklabel_0.Name = "Datenbanklabel_0"
        Me.Datenbanklabel_0.Size = New System.Drawing.Size(15, 16)
        Me.Datenbanklabel_0.TabIndex = 106
        Me.Datenbanklabel_0.Text = "1"
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl6)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl7)
        Me.TabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl.Location = New System.Drawing.Point(12, 181)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.ShowButtonSeparators = True
        Me.TabControl.Size = New System.Drawing.Size(1015, 522)
        Me.TabControl.TabIndex = 199
        Me.TabControl.TabLayoutStyle = CType(5, Infragistics.Win.UltraWinTabs.TabLayoutStyle)
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab3.Key = "Konstruktionsaufbau"
        UltraTab3.TabPage = Me.UltraTabPageControl1
        UltraTab3.Text = "Konstruktionsaufbau"
        UltraTab4.Key = "Temperaturverlauf"
        UltraTab4.TabPage = Me.UltraTabPageControl6
        UltraTab4.Text = "Temperaturverlauf"
        UltraTab5.Key = "Waermebrueckenfaktor"
        UltraTab5.TabPage = Me.UltraTabPageControl7
        UltraTab5.Text = "Wärmebrückenfaktor"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab3, UltraTab4, UltraTab5})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = CType(4, Infragistics.Win.UltraWinTabControl.ViewStyle)
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(993, 474)
        '
        'Form_Katalog_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1039, 715)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Auswahl_Bauteil_4)
        Me.Controls.Add(Me.Label_Bauteil_4)
        Me.Controls.Add(Me.Combo_Berechnungsart)
        Me.Controls.Add(Me.Auswahl_Bauteil_3)
        Me.Controls.Add(Me.Label_Berechnungsart)
        Me.Controls.Add(Me.Label_Bauteil_3)
        Me.Controls.Add(Me.Auswahl_Bauteil_2)
        Me.Controls.Add(Me.Label_Bauteil_2)
        Me.Controls.Add(Me.Auswahl_Bauteil_1)
        Me.Controls.Add(Me.Label_Bauteil_1)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Katalog_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Katalogdetail"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Konstruktionsaufbau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Konstruktionsaufbau.ResumeLayout(False)
        CType(Me.Text_Uwert_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Uwert_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl6.ResumeLayout(False)
        CType(Me.Group_Temperaturverlauf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Temperaturverlauf.ResumeLayout(False)
        Me.Group_Temperaturverlauf.PerformLayout()
        Me.UltraTabPageControl7.ResumeLayout(False)
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        CType(Me.Text_Psi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Aktiv As System.Windows.Forms.Label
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
    ''' Starts hidden and disabled, and so does its label.
    ''' </summary>
    Friend WithEvents Combo_Berechnungsart As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Berechnungsart As System.Windows.Forms.Label
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Only this first selection box starts visible; boxes 2 to 4 and their labels start hidden.
    ''' </summary>
    Friend WithEvents Auswahl_Bauteil_1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_1 As System.Windows.Forms.Label
    Friend WithEvents Auswahl_Bauteil_2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_2 As System.Windows.Forms.Label
    Friend WithEvents Auswahl_Bauteil_3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_3 As System.Windows.Forms.Label
    Friend WithEvents Auswahl_Bauteil_4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Datenbanklabel_3 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_1 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_2 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_0 As System.Windows.Forms.Label
    Friend WithEvents Label_Psi_Manuell As System.Windows.Forms.Label
    Friend WithEvents UltraPictureBox3 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents Label_Formel As System.Windows.Forms.Label
    ''' <summary>
    ''' Each Decimal bound is given as four integers. The sign bit in the last integer makes Minimum
    ''' -10. In the Increment {1,0,0,131072}, 131072 sets scale 2, so the step is 0.01. The box
    ''' shows five decimals and starts disabled.
    ''' </summary>
    Friend WithEvents Text_Psi As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Psi_Manuell As System.Windows.Forms.Label
    ''' <summary>
    ''' Read-only, disabled, grey and skipped by Tab, with starting text "0".
    ''' </summary>
    Friend WithEvents Text_Formel_Werte As System.Windows.Forms.TextBox
    Friend WithEvents Text_Formel As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Two decimals, range 0 to 1000000, starts disabled.
    ''' </summary>
    Friend WithEvents Text_Laenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Laenge As System.Windows.Forms.Label
    Friend WithEvents Einheit_Laenge As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds three tabs keyed Konstruktionsaufbau, Temperaturverlauf and Waermebrueckenfaktor.
    ''' Their pages start at -10000,-10000, off-screen, and the tab control positions whichever page
    ''' is selected.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Konstruktionsaufbau As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Uwert_2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Same range, step and disabled state as Text_Psi, but with three decimals; Text_Uwert_1
    ''' matches it.
    ''' </summary>
    Friend WithEvents Text_Uwert_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Uwert_2 As System.Windows.Forms.Label
    Friend WithEvents Label_Uwert_1 As System.Windows.Forms.Label
    Friend WithEvents Text_Uwert_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Uwert_1 As System.Windows.Forms.Label
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Temperaturverlauf As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' Details view with four fixed columns, one designer row and single selection; AllowDrop lets
    ''' it receive drag-and-drop events. The SmallImageList images are 1×41 pixels, which makes each
    ''' row 41 pixels high.
    ''' </summary>
    Friend WithEvents ListView_Konstruktion As System.Windows.Forms.ListView
    Friend WithEvents Nr As System.Windows.Forms.ColumnHeader
    Friend WithEvents Bezeichnung As System.Windows.Forms.ColumnHeader
    Friend WithEvents Rohdichte As System.Windows.Forms.ColumnHeader
    Friend WithEvents Lambda As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Created with the components container, so Dispose frees it.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents RichTextBox_Bedingungen As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Read-only result text, while RichTextBox_Bedingungen stays editable at 1.3 zoom.
    ''' </summary>
    Friend WithEvents RichTextBox_Ergebnis As System.Windows.Forms.RichTextBox
End Class
End Namespace
