' Declares a Windows Forms dialog for describing a project: a Bezeichnung text box, OK and
' Abbrechen buttons, and an Infragistics tab control with four tabs (Projekt, Bauherr, Architekt,
' Fachplaner). Each tab page holds one group box docked to fill it, and that group box holds pairs
' of labels and text boxes. InitializeComponent suspends layout on every container, creates and
' places the controls, wires each UltraTab to its page by key, and then resumes layout in reverse
' nesting order. Dispose releases the components container before the base form's resources.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Projektbeschreibung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed members are
            ' left alone; components can also be Nothing, because the InitializeComponent shown
            ' here never assigns it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base disposal also disposes the child controls added through Controls.Add, including
            ' the tab control and its pages.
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
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Projekt = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Ausstelldatum = New System.Windows.Forms.Label()
        Me.DateAktuell = New System.Windows.Forms.DateTimePicker()
        Me.Text_Bemerkung = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Text_Gebaeudeteil = New System.Windows.Forms.TextBox()
        Me.Label_Gebaeudeteil = New System.Windows.Forms.Label()
        Me.Text_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_Strasse = New System.Windows.Forms.Label()
        Me.Label_PLZ = New System.Windows.Forms.Label()
        Me.Text_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_Ort = New System.Windows.Forms.TextBox()
        Me.Label_Ort = New System.Windows.Forms.Label()
        Me.Text_Flurstueck = New System.Windows.Forms.TextBox()
        Me.Label_Flurstueck = New System.Windows.Forms.Label()
        Me.Text_Gemarkung = New System.Windows.Forms.TextBox()
        Me.Label_Gemarkung = New System.Windows.Forms.Label()
        Me.Text_Datum_Bearbeitet = New System.Windows.Forms.TextBox()
        Me.Label_Datum_Bearbeitet = New System.Windows.Forms.Label()
        Me.Text_Datum_Erstellt = New System.Windows.Forms.TextBox()
        Me.Label_Bauvorhaben = New System.Windows.Forms.Label()
        Me.Label_Datum_Erstellt = New System.Windows.Forms.Label()
        Me.Text_Bauvorhaben = New System.Windows.Forms.TextBox()
        Me.Text_ProjektNr = New System.Windows.Forms.TextBox()
        Me.Label_Kurzbezeichnung = New System.Windows.Forms.Label()
        Me.Label_ProjektNr = New System.Windows.Forms.Label()
        Me.Text_Kurzbezeichnung = New System.Windows.Forms.TextBox()
        Me.Text_Bearbeiter = New System.Windows.Forms.TextBox()
        Me.Label_Bearbeiter = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Bauherr = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_BH_EMail = New System.Windows.Forms.TextBox()
        Me.Label_BH_EMail = New System.Windows.Forms.Label()
        Me.Text_BH_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_BH_Strasse = New System.Windows.Forms.Label()
        Me.Label_BH_PLZ = New System.Windows.Forms.Label()
        Me.Text_BH_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_BH_Ort = New System.Windows.Forms.TextBox()
        Me.Label_BH_Ort = New System.Windows.Forms.Label()
        Me.Label_BH_Name_1 = New System.Windows.Forms.Label()
        Me.Text_BH_Name_1 = New System.Windows.Forms.TextBox()
        Me.Text_BH_Telefon = New System.Windows.Forms.TextBox()
        Me.Label_BH_Name_2 = New System.Windows.Forms.Label()
        Me.Label_BH_Telefon = New System.Windows.Forms.Label()
        Me.Text_BH_Name_2 = New System.Windows.Forms.TextBox()
        Me.Text_BH_Fax = New System.Windows.Forms.TextBox()
        Me.Label_BH_Fax = New System.Windows.Forms.Label()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Architekt = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_A_EMail = New System.Windows.Forms.TextBox()
        Me.Label_A_EMail = New System.Windows.Forms.Label()
        Me.Text_A_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_A_Strasse = New System.Windows.Forms.Label()
        Me.Label_A_PLZ = New System.Windows.Forms.Label()
        Me.Text_A_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_A_Ort = New System.Windows.Forms.TextBox()
        Me.Label_A_Ort = New System.Windows.Forms.Label()
        Me.Label_A_Name_1 = New System.Windows.Forms.Label()
        Me.Text_A_Name_1 = New System.Windows.Forms.TextBox()
        Me.Text_A_Telefon = New System.Windows.Forms.TextBox()
        Me.Label_A_Name_2 = New System.Windows.Forms.Label()
        Me.Label_A_Telefon = New System.Windows.Forms.Label()
        Me.Text_A_Name_2 = New System.Windows.Forms.TextBox()
        Me.Text_A_Fax = New System.Windows.Forms.TextBox()
        Me.Label_A_Fax = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Fachplaner = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_F_EMail = New System.Windows.Forms.TextBox()
        Me.Label_F_EMail = New System.Windows.Forms.Label()
        Me.Text_F_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_F_Strasse = New System.Windows.Forms.Label()
        Me.Label_F_PLZ = New System.Windows.Forms.Label()
        Me.Text_F_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_F_Ort = New System.Windows.Forms.TextBox()
        Me.Label_F_Ort = New System.Windows.Forms.Label()
        Me.Label_F_Name_1 = New System.Windows.Forms.Label()
        Me.Text_F_Name_1 = New System.Windows.Forms.TextBox()
        Me.Text_F_Telefon = New System.Windows.Forms.TextBox()
        Me.Label_F_Name_2 = New System.Windows.Forms.Label()
        Me.Label_F_Telefon = New System.Windows.Forms.Label()
        Me.Text_F_Name_2 = New System.Windows.Forms.TextBox()
        Me.Text_F_Fax = New System.Windows.Forms.TextBox()
        Me.Label_F_Fax = New System.Windows.Forms.Label()
        Me.Label_Bezeichnung = New System.Windows.Forms.Label()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Projekt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Projekt.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.Group_Bauherr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Bauherr.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.Group_Architekt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Architekt.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.Group_Fachplaner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Fachplaner.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Projekt)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(638, 342)
        '
        'Group_Projekt
        '
        Me.Group_Projekt.Controls.Add(Me.Label_Ausstelldatum)
        Me.Group_Projekt.Controls.Add(Me.DateAktuell)
        Me.Group_Projekt.Controls.Add(Me.Text_Bemerkung)
        Me.Group_Projekt.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Projekt.Controls.Add(Me.Text_Gebaeudeteil)
        Me.Group_Projekt.Controls.Add(Me.Label_Gebaeudeteil)
        Me.Group_Projekt.Controls.Add(Me.Text_PLZ)
        Me.Group_Projekt.Controls.Add(Me.Label_Strasse)
        Me.Group_Projekt.Controls.Add(Me.Label_PLZ)
        Me.Group_Projekt.Controls.Add(Me.Text_Strasse)
        Me.Group_Projekt.Controls.Add(Me.Text_Ort)
        Me.Group_Projekt.Controls.Add(Me.Label_Ort)
        Me.Group_Projekt.Controls.Add(Me.Text_Flurstueck)
        Me.Group_Projekt.Controls.Add(Me.Label_Flurstueck)
        Me.Group_Projekt.Controls.Add(Me.Text_Gemarkung)
        Me.Group_Projekt.Controls.Add(Me.Label_Gemarkung)
        Me.Group_Projekt.Controls.Add(Me.Text_Datum_Bearbeitet)
        Me.Group_Projekt.Controls.Add(Me.Label_Datum_Bearbeitet)
        Me.Group_Projekt.Controls.Add(Me.Text_Datum_Erstellt)
        Me.Group_Projekt.Controls.Add(Me.Label_Bauvorhaben)
        Me.Group_Projekt.Controls.Add(Me.Label_Datum_Erstellt)
        Me.Group_Projekt.Controls.Add(Me.Text_Bauvorhaben)
        Me.Group_Projekt.Controls.Add(Me.Text_ProjektNr)
        Me.Group_Projekt.Controls.Add(Me.Label_Kurzbezeichnung)
        Me.Group_Projekt.Controls.Add(Me.Label_ProjektNr)
        Me.Group_Projekt.Controls.Add(Me.Text_Kurzbezeichnung)
        Me.Group_Projekt.Controls.Add(Me.Text_Bearbeiter)
        Me.Group_Projekt.Controls.Add(Me.Label_Bearbeiter)
        Me.Group_Projekt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Projekt.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Projekt.Location = New System.Drawing.Point(0, 0)
        Me.Group_Projekt.Name = "Group_Projekt"
        Me.Group_Projekt.Size = New System.Drawing.Size(638, 342)
        Me.Group_Projekt.TabIndex = 0
        Me.Group_Projekt.Text = "Projekt"
        Me.Group_Projekt.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Label_Ausstelldatum
        '
        Me.Label_Ausstelldatum.AutoSize = True
        Me.Label_Ausstelldatum.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ausstelldatum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Ausstelldatum.Location = New System.Drawing.Point(22, 237)
        Me.Label_Ausstelldatum.Name = "Label_Ausstelldatum"
        Me.Label_Ausstelldatum.Size = New System.Drawing.Size(72, 13)
        Me.Label_Ausstelldatum.TabIndex = 130
        Me.Label_Ausstelldatum.Text = "Ausstelldatum"
        '
        'DateAktuell
        '
        Me.DateAktuell.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateAktuell.Location = New System.Drawing.Point(154, 235)
        Me.DateAktuell.Name = "DateAktuell"
        Me.DateAktuell.Size = New System.Drawing.Size(170, 20)
        Me.DateAktuell.TabIndex = 17
        '
        'Text_Bemerkung
        '
        Me.Text_Bemerkung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bemerkung.Location = New System.Drawing.Point(154, 261)
        Me.Text_Bemerkung.Multiline = True
        Me.Text_Bemerkung.Name = "Text_Bemerkung"
        Me.Text_Bemerkung.Size = New System.Drawing.Size(471, 72)
        Me.Text_Bemerkung.TabIndex = 18
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bemerkung.Location = New System.Drawing.Point(22, 262)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(126, 16)
        Me.Label_Bemerkung.TabIndex = 113
        Me.Label_Bemerkung.Text = "Bemerkung"
        Me.Label_Bemerkung.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Gebaeudeteil
        '
        Me.Text_Gebaeudeteil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Gebaeudeteil.Location = New System.Drawing.Point(154, 209)
        Me.Text_Gebaeudeteil.Name = "Text_Gebaeudeteil"
        Me.Text_Gebaeudeteil.Size = New System.Drawing.Size(170, 20)
        Me.Text_Gebaeudeteil.TabIndex = 12
        '
        'Label_Gebaeudeteil
        '
        Me.Label_Gebaeudeteil.BackColor = System.Drawing.Color.Transparent
        Me.Label_Gebaeudeteil.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Gebaeudeteil.Location = New System.Drawing.Point(22, 210)
        Me.Label_Gebaeudeteil.Name = "Label_Gebaeudeteil"
        Me.Label_Gebaeudeteil.Size = New System.Drawing.Size(126, 16)
        Me.Label_Gebaeudeteil.TabIndex = 111
        Me.Label_Gebaeudeteil.Text = "Gebäudeteil"
        Me.Label_Gebaeudeteil.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_PLZ
        '
        Me.Text_PLZ.Location = New System.Drawing.Point(154, 158)
        Me.Text_PLZ.Name = "Text_PLZ"
        Me.Text_PLZ.Size = New System.Drawing.Size(88, 20)
        Me.Text_PLZ.TabIndex = 10
        '
        'Label_Strasse
        '
        Me.Label_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Strasse.Location = New System.Drawing.Point(22, 132)
        Me.Label_Strasse.Name = "Label_Strasse"
        Me.Label_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_Strasse.TabIndex = 107
        Me.Label_Strasse.Text = "Straße"
        Me.Label_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_PLZ
        '
        Me.Label_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_PLZ.Location = New System.Drawing.Point(22, 158)
        Me.Label_PLZ.Name = "Label_PLZ"
        Me.Label_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_PLZ.TabIndex = 109
        Me.Label_PLZ.Text = "PLZ"
        Me.Label_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Strasse
        '
        Me.Text_Strasse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Strasse.Location = New System.Drawing.Point(154, 131)
        Me.Text_Strasse.Name = "Text_Strasse"
        Me.Text_Strasse.Size = New System.Drawing.Size(170, 20)
        Me.Text_Strasse.TabIndex = 5
        '
        'Text_Ort
        '
        Me.Text_Ort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Ort.Location = New System.Drawing.Point(154, 183)
        Me.Text_Ort.Name = "Text_Ort"
        Me.Text_Ort.Size = New System.Drawing.Size(170, 20)
        Me.Text_Ort.TabIndex = 11
        '
        'Label_Ort
        '
        Me.Label_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Ort.Location = New System.Drawing.Point(22, 184)
        Me.Label_Ort.Name = "Label_Ort"
        Me.Label_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_Ort.TabIndex = 108
        Me.Label_Ort.Text = "Ort"
        Me.Label_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Flurstueck
        '
        Me.Text_Flurstueck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Flurstueck.Location = New System.Drawing.Point(468, 131)
        Me.Text_Flurstueck.Name = "Text_Flurstueck"
        Me.Text_Flurstueck.Size = New System.Drawing.Size(157, 20)
        Me.Text_Flurstueck.TabIndex = 9
        '
        'Label_Flurstueck
        '
        Me.Label_Flurstueck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Flurstueck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Flurstueck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Flurstueck.Location = New System.Drawing.Point(336, 132)
        Me.Label_Flurstueck.Name = "Label_Flurstueck"
        Me.Label_Flurstueck.Size = New System.Drawing.Size(121, 16)
        Me.Label_Flurstueck.TabIndex = 103
        Me.Label_Flurstueck.Text = "Flurstücknummer"
        Me.Label_Flurstueck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Gemarkung
        '
        Me.Text_Gemarkung.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Gemarkung.Location = New System.Drawing.Point(468, 105)
        Me.Text_Gemarkung.Name = "Text_Gemarkung"
        Me.Text_Gemarkung.Size = New System.Drawing.Size(157, 20)
        Me.Text_Gemarkung.TabIndex = 8
        '
        'Label_Gemarkung
        '
        Me.Label_Gemarkung.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Gemarkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Gemarkung.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Gemarkung.Location = New System.Drawing.Point(336, 106)
        Me.Label_Gemarkung.Name = "Label_Gemarkung"
        Me.Label_Gemarkung.Size = New System.Drawing.Size(126, 16)
        Me.Label_Gemarkung.TabIndex = 101
        Me.Label_Gemarkung.Text = "Gemarkung"
        Me.Label_Gemarkung.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Datum_Bearbeitet
        '
        Me.Text_Datum_Bearbeitet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Datum_Bearbeitet.Location = New System.Drawing.Point(468, 80)
        Me.Text_Datum_Bearbeitet.Name = "Text_Datum_Bearbeitet"
        Me.Text_Datum_Bearbeitet.Size = New System.Drawing.Size(157, 20)
        Me.Text_Datum_Bearbeitet.TabIndex = 7
        '
        'Label_Datum_Bearbeitet
        '
        Me.Label_Datum_Bearbeitet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Datum_Bearbeitet.BackColor = System.Drawing.Color.Transparent
        Me.Label_Datum_Bearbeitet.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Datum_Bearbeitet.Location = New System.Drawing.Point(336, 81)
        Me.Label_Datum_Bearbeitet.Name = "Label_Datum_Bearbeitet"
        Me.Label_Datum_Bearbeitet.Size = New System.Drawing.Size(121, 16)
        Me.Label_Datum_Bearbeitet.TabIndex = 99
        Me.Label_Datum_Bearbeitet.Text = "Bearbeitet am"
        Me.Label_Datum_Bearbeitet.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Datum_Erstellt
        '
        Me.Text_Datum_Erstellt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Datum_Erstellt.Location = New System.Drawing.Point(468, 54)
        Me.Text_Datum_Erstellt.Name = "Text_Datum_Erstellt"
        Me.Text_Datum_Erstellt.Size = New System.Drawing.Size(157, 20)
        Me.Text_Datum_Erstellt.TabIndex = 6
        '
        'Label_Bauvorhaben
        '
        Me.Label_Bauvorhaben.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bauvorhaben.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bauvorhaben.Location = New System.Drawing.Point(22, 28)
        Me.Label_Bauvorhaben.Name = "Label_Bauvorhaben"
        Me.Label_Bauvorhaben.Size = New System.Drawing.Size(126, 16)
        Me.Label_Bauvorhaben.TabIndex = 89
        Me.Label_Bauvorhaben.Text = "Bauvorhaben"
        Me.Label_Bauvorhaben.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Datum_Erstellt
        '
        Me.Label_Datum_Erstellt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Datum_Erstellt.BackColor = System.Drawing.Color.Transparent
        Me.Label_Datum_Erstellt.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Datum_Erstellt.Location = New System.Drawing.Point(336, 55)
        Me.Label_Datum_Erstellt.Name = "Label_Datum_Erstellt"
        Me.Label_Datum_Erstellt.Size = New System.Drawing.Size(121, 16)
        Me.Label_Datum_Erstellt.TabIndex = 97
        Me.Label_Datum_Erstellt.Text = "Erstellt am"
        Me.Label_Datum_Erstellt.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Bauvorhaben
        '
        Me.Text_Bauvorhaben.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauvorhaben.Location = New System.Drawing.Point(154, 27)
        Me.Text_Bauvorhaben.Name = "Text_Bauvorhaben"
        Me.Text_Bauvorhaben.Size = New System.Drawing.Size(471, 20)
        Me.Text_Bauvorhaben.TabIndex = 1
        '
        'Text_ProjektNr
        '
        Me.Text_ProjektNr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_ProjektNr.Location = New System.Drawing.Point(154, 79)
        Me.Text_ProjektNr.Name = "Text_ProjektNr"
        Me.Text_ProjektNr.Size = New System.Drawing.Size(170, 20)
        Me.Text_ProjektNr.TabIndex = 3
        '
        'Label_Kurzbezeichnung
        '
        Me.Label_Kurzbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Kurzbezeichnung.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Kurzbezeichnung.Location = New System.Drawing.Point(22, 54)
        Me.Label_Kurzbezeichnung.Name = "Label_Kurzbezeichnung"
        Me.Label_Kurzbezeichnung.Size = New System.Drawing.Size(126, 16)
        Me.Label_Kurzbezeichnung.TabIndex = 91
        Me.Label_Kurzbezeichnung.Text = "Kurzbezeichnung"
        Me.Label_Kurzbezeichnung.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_ProjektNr
        '
        Me.Label_ProjektNr.BackColor = System.Drawing.Color.Transparent
        Me.Label_ProjektNr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_ProjektNr.Location = New System.Drawing.Point(22, 80)
        Me.Label_ProjektNr.Name = "Label_ProjektNr"
        Me.Label_ProjektNr.Size = New System.Drawing.Size(121, 16)
        Me.Label_ProjektNr.TabIndex = 95
        Me.Label_ProjektNr.Text = "ProjektNr."
        Me.Label_ProjektNr.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Kurzbezeichnung
        '
        Me.Text_Kurzbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Kurzbezeichnung.Location = New System.Drawing.Point(154, 53)
        Me.Text_Kurzbezeichnung.Name = "Text_Kurzbezeichnung"
        Me.Text_Kurzbezeichnung.Size = New System.Drawing.Size(170, 20)
        Me.Text_Kurzbezeichnung.TabIndex = 2
        '
        'Text_Bearbeiter
        '
        Me.Text_Bearbeiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bearbeiter.Location = New System.Drawing.Point(154, 105)
        Me.Text_Bearbeiter.Name = "Text_Bearbeiter"
        Me.Text_Bearbeiter.Size = New System.Drawing.Size(170, 20)
        Me.Text_Bearbeiter.TabIndex = 4
        '
        'Label_Bearbeiter
        '
        Me.Label_Bearbeiter.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bearbeiter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bearbeiter.Location = New System.Drawing.Point(22, 106)
        Me.Label_Bearbeiter.Name = "Label_Bearbeiter"
        Me.Label_Bearbeiter.Size = New System.Drawing.Size(126, 16)
        Me.Label_Bearbeiter.TabIndex = 93
        Me.Label_Bearbeiter.Text = "Bearbeiter"
        Me.Label_Bearbeiter.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Group_Bauherr)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(638, 342)
        '
        'Group_Bauherr
        '
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_EMail)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_EMail)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_PLZ)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Strasse)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_PLZ)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Strasse)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Ort)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Ort)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Name_1)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Name_1)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Telefon)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Name_2)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Telefon)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Name_2)
        Me.Group_Bauherr.Controls.Add(Me.Text_BH_Fax)
        Me.Group_Bauherr.Controls.Add(Me.Label_BH_Fax)
        Me.Group_Bauherr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Bauherr.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Bauherr.Location = New System.Drawing.Point(0, 0)
        Me.Group_Bauherr.Name = "Group_Bauherr"
        Me.Group_Bauherr.Size = New System.Drawing.Size(638, 342)
        Me.Group_Bauherr.TabIndex = 0
        Me.Group_Bauherr.Text = "Bauherr"
        Me.Group_Bauherr.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Text_BH_EMail
        '
        Me.Text_BH_EMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_EMail.Location = New System.Drawing.Point(154, 209)
        Me.Text_BH_EMail.Name = "Text_BH_EMail"
        Me.Text_BH_EMail.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_EMail.TabIndex = 7
        '
        'Label_BH_EMail
        '
        Me.Label_BH_EMail.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_EMail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_EMail.Location = New System.Drawing.Point(22, 210)
        Me.Label_BH_EMail.Name = "Label_BH_EMail"
        Me.Label_BH_EMail.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_EMail.TabIndex = 129
        Me.Label_BH_EMail.Text = "E-Mail"
        Me.Label_BH_EMail.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_BH_PLZ
        '
        Me.Text_BH_PLZ.Location = New System.Drawing.Point(154, 105)
        Me.Text_BH_PLZ.Name = "Text_BH_PLZ"
        Me.Text_BH_PLZ.Size = New System.Drawing.Size(88, 20)
        Me.Text_BH_PLZ.TabIndex = 3
        '
        'Label_BH_Strasse
        '
        Me.Label_BH_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Strasse.Location = New System.Drawing.Point(22, 80)
        Me.Label_BH_Strasse.Name = "Label_BH_Strasse"
        Me.Label_BH_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_Strasse.TabIndex = 125
        Me.Label_BH_Strasse.Text = "Straße"
        Me.Label_BH_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_BH_PLZ
        '
        Me.Label_BH_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_PLZ.Location = New System.Drawing.Point(22, 106)
        Me.Label_BH_PLZ.Name = "Label_BH_PLZ"
        Me.Label_BH_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_BH_PLZ.TabIndex = 127
        Me.Label_BH_PLZ.Text = "PLZ"
        Me.Label_BH_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_BH_Strasse
        '
        Me.Text_BH_Strasse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Strasse.Location = New System.Drawing.Point(154, 79)
        Me.Text_BH_Strasse.Name = "Text_BH_Strasse"
        Me.Text_BH_Strasse.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Strasse.TabIndex = 2
        '
        'Text_BH_Ort
        '
        Me.Text_BH_Ort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Ort.Location = New System.Drawing.Point(154, 131)
        Me.Text_BH_Ort.Name = "Text_BH_Ort"
        Me.Text_BH_Ort.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Ort.TabIndex = 4
        '
        'Label_BH_Ort
        '
        Me.Label_BH_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Ort.Location = New System.Drawing.Point(22, 132)
        Me.Label_BH_Ort.Name = "Label_BH_Ort"
        Me.Label_BH_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_Ort.TabIndex = 126
        Me.Label_BH_Ort.Text = "Ort"
        Me.Label_BH_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_BH_Name_1
        '
        Me.Label_BH_Name_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Name_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Name_1.Location = New System.Drawing.Point(22, 28)
        Me.Label_BH_Name_1.Name = "Label_BH_Name_1"
        Me.Label_BH_Name_1.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_Name_1.TabIndex = 118
        Me.Label_BH_Name_1.Text = "Name 1"
        Me.Label_BH_Name_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_BH_Name_1
        '
        Me.Text_BH_Name_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Name_1.Location = New System.Drawing.Point(154, 27)
        Me.Text_BH_Name_1.Name = "Text_BH_Name_1"
        Me.Text_BH_Name_1.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Name_1.TabIndex = 0
        '
        'Text_BH_Telefon
        '
        Me.Text_BH_Telefon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Telefon.Location = New System.Drawing.Point(154, 157)
        Me.Text_BH_Telefon.Name = "Text_BH_Telefon"
        Me.Text_BH_Telefon.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Telefon.TabIndex = 5
        '
        'Label_BH_Name_2
        '
        Me.Label_BH_Name_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Name_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Name_2.Location = New System.Drawing.Point(22, 54)
        Me.Label_BH_Name_2.Name = "Label_BH_Name_2"
        Me.Label_BH_Name_2.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_Name_2.TabIndex = 119
        Me.Label_BH_Name_2.Text = "Name 2"
        Me.Label_BH_Name_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_BH_Telefon
        '
        Me.Label_BH_Telefon.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Telefon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Telefon.Location = New System.Drawing.Point(22, 158)
        Me.Label_BH_Telefon.Name = "Label_BH_Telefon"
        Me.Label_BH_Telefon.Size = New System.Drawing.Size(121, 16)
        Me.Label_BH_Telefon.TabIndex = 121
        Me.Label_BH_Telefon.Text = "Telefon"
        Me.Label_BH_Telefon.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_BH_Name_2
        '
        Me.Text_BH_Name_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Name_2.Location = New System.Drawing.Point(154, 53)
        Me.Text_BH_Name_2.Name = "Text_BH_Name_2"
        Me.Text_BH_Name_2.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Name_2.TabIndex = 1
        '
        'Text_BH_Fax
        '
        Me.Text_BH_Fax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_BH_Fax.Location = New System.Drawing.Point(154, 183)
        Me.Text_BH_Fax.Name = "Text_BH_Fax"
        Me.Text_BH_Fax.Size = New System.Drawing.Size(170, 20)
        Me.Text_BH_Fax.TabIndex = 6
        '
        'Label_BH_Fax
        '
        Me.Label_BH_Fax.BackColor = System.Drawing.Color.Transparent
        Me.Label_BH_Fax.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_BH_Fax.Location = New System.Drawing.Point(22, 184)
        Me.Label_BH_Fax.Name = "Label_BH_Fax"
        Me.Label_BH_Fax.Size = New System.Drawing.Size(126, 16)
        Me.Label_BH_Fax.TabIndex = 120
        Me.Label_BH_Fax.Text = "Fax"
        Me.Label_BH_Fax.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.Group_Architekt)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(638, 342)
        '
        'Group_Architekt
        '
        Me.Group_Architekt.Controls.Add(Me.Text_A_EMail)
        Me.Group_Architekt.Controls.Add(Me.Label_A_EMail)
        Me.Group_Architekt.Controls.Add(Me.Text_A_PLZ)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Strasse)
        Me.Group_Architekt.Controls.Add(Me.Label_A_PLZ)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Strasse)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Ort)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Ort)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Name_1)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Name_1)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Telefon)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Name_2)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Telefon)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Name_2)
        Me.Group_Architekt.Controls.Add(Me.Text_A_Fax)
        Me.Group_Architekt.Controls.Add(Me.Label_A_Fax)
        Me.Group_Architekt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Architekt.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Architekt.Location = New System.Drawing.Point(0, 0)
        Me.Group_Architekt.Name = "Group_Architekt"
        Me.Group_Architekt.Size = New System.Drawing.Size(638, 342)
        Me.Group_Architekt.TabIndex = 0
        Me.Group_Architekt.Text = "Architekt"
        Me.Group_Architekt.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Text_A_EMail
        '
        Me.Text_A_EMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_EMail.Location = New System.Drawing.Point(154, 209)
        Me.Text_A_EMail.Name = "Text_A_EMail"
        Me.Text_A_EMail.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_EMail.TabIndex = 8
        '
        'Label_A_EMail
        '
        Me.Label_A_EMail.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_EMail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_EMail.Location = New System.Drawing.Point(22, 210)
        Me.Label_A_EMail.Name = "Label_A_EMail"
        Me.Label_A_EMail.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_EMail.TabIndex = 165
        Me.Label_A_EMail.Text = "E-Mail"
        Me.Label_A_EMail.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_A_PLZ
        '
        Me.Text_A_PLZ.Location = New System.Drawing.Point(154, 105)
        Me.Text_A_PLZ.Name = "Text_A_PLZ"
        Me.Text_A_PLZ.Size = New System.Drawing.Size(88, 20)
        Me.Text_A_PLZ.TabIndex = 4
        '
        'Label_A_Strasse
        '
        Me.Label_A_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Strasse.Location = New System.Drawing.Point(22, 80)
        Me.Label_A_Strasse.Name = "Label_A_Strasse"
        Me.Label_A_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_Strasse.TabIndex = 161
        Me.Label_A_Strasse.Text = "Straße"
        Me.Label_A_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_A_PLZ
        '
        Me.Label_A_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_PLZ.Location = New System.Drawing.Point(22, 106)
        Me.Label_A_PLZ.Name = "Label_A_PLZ"
        Me.Label_A_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_A_PLZ.TabIndex = 163
        Me.Label_A_PLZ.Text = "PLZ"
        Me.Label_A_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_A_Strasse
        '
        Me.Text_A_Strasse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Strasse.Location = New System.Drawing.Point(154, 79)
        Me.Text_A_Strasse.Name = "Text_A_Strasse"
        Me.Text_A_Strasse.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Strasse.TabIndex = 3
        '
        'Text_A_Ort
        '
        Me.Text_A_Ort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Ort.Location = New System.Drawing.Point(154, 131)
        Me.Text_A_Ort.Name = "Text_A_Ort"
        Me.Text_A_Ort.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Ort.TabIndex = 5
        '
        'Label_A_Ort
        '
        Me.Label_A_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Ort.Location = New System.Drawing.Point(22, 132)
        Me.Label_A_Ort.Name = "Label_A_Ort"
        Me.Label_A_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_Ort.TabIndex = 162
        Me.Label_A_Ort.Text = "Ort"
        Me.Label_A_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_A_Name_1
        '
        Me.Label_A_Name_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Name_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Name_1.Location = New System.Drawing.Point(22, 28)
        Me.Label_A_Name_1.Name = "Label_A_Name_1"
        Me.Label_A_Name_1.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_Name_1.TabIndex = 154
        Me.Label_A_Name_1.Text = "Name 1"
        Me.Label_A_Name_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_A_Name_1
        '
        Me.Text_A_Name_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Name_1.Location = New System.Drawing.Point(154, 27)
        Me.Text_A_Name_1.Name = "Text_A_Name_1"
        Me.Text_A_Name_1.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Name_1.TabIndex = 1
        '
        'Text_A_Telefon
        '
        Me.Text_A_Telefon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Telefon.Location = New System.Drawing.Point(154, 157)
        Me.Text_A_Telefon.Name = "Text_A_Telefon"
        Me.Text_A_Telefon.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Telefon.TabIndex = 6
        '
        'Label_A_Name_2
        '
        Me.Label_A_Name_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Name_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Name_2.Location = New System.Drawing.Point(22, 54)
        Me.Label_A_Name_2.Name = "Label_A_Name_2"
        Me.Label_A_Name_2.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_Name_2.TabIndex = 155
        Me.Label_A_Name_2.Text = "Name 2"
        Me.Label_A_Name_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_A_Telefon
        '
        Me.Label_A_Telefon.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Telefon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Telefon.Location = New System.Drawing.Point(22, 158)
        Me.Label_A_Telefon.Name = "Label_A_Telefon"
        Me.Label_A_Telefon.Size = New System.Drawing.Size(121, 16)
        Me.Label_A_Telefon.TabIndex = 157
        Me.Label_A_Telefon.Text = "Telefon"
        Me.Label_A_Telefon.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_A_Name_2
        '
        Me.Text_A_Name_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Name_2.Location = New System.Drawing.Point(154, 53)
        Me.Text_A_Name_2.Name = "Text_A_Name_2"
        Me.Text_A_Name_2.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Name_2.TabIndex = 2
        '
        'Text_A_Fax
        '
        Me.Text_A_Fax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_A_Fax.Location = New System.Drawing.Point(154, 183)
        Me.Text_A_Fax.Name = "Text_A_Fax"
        Me.Text_A_Fax.Size = New System.Drawing.Size(170, 20)
        Me.Text_A_Fax.TabIndex = 7
        '
        'Label_A_Fax
        '
        Me.Label_A_Fax.BackColor = System.Drawing.Color.Transparent
        Me.Label_A_Fax.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_A_Fax.Location = New System.Drawing.Point(22, 184)
        Me.Label_A_Fax.Name = "Label_A_Fax"
        Me.Label_A_Fax.Size = New System.Drawing.Size(126, 16)
        Me.Label_A_Fax.TabIndex = 156
        Me.Label_A_Fax.Text = "Fax"
        Me.Label_A_Fax.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.Group_Fachplaner)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(638, 342)
        '
        'Group_Fachplaner
        '
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_EMail)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_EMail)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_PLZ)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Strasse)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_PLZ)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Strasse)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Ort)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Ort)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Name_1)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Name_1)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Telefon)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Name_2)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Telefon)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Name_2)
        Me.Group_Fachplaner.Controls.Add(Me.Text_F_Fax)
        Me.Group_Fachplaner.Controls.Add(Me.Label_F_Fax)
        Me.Group_Fachplaner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Group_Fachplaner.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Fachplaner.Location = New System.Drawing.Point(0, 0)
        Me.Group_Fachplaner.Name = "Group_Fachplaner"
        Me.Group_Fachplaner.Size = New System.Drawing.Size(638, 342)
        Me.Group_Fachplaner.TabIndex = 0
        Me.Group_Fachplaner.Text = "Fachplaner"
        Me.Group_Fachplaner.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Text_F_EMail
        '
        Me.Text_F_EMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_EMail.Location = New System.Drawing.Point(154, 209)
        Me.Text_F_EMail.Name = "Text_F_EMail"
        Me.Text_F_EMail.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_EMail.TabIndex = 7
        '
        'Label_F_EMail
        '
        Me.Label_F_EMail.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_EMail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_EMail.Location = New System.Drawing.Point(22, 210)
        Me.Label_F_EMail.Name = "Label_F_EMail"
        Me.Label_F_EMail.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_EMail.TabIndex = 165
        Me.Label_F_EMail.Text = "E-Mail"
        Me.Label_F_EMail.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_F_PLZ
        '
        Me.Text_F_PLZ.Location = New System.Drawing.Point(154, 105)
        Me.Text_F_PLZ.Name = "Text_F_PLZ"
        Me.Text_F_PLZ.Size = New System.Drawing.Size(88, 20)
        Me.Text_F_PLZ.TabIndex = 3
        '
        'Label_F_Strasse
        '
        Me.Label_F_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Strasse.Location = New System.Drawing.Point(22, 80)
        Me.Label_F_Strasse.Name = "Label_F_Strasse"
        Me.Label_F_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Strasse.TabIndex = 161
        Me.Label_F_Strasse.Text = "Straße"
        Me.Label_F_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_F_PLZ
        '
        Me.Label_F_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_PLZ.Location = New System.Drawing.Point(22, 106)
        Me.Label_F_PLZ.Name = "Label_F_PLZ"
        Me.Label_F_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_F_PLZ.TabIndex = 163
        Me.Label_F_PLZ.Text = "PLZ"
        Me.Label_F_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_F_Strasse
        '
        Me.Text_F_Strasse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Strasse.Location = New System.Drawing.Point(154, 79)
        Me.Text_F_Strasse.Name = "Text_F_Strasse"
        Me.Text_F_Strasse.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Strasse.TabIndex = 2
        '
        'Text_F_Ort
        '
        Me.Text_F_Ort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Ort.Location = New System.Drawing.Point(154, 131)
        Me.Text_F_Ort.Name = "Text_F_Ort"
        Me.Text_F_Ort.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Ort.TabIndex = 4
        '
        'Label_F_Ort
        '
        Me.Label_F_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Ort.Location = New System.Drawing.Point(22, 132)
        Me.Label_F_Ort.Name = "Label_F_Ort"
        Me.Label_F_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Ort.TabIndex = 162
        Me.Label_F_Ort.Text = "Ort"
        Me.Label_F_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_F_Name_1
        '
        Me.Label_F_Name_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Name_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Name_1.Location = New System.Drawing.Point(22, 28)
        Me.Label_F_Name_1.Name = "Label_F_Name_1"
        Me.Label_F_Name_1.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Name_1.TabIndex = 154
        Me.Label_F_Name_1.Text = "Name 1"
        Me.Label_F_Name_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_F_Name_1
        '
        Me.Text_F_Name_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Name_1.Location = New System.Drawing.Point(154, 27)
        Me.Text_F_Name_1.Name = "Text_F_Name_1"
        Me.Text_F_Name_1.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Name_1.TabIndex = 0
        '
        'Text_F_Telefon
        '
        Me.Text_F_Telefon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Telefon.Location = New System.Drawing.Point(154, 157)
        Me.Text_F_Telefon.Name = "Text_F_Telefon"
        Me.Text_F_Telefon.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Telefon.TabIndex = 5
        '
        'Label_F_Name_2
        '
        Me.Label_F_Name_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Name_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Name_2.Location = New System.Drawing.Point(22, 54)
        Me.Label_F_Name_2.Name = "Label_F_Name_2"
        Me.Label_F_Name_2.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Name_2.TabIndex = 155
        Me.Label_F_Name_2.Text = "Name 2"
        Me.Label_F_Name_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_F_Telefon
        '
        Me.Label_F_Telefon.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Telefon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Telefon.Location = New System.Drawing.Point(22, 158)
        Me.Label_F_Telefon.Name = "Label_F_Telefon"
        Me.Label_F_Telefon.Size = New System.Drawing.Size(121, 16)
        Me.Label_F_Telefon.TabIndex = 157
        Me.Label_F_Telefon.Text = "Telefon"
        Me.Label_F_Telefon.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_F_Name_2
        '
        Me.Text_F_Name_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Name_2.Location = New System.Drawing.Point(154, 53)
        Me.Text_F_Name_2.Name = "Text_F_Name_2"
        Me.Text_F_Name_2.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Name_2.TabIndex = 1
        '
        'Text_F_Fax
        '
        Me.Text_F_Fax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_F_Fax.Location = New System.Drawing.Point(154, 183)
        Me.Text_F_Fax.Name = "Text_F_Fax"
        Me.Text_F_Fax.Size = New System.Drawing.Size(170, 20)
        Me.Text_F_Fax.TabIndex = 6
        '
        'Label_F_Fax
        '
        Me.Label_F_Fax.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Fax.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Fax.Location = New System.Drawing.Point(22, 184)
        Me.Label_F_Fax.Name = "Label_F_Fax"
        Me.Label_F_Fax.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Fax.TabIndex = 156
        Me.Label_F_Fax.Text = "Fax"
        Me.Label_F_Fax.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Bezeichnung
        '
        Me.Label_Bezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bezeichnung.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bezeichnung.Location = New System.Drawing.Point(9, 19)
        Me.Label_Bezeichnung.Name = "Label_Bezeichnung"
        Me.Label_Bezeichnung.Size = New System.Drawing.Size(87, 16)
        Me.Label_Bezeichnung.TabIndex = 96
        Me.Label_Bezeichnung.Text = "Bezeichnung"
        Me.Label_Bezeichnung.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(638, 342)
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(446, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 94
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(102, 18)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(316, 20)
        Me.Text_Bezeichnung.TabIndex = 92
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl2)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl3)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl4)
        Me.TabControl.Location = New System.Drawing.Point(12, 49)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(660, 385)
        Me.TabControl.TabIndex = 93
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Projekt"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Projekt"
        UltraTab2.Key = "Bauherr"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Bauherr"
        UltraTab3.Key = "Architekt"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Architekt"
        UltraTab4.Key = "Fachplaner"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Text = "Fachplaner"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(562, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 95
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Form_Allgemeines_Projektbeschreibung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(684, 462)
        Me.Controls.Add(Me.Label_Bezeichnung)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.Text_Bezeichnung)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_OK)
        Me.Name = "Form_Allgemeines_Projektbeschreibung"
        Me.Text = "Form_Allgemeines_Projektbeschreibung"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Projekt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Projekt.ResumeLayout(False)
        Me.Group_Projekt.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.Group_Bauherr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Bauherr.ResumeLayout(False)
        Me.Group_Bauherr.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.Group_Architekt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Architekt.ResumeLayout(False)
        Me.Group_Architekt.PerformLayout()
        Me.UltraTabPageControl4.ResumeLayout(False)
        CType(Me.Group_Fachplaner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Fachplaner.ResumeLayout(False)
        Me.Group_Fachplaner.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Architekt tab fields; their text boxes use TabIndex 1 to 8, while the Bauherr and Fachplaner
    ''' boxes start at 0.
    ''' </summary>
    Friend WithEvents Text_A_EMail As System.Windows.Forms.TextBox
    Friend WithEvents Label_A_EMail As System.Windows.Forms.Label
    Friend WithEvents Text_A_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Label_A_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_A_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_A_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_A_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_A_Ort As System.Windows.Forms.Label
    ''' <summary>
    ''' Caption for Text_Bezeichnung, which sits above the tab control on the form itself rather
    ''' than on a tab page.
    ''' </summary>
    Friend WithEvents Label_Bezeichnung As System.Windows.Forms.Label
    Friend WithEvents Label_A_Name_1 As System.Windows.Forms.Label
    Friend WithEvents Text_A_Name_1 As System.Windows.Forms.TextBox
    Friend WithEvents Text_A_Telefon As System.Windows.Forms.TextBox
    Friend WithEvents Label_A_Name_2 As System.Windows.Forms.Label
    Friend WithEvents Label_A_Telefon As System.Windows.Forms.Label
    Friend WithEvents Text_A_Name_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_BH_EMail As System.Windows.Forms.Label
    Friend WithEvents Text_A_Fax As System.Windows.Forms.TextBox
    Friend WithEvents Text_BH_EMail As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Page for the Projekt tab; it is the only page placed on screen at (11, 32), while the other
    ''' pages start parked at (-10000, -10000) until their tab is selected.
    ''' </summary>
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Projekt As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Ausstelldatum As System.Windows.Forms.Label
    ''' <summary>
    ''' Only date picker on the form; Ausstelldatum is picked here, while the created and edited
    ''' dates are plain text boxes.
    ''' </summary>
    Friend WithEvents DateAktuell As System.Windows.Forms.DateTimePicker
    Friend WithEvents Text_Bemerkung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Text_Gebaeudeteil As System.Windows.Forms.TextBox
    Friend WithEvents Label_Gebaeudeteil As System.Windows.Forms.Label
    Friend WithEvents Text_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Label_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_Ort As System.Windows.Forms.Label
    ''' <summary>
    ''' Right-column fields are anchored Top|Right, so they shift with the right edge instead of
    ''' stretching; the left column stretches via Top|Left|Right, and PLZ boxes keep their fixed
    ''' width of 88.
    ''' </summary>
    Friend WithEvents Text_Flurstueck As System.Windows.Forms.TextBox
    Friend WithEvents Label_Flurstueck As System.Windows.Forms.Label
    Friend WithEvents Text_Gemarkung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Gemarkung As System.Windows.Forms.Label
    Friend WithEvents Text_Datum_Bearbeitet As System.Windows.Forms.TextBox
    Friend WithEvents Label_Datum_Bearbeitet As System.Windows.Forms.Label
    Friend WithEvents Text_Datum_Erstellt As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bauvorhaben As System.Windows.Forms.Label
    Friend WithEvents Label_Datum_Erstellt As System.Windows.Forms.Label
    Friend WithEvents Text_Bauvorhaben As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Projekt tab order runs down the left column (Bauvorhaben 1 to Strasse 5), then the right
    ''' column (Erstellt 6 to Flurstück 9), then PLZ 10, Ort 11, Gebäudeteil 12, DateAktuell 17,
    ''' Bemerkung 18.
    ''' </summary>
    Friend WithEvents Text_ProjektNr As System.Windows.Forms.TextBox
    Friend WithEvents Label_Kurzbezeichnung As System.Windows.Forms.Label
    Friend WithEvents Label_ProjektNr As System.Windows.Forms.Label
    Friend WithEvents Text_Kurzbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bearbeiter As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bearbeiter As System.Windows.Forms.Label
    Friend WithEvents Text_BH_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Architekt As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_A_Fax As System.Windows.Forms.Label
    Friend WithEvents Label_BH_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_BH_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_BH_Strasse As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Registered as the tab control's SharedControlsPage, but no controls are added to it.
    ''' </summary>
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents Label_F_EMail As System.Windows.Forms.Label
    Friend WithEvents Text_F_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Text_F_EMail As System.Windows.Forms.TextBox
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents Label_F_Strasse As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_PLZ As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds four tabs whose Key values match their captions; TabStop is False, so Tab moves
    ''' through the fields rather than onto the tab strip.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Bauherr As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_BH_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_BH_Ort As System.Windows.Forms.Label
    Friend WithEvents Label_BH_Name_1 As System.Windows.Forms.Label
    Friend WithEvents Text_BH_Name_1 As System.Windows.Forms.TextBox
    Friend WithEvents Text_BH_Telefon As System.Windows.Forms.TextBox
    Friend WithEvents Label_BH_Name_2 As System.Windows.Forms.Label
    Friend WithEvents Label_BH_Telefon As System.Windows.Forms.Label
    Friend WithEvents Text_BH_Name_2 As System.Windows.Forms.TextBox
    Friend WithEvents Text_BH_Fax As System.Windows.Forms.TextBox
    Friend WithEvents Label_BH_Fax As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Fachplaner As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_F_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_F_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Ort As System.Windows.Forms.Label
    Friend WithEvents Label_F_Name_1 As System.Windows.Forms.Label
    Friend WithEvents Text_F_Name_1 As System.Windows.Forms.TextBox
    Friend WithEvents Text_F_Telefon As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Name_2 As System.Windows.Forms.Label
    Friend WithEvents Label_F_Telefon As System.Windows.Forms.Label
    Friend WithEvents Text_F_Name_2 As System.Windows.Forms.TextBox
    Friend WithEvents Text_F_Fax As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Fax As System.Windows.Forms.Label
    ''' <summary>
    ''' The OK and Abbrechen buttons are anchored Top|Right, so they stay at the top-right corner
    ''' when the form is resized.
    ''' </summary>
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
End Namespace
