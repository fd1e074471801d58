' Designer half of a dialog with OK and Abbrechen buttons that collects an expert's name and
' address, a project's name, construction year, address and issue date, and two drop-down choices.
' InitializeComponent creates every control and nests them in four Infragistics group boxes.
' Layout is suspended and ISupportInitialize is begun before properties are set, then ended and
' resumed afterwards. Both combo boxes are DropDownList, so only listed entries can be picked, and
' no items are added in this code, so they start empty.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Formblatt_KfW_C
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components container throws.
        Try
            ' components is only disposed on an explicit Dispose, not from the finalizer, and it
            ' can be Nothing because InitializeComponent never creates it.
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
        Me.Group_Sachverstaendiger = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Sachverstaendiger_Nr = New System.Windows.Forms.TextBox()
        Me.Text_Sachverstaendiger_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_Sachverstaendiger_Strasse = New System.Windows.Forms.Label()
        Me.Label_Sachverstaendiger_PLZ = New System.Windows.Forms.Label()
        Me.Text_Sachverstaendiger_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_Sachverstaendiger_Ort = New System.Windows.Forms.TextBox()
        Me.Label_Sachverstaendiger_Ort = New System.Windows.Forms.Label()
        Me.Label_Sachverstaendiger_Name = New System.Windows.Forms.Label()
        Me.Text_Sachverstaendiger_Name = New System.Windows.Forms.TextBox()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.Group_Bauvorhaben = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Objekt_Ausstelldatum = New System.Windows.Forms.Label()
        Me.Text_Objekt_Ausstelldatum = New System.Windows.Forms.DateTimePicker()
        Me.Label_Objekt_Baujahr = New System.Windows.Forms.Label()
        Me.Text_Objekt_Baujahr = New System.Windows.Forms.TextBox()
        Me.Text_Objekt_Nr = New System.Windows.Forms.TextBox()
        Me.Text_Objekt_PLZ = New System.Windows.Forms.TextBox()
        Me.Label_Objekt_Strasse = New System.Windows.Forms.Label()
        Me.Label_Objekt_PLZ = New System.Windows.Forms.Label()
        Me.Text_Objekt_Strasse = New System.Windows.Forms.TextBox()
        Me.Text_Objekt_Ort = New System.Windows.Forms.TextBox()
        Me.Label_Objekt_Ort = New System.Windows.Forms.Label()
        Me.Label_Objekt_Name = New System.Windows.Forms.Label()
        Me.Text_Objekt_Name = New System.Windows.Forms.TextBox()
        Me.Group_KfW_Effizienhaus = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Combo_Energieeffizienstufe = New System.Windows.Forms.ComboBox()
        Me.Label_KfW_Effizienzstufe = New System.Windows.Forms.Label()
        Me.Group_KfW_Basis = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Combo_KfW_Basis = New System.Windows.Forms.ComboBox()
        Me.Label_KfW_Basis = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        CType(Me.Group_Sachverstaendiger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Sachverstaendiger.SuspendLayout()
        CType(Me.Group_Bauvorhaben, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Bauvorhaben.SuspendLayout()
        CType(Me.Group_KfW_Effizienhaus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_KfW_Effizienhaus.SuspendLayout()
        CType(Me.Group_KfW_Basis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_KfW_Basis.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Sachverstaendiger
        '
        Me.Group_Sachverstaendiger.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Text_Sachverstaendiger_Nr)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Text_Sachverstaendiger_PLZ)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Label_Sachverstaendiger_Strasse)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Label_Sachverstaendiger_PLZ)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Text_Sachverstaendiger_Strasse)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Text_Sachverstaendiger_Ort)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Label_Sachverstaendiger_Ort)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Label_Sachverstaendiger_Name)
        Me.Group_Sachverstaendiger.Controls.Add(Me.Text_Sachverstaendiger_Name)
        Me.Group_Sachverstaendiger.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Sachverstaendiger.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Sachverstaendiger.Location = New System.Drawing.Point(12, 53)
        Me.Group_Sachverstaendiger.Name = "Group_Sachverstaendiger"
        Me.Group_Sachverstaendiger.Size = New System.Drawing.Size(831, 148)
        Me.Group_Sachverstaendiger.TabIndex = 10
        Me.Group_Sachverstaendiger.Text = "Sachverständiger"
        Me.Group_Sachverstaendiger.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Text_Sachverstaendiger_Nr
        '
        Me.Text_Sachverstaendiger_Nr.Location = New System.Drawing.Point(528, 57)
        Me.Text_Sachverstaendiger_Nr.Name = "Text_Sachverstaendiger_Nr"
        Me.Text_Sachverstaendiger_Nr.Size = New System.Drawing.Size(54, 23)
        Me.Text_Sachverstaendiger_Nr.TabIndex = 2
        '
        'Text_Sachverstaendiger_PLZ
        '
        Me.Text_Sachverstaendiger_PLZ.Location = New System.Drawing.Point(169, 86)
        Me.Text_Sachverstaendiger_PLZ.Name = "Text_Sachverstaendiger_PLZ"
        Me.Text_Sachverstaendiger_PLZ.Size = New System.Drawing.Size(413, 23)
        Me.Text_Sachverstaendiger_PLZ.TabIndex = 3
        '
        'Label_Sachverstaendiger_Strasse
        '
        Me.Label_Sachverstaendiger_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_Sachverstaendiger_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Sachverstaendiger_Strasse.Location = New System.Drawing.Point(22, 57)
        Me.Label_Sachverstaendiger_Strasse.Name = "Label_Sachverstaendiger_Strasse"
        Me.Label_Sachverstaendiger_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_Sachverstaendiger_Strasse.TabIndex = 188
        Me.Label_Sachverstaendiger_Strasse.Text = "Straße/Nr."
        Me.Label_Sachverstaendiger_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Sachverstaendiger_PLZ
        '
        Me.Label_Sachverstaendiger_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_Sachverstaendiger_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Sachverstaendiger_PLZ.Location = New System.Drawing.Point(22, 86)
        Me.Label_Sachverstaendiger_PLZ.Name = "Label_Sachverstaendiger_PLZ"
        Me.Label_Sachverstaendiger_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_Sachverstaendiger_PLZ.TabIndex = 190
        Me.Label_Sachverstaendiger_PLZ.Text = "PLZ"
        Me.Label_Sachverstaendiger_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Sachverstaendiger_Strasse
        '
        Me.Text_Sachverstaendiger_Strasse.Location = New System.Drawing.Point(169, 57)
        Me.Text_Sachverstaendiger_Strasse.Name = "Text_Sachverstaendiger_Strasse"
        Me.Text_Sachverstaendiger_Strasse.Size = New System.Drawing.Size(353, 23)
        Me.Text_Sachverstaendiger_Strasse.TabIndex = 1
        '
        'Text_Sachverstaendiger_Ort
        '
        Me.Text_Sachverstaendiger_Ort.Location = New System.Drawing.Point(169, 115)
        Me.Text_Sachverstaendiger_Ort.Name = "Text_Sachverstaendiger_Ort"
        Me.Text_Sachverstaendiger_Ort.Size = New System.Drawing.Size(413, 23)
        Me.Text_Sachverstaendiger_Ort.TabIndex = 4
        '
        'Label_Sachverstaendiger_Ort
        '
        Me.Label_Sachverstaendiger_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_Sachverstaendiger_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Sachverstaendiger_Ort.Location = New System.Drawing.Point(22, 115)
        Me.Label_Sachverstaendiger_Ort.Name = "Label_Sachverstaendiger_Ort"
        Me.Label_Sachverstaendiger_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_Sachverstaendiger_Ort.TabIndex = 189
        Me.Label_Sachverstaendiger_Ort.Text = "Ort"
        Me.Label_Sachverstaendiger_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Sachverstaendiger_Name
        '
        Me.Label_Sachverstaendiger_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Sachverstaendiger_Name.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Sachverstaendiger_Name.Location = New System.Drawing.Point(22, 28)
        Me.Label_Sachverstaendiger_Name.Name = "Label_Sachverstaendiger_Name"
        Me.Label_Sachverstaendiger_Name.Size = New System.Drawing.Size(126, 16)
        Me.Label_Sachverstaendiger_Name.TabIndex = 186
        Me.Label_Sachverstaendiger_Name.Text = "Name"
        Me.Label_Sachverstaendiger_Name.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Sachverstaendiger_Name
        '
        Me.Text_Sachverstaendiger_Name.Location = New System.Drawing.Point(169, 28)
        Me.Text_Sachverstaendiger_Name.Name = "Text_Sachverstaendiger_Name"
        Me.Text_Sachverstaendiger_Name.Size = New System.Drawing.Size(413, 23)
        Me.Text_Sachverstaendiger_Name.TabIndex = 0
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Button_Abbrechen.Location = New System.Drawing.Point(589, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(124, 35)
        Me.Button_Abbrechen.TabIndex = 0
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Group_Bauvorhaben
        '
        Me.Group_Bauvorhaben.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_Ausstelldatum)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Ausstelldatum)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_Baujahr)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Baujahr)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Nr)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_PLZ)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_Strasse)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_PLZ)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Strasse)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Ort)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_Ort)
        Me.Group_Bauvorhaben.Controls.Add(Me.Label_Objekt_Name)
        Me.Group_Bauvorhaben.Controls.Add(Me.Text_Objekt_Name)
        Me.Group_Bauvorhaben.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Bauvorhaben.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Bauvorhaben.Location = New System.Drawing.Point(12, 207)
        Me.Group_Bauvorhaben.Name = "Group_Bauvorhaben"
        Me.Group_Bauvorhaben.Size = New System.Drawing.Size(831, 209)
        Me.Group_Bauvorhaben.TabIndex = 192
        Me.Group_Bauvorhaben.Text = "Bauvorhaben"
        Me.Group_Bauvorhaben.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Label_Objekt_Ausstelldatum
        '
        Me.Label_Objekt_Ausstelldatum.AutoSize = True
        Me.Label_Objekt_Ausstelldatum.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_Ausstelldatum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_Ausstelldatum.Location = New System.Drawing.Point(22, 175)
        Me.Label_Objekt_Ausstelldatum.Name = "Label_Objekt_Ausstelldatum"
        Me.Label_Objekt_Ausstelldatum.Size = New System.Drawing.Size(96, 17)
        Me.Label_Objekt_Ausstelldatum.TabIndex = 195
        Me.Label_Objekt_Ausstelldatum.Text = "Ausstelldatum"
        '
        'Text_Objekt_Ausstelldatum
        '
        Me.Text_Objekt_Ausstelldatum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Objekt_Ausstelldatum.Location = New System.Drawing.Point(169, 173)
        Me.Text_Objekt_Ausstelldatum.Name = "Text_Objekt_Ausstelldatum"
        Me.Text_Objekt_Ausstelldatum.Size = New System.Drawing.Size(413, 23)
        Me.Text_Objekt_Ausstelldatum.TabIndex = 6
        '
        'Label_Objekt_Baujahr
        '
        Me.Label_Objekt_Baujahr.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_Baujahr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_Baujahr.Location = New System.Drawing.Point(22, 57)
        Me.Label_Objekt_Baujahr.Name = "Label_Objekt_Baujahr"
        Me.Label_Objekt_Baujahr.Size = New System.Drawing.Size(126, 16)
        Me.Label_Objekt_Baujahr.TabIndex = 193
        Me.Label_Objekt_Baujahr.Text = "Baujahr"
        Me.Label_Objekt_Baujahr.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Objekt_Baujahr
        '
        Me.Text_Objekt_Baujahr.Location = New System.Drawing.Point(169, 57)
        Me.Text_Objekt_Baujahr.Name = "Text_Objekt_Baujahr"
        Me.Text_Objekt_Baujahr.Size = New System.Drawing.Size(87, 23)
        Me.Text_Objekt_Baujahr.TabIndex = 1
        '
        'Text_Objekt_Nr
        '
        Me.Text_Objekt_Nr.Location = New System.Drawing.Point(528, 86)
        Me.Text_Objekt_Nr.Name = "Text_Objekt_Nr"
        Me.Text_Objekt_Nr.Size = New System.Drawing.Size(54, 23)
        Me.Text_Objekt_Nr.TabIndex = 3
        '
        'Text_Objekt_PLZ
        '
        Me.Text_Objekt_PLZ.Location = New System.Drawing.Point(169, 115)
        Me.Text_Objekt_PLZ.Name = "Text_Objekt_PLZ"
        Me.Text_Objekt_PLZ.Size = New System.Drawing.Size(413, 23)
        Me.Text_Objekt_PLZ.TabIndex = 4
        '
        'Label_Objekt_Strasse
        '
        Me.Label_Objekt_Strasse.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_Strasse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_Strasse.Location = New System.Drawing.Point(22, 86)
        Me.Label_Objekt_Strasse.Name = "Label_Objekt_Strasse"
        Me.Label_Objekt_Strasse.Size = New System.Drawing.Size(126, 16)
        Me.Label_Objekt_Strasse.TabIndex = 188
        Me.Label_Objekt_Strasse.Text = "Straße/Nr."
        Me.Label_Objekt_Strasse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Objekt_PLZ
        '
        Me.Label_Objekt_PLZ.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_PLZ.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_PLZ.Location = New System.Drawing.Point(22, 115)
        Me.Label_Objekt_PLZ.Name = "Label_Objekt_PLZ"
        Me.Label_Objekt_PLZ.Size = New System.Drawing.Size(121, 16)
        Me.Label_Objekt_PLZ.TabIndex = 190
        Me.Label_Objekt_PLZ.Text = "PLZ"
        Me.Label_Objekt_PLZ.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Objekt_Strasse
        '
        Me.Text_Objekt_Strasse.Location = New System.Drawing.Point(169, 86)
        Me.Text_Objekt_Strasse.Name = "Text_Objekt_Strasse"
        Me.Text_Objekt_Strasse.Size = New System.Drawing.Size(353, 23)
        Me.Text_Objekt_Strasse.TabIndex = 2
        '
        'Text_Objekt_Ort
        '
        Me.Text_Objekt_Ort.Location = New System.Drawing.Point(169, 144)
        Me.Text_Objekt_Ort.Name = "Text_Objekt_Ort"
        Me.Text_Objekt_Ort.Size = New System.Drawing.Size(413, 23)
        Me.Text_Objekt_Ort.TabIndex = 5
        '
        'Label_Objekt_Ort
        '
        Me.Label_Objekt_Ort.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_Ort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_Ort.Location = New System.Drawing.Point(22, 144)
        Me.Label_Objekt_Ort.Name = "Label_Objekt_Ort"
        Me.Label_Objekt_Ort.Size = New System.Drawing.Size(126, 16)
        Me.Label_Objekt_Ort.TabIndex = 189
        Me.Label_Objekt_Ort.Text = "Ort"
        Me.Label_Objekt_Ort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_Objekt_Name
        '
        Me.Label_Objekt_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Objekt_Name.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Objekt_Name.Location = New System.Drawing.Point(22, 28)
        Me.Label_Objekt_Name.Name = "Label_Objekt_Name"
        Me.Label_Objekt_Name.Size = New System.Drawing.Size(126, 16)
        Me.Label_Objekt_Name.TabIndex = 186
        Me.Label_Objekt_Name.Text = "Objekt"
        Me.Label_Objekt_Name.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Objekt_Name
        '
        Me.Text_Objekt_Name.Location = New System.Drawing.Point(169, 28)
        Me.Text_Objekt_Name.Name = "Text_Objekt_Name"
        Me.Text_Objekt_Name.Size = New System.Drawing.Size(413, 23)
        Me.Text_Objekt_Name.TabIndex = 0
        '
        'Group_KfW_Effizienhaus
        '
        Me.Group_KfW_Effizienhaus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_KfW_Effizienhaus.Controls.Add(Me.Combo_Energieeffizienstufe)
        Me.Group_KfW_Effizienhaus.Controls.Add(Me.Label_KfW_Effizienzstufe)
        Me.Group_KfW_Effizienhaus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_KfW_Effizienhaus.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_KfW_Effizienhaus.Location = New System.Drawing.Point(12, 422)
        Me.Group_KfW_Effizienhaus.Name = "Group_KfW_Effizienhaus"
        Me.Group_KfW_Effizienhaus.Size = New System.Drawing.Size(831, 62)
        Me.Group_KfW_Effizienhaus.TabIndex = 221
        Me.Group_KfW_Effizienhaus.Text = "Beantragtes KfW-Effizienzgebäude"
        Me.Group_KfW_Effizienhaus.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Combo_Energieeffizienstufe
        '
        Me.Combo_Energieeffizienstufe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_Energieeffizienstufe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Energieeffizienstufe.FormattingEnabled = True
        Me.Combo_Energieeffizienstufe.Location = New System.Drawing.Point(169, 27)
        Me.Combo_Energieeffizienstufe.Name = "Combo_Energieeffizienstufe"
        Me.Combo_Energieeffizienstufe.Size = New System.Drawing.Size(640, 24)
        Me.Combo_Energieeffizienstufe.TabIndex = 0
        '
        'Label_KfW_Effizienzstufe
        '
        Me.Label_KfW_Effizienzstufe.BackColor = System.Drawing.Color.Transparent
        Me.Label_KfW_Effizienzstufe.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_KfW_Effizienzstufe.Location = New System.Drawing.Point(22, 28)
        Me.Label_KfW_Effizienzstufe.Name = "Label_KfW_Effizienzstufe"
        Me.Label_KfW_Effizienzstufe.Size = New System.Drawing.Size(141, 16)
        Me.Label_KfW_Effizienzstufe.TabIndex = 186
        Me.Label_KfW_Effizienzstufe.Text = "Energieeffizienzstufe"
        Me.Label_KfW_Effizienzstufe.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Group_KfW_Basis
        '
        Me.Group_KfW_Basis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_KfW_Basis.Controls.Add(Me.Combo_KfW_Basis)
        Me.Group_KfW_Basis.Controls.Add(Me.Label_KfW_Basis)
        Me.Group_KfW_Basis.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_KfW_Basis.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_KfW_Basis.Location = New System.Drawing.Point(12, 490)
        Me.Group_KfW_Basis.Name = "Group_KfW_Basis"
        Me.Group_KfW_Basis.Size = New System.Drawing.Size(831, 62)
        Me.Group_KfW_Basis.TabIndex = 222
        Me.Group_KfW_Basis.Text = "Der Gleichwertigkeitsnachweis wurde erstellt auf Basis"
        Me.Group_KfW_Basis.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Combo_KfW_Basis
        '
        Me.Combo_KfW_Basis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Combo_KfW_Basis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_KfW_Basis.FormattingEnabled = True
        Me.Combo_KfW_Basis.Location = New System.Drawing.Point(169, 27)
        Me.Combo_KfW_Basis.Name = "Combo_KfW_Basis"
        Me.Combo_KfW_Basis.Size = New System.Drawing.Size(640, 24)
        Me.Combo_KfW_Basis.TabIndex = 0
        '
        'Label_KfW_Basis
        '
        Me.Label_KfW_Basis.BackColor = System.Drawing.Color.Transparent
        Me.Label_KfW_Basis.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_KfW_Basis.Location = New System.Drawing.Point(22, 28)
        Me.Label_KfW_Basis.Name = "Label_KfW_Basis"
        Me.Label_KfW_Basis.Size = New System.Drawing.Size(141, 16)
        Me.Label_KfW_Basis.TabIndex = 186
        Me.Label_KfW_Basis.Text = "Basis"
        Me.Label_KfW_Basis.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(719, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(124, 35)
        Me.Button_OK.TabIndex = 1
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Form_Formblatt_KfW_C
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(855, 563)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Group_KfW_Basis)
        Me.Controls.Add(Me.Group_Sachverstaendiger)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.Group_Bauvorhaben)
        Me.Controls.Add(Me.Group_KfW_Effizienhaus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Formblatt_KfW_C"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ausgabe KfW Formblatt A"
        CType(Me.Group_Sachverstaendiger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Sachverstaendiger.ResumeLayout(False)
        Me.Group_Sachverstaendiger.PerformLayout()
        CType(Me.Group_Bauvorhaben, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Bauvorhaben.ResumeLayout(False)
        Me.Group_Bauvorhaben.PerformLayout()
        CType(Me.Group_KfW_Effizienhaus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_KfW_Effizienhaus.ResumeLayout(False)
        CType(Me.Group_KfW_Basis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_KfW_Basis.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets the other partial class attach handlers with Handles clauses, so renaming a
    ''' field breaks them. Tab order in each group follows TabIndex, e.g. street 1, number 2, PLZ 3.
    ''' </summary>
    Friend WithEvents Group_Sachverstaendiger As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents Text_Sachverstaendiger_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Label_Sachverstaendiger_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_Sachverstaendiger_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_Sachverstaendiger_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_Sachverstaendiger_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_Sachverstaendiger_Ort As System.Windows.Forms.Label
    Friend WithEvents Label_Sachverstaendiger_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Sachverstaendiger_Name As System.Windows.Forms.TextBox
    Friend WithEvents Text_Sachverstaendiger_Nr As System.Windows.Forms.TextBox
    Friend WithEvents Group_Bauvorhaben As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Objekt_Baujahr As System.Windows.Forms.Label
    Friend WithEvents Text_Objekt_Baujahr As System.Windows.Forms.TextBox
    Friend WithEvents Text_Objekt_Nr As System.Windows.Forms.TextBox
    Friend WithEvents Text_Objekt_PLZ As System.Windows.Forms.TextBox
    Friend WithEvents Label_Objekt_Strasse As System.Windows.Forms.Label
    Friend WithEvents Label_Objekt_PLZ As System.Windows.Forms.Label
    Friend WithEvents Text_Objekt_Strasse As System.Windows.Forms.TextBox
    Friend WithEvents Text_Objekt_Ort As System.Windows.Forms.TextBox
    Friend WithEvents Label_Objekt_Ort As System.Windows.Forms.Label
    Friend WithEvents Label_Objekt_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Objekt_Name As System.Windows.Forms.TextBox
    Friend WithEvents Group_KfW_Effizienhaus As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_KfW_Effizienzstufe As System.Windows.Forms.Label
    Friend WithEvents Combo_Energieeffizienstufe As System.Windows.Forms.ComboBox
    Friend WithEvents Group_KfW_Basis As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Combo_KfW_Basis As System.Windows.Forms.ComboBox
    Friend WithEvents Label_KfW_Basis As System.Windows.Forms.Label
    Friend WithEvents Label_Objekt_Ausstelldatum As System.Windows.Forms.Label
    Friend WithEvents Text_Objekt_Ausstelldatum As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
End Namespace
