Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Me.Text_Dicke_V1_24.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_24.Name = "Text_Dicke_V1_24"
        Me.Text_Dicke_V1_24.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_24.TabIndex = 95
        Me.Text_Dicke_V1_24.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(6, 736)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(151, 22)
        Me.Label45.TabIndex = 357
        Me.Label45.Text = "Bauteil 24"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_24
        '
        Me.Text_Bezeichnung_V1_24.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_24.Location = New System.Drawing.Point(163, 736)
        Me.Text_Bezeichnung_V1_24.Name = "Text_Bezeichnung_V1_24"
        Me.Text_Bezeichnung_V1_24.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_24.TabIndex = 94
        '
        'Text_Lambda_V1_23
        '
        Me.Text_Lambda_V1_23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_23.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_23.DecimalPlaces = 3
        Me.Text_Lambda_V1_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_23.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_23.Location = New System.Drawing.Point(809, 708)
        Me.Text_Lambda_V1_23.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_23.Name = "Text_Lambda_V1_23"
        Me.Text_Lambda_V1_23.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_23.TabIndex = 93
        Me.Text_Lambda_V1_23.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_23
        '
        Me.Text_Dichte_V1_23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_23.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_23.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_23.Location = New System.Drawing.Point(705, 708)
        Me.Text_Dichte_V1_23.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_23.Name = "Text_Dichte_V1_23"
        Me.Text_Dichte_V1_23.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_23.TabIndex = 92
        Me.Text_Dichte_V1_23.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_23
        '
        Me.Text_Dicke_V1_23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_23.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_23.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_23.Location = New System.Drawing.Point(601, 708)
        Me.Text_Dicke_V1_23.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_23.Name = "Text_Dicke_V1_23"
        Me.Text_Dicke_V1_23.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_23.TabIndex = 91
        Me.Text_Dicke_V1_23.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(6, 708)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(151, 22)
        Me.Label44.TabIndex = 352
        Me.Label44.Text = "Bauteil 23"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_23
        '
        Me.Text_Bezeichnung_V1_23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_23.Location = New System.Drawing.Point(163, 708)
        Me.Text_Bezeichnung_V1_23.Name = "Text_Bezeichnung_V1_23"
        Me.Text_Bezeichnung_V1_23.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_23.TabIndex = 90
        '
        'Text_Lambda_V1_22
        '
        Me.Text_Lambda_V1_22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_22.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_22.DecimalPlaces = 3
        Me.Text_Lambda_V1_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_22.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_22.Location = New System.Drawing.Point(809, 680)
        Me.Text_Lambda_V1_22.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_22.Name = "Text_Lambda_V1_22"
        Me.Text_Lambda_V1_22.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_22.TabIndex = 89
        Me.Text_Lambda_V1_22.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_22
        '
        Me.Text_Dichte_V1_22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_22.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_22.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_22.Location = New System.Drawing.Point(705, 680)
        Me.Text_Dichte_V1_22.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_22.Name = "Text_Dichte_V1_22"
        Me.Text_Dichte_V1_22.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_22.TabIndex = 88
        Me.Text_Dichte_V1_22.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_22
        '
        Me.Text_Dicke_V1_22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_22.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_22.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_22.Location = New System.Drawing.Point(601, 680)
        Me.Text_Dicke_V1_22.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_22.Name = "Text_Dicke_V1_22"
        Me.Text_Dicke_V1_22.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_22.TabIndex = 87
        Me.Text_Dicke_V1_22.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(6, 680)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(151, 22)
        Me.Label43.TabIndex = 347
        Me.Label43.Text = "Bauteil 22"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_22
        '
        Me.Text_Bezeichnung_V1_22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_22.Location = New System.Drawing.Point(163, 680)
        Me.Text_Bezeichnung_V1_22.Name = "Text_Bezeichnung_V1_22"
        Me.Text_Bezeichnung_V1_22.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_22.TabIndex = 86
        '
        'Text_Lambda_V1_21
        '
        Me.Text_Lambda_V1_21.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_21.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_21.DecimalPlaces = 3
        Me.Text_Lambda_V1_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_21.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_21.Location = New System.Drawing.Point(809, 652)
        Me.Text_Lambda_V1_21.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_21.Name = "Text_Lambda_V1_21"
        Me.Text_Lambda_V1_21.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_21.TabIndex = 85
        Me.Text_Lambda_V1_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_21
        '
        Me.Text_Dichte_V1_21.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_21.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_21.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_21.Location = New System.Drawing.Point(705, 652)
        Me.Text_Dichte_V1_21.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_21.Name = "Text_Dichte_V1_21"
        Me.Text_Dichte_V1_21.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_21.TabIndex = 84
        Me.Text_Dichte_V1_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_21
        '
        Me.Text_Dicke_V1_21.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_21.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_21.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_21.Location = New System.Drawing.Point(601, 652)
        Me.Text_Dicke_V1_21.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_21.Name = "Text_Dicke_V1_21"
        Me.Text_Dicke_V1_21.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_21.TabIndex = 83
        Me.Text_Dicke_V1_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(6, 652)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(151, 22)
        Me.Label42.TabIndex = 342
        Me.Label42.Text = "Bauteil 21"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_21
        '
        Me.Text_Bezeichnung_V1_21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_21.Location = New System.Drawing.Point(163, 652)
        Me.Text_Bezeichnung_V1_21.Name = "Text_Bezeichnung_V1_21"
        Me.Text_Bezeichnung_V1_21.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_21.TabIndex = 82
        '
        'Text_Lambda_V1_20
        '
        Me.Text_Lambda_V1_20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_20.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_20.DecimalPlaces = 3
        Me.Text_Lambda_V1_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_20.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_20.Location = New System.Drawing.Point(809, 624)
        Me.Text_Lambda_V1_20.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_20.Name = "Text_Lambda_V1_20"
        Me.Text_Lambda_V1_20.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_20.TabIndex = 81
        Me.Text_Lambda_V1_20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_20
        '
        Me.Text_Dichte_V1_20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_20.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_20.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_20.Location = New System.Drawing.Point(705, 624)
        Me.Text_Dichte_V1_20.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_20.Name = "Text_Dichte_V1_20"
        Me.Text_Dichte_V1_20.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_20.TabIndex = 80
        Me.Text_Dichte_V1_20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_20
        '
        Me.Text_Dicke_V1_20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_20.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_20.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_20.Location = New System.Drawing.Point(601, 624)
        Me.Text_Dicke_V1_20.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_20.Name = "Text_Dicke_V1_20"
        Me.Text_Dicke_V1_20.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_20.TabIndex = 79
        Me.Text_Dicke_V1_20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(6, 624)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(151, 22)
        Me.Label41.TabIndex = 337
        Me.Label41.Text = "Bauteil 20"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_20
        '
        Me.Text_Bezeichnung_V1_20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_20.Location = New System.Drawing.Point(163, 624)
        Me.Text_Bezeichnung_V1_20.Name = "Text_Bezeichnung_V1_20"
        Me.Text_Bezeichnung_V1_20.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_20.TabIndex = 78
        '
        'Text_Lambda_V1_19
        '
        Me.Text_Lambda_V1_19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_19.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_19.DecimalPlaces = 3
        Me.Text_Lambda_V1_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_19.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_19.Location = New System.Drawing.Point(809, 596)
        Me.Text_Lambda_V1_19.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_19.Name = "Text_Lambda_V1_19"
        Me.Text_Lambda_V1_19.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_19.TabIndex = 77
        Me.Text_Lambda_V1_19.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_19
        '
        Me.Text_Dichte_V1_19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_19.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_19.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_19.Location = New System.Drawing.Point(705, 596)
        Me.Text_Dichte_V1_19.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_19.Name = "Text_Dichte_V1_19"
        Me.Text_Dichte_V1_19.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_19.TabIndex = 76
        Me.Text_Dichte_V1_19.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_19
        '
        Me.Text_Dicke_V1_19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_19.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_19.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_19.Location = New System.Drawing.Point(601, 596)
        Me.Text_Dicke_V1_19.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_19.Name = "Text_Dicke_V1_19"
        Me.Text_Dicke_V1_19.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_19.TabIndex = 75
        Me.Text_Dicke_V1_19.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(6, 596)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(151, 22)
        Me.Label40.TabIndex = 332
        Me.Label40.Text = "Bauteil 19"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_19
        '
        Me.Text_Bezeichnung_V1_19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_19.Location = New System.Drawing.Point(163, 596)
        Me.Text_Bezeichnung_V1_19.Name = "Text_Bezeichnung_V1_19"
        Me.Text_Bezeichnung_V1_19.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_19.TabIndex = 74
        '
        'Text_Lambda_V1_18
        '
        Me.Text_Lambda_V1_18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_18.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_18.DecimalPlaces = 3
        Me.Text_Lambda_V1_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_18.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_18.Location = New System.Drawing.Point(809, 568)
        Me.Text_Lambda_V1_18.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_18.Name = "Text_Lambda_V1_18"
        Me.Text_Lambda_V1_18.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_18.TabIndex = 73
        Me.Text_Lambda_V1_18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_18
        '
        Me.Text_Dichte_V1_18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_18.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_18.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_18.Location = New System.Drawing.Point(705, 568)
        Me.Text_Dichte_V1_18.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_18.Name = "Text_Dichte_V1_18"
        Me.Text_Dichte_V1_18.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_18.TabIndex = 72
        Me.Text_Dichte_V1_18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_18
        '
        Me.Text_Dicke_V1_18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_18.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_18.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_18.Location = New System.Drawing.Point(601, 568)
        Me.Text_Dicke_V1_18.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_18.Name = "Text_Dicke_V1_18"
        Me.Text_Dicke_V1_18.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_18.TabIndex = 71
        Me.Text_Dicke_V1_18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(6, 568)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(151, 22)
        Me.Label39.TabIndex = 327
        Me.Label39.Text = "Bauteil 18"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_18
        '
        Me.Text_Bezeichnung_V1_18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_18.Location = New System.Drawing.Point(163, 568)
        Me.Text_Bezeichnung_V1_18.Name = "Text_Bezeichnung_V1_18"
        Me.Text_Bezeichnung_V1_18.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_18.TabIndex = 70
        '
        'Text_Lambda_V1_17
        '
        Me.Text_Lambda_V1_17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_17.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_17.DecimalPlaces = 3
        Me.Text_Lambda_V1_17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_17.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_17.Location = New System.Drawing.Point(809, 540)
        Me.Text_Lambda_V1_17.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_17.Name = "Text_Lambda_V1_17"
        Me.Text_Lambda_V1_17.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_17.TabIndex = 69
        Me.Text_Lambda_V1_17.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_17
        '
        Me.Text_Dichte_V1_17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_17.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_17.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_17.Location = New System.Drawing.Point(705, 540)
        Me.Text_Dichte_V1_17.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_17.Name = "Text_Dichte_V1_17"
        Me.Text_Dichte_V1_17.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_17.TabIndex = 68
        Me.Text_Dichte_V1_17.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_17
        '
        Me.Text_Dicke_V1_17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_17.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_17.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_17.Location = New System.Drawing.Point(601, 540)
        Me.Text_Dicke_V1_17.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_17.Name = "Text_Dicke_V1_17"
        Me.Text_Dicke_V1_17.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_17.TabIndex = 67
        Me.Text_Dicke_V1_17.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(6, 540)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(151, 22)
        Me.Label38.TabIndex = 322
        Me.Label38.Text = "Bauteil 17"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_17
        '
        Me.Text_Bezeichnung_V1_17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_17.Location = New System.Drawing.Point(163, 540)
        Me.Text_Bezeichnung_V1_17.Name = "Text_Bezeichnung_V1_17"
        Me.Text_Bezeichnung_V1_17.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_17.TabIndex = 66
        '
        'Text_Lambda_V1_16
        '
        Me.Text_Lambda_V1_16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_16.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_16.DecimalPlaces = 3
        Me.Text_Lambda_V1_16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_16.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_16.Location = New System.Drawing.Point(809, 512)
        Me.Text_Lambda_V1_16.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_16.Name = "Text_Lambda_V1_16"
        Me.Text_Lambda_V1_16.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_16.TabIndex = 65
        Me.Text_Lambda_V1_16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_16
        '
        Me.Text_Dichte_V1_16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_16.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_16.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_16.Location = New System.Drawing.Point(705, 512)
        Me.Text_Dichte_V1_16.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_16.Name = "Text_Dichte_V1_16"
        Me.Text_Dichte_V1_16.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_16.TabIndex = 64
        Me.Text_Dichte_V1_16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_16
        '
        Me.Text_Dicke_V1_16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_16.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_16.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_16.Location = New System.Drawing.Point(601, 512)
        Me.Text_Dicke_V1_16.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_16.Name = "Text_Dicke_V1_16"
        Me.Text_Dicke_V1_16.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_16.TabIndex = 63
        Me.Text_Dicke_V1_16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(6, 512)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(151, 22)
        Me.Label37.TabIndex = 317
        Me.Label37.Text = "Bauteil 16"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_16
        '
        Me.Text_Bezeichnung_V1_16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_16.Location = New System.Drawing.Point(163, 512)
        Me.Text_Bezeichnung_V1_16.Name = "Text_Bezeichnung_V1_16"
        Me.Text_Bezeichnung_V1_16.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_16.TabIndex = 62
        '
        'Text_Lambda_V1_15
        '
        Me.Text_Lambda_V1_15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_15.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_15.DecimalPlaces = 3
        Me.Text_Lambda_V1_15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_15.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_15.Location = New System.Drawing.Point(809, 484)
        Me.Text_Lambda_V1_15.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_15.Name = "Text_Lambda_V1_15"
        Me.Text_Lambda_V1_15.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_15.TabIndex = 61
        Me.Text_Lambda_V1_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_15
        '
        Me.Text_Dichte_V1_15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_15.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_15.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_15.Location = New System.Drawing.Point(705, 484)
        Me.Text_Dichte_V1_15.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_15.Name = "Text_Dichte_V1_15"
        Me.Text_Dichte_V1_15.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_15.TabIndex = 60
        Me.Text_Dichte_V1_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_15
        '
        Me.Text_Dicke_V1_15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_15.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_15.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_15.Location = New System.Drawing.Point(601, 484)
        Me.Text_Dicke_V1_15.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_15.Name = "Text_Dicke_V1_15"
        Me.Text_Dicke_V1_15.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_15.TabIndex = 59
        Me.Text_Dicke_V1_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(6, 484)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(151, 22)
        Me.Label36.TabIndex = 312
        Me.Label36.Text = "Bauteil 15"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_15
        '
        Me.Text_Bezeichnung_V1_15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_15.Location = New System.Drawing.Point(163, 484)
        Me.Text_Bezeichnung_V1_15.Name = "Text_Bezeichnung_V1_15"
        Me.Text_Bezeichnung_V1_15.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_15.TabIndex = 58
        '
        'Text_Lambda_V1_14
        '
        Me.Text_Lambda_V1_14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_14.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_14.DecimalPlaces = 3
        Me.Text_Lambda_V1_14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_14.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_14.Location = New System.Drawing.Point(809, 456)
        Me.Text_Lambda_V1_14.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_14.Name = "Text_Lambda_V1_14"
        Me.Text_Lambda_V1_14.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_14.TabIndex = 57
        Me.Text_Lambda_V1_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_14
        '
        Me.Text_Dichte_V1_14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_14.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_14.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_14.Location = New System.Drawing.Point(705, 456)
        Me.Text_Dichte_V1_14.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_14.Name = "Text_Dichte_V1_14"
        Me.Text_Dichte_V1_14.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_14.TabIndex = 56
        Me.Text_Dichte_V1_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_14
        '
        Me.Text_Dicke_V1_14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_14.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_14.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_14.Location = New System.Drawing.Point(601, 456)
        Me.Text_Dicke_V1_14.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_14.Name = "Text_Dicke_V1_14"
        Me.Text_Dicke_V1_14.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_14.TabIndex = 55
        Me.Text_Dicke_V1_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(6, 456)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(151, 22)
        Me.Label35.TabIndex = 307
        Me.Label35.Text = "Bauteil 14"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_14
        '
        Me.Text_Bezeichnung_V1_14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_14.Location = New System.Drawing.Point(163, 456)
        Me.Text_Bezeichnung_V1_14.Name = "Text_Bezeichnung_V1_14"
        Me.Text_Bezeichnung_V1_14.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_14.TabIndex = 54
        '
        'Text_Lambda_V1_13
        '
        Me.Text_Lambda_V1_13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_13.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_13.DecimalPlaces = 3
        Me.Text_Lambda_V1_13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_13.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_13.Location = New System.Drawing.Point(809, 428)
        Me.Text_Lambda_V1_13.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_13.Name = "Text_Lambda_V1_13"
        Me.Text_Lambda_V1_13.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_13.TabIndex = 53
        Me.Text_Lambda_V1_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_13
        '
        Me.Text_Dichte_V1_13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_13.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_13.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_13.Location = New System.Drawing.Point(705, 428)
        Me.Text_Dichte_V1_13.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_13.Name = "Text_Dichte_V1_13"
        Me.Text_Dichte_V1_13.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_13.TabIndex = 52
        Me.Text_Dichte_V1_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_13
        '
        Me.Text_Dicke_V1_13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_13.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_13.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_13.Location = New System.Drawing.Point(601, 428)
        Me.Text_Dicke_V1_13.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_13.Name = "Text_Dicke_V1_13"
        Me.Text_Dicke_V1_13.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_13.TabIndex = 51
        Me.Text_Dicke_V1_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(6, 428)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(151, 22)
        Me.Label34.TabIndex = 302
        Me.Label34.Text = "Bauteil 13"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_13
        '
        Me.Text_Bezeichnung_V1_13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_13.Location = New System.Drawing.Point(163, 428)
        Me.Text_Bezeichnung_V1_13.Name = "Text_Bezeichnung_V1_13"
        Me.Text_Bezeichnung_V1_13.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_13.TabIndex = 50
        '
        'Text_Lambda_V1_12
        '
        Me.Text_Lambda_V1_12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_12.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_12.DecimalPlaces = 3
        Me.Text_Lambda_V1_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_12.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_12.Location = New System.Drawing.Point(809, 400)
        Me.Text_Lambda_V1_12.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_12.Name = "Text_Lambda_V1_12"
        Me.Text_Lambda_V1_12.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_12.TabIndex = 49
        Me.Text_Lambda_V1_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_12
        '
        Me.Text_Dichte_V1_12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_12.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_12.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_12.Location = New System.Drawing.Point(705, 400)
        Me.Text_Dichte_V1_12.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_12.Name = "Text_Dichte_V1_12"
        Me.Text_Dichte_V1_12.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_12.TabIndex = 48
        Me.Text_Dichte_V1_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_12
        '
        Me.Text_Dicke_V1_12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_12.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_12.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_12.Location = New System.Drawing.Point(601, 400)
        Me.Text_Dicke_V1_12.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_12.Name = "Text_Dicke_V1_12"
        Me.Text_Dicke_V1_12.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_12.TabIndex = 47
        Me.Text_Dicke_V1_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(6, 400)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(151, 22)
        Me.Label33.TabIndex = 297
        Me.Label33.Text = "Bauteil 12"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_12
        '
        Me.Text_Bezeichnung_V1_12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_12.Location = New System.Drawing.Point(163, 400)
        Me.Text_Bezeichnung_V1_12.Name = "Text_Bezeichnung_V1_12"
        Me.Text_Bezeichnung_V1_12.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_12.TabIndex = 46
        '
        'Text_Lambda_V1_11
        '
        Me.Text_Lambda_V1_11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_11.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_11.DecimalPlaces = 3
        Me.Text_Lambda_V1_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_11.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_11.Location = New System.Drawing.Point(809, 372)
        Me.Text_Lambda_V1_11.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_11.Name = "Text_Lambda_V1_11"
        Me.Text_Lambda_V1_11.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_11.TabIndex = 45
        Me.Text_Lambda_V1_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_11
        '
        Me.Text_Dichte_V1_11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_11.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_11.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_11.Location = New System.Drawing.Point(705, 372)
        Me.Text_Dichte_V1_11.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_11.Name = "Text_Dichte_V1_11"
        Me.Text_Dichte_V1_11.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_11.TabIndex = 44
        Me.Text_Dichte_V1_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_11
        '
        Me.Text_Dicke_V1_11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_11.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_11.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_11.Location = New System.Drawing.Point(601, 372)
        Me.Text_Dicke_V1_11.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_11.Name = "Text_Dicke_V1_11"
        Me.Text_Dicke_V1_11.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_11.TabIndex = 43
        Me.Text_Dicke_V1_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(6, 372)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(151, 22)
        Me.Label32.TabIndex = 292
        Me.Label32.Text = "Bauteil 11"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_11
        '
        Me.Text_Bezeichnung_V1_11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_11.Location = New System.Drawing.Point(163, 372)
        Me.Text_Bezeichnung_V1_11.Name = "Text_Bezeichnung_V1_11"
        Me.Text_Bezeichnung_V1_11.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_11.TabIndex = 42
        '
        'Text_Lambda_V1_10
        '
        Me.Text_Lambda_V1_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_10.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_10.DecimalPlaces = 3
        Me.Text_Lambda_V1_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_10.Location = New System.Drawing.Point(809, 344)
        Me.Text_Lambda_V1_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_10.Name = "Text_Lambda_V1_10"
        Me.Text_Lambda_V1_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_10.TabIndex = 41
        Me.Text_Lambda_V1_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_10
        '
        Me.Text_Dichte_V1_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_10.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_10.Location = New System.Drawing.Point(705, 344)
        Me.Text_Dichte_V1_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_10.Name = "Text_Dichte_V1_10"
        Me.Text_Dichte_V1_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_10.TabIndex = 40
        Me.Text_Dichte_V1_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_10
        '
        Me.Text_Dicke_V1_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_10.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_10.Location = New System.Drawing.Point(601, 344)
        Me.Text_Dicke_V1_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_10.Name = "Text_Dicke_V1_10"
        Me.Text_Dicke_V1_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_10.TabIndex = 39
        Me.Text_Dicke_V1_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(6, 344)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(151, 22)
        Me.Label31.TabIndex = 287
        Me.Label31.Text = "Bauteil 10"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_10
        '
        Me.Text_Bezeichnung_V1_10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_10.Location = New System.Drawing.Point(163, 344)
        Me.Text_Bezeichnung_V1_10.Name = "Text_Bezeichnung_V1_10"
        Me.Text_Bezeichnung_V1_10.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_10.TabIndex = 38
        '
        'Text_Lambda_V1_9
        '
        Me.Text_Lambda_V1_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_9.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_9.DecimalPlaces = 3
        Me.Text_Lambda_V1_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_9.Location = New System.Drawing.Point(809, 316)
        Me.Text_Lambda_V1_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_9.Name = "Text_Lambda_V1_9"
        Me.Text_Lambda_V1_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_9.TabIndex = 37
        Me.Text_Lambda_V1_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_9
        '
        Me.Text_Dichte_V1_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_9.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_9.Location = New System.Drawing.Point(705, 316)
        Me.Text_Dichte_V1_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_9.Name = "Text_Dichte_V1_9"
        Me.Text_Dichte_V1_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_9.TabIndex = 36
        Me.Text_Dichte_V1_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_9
        '
        Me.Text_Dicke_V1_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_9.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_9.Location = New System.Drawing.Point(601, 316)
        Me.Text_Dicke_V1_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_9.Name = "Text_Dicke_V1_9"
        Me.Text_Dicke_V1_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_9.TabIndex = 35
        Me.Text_Dicke_V1_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    End Sub
End Class
End Namespace
