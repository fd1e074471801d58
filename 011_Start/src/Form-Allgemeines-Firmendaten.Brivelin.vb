' Designer-generated half of a settings dialog with three tabs: company data, working directories,
' and image quality plus decimal separator, with OK and Abbrechen buttons above them.
' InitializeComponent creates every control, suspends layout and begins ISupportInitialize on the
' groups, track bars and tab control, sets properties, then ends init and resumes layout in
' reverse order. The fields are Friend WithEvents, so the other part of this partial class can
' attach Handles clauses and read their values.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Firmendaten
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, so managed components must not
        ' be touched; components stays Nothing when no designer component needed a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs in both paths so the base form can release its child controls and window handle.
        MyBase.Dispose(disposing)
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
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Firmendaten = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Buerozeile = New System.Windows.Forms.TextBox()
        Me.Label_Buerozeile = New System.Windows.Forms.Label()
        Me.Text_Bafa = New System.Windows.Forms.TextBox()
        Me.Label_Bafa = New System.Windows.Forms.Label()
        Me.Text_dena = New System.Windows.Forms.TextBox()
        Me.Label_dena = New System.Windows.Forms.Label()
        Me.Text_EMail = New System.Windows.Forms.TextBox()
        Me.Label_F_EMail = New System.Windows.Forms.Label()
        Me.Text_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_F_Strasse = New System.Windows.Forms.Label()
        Me.Label_F_PLZ = New System.Windows.Forms.Label()
        Me.Text_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_Ort = New System.Windows.Forms.TextBox()
        Me.Label_F_Ort = New System.Windows.Forms.Label()
        Me.Label_F_Name_1 = New System.Windows.Forms.Label()
        Me.Text_Name_1 = New System.Windows.Forms.TextBox()
        Me.Text_Telefon = New System.Windows.Forms.TextBox()
        Me.Label_F_Name_2 = New System.Windows.Forms.Label()
        Me.Label_F_Telefon = New System.Windows.Forms.Label()
        Me.Text_Name_2 = New System.Windows.Forms.TextBox()
        Me.Text_Fax = New System.Windows.Forms.TextBox()
        Me.Label_F_Fax = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Arbeitsverzeichnisse = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Temp = New System.Windows.Forms.Label()
        Me.Text_Temp_Datei = New System.Windows.Forms.TextBox()
        Me.Label_Speichern_1 = New System.Windows.Forms.Label()
        Me.Text_Projekt_Speichern = New System.Windows.Forms.TextBox()
        Me.Label_Projekt = New System.Windows.Forms.Label()
        Me.Label_Laden_1 = New System.Windows.Forms.Label()
        Me.Text_Projekt_Laden = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Bildqualitaet = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Auswahl_Dezimaltrennzeichen = New System.Windows.Forms.ComboBox()
        Me.Label_Dezimaltrennzeichen = New System.Windows.Forms.Label()
        Me.Label_Bildqualitaet_Druck = New System.Windows.Forms.Label()
        Me.Track_Scale_Import = New System.Windows.Forms.TrackBar()
        Me.Track_Scale_Print = New System.Windows.Forms.TrackBar()
        Me.Label_Bildqualitaet_Import = New System.Windows.Forms.Label()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Firmendaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Firmendaten.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.Group_Arbeitsverzeichnisse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Arbeitsverzeichnisse.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.Group_Bildqualitaet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Bildqualitaet.SuspendLayout()
        CType(Me.Track_Scale_Import, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Track_Scale_Print, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Firmendaten)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(638, 316)
        '
        'Group_Firmendaten
        '
        Me.Group_Firmendaten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Buerozeile)
        Me.Group_Firmendaten.Controls.Add(Me.Label_Buerozeile)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Bafa)
        Me.Group_Firmendaten.Controls.Add(Me.Label_Bafa)
        Me.Group_Firmendaten.Controls.Add(Me.Text_dena)
        Me.Group_Firmendaten.Controls.Add(Me.Label_dena)
        Me.Group_Firmendaten.Controls.Add(Me.Text_EMail)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_EMail)
        Me.Group_Firmendaten.Controls.Add(Me.Text_PLZ)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Strasse)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_PLZ)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Strasse)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Ort)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Ort)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Name_1)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Name_1)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Telefon)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Name_2)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Telefon)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Name_2)
        Me.Group_Firmendaten.Controls.Add(Me.Text_Fax)
        Me.Group_Firmendaten.Controls.Add(Me.Label_F_Fax)
        Me.Group_Firmendaten.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder
        Me.Group_Firmendaten.Location = New System.Drawing.Point(0, 0)
        Me.Group_Firmendaten.Name = "Group_Firmendaten"
        Me.Group_Firmendaten.Size = New System.Drawing.Size(638, 317)
        Me.Group_Firmendaten.TabIndex = 0
        Me.Group_Firmendaten.Text = "Firmendaten"
        Me.Group_Firmendaten.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Text_Buerozeile
        '
        Me.Text_Buerozeile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Buerozeile.Location = New System.Drawing.Point(154, 287)
        Me.Text_Buerozeile.Name = "Text_Buerozeile"
        Me.Text_Buerozeile.Size = New System.Drawing.Size(469, 20)
        Me.Text_Buerozeile.TabIndex = 10
        '
        'Label_Buerozeile
        '
        Me.Label_Buerozeile.BackColor = System.Drawing.Color.Transparent
        Me.Label_Buerozeile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Buerozeile.Location = New System.Drawing.Point(22, 288)
        Me.Label_Buerozeile.Name = "Label_Buerozeile"
        Me.Label_Buerozeile.Size = New System.Drawing.Size(126, 16)
        Me.Label_Buerozeile.TabIndex = 187
        Me.Label_Buerozeile.Text = "Bürozeile"
        Me.Label_Buerozeile.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Bafa
        '
        Me.Text_Bafa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bafa.Location = New System.Drawing.Point(154, 261)
        Me.Text_Bafa.Name = "Text_Bafa"
        Me.Text_Bafa.Size = New System.Drawing.Size(287, 20)
        Me.Text_Bafa.TabIndex = 9
        '
        'Label_Bafa
        '
        Me.Label_Bafa.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bafa.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bafa.Location = New System.Drawing.Point(22, 262)
        Me.Label_Bafa.Name = "Label_Bafa"
        Me.Label_Bafa.Size = New System.Drawing.Size(126, 16)
        Me.Label_Bafa.TabIndex = 185
        Me.Label_Bafa.Text = "Bafa Ausstellernummer"
        Me.Label_Bafa.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_dena
        '
        Me.Text_dena.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_dena.Location = New System.Drawing.Point(154, 235)
        Me.Text_dena.Name = "Text_dena"
        Me.Text_dena.Size = New System.Drawing.Size(287, 20)
        Me.Text_dena.TabIndex = 8
        '
        'Label_dena
        '
        Me.Label_dena.BackColor = System.Drawing.Color.Transparent
        Me.Label_dena.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_dena.Location = New System.Drawing.Point(22, 236)
        Me.Label_dena.Name = "Label_dena"
        Me.Label_dena.Size = New System.Drawing.Size(126, 16)
        Me.Label_dena.TabIndex = 183
        Me.Label_dena.Text = "dena Ausstellernummer"
        Me.Label_dena.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_EMail
        '
        Me.Text_EMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_EMail.Location = New System.Drawing.Point(154, 209)
        Me.Text_EMail.Name = "Text_EMail"
        Me.Text_EMail.Size = New System.Drawing.Size(287, 20)
        Me.Text_EMail.TabIndex = 7
        '
        'Label_F_EMail
        '
        Me.Label_F_EMail.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_EMail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_EMail.Location = New System.Drawing.Point(22, 210)
        Me.Label_F_EMail.Name = "Label_F_EMail"
        Me.Label_F_EMail.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_EMail.TabIndex = 181
        Me.Label_F_EMail.Text = "E-Mail"
        Me.Label_F_EMail.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_PLZ
        '
        Me.Text_PLZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_PLZ.Location = New System.Drawing.Point(154, 105)
        Me.Text_PLZ.Name = "Text_PLZ"
        Me.Text_PLZ.Size = New System.Drawing.Size(287, 20)
        Me.Text_PLZ.TabIndex = 3
        '
        'Label_F_Strasse
        '
        Me.Label_F_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Strasse.Location = New System.Drawing.Point(22, 80)
        Me.Label_F_Strasse.Name = "Label_F_Strasse"
        Me.Label_F_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Strasse.TabIndex = 178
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
        Me.Label_F_PLZ.TabIndex = 180
        Me.Label_F_PLZ.Text = "PLZ"
        Me.Label_F_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Strasse
        '
        Me.Text_Strasse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Strasse.Location = New System.Drawing.Point(154, 79)
        Me.Text_Strasse.Name = "Text_Strasse"
        Me.Text_Strasse.Size = New System.Drawing.Size(287, 20)
        Me.Text_Strasse.TabIndex = 2
        '
        'Text_Ort
        '
        Me.Text_Ort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Ort.Location = New System.Drawing.Point(154, 131)
        Me.Text_Ort.Name = "Text_Ort"
        Me.Text_Ort.Size = New System.Drawing.Size(287, 20)
        Me.Text_Ort.TabIndex = 4
        '
        'Label_F_Ort
        '
        Me.Label_F_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Ort.Location = New System.Drawing.Point(22, 132)
        Me.Label_F_Ort.Name = "Label_F_Ort"
        Me.Label_F_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Ort.TabIndex = 179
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
        Me.Label_F_Name_1.TabIndex = 174
        Me.Label_F_Name_1.Text = "Firma/Büro"
        Me.Label_F_Name_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Name_1
        '
        Me.Text_Name_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name_1.Location = New System.Drawing.Point(154, 27)
        Me.Text_Name_1.Name = "Text_Name_1"
        Me.Text_Name_1.Size = New System.Drawing.Size(287, 20)
        Me.Text_Name_1.TabIndex = 0
        '
        'Text_Telefon
        '
        Me.Text_Telefon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Telefon.Location = New System.Drawing.Point(154, 157)
        Me.Text_Telefon.Name = "Text_Telefon"
        Me.Text_Telefon.Size = New System.Drawing.Size(287, 20)
        Me.Text_Telefon.TabIndex = 5
        '
        'Label_F_Name_2
        '
        Me.Label_F_Name_2.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Name_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Name_2.Location = New System.Drawing.Point(22, 54)
        Me.Label_F_Name_2.Name = "Label_F_Name_2"
        Me.Label_F_Name_2.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Name_2.TabIndex = 175
        Me.Label_F_Name_2.Text = "Aussteller"
        Me.Label_F_Name_2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_F_Telefon
        '
        Me.Label_F_Telefon.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Telefon.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Telefon.Location = New System.Drawing.Point(22, 158)
        Me.Label_F_Telefon.Name = "Label_F_Telefon"
        Me.Label_F_Telefon.Size = New System.Drawing.Size(121, 16)
        Me.Label_F_Telefon.TabIndex = 177
        Me.Label_F_Telefon.Text = "Telefon"
        Me.Label_F_Telefon.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Name_2
        '
        Me.Text_Name_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name_2.Location = New System.Drawing.Point(154, 53)
        Me.Text_Name_2.Name = "Text_Name_2"
        Me.Text_Name_2.Size = New System.Drawing.Size(287, 20)
        Me.Text_Name_2.TabIndex = 1
        '
        'Text_Fax
        '
        Me.Text_Fax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Fax.Location = New System.Drawing.Point(154, 183)
        Me.Text_Fax.Name = "Text_Fax"
        Me.Text_Fax.Size = New System.Drawing.Size(287, 20)
        Me.Text_Fax.TabIndex = 6
        '
        'Label_F_Fax
        '
        Me.Label_F_Fax.BackColor = System.Drawing.Color.Transparent
        Me.Label_F_Fax.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_F_Fax.Location = New System.Drawing.Point(22, 184)
        Me.Label_F_Fax.Name = "Label_F_Fax"
        Me.Label_F_Fax.Size = New System.Drawing.Size(126, 16)
        Me.Label_F_Fax.TabIndex = 176
        Me.Label_F_Fax.Text = "Fax"
        Me.Label_F_Fax.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.Group_Arbeitsverzeichnisse)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(638, 316)
        '
        'Group_Arbeitsverzeichnisse
        '
        Me.Group_Arbeitsverzeichnisse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Label_Temp)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Text_Temp_Datei)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Label_Speichern_1)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Text_Projekt_Speichern)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Label_Projekt)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Label_Laden_1)
        Me.Group_Arbeitsverzeichnisse.Controls.Add(Me.Text_Projekt_Laden)
        Me.Group_Arbeitsverzeichnisse.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder
        Me.Group_Arbeitsverzeichnisse.Location = New System.Drawing.Point(0, 0)
        Me.Group_Arbeitsverzeichnisse.Name = "Group_Arbeitsverzeichnisse"
        Me.Group_Arbeitsverzeichnisse.Size = New System.Drawing.Size(638, 317)
        Me.Group_Arbeitsverzeichnisse.TabIndex = 0
        Me.Group_Arbeitsverzeichnisse.Text = "Arbeitsverzeichnisse"
        Me.Group_Arbeitsverzeichnisse.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Label_Temp
        '
        Me.Label_Temp.BackColor = System.Drawing.Color.Transparent
        Me.Label_Temp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Temp.Location = New System.Drawing.Point(35, 118)
        Me.Label_Temp.Name = "Label_Temp"
        Me.Label_Temp.Size = New System.Drawing.Size(113, 48)
        Me.Label_Temp.TabIndex = 180
        Me.Label_Temp.Text = "Temporäre Auslagerungspfad (Volle Schreibrechte)"
        '
        'Text_Temp_Datei
        '
        Me.Text_Temp_Datei.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Temp_Datei.Location = New System.Drawing.Point(154, 117)
        Me.Text_Temp_Datei.Name = "Text_Temp_Datei"
        Me.Text_Temp_Datei.Size = New System.Drawing.Size(465, 20)
        Me.Text_Temp_Datei.TabIndex = 2
        '
        'Label_Speichern_1
        '
        Me.Label_Speichern_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Speichern_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Speichern_1.Location = New System.Drawing.Point(35, 80)
        Me.Label_Speichern_1.Name = "Label_Speichern_1"
        Me.Label_Speichern_1.Size = New System.Drawing.Size(113, 16)
        Me.Label_Speichern_1.TabIndex = 178
        Me.Label_Speichern_1.Text = "Speichern"
        Me.Label_Speichern_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Projekt_Speichern
        '
        Me.Text_Projekt_Speichern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Projekt_Speichern.Location = New System.Drawing.Point(154, 79)
        Me.Text_Projekt_Speichern.Name = "Text_Projekt_Speichern"
        Me.Text_Projekt_Speichern.Size = New System.Drawing.Size(465, 20)
        Me.Text_Projekt_Speichern.TabIndex = 1
        '
        'Label_Projekt
        '
        Me.Label_Projekt.BackColor = System.Drawing.Color.Transparent
        Me.Label_Projekt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Projekt.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Projekt.Location = New System.Drawing.Point(22, 28)
        Me.Label_Projekt.Name = "Label_Projekt"
        Me.Label_Projekt.Size = New System.Drawing.Size(126, 16)
        Me.Label_Projekt.TabIndex = 174
        Me.Label_Projekt.Text = "Projekt"
        Me.Label_Projekt.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Laden_1
        '
        Me.Label_Laden_1.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laden_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Laden_1.Location = New System.Drawing.Point(35, 54)
        Me.Label_Laden_1.Name = "Label_Laden_1"
        Me.Label_Laden_1.Size = New System.Drawing.Size(113, 16)
        Me.Label_Laden_1.TabIndex = 175
        Me.Label_Laden_1.Text = "Laden"
        Me.Label_Laden_1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Projekt_Laden
        '
        Me.Text_Projekt_Laden.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Projekt_Laden.Location = New System.Drawing.Point(154, 53)
        Me.Text_Projekt_Laden.Name = "Text_Projekt_Laden"
        Me.Text_Projekt_Laden.Size = New System.Drawing.Size(465, 20)
        Me.Text_Projekt_Laden.TabIndex = 0
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Group_Bildqualitaet)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(638, 316)
        '
        'Group_Bildqualitaet
        '
        Me.Group_Bildqualitaet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Bildqualitaet.Controls.Add(Me.Auswahl_Dezimaltrennzeichen)
        Me.Group_Bildqualitaet.Controls.Add(Me.Label_Dezimaltrennzeichen)
        Me.Group_Bildqualitaet.Controls.Add(Me.Label_Bildqualitaet_Druck)
        Me.Group_Bildqualitaet.Controls.Add(Me.Track_Scale_Import)
        Me.Group_Bildqualitaet.Controls.Add(Me.Track_Scale_Print)
        Me.Group_Bildqualitaet.Controls.Add(Me.Label_Bildqualitaet_Import)
        Me.Group_Bildqualitaet.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder
        Me.Group_Bildqualitaet.Location = New System.Drawing.Point(0, 0)
        Me.Group_Bildqualitaet.Name = "Group_Bildqualitaet"
        Me.Group_Bildqualitaet.Size = New System.Drawing.Size(638, 317)
        Me.Group_Bildqualitaet.TabIndex = 1
        Me.Group_Bildqualitaet.Text = "Bildqualität"
        Me.Group_Bildqualitaet.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Auswahl_Dezimaltrennzeichen
        '
        Me.Auswahl_Dezimaltrennzeichen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Dezimaltrennzeichen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auswahl_Dezimaltrennzeichen.FormattingEnabled = True
        Me.Auswahl_Dezimaltrennzeichen.Location = New System.Drawing.Point(147, 142)
        Me.Auswahl_Dezimaltrennzeichen.Name = "Auswahl_Dezimaltrennzeichen"
        Me.Auswahl_Dezimaltrennzeichen.Size = New System.Drawing.Size(140, 24)
        Me.Auswahl_Dezimaltrennzeichen.TabIndex = 2
        '
        'Label_Dezimaltrennzeichen
        '
        Me.Label_Dezimaltrennzeichen.BackColor = System.Drawing.Color.Transparent
        Me.Label_Dezimaltrennzeichen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Dezimaltrennzeichen.Location = New System.Drawing.Point(26, 147)
        Me.Label_Dezimaltrennzeichen.Name = "Label_Dezimaltrennzeichen"
        Me.Label_Dezimaltrennzeichen.Size = New System.Drawing.Size(115, 16)
        Me.Label_Dezimaltrennzeichen.TabIndex = 192
        Me.Label_Dezimaltrennzeichen.Text = "Dezimaltrennzeichen"
        Me.Label_Dezimaltrennzeichen.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Bildqualitaet_Druck
        '
        Me.Label_Bildqualitaet_Druck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bildqualitaet_Druck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bildqualitaet_Druck.Location = New System.Drawing.Point(26, 102)
        Me.Label_Bildqualitaet_Druck.Name = "Label_Bildqualitaet_Druck"
        Me.Label_Bildqualitaet_Druck.Size = New System.Drawing.Size(115, 16)
        Me.Label_Bildqualitaet_Druck.TabIndex = 190
        Me.Label_Bildqualitaet_Druck.Text = "Bildqualität (Druck)"
        Me.Label_Bildqualitaet_Druck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Track_Scale_Import
        '
        Me.Track_Scale_Import.BackColor = System.Drawing.Color.AliceBlue
        Me.Track_Scale_Import.Location = New System.Drawing.Point(147, 43)
        Me.Track_Scale_Import.Minimum = 4
        Me.Track_Scale_Import.Name = "Track_Scale_Import"
        Me.Track_Scale_Import.Size = New System.Drawing.Size(140, 45)
        Me.Track_Scale_Import.TabIndex = 0
        Me.Track_Scale_Import.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.Track_Scale_Import.Value = 5
        '
        'Track_Scale_Print
        '
        Me.Track_Scale_Print.Location = New System.Drawing.Point(147, 91)
        Me.Track_Scale_Print.Minimum = 4
        Me.Track_Scale_Print.Name = "Track_Scale_Print"
        Me.Track_Scale_Print.Size = New System.Drawing.Size(140, 45)
        Me.Track_Scale_Print.TabIndex = 1
        Me.Track_Scale_Print.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.Track_Scale_Print.Value = 10
        '
        'Label_Bildqualitaet_Import
        '
        Me.Label_Bildqualitaet_Import.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bildqualitaet_Import.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Bildqualitaet_Import.Location = New System.Drawing.Point(26, 54)
        Me.Label_Bildqualitaet_Import.Name = "Label_Bildqualitaet_Import"
        Me.Label_Bildqualitaet_Import.Size = New System.Drawing.Size(115, 16)
        Me.Label_Bildqualitaet_Import.TabIndex = 188
        Me.Label_Bildqualitaet_Import.Text = "Bildqualität (Import)"
        Me.Label_Bildqualitaet_Import.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl4)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl2)
        Me.TabControl.Location = New System.Drawing.Point(12, 49)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(660, 359)
        Me.TabControl.TabIndex = 3
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Firmendaten"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Firmendaten"
        UltraTab2.Key = "Arbeitsverzeichnisse"
        UltraTab2.TabPage = Me.UltraTabPageControl4
        UltraTab2.Text = "Arbeitsverzeichnisse"
        UltraTab3.Key = "Bildqualitaet"
        UltraTab3.TabPage = Me.UltraTabPageControl2
        UltraTab3.Text = "Bildqualität"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(638, 316)
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(562, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 5
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(446, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 4
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Form_Allgemeines_Firmendaten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(684, 519)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Name = "Form_Allgemeines_Firmendaten"
        Me.Text = "Form_Firmendaten"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Firmendaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Firmendaten.ResumeLayout(False)
        Me.Group_Firmendaten.PerformLayout()
        Me.UltraTabPageControl4.ResumeLayout(False)
        CType(Me.Group_Arbeitsverzeichnisse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Arbeitsverzeichnisse.ResumeLayout(False)
        Me.Group_Arbeitsverzeichnisse.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.Group_Bildqualitaet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Bildqualitaet.ResumeLayout(False)
        Me.Group_Bildqualitaet.PerformLayout()
        CType(Me.Track_Scale_Import, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Track_Scale_Print, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Tab keys run Firmendaten, Arbeitsverzeichnisse, Bildqualitaet (no umlaut, unlike the tab
    ''' text) and map to UltraTabPageControl1, 4 and 2 in that order, so page numbers do not follow
    ''' tab order.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Firmendaten As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_Buerozeile As System.Windows.Forms.TextBox
    Friend WithEvents Label_Buerozeile As System.Windows.Forms.Label
    Friend WithEvents Text_Bafa As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bafa As System.Windows.Forms.Label
    Friend WithEvents Text_dena As System.Windows.Forms.TextBox
    Friend WithEvents Label_dena As System.Windows.Forms.Label
    Friend WithEvents Text_EMail As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_EMail As System.Windows.Forms.Label
    Friend WithEvents Text_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_F_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Ort As System.Windows.Forms.Label
    Friend WithEvents Label_F_Name_1 As System.Windows.Forms.Label
    Friend WithEvents Text_Name_1 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Telefon As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Name_2 As System.Windows.Forms.Label
    Friend WithEvents Label_F_Telefon As System.Windows.Forms.Label
    Friend WithEvents Text_Name_2 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Fax As System.Windows.Forms.TextBox
    Friend WithEvents Label_F_Fax As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Arbeitsverzeichnisse As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Speichern_1 As System.Windows.Forms.Label
    Friend WithEvents Text_Projekt_Speichern As System.Windows.Forms.TextBox
    Friend WithEvents Label_Projekt As System.Windows.Forms.Label
    Friend WithEvents Label_Laden_1 As System.Windows.Forms.Label
    Friend WithEvents Text_Projekt_Laden As System.Windows.Forms.TextBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    ''' <summary>
    ''' Minimum is 4 and Maximum keeps the TrackBar default of 10; import starts at 5, while
    ''' Track_Scale_Print starts at 10, the top of its range.
    ''' </summary>
    Friend WithEvents Track_Scale_Import As System.Windows.Forms.TrackBar
    Friend WithEvents Label_Bildqualitaet_Import As System.Windows.Forms.Label
    Friend WithEvents Label_Bildqualitaet_Druck As System.Windows.Forms.Label
    Friend WithEvents Track_Scale_Print As System.Windows.Forms.TrackBar
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Bildqualitaet As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Dezimaltrennzeichen As System.Windows.Forms.Label
    ''' <summary>
    ''' DropDownList blocks free typing, and InitializeComponent adds no items, so the list starts
    ''' empty.
    ''' </summary>
    Friend WithEvents Auswahl_Dezimaltrennzeichen As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Temp As System.Windows.Forms.Label
    Friend WithEvents Text_Temp_Datei As System.Windows.Forms.TextBox
End Class
End Namespace
