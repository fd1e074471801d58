Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(6, 316)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(151, 22)
        Me.Label30.TabIndex = 282
        Me.Label30.Text = "Bauteil 9"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_9
        '
        Me.Text_Bezeichnung_V1_9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_9.Location = New System.Drawing.Point(163, 316)
        Me.Text_Bezeichnung_V1_9.Name = "Text_Bezeichnung_V1_9"
        Me.Text_Bezeichnung_V1_9.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_9.TabIndex = 34
        '
        'Text_Lambda_V1_8
        '
        Me.Text_Lambda_V1_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_8.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_8.DecimalPlaces = 3
        Me.Text_Lambda_V1_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_8.Location = New System.Drawing.Point(809, 288)
        Me.Text_Lambda_V1_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_8.Name = "Text_Lambda_V1_8"
        Me.Text_Lambda_V1_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_8.TabIndex = 33
        Me.Text_Lambda_V1_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_8
        '
        Me.Text_Dichte_V1_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_8.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_8.Location = New System.Drawing.Point(705, 288)
        Me.Text_Dichte_V1_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_8.Name = "Text_Dichte_V1_8"
        Me.Text_Dichte_V1_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_8.TabIndex = 32
        Me.Text_Dichte_V1_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_8
        '
        Me.Text_Dicke_V1_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_8.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_8.Location = New System.Drawing.Point(601, 288)
        Me.Text_Dicke_V1_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_8.Name = "Text_Dicke_V1_8"
        Me.Text_Dicke_V1_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_8.TabIndex = 31
        Me.Text_Dicke_V1_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(6, 288)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(151, 22)
        Me.Label18.TabIndex = 277
        Me.Label18.Text = "Bauteil 8"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_8
        '
        Me.Text_Bezeichnung_V1_8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_8.Location = New System.Drawing.Point(163, 288)
        Me.Text_Bezeichnung_V1_8.Name = "Text_Bezeichnung_V1_8"
        Me.Text_Bezeichnung_V1_8.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_8.TabIndex = 30
        '
        'Text_Lambda_V1_7
        '
        Me.Text_Lambda_V1_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_7.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_7.DecimalPlaces = 3
        Me.Text_Lambda_V1_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_7.Location = New System.Drawing.Point(809, 260)
        Me.Text_Lambda_V1_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_7.Name = "Text_Lambda_V1_7"
        Me.Text_Lambda_V1_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_7.TabIndex = 29
        Me.Text_Lambda_V1_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_7
        '
        Me.Text_Dichte_V1_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_7.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_7.Location = New System.Drawing.Point(705, 260)
        Me.Text_Dichte_V1_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_7.Name = "Text_Dichte_V1_7"
        Me.Text_Dichte_V1_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_7.TabIndex = 28
        Me.Text_Dichte_V1_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_7
        '
        Me.Text_Dicke_V1_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_7.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_7.Location = New System.Drawing.Point(601, 260)
        Me.Text_Dicke_V1_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_7.Name = "Text_Dicke_V1_7"
        Me.Text_Dicke_V1_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_7.TabIndex = 27
        Me.Text_Dicke_V1_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(6, 260)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(151, 22)
        Me.Label19.TabIndex = 276
        Me.Label19.Text = "Bauteil 7"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_7
        '
        Me.Text_Bezeichnung_V1_7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_7.Location = New System.Drawing.Point(163, 260)
        Me.Text_Bezeichnung_V1_7.Name = "Text_Bezeichnung_V1_7"
        Me.Text_Bezeichnung_V1_7.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_7.TabIndex = 26
        '
        'Text_Lambda_V1_6
        '
        Me.Text_Lambda_V1_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_6.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_6.DecimalPlaces = 3
        Me.Text_Lambda_V1_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_6.Location = New System.Drawing.Point(809, 232)
        Me.Text_Lambda_V1_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_6.Name = "Text_Lambda_V1_6"
        Me.Text_Lambda_V1_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_6.TabIndex = 25
        Me.Text_Lambda_V1_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_6
        '
        Me.Text_Dichte_V1_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_6.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_6.Location = New System.Drawing.Point(705, 232)
        Me.Text_Dichte_V1_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_6.Name = "Text_Dichte_V1_6"
        Me.Text_Dichte_V1_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_6.TabIndex = 24
        Me.Text_Dichte_V1_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_6
        '
        Me.Text_Dicke_V1_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_6.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_6.Location = New System.Drawing.Point(601, 232)
        Me.Text_Dicke_V1_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_6.Name = "Text_Dicke_V1_6"
        Me.Text_Dicke_V1_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_6.TabIndex = 23
        Me.Text_Dicke_V1_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(6, 232)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(151, 22)
        Me.Label20.TabIndex = 275
        Me.Label20.Text = "Bauteil 6"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_6
        '
        Me.Text_Bezeichnung_V1_6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_6.Location = New System.Drawing.Point(163, 232)
        Me.Text_Bezeichnung_V1_6.Name = "Text_Bezeichnung_V1_6"
        Me.Text_Bezeichnung_V1_6.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_6.TabIndex = 22
        '
        'Text_Lambda_V1_5
        '
        Me.Text_Lambda_V1_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_5.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_5.DecimalPlaces = 3
        Me.Text_Lambda_V1_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_5.Location = New System.Drawing.Point(809, 204)
        Me.Text_Lambda_V1_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_5.Name = "Text_Lambda_V1_5"
        Me.Text_Lambda_V1_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_5.TabIndex = 21
        Me.Text_Lambda_V1_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_5
        '
        Me.Text_Dichte_V1_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_5.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_5.Location = New System.Drawing.Point(705, 204)
        Me.Text_Dichte_V1_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_5.Name = "Text_Dichte_V1_5"
        Me.Text_Dichte_V1_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_5.TabIndex = 20
        Me.Text_Dichte_V1_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_5
        '
        Me.Text_Dicke_V1_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_5.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_5.Location = New System.Drawing.Point(601, 204)
        Me.Text_Dicke_V1_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_5.Name = "Text_Dicke_V1_5"
        Me.Text_Dicke_V1_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_5.TabIndex = 19
        Me.Text_Dicke_V1_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(6, 204)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(151, 22)
        Me.Label21.TabIndex = 274
        Me.Label21.Text = "Bauteil 5"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_5
        '
        Me.Text_Bezeichnung_V1_5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_5.Location = New System.Drawing.Point(163, 204)
        Me.Text_Bezeichnung_V1_5.Name = "Text_Bezeichnung_V1_5"
        Me.Text_Bezeichnung_V1_5.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_5.TabIndex = 18
        '
        'Text_Lambda_V1_4
        '
        Me.Text_Lambda_V1_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_4.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_4.DecimalPlaces = 3
        Me.Text_Lambda_V1_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_4.Location = New System.Drawing.Point(809, 176)
        Me.Text_Lambda_V1_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_4.Name = "Text_Lambda_V1_4"
        Me.Text_Lambda_V1_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_4.TabIndex = 17
        Me.Text_Lambda_V1_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_4
        '
        Me.Text_Dichte_V1_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_4.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_4.Location = New System.Drawing.Point(705, 176)
        Me.Text_Dichte_V1_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_4.Name = "Text_Dichte_V1_4"
        Me.Text_Dichte_V1_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_4.TabIndex = 16
        Me.Text_Dichte_V1_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_4
        '
        Me.Text_Dicke_V1_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_4.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_4.Location = New System.Drawing.Point(601, 176)
        Me.Text_Dicke_V1_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_4.Name = "Text_Dicke_V1_4"
        Me.Text_Dicke_V1_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_4.TabIndex = 15
        Me.Text_Dicke_V1_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(6, 176)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(151, 22)
        Me.Label22.TabIndex = 273
        Me.Label22.Text = "Bauteil 4"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_4
        '
        Me.Text_Bezeichnung_V1_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_4.Location = New System.Drawing.Point(163, 176)
        Me.Text_Bezeichnung_V1_4.Name = "Text_Bezeichnung_V1_4"
        Me.Text_Bezeichnung_V1_4.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_4.TabIndex = 14
        '
        'Text_Lambda_V1_3
        '
        Me.Text_Lambda_V1_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_3.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_3.DecimalPlaces = 3
        Me.Text_Lambda_V1_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_3.Location = New System.Drawing.Point(809, 148)
        Me.Text_Lambda_V1_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_3.Name = "Text_Lambda_V1_3"
        Me.Text_Lambda_V1_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_3.TabIndex = 13
        Me.Text_Lambda_V1_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_3
        '
        Me.Text_Dichte_V1_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_3.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_3.Location = New System.Drawing.Point(705, 148)
        Me.Text_Dichte_V1_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_3.Name = "Text_Dichte_V1_3"
        Me.Text_Dichte_V1_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_3.TabIndex = 12
        Me.Text_Dichte_V1_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_3
        '
        Me.Text_Dicke_V1_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_3.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_3.Location = New System.Drawing.Point(601, 148)
        Me.Text_Dicke_V1_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_3.Name = "Text_Dicke_V1_3"
        Me.Text_Dicke_V1_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_3.TabIndex = 11
        Me.Text_Dicke_V1_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(6, 148)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(151, 22)
        Me.Label23.TabIndex = 272
        Me.Label23.Text = "Bauteil 3"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_3
        '
        Me.Text_Bezeichnung_V1_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_3.Location = New System.Drawing.Point(163, 148)
        Me.Text_Bezeichnung_V1_3.Name = "Text_Bezeichnung_V1_3"
        Me.Text_Bezeichnung_V1_3.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_3.TabIndex = 10
        '
        'Text_Lambda_V1_2
        '
        Me.Text_Lambda_V1_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_2.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_2.DecimalPlaces = 3
        Me.Text_Lambda_V1_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_2.Location = New System.Drawing.Point(809, 120)
        Me.Text_Lambda_V1_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_2.Name = "Text_Lambda_V1_2"
        Me.Text_Lambda_V1_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_2.TabIndex = 9
        Me.Text_Lambda_V1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_2
        '
        Me.Text_Dichte_V1_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_2.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_2.Location = New System.Drawing.Point(705, 120)
        Me.Text_Dichte_V1_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_2.Name = "Text_Dichte_V1_2"
        Me.Text_Dichte_V1_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_2.TabIndex = 8
        Me.Text_Dichte_V1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_2
        '
        Me.Text_Dicke_V1_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_2.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_2.Location = New System.Drawing.Point(601, 120)
        Me.Text_Dicke_V1_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_2.Name = "Text_Dicke_V1_2"
        Me.Text_Dicke_V1_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_2.TabIndex = 7
        Me.Text_Dicke_V1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(6, 120)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(151, 22)
        Me.Label24.TabIndex = 271
        Me.Label24.Text = "Bauteil 2"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_2
        '
        Me.Text_Bezeichnung_V1_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_2.Location = New System.Drawing.Point(163, 120)
        Me.Text_Bezeichnung_V1_2.Name = "Text_Bezeichnung_V1_2"
        Me.Text_Bezeichnung_V1_2.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_2.TabIndex = 6
        '
        'Label25
        '
        Me.Label25.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label25.Location = New System.Drawing.Point(806, 72)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(101, 17)
        Me.Label25.TabIndex = 270
        Me.Label25.Text = "Lambda"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label26
        '
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label26.Location = New System.Drawing.Point(702, 72)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(101, 17)
        Me.Label26.TabIndex = 269
        Me.Label26.Text = "Dichte"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label27.Location = New System.Drawing.Point(598, 72)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(101, 17)
        Me.Label27.TabIndex = 268
        Me.Label27.Text = "Dicke"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Lambda_V1_1
        '
        Me.Text_Lambda_V1_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_1.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_1.DecimalPlaces = 3
        Me.Text_Lambda_V1_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_1.Location = New System.Drawing.Point(809, 92)
        Me.Text_Lambda_V1_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_1.Name = "Text_Lambda_V1_1"
        Me.Text_Lambda_V1_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_1.TabIndex = 5
        Me.Text_Lambda_V1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_1
        '
        Me.Text_Dichte_V1_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_1.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_1.Location = New System.Drawing.Point(705, 92)
        Me.Text_Dichte_V1_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_1.Name = "Text_Dichte_V1_1"
        Me.Text_Dichte_V1_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_1.TabIndex = 4
        Me.Text_Dichte_V1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_1
        '
        Me.Text_Dicke_V1_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_1.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_1.Location = New System.Drawing.Point(601, 92)
        Me.Text_Dicke_V1_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_1.Name = "Text_Dicke_V1_1"
        Me.Text_Dicke_V1_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_1.TabIndex = 3
        Me.Text_Dicke_V1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(160, 72)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(151, 17)
        Me.Label28.TabIndex = 267
        Me.Label28.Text = "Bezeichnung"
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(6, 92)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(151, 22)
        Me.Label29.TabIndex = 266
        Me.Label29.Text = "Bauteil 1"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_1
        '
        Me.Text_Bezeichnung_V1_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_1.Location = New System.Drawing.Point(163, 92)
        Me.Text_Bezeichnung_V1_1.Name = "Text_Bezeichnung_V1_1"
        Me.Text_Bezeichnung_V1_1.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_1.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(6, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(148, 17)
        Me.Label16.TabIndex = 227
        Me.Label16.Text = "Nummer:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Nummer_V1
        '
        Me.Text_Nummer_V1.BackColor = System.Drawing.Color.White
        Me.Text_Nummer_V1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Nummer_V1.Location = New System.Drawing.Point(163, 40)
        Me.Text_Nummer_V1.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Text_Nummer_V1.Name = "Text_Nummer_V1"
        Me.Text_Nummer_V1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Nummer_V1.TabIndex = 1
        Me.Text_Nummer_V1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(6, 14)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(148, 17)
        Me.Label17.TabIndex = 226
        Me.Label17.Text = "Anzahl:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Anzahl_V1
        '
        Me.Text_Anzahl_V1.BackColor = System.Drawing.Color.White
        Me.Text_Anzahl_V1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Anzahl_V1.Location = New System.Drawing.Point(163, 12)
        Me.Text_Anzahl_V1.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_Anzahl_V1.Name = "Text_Anzahl_V1"
        Me.Text_Anzahl_V1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Anzahl_V1.TabIndex = 0
        Me.Text_Anzahl_V1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_10)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_10)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_10)
        Me.TabPage7.Controls.Add(Me.Label47)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_10)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_9)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_9)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_9)
        Me.TabPage7.Controls.Add(Me.Label48)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_9)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_8)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_8)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_8)
        Me.TabPage7.Controls.Add(Me.Label49)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_8)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_7)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_7)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_7)
        Me.TabPage7.Controls.Add(Me.Label50)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_7)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_6)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_6)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_6)
        Me.TabPage7.Controls.Add(Me.Label51)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_6)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_5)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_5)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_5)
        Me.TabPage7.Controls.Add(Me.Label52)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_5)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_4)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_4)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_4)
        Me.TabPage7.Controls.Add(Me.Label53)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_4)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_3)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_3)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_3)
        Me.TabPage7.Controls.Add(Me.Label54)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_3)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_2)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_2)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_2)
        Me.TabPage7.Controls.Add(Me.Label55)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_2)
        Me.TabPage7.Controls.Add(Me.Label56)
        Me.TabPage7.Controls.Add(Me.Label57)
        Me.TabPage7.Controls.Add(Me.Label58)
        Me.TabPage7.Controls.Add(Me.Text_Lambda_V2_1)
        Me.TabPage7.Controls.Add(Me.Text_Dichte_V2_1)
        Me.TabPage7.Controls.Add(Me.Text_Dicke_V2_1)
        Me.TabPage7.Controls.Add(Me.Label59)
        Me.TabPage7.Controls.Add(Me.Label60)
        Me.TabPage7.Controls.Add(Me.Text_Bezeichnung_V2_1)
        Me.TabPage7.Controls.Add(Me.Label61)
        Me.TabPage7.Controls.Add(Me.Text_Nummer_V2)
        Me.TabPage7.Controls.Add(Me.Label62)
        Me.TabPage7.Controls.Add(Me.Text_Anzahl_V2)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(922, 797)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "Variable 2"
        '
        'Text_Lambda_V2_10
        '
        Me.Text_Lambda_V2_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_10.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_10.DecimalPlaces = 3
        Me.Text_Lambda_V2_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_10.Location = New System.Drawing.Point(809, 344)
        Me.Text_Lambda_V2_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_10.Name = "Text_Lambda_V2_10"
        Me.Text_Lambda_V2_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_10.TabIndex = 41
        Me.Text_Lambda_V2_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_10
        '
        Me.Text_Dichte_V2_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_10.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_10.Location = New System.Drawing.Point(705, 344)
        Me.Text_Dichte_V2_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_10.Name = "Text_Dichte_V2_10"
        Me.Text_Dichte_V2_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_10.TabIndex = 40
        Me.Text_Dichte_V2_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_10
        '
        Me.Text_Dicke_V2_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_10.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_10.Location = New System.Drawing.Point(601, 344)
        Me.Text_Dicke_V2_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_10.Name = "Text_Dicke_V2_10"
        Me.Text_Dicke_V2_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_10.TabIndex = 39
        Me.Text_Dicke_V2_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(6, 344)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(151, 22)
        Me.Label47.TabIndex = 345
        Me.Label47.Text = "Bauteil 10"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_10
        '
        Me.Text_Bezeichnung_V2_10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_10.Location = New System.Drawing.Point(163, 344)
        Me.Text_Bezeichnung_V2_10.Name = "Text_Bezeichnung_V2_10"
        Me.Text_Bezeichnung_V2_10.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_10.TabIndex = 38
        '
        'Text_Lambda_V2_9
        '
        Me.Text_Lambda_V2_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_9.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_9.DecimalPlaces = 3
        Me.Text_Lambda_V2_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_9.Location = New System.Drawing.Point(809, 316)
        Me.Text_Lambda_V2_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_9.Name = "Text_Lambda_V2_9"
        Me.Text_Lambda_V2_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_9.TabIndex = 37
        Me.Text_Lambda_V2_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_9
        '
        Me.Text_Dichte_V2_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_9.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_9.Location = New System.Drawing.Point(705, 316)
        Me.Text_Dichte_V2_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_9.Name = "Text_Dichte_V2_9"
        Me.Text_Dichte_V2_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_9.TabIndex = 36
        Me.Text_Dichte_V2_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_9
        '
        Me.Text_Dicke_V2_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_9.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_9.Location = New System.Drawing.Point(601, 316)
        Me.Text_Dicke_V2_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_9.Name = "Text_Dicke_V2_9"
        Me.Text_Dicke_V2_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_9.TabIndex = 35
        Me.Text_Dicke_V2_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(6, 316)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(151, 22)
        Me.Label48.TabIndex = 344
        Me.Label48.Text = "Bauteil 9"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_9
        '
        Me.Text_Bezeichnung_V2_9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_9.Location = New System.Drawing.Point(163, 316)
        Me.Text_Bezeichnung_V2_9.Name = "Text_Bezeichnung_V2_9"
        Me.Text_Bezeichnung_V2_9.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_9.TabIndex = 34
        '
        'Text_Lambda_V2_8
        '
        Me.Text_Lambda_V2_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_8.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_8.DecimalPlaces = 3
        Me.Text_Lambda_V2_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_8.Location = New System.Drawing.Point(809, 288)
        Me.Text_Lambda_V2_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_8.Name = "Text_Lambda_V2_8"
        Me.Text_Lambda_V2_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_8.TabIndex = 33
        Me.Text_Lambda_V2_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_8
        '
        Me.Text_Dichte_V2_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_8.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_8.Location = New System.Drawing.Point(705, 288)
        Me.Text_Dichte_V2_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_8.Name = "Text_Dichte_V2_8"
        Me.Text_Dichte_V2_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_8.TabIndex = 32
        Me.Text_Dichte_V2_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_8
        '
        Me.Text_Dicke_V2_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_8.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_8.Location = New System.Drawing.Point(601, 288)
        Me.Text_Dicke_V2_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_8.Name = "Text_Dicke_V2_8"
        Me.Text_Dicke_V2_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_8.TabIndex = 31
        Me.Text_Dicke_V2_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(6, 288)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(151, 22)
        Me.Label49.TabIndex = 343
        Me.Label49.Text = "Bauteil 8"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_8
        '
        Me.Text_Bezeichnung_V2_8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_8.Location = New System.Drawing.Point(163, 288)
        Me.Text_Bezeichnung_V2_8.Name = "Text_Bezeichnung_V2_8"
        Me.Text_Bezeichnung_V2_8.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_8.TabIndex = 30
        '
        'Text_Lambda_V2_7
        '
        Me.Text_Lambda_V2_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_7.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_7.DecimalPlaces = 3
        Me.Text_Lambda_V2_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_7.Location = New System.Drawing.Point(809, 260)
        Me.Text_Lambda_V2_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_7.Name = "Text_Lambda_V2_7"
        Me.Text_Lambda_V2_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_7.TabIndex = 29
        Me.Text_Lambda_V2_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_7
        '
        Me.Text_Dichte_V2_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_7.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_7.Location = New System.Drawing.Point(705, 260)
        Me.Text_Dichte_V2_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_7.Name = "Text_Dichte_V2_7"
        Me.Text_Dichte_V2_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_7.TabIndex = 28
        Me.Text_Dichte_V2_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_7
        '
        Me.Text_Dicke_V2_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_7.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_7.Location = New System.Drawing.Point(601, 260)
        Me.Text_Dicke_V2_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_7.Name = "Text_Dicke_V2_7"
        Me.Text_Dicke_V2_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_7.TabIndex = 27
        Me.Text_Dicke_V2_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(6, 260)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(151, 22)
        Me.Label50.TabIndex = 342
        Me.Label50.Text = "Bauteil 7"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_7
        '
        Me.Text_Bezeichnung_V2_7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_7.Location = New System.Drawing.Point(163, 260)
        Me.Text_Bezeichnung_V2_7.Name = "Text_Bezeichnung_V2_7"
        Me.Text_Bezeichnung_V2_7.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_7.TabIndex = 26
        '
        'Text_Lambda_V2_6
        '
        Me.Text_Lambda_V2_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_6.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_6.DecimalPlaces = 3
        Me.Text_Lambda_V2_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_6.Location = New System.Drawing.Point(809, 232)
        Me.Text_Lambda_V2_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_6.Name = "Text_Lambda_V2_6"
        Me.Text_Lambda_V2_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_6.TabIndex = 25
        Me.Text_Lambda_V2_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    End Sub
End Class
End Namespace
