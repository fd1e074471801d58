Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'Wichtig: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Me.Text_Dichte_V2_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_6.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_6.Location = New System.Drawing.Point(705, 232)
        Me.Text_Dichte_V2_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_6.Name = "Text_Dichte_V2_6"
        Me.Text_Dichte_V2_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_6.TabIndex = 24
        Me.Text_Dichte_V2_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_6
        '
        Me.Text_Dicke_V2_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_6.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_6.Location = New System.Drawing.Point(601, 232)
        Me.Text_Dicke_V2_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_6.Name = "Text_Dicke_V2_6"
        Me.Text_Dicke_V2_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_6.TabIndex = 23
        Me.Text_Dicke_V2_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(6, 232)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(151, 22)
        Me.Label51.TabIndex = 341
        Me.Label51.Text = "Bauteil 6"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_6
        '
        Me.Text_Bezeichnung_V2_6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_6.Location = New System.Drawing.Point(163, 232)
        Me.Text_Bezeichnung_V2_6.Name = "Text_Bezeichnung_V2_6"
        Me.Text_Bezeichnung_V2_6.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_6.TabIndex = 22
        '
        'Text_Lambda_V2_5
        '
        Me.Text_Lambda_V2_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_5.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_5.DecimalPlaces = 3
        Me.Text_Lambda_V2_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_5.Location = New System.Drawing.Point(809, 204)
        Me.Text_Lambda_V2_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_5.Name = "Text_Lambda_V2_5"
        Me.Text_Lambda_V2_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_5.TabIndex = 21
        Me.Text_Lambda_V2_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_5
        '
        Me.Text_Dichte_V2_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_5.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_5.Location = New System.Drawing.Point(705, 204)
        Me.Text_Dichte_V2_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_5.Name = "Text_Dichte_V2_5"
        Me.Text_Dichte_V2_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_5.TabIndex = 20
        Me.Text_Dichte_V2_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_5
        '
        Me.Text_Dicke_V2_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_5.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_5.Location = New System.Drawing.Point(601, 204)
        Me.Text_Dicke_V2_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_5.Name = "Text_Dicke_V2_5"
        Me.Text_Dicke_V2_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_5.TabIndex = 19
        Me.Text_Dicke_V2_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(6, 204)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(151, 22)
        Me.Label52.TabIndex = 340
        Me.Label52.Text = "Bauteil 5"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_5
        '
        Me.Text_Bezeichnung_V2_5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_5.Location = New System.Drawing.Point(163, 204)
        Me.Text_Bezeichnung_V2_5.Name = "Text_Bezeichnung_V2_5"
        Me.Text_Bezeichnung_V2_5.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_5.TabIndex = 18
        '
        'Text_Lambda_V2_4
        '
        Me.Text_Lambda_V2_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_4.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_4.DecimalPlaces = 3
        Me.Text_Lambda_V2_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_4.Location = New System.Drawing.Point(809, 176)
        Me.Text_Lambda_V2_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_4.Name = "Text_Lambda_V2_4"
        Me.Text_Lambda_V2_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_4.TabIndex = 17
        Me.Text_Lambda_V2_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_4
        '
        Me.Text_Dichte_V2_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_4.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_4.Location = New System.Drawing.Point(705, 176)
        Me.Text_Dichte_V2_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_4.Name = "Text_Dichte_V2_4"
        Me.Text_Dichte_V2_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_4.TabIndex = 16
        Me.Text_Dichte_V2_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_4
        '
        Me.Text_Dicke_V2_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_4.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_4.Location = New System.Drawing.Point(601, 176)
        Me.Text_Dicke_V2_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_4.Name = "Text_Dicke_V2_4"
        Me.Text_Dicke_V2_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_4.TabIndex = 15
        Me.Text_Dicke_V2_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(6, 176)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(151, 22)
        Me.Label53.TabIndex = 339
        Me.Label53.Text = "Bauteil 4"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_4
        '
        Me.Text_Bezeichnung_V2_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_4.Location = New System.Drawing.Point(163, 176)
        Me.Text_Bezeichnung_V2_4.Name = "Text_Bezeichnung_V2_4"
        Me.Text_Bezeichnung_V2_4.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_4.TabIndex = 14
        '
        'Text_Lambda_V2_3
        '
        Me.Text_Lambda_V2_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_3.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_3.DecimalPlaces = 3
        Me.Text_Lambda_V2_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_3.Location = New System.Drawing.Point(809, 148)
        Me.Text_Lambda_V2_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_3.Name = "Text_Lambda_V2_3"
        Me.Text_Lambda_V2_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_3.TabIndex = 13
        Me.Text_Lambda_V2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_3
        '
        Me.Text_Dichte_V2_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_3.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_3.Location = New System.Drawing.Point(705, 148)
        Me.Text_Dichte_V2_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_3.Name = "Text_Dichte_V2_3"
        Me.Text_Dichte_V2_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_3.TabIndex = 12
        Me.Text_Dichte_V2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_3
        '
        Me.Text_Dicke_V2_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_3.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_3.Location = New System.Drawing.Point(601, 148)
        Me.Text_Dicke_V2_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_3.Name = "Text_Dicke_V2_3"
        Me.Text_Dicke_V2_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_3.TabIndex = 11
        Me.Text_Dicke_V2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(6, 148)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(151, 22)
        Me.Label54.TabIndex = 338
        Me.Label54.Text = "Bauteil 3"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_3
        '
        Me.Text_Bezeichnung_V2_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_3.Location = New System.Drawing.Point(163, 148)
        Me.Text_Bezeichnung_V2_3.Name = "Text_Bezeichnung_V2_3"
        Me.Text_Bezeichnung_V2_3.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_3.TabIndex = 10
        '
        'Text_Lambda_V2_2
        '
        Me.Text_Lambda_V2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_2.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_2.DecimalPlaces = 3
        Me.Text_Lambda_V2_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_2.Location = New System.Drawing.Point(809, 120)
        Me.Text_Lambda_V2_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_2.Name = "Text_Lambda_V2_2"
        Me.Text_Lambda_V2_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_2.TabIndex = 9
        Me.Text_Lambda_V2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_2
        '
        Me.Text_Dichte_V2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_2.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_2.Location = New System.Drawing.Point(705, 120)
        Me.Text_Dichte_V2_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_2.Name = "Text_Dichte_V2_2"
        Me.Text_Dichte_V2_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_2.TabIndex = 8
        Me.Text_Dichte_V2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_2
        '
        Me.Text_Dicke_V2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_2.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_2.Location = New System.Drawing.Point(601, 120)
        Me.Text_Dicke_V2_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_2.Name = "Text_Dicke_V2_2"
        Me.Text_Dicke_V2_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_2.TabIndex = 7
        Me.Text_Dicke_V2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(6, 120)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(151, 22)
        Me.Label55.TabIndex = 337
        Me.Label55.Text = "Bauteil 2"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_2
        '
        Me.Text_Bezeichnung_V2_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_2.Location = New System.Drawing.Point(163, 120)
        Me.Text_Bezeichnung_V2_2.Name = "Text_Bezeichnung_V2_2"
        Me.Text_Bezeichnung_V2_2.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_2.TabIndex = 6
        '
        'Label56
        '
        Me.Label56.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label56.Location = New System.Drawing.Point(806, 72)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(101, 17)
        Me.Label56.TabIndex = 336
        Me.Label56.Text = "Lambda"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label57
        '
        Me.Label57.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label57.Location = New System.Drawing.Point(702, 72)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(101, 17)
        Me.Label57.TabIndex = 335
        Me.Label57.Text = "Dichte"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label58
        '
        Me.Label58.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label58.Location = New System.Drawing.Point(598, 72)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(101, 17)
        Me.Label58.TabIndex = 334
        Me.Label58.Text = "Dicke"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Lambda_V2_1
        '
        Me.Text_Lambda_V2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V2_1.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V2_1.DecimalPlaces = 3
        Me.Text_Lambda_V2_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V2_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V2_1.Location = New System.Drawing.Point(809, 92)
        Me.Text_Lambda_V2_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V2_1.Name = "Text_Lambda_V2_1"
        Me.Text_Lambda_V2_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V2_1.TabIndex = 5
        Me.Text_Lambda_V2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V2_1
        '
        Me.Text_Dichte_V2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V2_1.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V2_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V2_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V2_1.Location = New System.Drawing.Point(705, 92)
        Me.Text_Dichte_V2_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V2_1.Name = "Text_Dichte_V2_1"
        Me.Text_Dichte_V2_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V2_1.TabIndex = 4
        Me.Text_Dichte_V2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V2_1
        '
        Me.Text_Dicke_V2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V2_1.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V2_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V2_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V2_1.Location = New System.Drawing.Point(601, 92)
        Me.Text_Dicke_V2_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V2_1.Name = "Text_Dicke_V2_1"
        Me.Text_Dicke_V2_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V2_1.TabIndex = 3
        Me.Text_Dicke_V2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(160, 72)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(151, 17)
        Me.Label59.TabIndex = 333
        Me.Label59.Text = "Bezeichnung"
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.Color.Transparent
        Me.Label60.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(6, 92)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(151, 22)
        Me.Label60.TabIndex = 332
        Me.Label60.Text = "Bauteil 1"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V2_1
        '
        Me.Text_Bezeichnung_V2_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V2_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V2_1.Location = New System.Drawing.Point(163, 92)
        Me.Text_Bezeichnung_V2_1.Name = "Text_Bezeichnung_V2_1"
        Me.Text_Bezeichnung_V2_1.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V2_1.TabIndex = 2
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(6, 42)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(148, 17)
        Me.Label61.TabIndex = 331
        Me.Label61.Text = "Nummer:"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Nummer_V2
        '
        Me.Text_Nummer_V2.BackColor = System.Drawing.Color.White
        Me.Text_Nummer_V2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Nummer_V2.Location = New System.Drawing.Point(163, 40)
        Me.Text_Nummer_V2.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Text_Nummer_V2.Name = "Text_Nummer_V2"
        Me.Text_Nummer_V2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Nummer_V2.TabIndex = 1
        Me.Text_Nummer_V2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(6, 14)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(148, 17)
        Me.Label62.TabIndex = 330
        Me.Label62.Text = "Anzahl:"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Anzahl_V2
        '
        Me.Text_Anzahl_V2.BackColor = System.Drawing.Color.White
        Me.Text_Anzahl_V2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Anzahl_V2.Location = New System.Drawing.Point(163, 12)
        Me.Text_Anzahl_V2.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_Anzahl_V2.Name = "Text_Anzahl_V2"
        Me.Text_Anzahl_V2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Anzahl_V2.TabIndex = 0
        Me.Text_Anzahl_V2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_10)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_10)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_10)
        Me.TabPage8.Controls.Add(Me.Label63)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_10)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_9)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_9)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_9)
        Me.TabPage8.Controls.Add(Me.Label64)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_9)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_8)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_8)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_8)
        Me.TabPage8.Controls.Add(Me.Label65)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_8)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_7)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_7)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_7)
        Me.TabPage8.Controls.Add(Me.Label66)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_7)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_6)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_6)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_6)
        Me.TabPage8.Controls.Add(Me.Label67)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_6)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_5)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_5)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_5)
        Me.TabPage8.Controls.Add(Me.Label68)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_5)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_4)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_4)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_4)
        Me.TabPage8.Controls.Add(Me.Label69)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_4)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_3)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_3)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_3)
        Me.TabPage8.Controls.Add(Me.Label70)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_3)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_2)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_2)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_2)
        Me.TabPage8.Controls.Add(Me.Label71)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_2)
        Me.TabPage8.Controls.Add(Me.Label72)
        Me.TabPage8.Controls.Add(Me.Label73)
        Me.TabPage8.Controls.Add(Me.Label74)
        Me.TabPage8.Controls.Add(Me.Text_Lambda_V3_1)
        Me.TabPage8.Controls.Add(Me.Text_Dichte_V3_1)
        Me.TabPage8.Controls.Add(Me.Text_Dicke_V3_1)
        Me.TabPage8.Controls.Add(Me.Label75)
        Me.TabPage8.Controls.Add(Me.Label76)
        Me.TabPage8.Controls.Add(Me.Text_Bezeichnung_V3_1)
        Me.TabPage8.Controls.Add(Me.Label77)
        Me.TabPage8.Controls.Add(Me.Text_Nummer_V3)
        Me.TabPage8.Controls.Add(Me.Label78)
        Me.TabPage8.Controls.Add(Me.Text_Anzahl_V3)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(922, 797)
        Me.TabPage8.TabIndex = 3
        Me.TabPage8.Text = "Variable 3"
        '
        'Text_Lambda_V3_10
        '
        Me.Text_Lambda_V3_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_10.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_10.DecimalPlaces = 3
        Me.Text_Lambda_V3_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_10.Location = New System.Drawing.Point(809, 344)
        Me.Text_Lambda_V3_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_10.Name = "Text_Lambda_V3_10"
        Me.Text_Lambda_V3_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_10.TabIndex = 41
        Me.Text_Lambda_V3_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_10
        '
        Me.Text_Dichte_V3_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_10.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_10.Location = New System.Drawing.Point(705, 344)
        Me.Text_Dichte_V3_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_10.Name = "Text_Dichte_V3_10"
        Me.Text_Dichte_V3_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_10.TabIndex = 40
        Me.Text_Dichte_V3_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_10
        '
        Me.Text_Dicke_V3_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_10.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_10.Location = New System.Drawing.Point(601, 344)
        Me.Text_Dicke_V3_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_10.Name = "Text_Dicke_V3_10"
        Me.Text_Dicke_V3_10.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_10.TabIndex = 39
        Me.Text_Dicke_V3_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(6, 344)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(151, 22)
        Me.Label63.TabIndex = 345
        Me.Label63.Text = "Bauteil 10"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_10
        '
        Me.Text_Bezeichnung_V3_10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_10.Location = New System.Drawing.Point(163, 344)
        Me.Text_Bezeichnung_V3_10.Name = "Text_Bezeichnung_V3_10"
        Me.Text_Bezeichnung_V3_10.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_10.TabIndex = 38
        '
        'Text_Lambda_V3_9
        '
        Me.Text_Lambda_V3_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_9.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_9.DecimalPlaces = 3
        Me.Text_Lambda_V3_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_9.Location = New System.Drawing.Point(809, 316)
        Me.Text_Lambda_V3_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_9.Name = "Text_Lambda_V3_9"
        Me.Text_Lambda_V3_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_9.TabIndex = 37
        Me.Text_Lambda_V3_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_9
        '
        Me.Text_Dichte_V3_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_9.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_9.Location = New System.Drawing.Point(705, 316)
        Me.Text_Dichte_V3_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_9.Name = "Text_Dichte_V3_9"
        Me.Text_Dichte_V3_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_9.TabIndex = 36
        Me.Text_Dichte_V3_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_9
        '
        Me.Text_Dicke_V3_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_9.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_9.Location = New System.Drawing.Point(601, 316)
        Me.Text_Dicke_V3_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_9.Name = "Text_Dicke_V3_9"
        Me.Text_Dicke_V3_9.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_9.TabIndex = 35
        Me.Text_Dicke_V3_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(6, 316)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(151, 22)
        Me.Label64.TabIndex = 344
        Me.Label64.Text = "Bauteil 9"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_9
        '
        Me.Text_Bezeichnung_V3_9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_9.Location = New System.Drawing.Point(163, 316)
        Me.Text_Bezeichnung_V3_9.Name = "Text_Bezeichnung_V3_9"
        Me.Text_Bezeichnung_V3_9.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_9.TabIndex = 34
        '
        'Text_Lambda_V3_8
        '
        Me.Text_Lambda_V3_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_8.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_8.DecimalPlaces = 3
        Me.Text_Lambda_V3_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_8.Location = New System.Drawing.Point(809, 288)
        Me.Text_Lambda_V3_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_8.Name = "Text_Lambda_V3_8"
        Me.Text_Lambda_V3_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_8.TabIndex = 33
        Me.Text_Lambda_V3_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_8
        '
        Me.Text_Dichte_V3_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_8.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_8.Location = New System.Drawing.Point(705, 288)
        Me.Text_Dichte_V3_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_8.Name = "Text_Dichte_V3_8"
        Me.Text_Dichte_V3_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_8.TabIndex = 32
        Me.Text_Dichte_V3_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_8
        '
        Me.Text_Dicke_V3_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_8.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_8.Location = New System.Drawing.Point(601, 288)
        Me.Text_Dicke_V3_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_8.Name = "Text_Dicke_V3_8"
        Me.Text_Dicke_V3_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_8.TabIndex = 31
        Me.Text_Dicke_V3_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.Color.Transparent
        Me.Label65.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.Location = New System.Drawing.Point(6, 288)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(151, 22)
        Me.Label65.TabIndex = 343
        Me.Label65.Text = "Bauteil 8"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_8
        '
        Me.Text_Bezeichnung_V3_8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_8.Location = New System.Drawing.Point(163, 288)
        Me.Text_Bezeichnung_V3_8.Name = "Text_Bezeichnung_V3_8"
        Me.Text_Bezeichnung_V3_8.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_8.TabIndex = 30
        '
        'Text_Lambda_V3_7
        '
        Me.Text_Lambda_V3_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_7.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_7.DecimalPlaces = 3
        Me.Text_Lambda_V3_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_7.Location = New System.Drawing.Point(809, 260)
        Me.Text_Lambda_V3_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_7.Name = "Text_Lambda_V3_7"
        Me.Text_Lambda_V3_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_7.TabIndex = 29
        Me.Text_Lambda_V3_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_7
        '
        Me.Text_Dichte_V3_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_7.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_7.Location = New System.Drawing.Point(705, 260)
        Me.Text_Dichte_V3_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_7.Name = "Text_Dichte_V3_7"
        Me.Text_Dichte_V3_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_7.TabIndex = 28
        Me.Text_Dichte_V3_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_7
        '
        Me.Text_Dicke_V3_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_7.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_7.Location = New System.Drawing.Point(601, 260)
        Me.Text_Dicke_V3_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_7.Name = "Text_Dicke_V3_7"
        Me.Text_Dicke_V3_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_7.TabIndex = 27
        Me.Text_Dicke_V3_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.Location = New System.Drawing.Point(6, 260)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(151, 22)
        Me.Label66.TabIndex = 342
        Me.Label66.Text = "Bauteil 7"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_7
        '
        Me.Text_Bezeichnung_V3_7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_7.Location = New System.Drawing.Point(163, 260)
        Me.Text_Bezeichnung_V3_7.Name = "Text_Bezeichnung_V3_7"
        Me.Text_Bezeichnung_V3_7.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_7.TabIndex = 26
        '
        'Text_Lambda_V3_6
        '
        Me.Text_Lambda_V3_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_6.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_6.DecimalPlaces = 3
        Me.Text_Lambda_V3_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_6.Location = New System.Drawing.Point(809, 232)
        Me.Text_Lambda_V3_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_6.Name = "Text_Lambda_V3_6"
        Me.Text_Lambda_V3_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_6.TabIndex = 25
        Me.Text_Lambda_V3_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_6
        '
        Me.Text_Dichte_V3_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_6.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_6.Location = New System.Drawing.Point(705, 232)
        Me.Text_Dichte_V3_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_6.Name = "Text_Dichte_V3_6"
        Me.Text_Dichte_V3_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_6.TabIndex = 24
        Me.Text_Dichte_V3_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_6
        '
        Me.Text_Dicke_V3_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_6.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_6.Location = New System.Drawing.Point(601, 232)
        Me.Text_Dicke_V3_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_6.Name = "Text_Dicke_V3_6"
        Me.Text_Dicke_V3_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_6.TabIndex = 23
        Me.Text_Dicke_V3_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(6, 232)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(151, 22)
        Me.Label67.TabIndex = 341
        Me.Label67.Text = "Bauteil 6"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_6
        '
        Me.Text_Bezeichnung_V3_6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_6.Location = New System.Drawing.Point(163, 232)
        Me.Text_Bezeichnung_V3_6.Name = "Text_Bezeichnung_V3_6"
        Me.Text_Bezeichnung_V3_6.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_6.TabIndex = 22
        '
        'Text_Lambda_V3_5
        '
        Me.Text_Lambda_V3_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_5.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_5.DecimalPlaces = 3
        Me.Text_Lambda_V3_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_5.Location = New System.Drawing.Point(809, 204)
        Me.Text_Lambda_V3_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_5.Name = "Text_Lambda_V3_5"
        Me.Text_Lambda_V3_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_5.TabIndex = 21
        Me.Text_Lambda_V3_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_5
        '
        Me.Text_Dichte_V3_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_5.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_5.Location = New System.Drawing.Point(705, 204)
        Me.Text_Dichte_V3_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_5.Name = "Text_Dichte_V3_5"
        Me.Text_Dichte_V3_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_5.TabIndex = 20
        Me.Text_Dichte_V3_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_5
        '
        Me.Text_Dicke_V3_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_5.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_5.Location = New System.Drawing.Point(601, 204)
        Me.Text_Dicke_V3_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_5.Name = "Text_Dicke_V3_5"
        Me.Text_Dicke_V3_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_5.TabIndex = 19
        Me.Text_Dicke_V3_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(6, 204)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(151, 22)
        Me.Label68.TabIndex = 340
        Me.Label68.Text = "Bauteil 5"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V3_5
        '
        Me.Text_Bezeichnung_V3_5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V3_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V3_5.Location = New System.Drawing.Point(163, 204)
        Me.Text_Bezeichnung_V3_5.Name = "Text_Bezeichnung_V3_5"
        Me.Text_Bezeichnung_V3_5.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V3_5.TabIndex = 18
        '
        'Text_Lambda_V3_4
        '
        Me.Text_Lambda_V3_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V3_4.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V3_4.DecimalPlaces = 3
        Me.Text_Lambda_V3_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V3_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V3_4.Location = New System.Drawing.Point(809, 176)
        Me.Text_Lambda_V3_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V3_4.Name = "Text_Lambda_V3_4"
        Me.Text_Lambda_V3_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V3_4.TabIndex = 17
        Me.Text_Lambda_V3_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V3_4
        '
        Me.Text_Dichte_V3_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V3_4.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V3_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V3_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V3_4.Location = New System.Drawing.Point(705, 176)
        Me.Text_Dichte_V3_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V3_4.Name = "Text_Dichte_V3_4"
        Me.Text_Dichte_V3_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V3_4.TabIndex = 16
        Me.Text_Dichte_V3_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V3_4
        '
        Me.Text_Dicke_V3_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V3_4.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V3_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V3_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V3_4.Location = New System.Drawing.Point(601, 176)
        Me.Text_Dicke_V3_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V3_4.Name = "Text_Dicke_V3_4"
        Me.Text_Dicke_V3_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V3_4.TabIndex = 15
        Me.Text_Dicke_V3_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label69
        '
        Me.Label69.BackColor = System.Drawing.Color.Transparent
        Me.Label69.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(6, 176)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(151, 22)
    End Sub
End Class
End Namespace
