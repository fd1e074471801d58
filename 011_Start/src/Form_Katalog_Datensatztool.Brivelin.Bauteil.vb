Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_7)
        Me.TabPage5.Controls.Add(Me.Label14)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_7)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_6)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_6)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_6)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_6)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_5)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_5)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_5)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_5)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_4)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_4)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_4)
        Me.TabPage5.Controls.Add(Me.Label11)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_4)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_3)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_3)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_3)
        Me.TabPage5.Controls.Add(Me.Label10)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_3)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_2)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_2)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_2)
        Me.TabPage5.Controls.Add(Me.Label9)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_2)
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Controls.Add(Me.Label6)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Lambda_1)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dichte_1)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Dicke_1)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.Label4)
        Me.TabPage5.Controls.Add(Me.Text_Bauteil_Bezeichnung_1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(922, 797)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "Bauteil"
        '
        'Text_Bauteil_Lambda_8
        '
        Me.Text_Bauteil_Lambda_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_8.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_8.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_8.Location = New System.Drawing.Point(809, 230)
        Me.Text_Bauteil_Lambda_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_8.Name = "Text_Bauteil_Lambda_8"
        Me.Text_Bauteil_Lambda_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_8.TabIndex = 31
        Me.Text_Bauteil_Lambda_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_8
        '
        Me.Text_Bauteil_Dichte_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_8.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_8.Location = New System.Drawing.Point(705, 230)
        Me.Text_Bauteil_Dichte_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_8.Name = "Text_Bauteil_Dichte_8"
        Me.Text_Bauteil_Dichte_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_8.TabIndex = 30
        Me.Text_Bauteil_Dichte_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_8
        '
        Me.Text_Bauteil_Dicke_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_8.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_8.Location = New System.Drawing.Point(601, 230)
        Me.Text_Bauteil_Dicke_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_8.Name = "Text_Bauteil_Dicke_8"
        Me.Text_Bauteil_Dicke_8.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_8.TabIndex = 29
        Me.Text_Bauteil_Dicke_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(6, 230)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(151, 22)
        Me.Label15.TabIndex = 233
        Me.Label15.Text = "Bauteil 8"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_8
        '
        Me.Text_Bauteil_Bezeichnung_8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_8.Location = New System.Drawing.Point(163, 230)
        Me.Text_Bauteil_Bezeichnung_8.Name = "Text_Bauteil_Bezeichnung_8"
        Me.Text_Bauteil_Bezeichnung_8.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_8.TabIndex = 28
        '
        'Text_Bauteil_Lambda_7
        '
        Me.Text_Bauteil_Lambda_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_7.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_7.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_7.Location = New System.Drawing.Point(809, 202)
        Me.Text_Bauteil_Lambda_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_7.Name = "Text_Bauteil_Lambda_7"
        Me.Text_Bauteil_Lambda_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_7.TabIndex = 27
        Me.Text_Bauteil_Lambda_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_7
        '
        Me.Text_Bauteil_Dichte_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_7.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_7.Location = New System.Drawing.Point(705, 202)
        Me.Text_Bauteil_Dichte_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_7.Name = "Text_Bauteil_Dichte_7"
        Me.Text_Bauteil_Dichte_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_7.TabIndex = 26
        Me.Text_Bauteil_Dichte_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_7
        '
        Me.Text_Bauteil_Dicke_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_7.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_7.Location = New System.Drawing.Point(601, 202)
        Me.Text_Bauteil_Dicke_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_7.Name = "Text_Bauteil_Dicke_7"
        Me.Text_Bauteil_Dicke_7.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_7.TabIndex = 25
        Me.Text_Bauteil_Dicke_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(6, 202)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(151, 22)
        Me.Label14.TabIndex = 228
        Me.Label14.Text = "Bauteil 7"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_7
        '
        Me.Text_Bauteil_Bezeichnung_7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_7.Location = New System.Drawing.Point(163, 202)
        Me.Text_Bauteil_Bezeichnung_7.Name = "Text_Bauteil_Bezeichnung_7"
        Me.Text_Bauteil_Bezeichnung_7.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_7.TabIndex = 24
        '
        'Text_Bauteil_Lambda_6
        '
        Me.Text_Bauteil_Lambda_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_6.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_6.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_6.Location = New System.Drawing.Point(809, 174)
        Me.Text_Bauteil_Lambda_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_6.Name = "Text_Bauteil_Lambda_6"
        Me.Text_Bauteil_Lambda_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_6.TabIndex = 23
        Me.Text_Bauteil_Lambda_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_6
        '
        Me.Text_Bauteil_Dichte_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_6.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_6.Location = New System.Drawing.Point(705, 174)
        Me.Text_Bauteil_Dichte_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_6.Name = "Text_Bauteil_Dichte_6"
        Me.Text_Bauteil_Dichte_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_6.TabIndex = 22
        Me.Text_Bauteil_Dichte_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_6
        '
        Me.Text_Bauteil_Dicke_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_6.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_6.Location = New System.Drawing.Point(601, 174)
        Me.Text_Bauteil_Dicke_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_6.Name = "Text_Bauteil_Dicke_6"
        Me.Text_Bauteil_Dicke_6.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_6.TabIndex = 21
        Me.Text_Bauteil_Dicke_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(6, 174)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(151, 22)
        Me.Label13.TabIndex = 223
        Me.Label13.Text = "Bauteil 6"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_6
        '
        Me.Text_Bauteil_Bezeichnung_6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_6.Location = New System.Drawing.Point(163, 174)
        Me.Text_Bauteil_Bezeichnung_6.Name = "Text_Bauteil_Bezeichnung_6"
        Me.Text_Bauteil_Bezeichnung_6.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_6.TabIndex = 20
        '
        'Text_Bauteil_Lambda_5
        '
        Me.Text_Bauteil_Lambda_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_5.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_5.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_5.Location = New System.Drawing.Point(809, 146)
        Me.Text_Bauteil_Lambda_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_5.Name = "Text_Bauteil_Lambda_5"
        Me.Text_Bauteil_Lambda_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_5.TabIndex = 19
        Me.Text_Bauteil_Lambda_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_5
        '
        Me.Text_Bauteil_Dichte_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_5.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_5.Location = New System.Drawing.Point(705, 146)
        Me.Text_Bauteil_Dichte_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_5.Name = "Text_Bauteil_Dichte_5"
        Me.Text_Bauteil_Dichte_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_5.TabIndex = 18
        Me.Text_Bauteil_Dichte_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_5
        '
        Me.Text_Bauteil_Dicke_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_5.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_5.Location = New System.Drawing.Point(601, 146)
        Me.Text_Bauteil_Dicke_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_5.Name = "Text_Bauteil_Dicke_5"
        Me.Text_Bauteil_Dicke_5.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_5.TabIndex = 17
        Me.Text_Bauteil_Dicke_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(6, 146)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(151, 22)
        Me.Label12.TabIndex = 218
        Me.Label12.Text = "Bauteil 5"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_5
        '
        Me.Text_Bauteil_Bezeichnung_5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_5.Location = New System.Drawing.Point(163, 146)
        Me.Text_Bauteil_Bezeichnung_5.Name = "Text_Bauteil_Bezeichnung_5"
        Me.Text_Bauteil_Bezeichnung_5.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_5.TabIndex = 16
        '
        'Text_Bauteil_Lambda_4
        '
        Me.Text_Bauteil_Lambda_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_4.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_4.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_4.Location = New System.Drawing.Point(809, 118)
        Me.Text_Bauteil_Lambda_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_4.Name = "Text_Bauteil_Lambda_4"
        Me.Text_Bauteil_Lambda_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_4.TabIndex = 15
        Me.Text_Bauteil_Lambda_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_4
        '
        Me.Text_Bauteil_Dichte_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_4.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_4.Location = New System.Drawing.Point(705, 118)
        Me.Text_Bauteil_Dichte_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_4.Name = "Text_Bauteil_Dichte_4"
        Me.Text_Bauteil_Dichte_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_4.TabIndex = 14
        Me.Text_Bauteil_Dichte_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_4
        '
        Me.Text_Bauteil_Dicke_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_4.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_4.Location = New System.Drawing.Point(601, 118)
        Me.Text_Bauteil_Dicke_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_4.Name = "Text_Bauteil_Dicke_4"
        Me.Text_Bauteil_Dicke_4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_4.TabIndex = 13
        Me.Text_Bauteil_Dicke_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 118)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 22)
        Me.Label11.TabIndex = 213
        Me.Label11.Text = "Bauteil 4"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_4
        '
        Me.Text_Bauteil_Bezeichnung_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_4.Location = New System.Drawing.Point(163, 118)
        Me.Text_Bauteil_Bezeichnung_4.Name = "Text_Bauteil_Bezeichnung_4"
        Me.Text_Bauteil_Bezeichnung_4.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_4.TabIndex = 12
        '
        'Text_Bauteil_Lambda_3
        '
        Me.Text_Bauteil_Lambda_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_3.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_3.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_3.Location = New System.Drawing.Point(809, 90)
        Me.Text_Bauteil_Lambda_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_3.Name = "Text_Bauteil_Lambda_3"
        Me.Text_Bauteil_Lambda_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_3.TabIndex = 11
        Me.Text_Bauteil_Lambda_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_3
        '
        Me.Text_Bauteil_Dichte_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_3.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_3.Location = New System.Drawing.Point(705, 90)
        Me.Text_Bauteil_Dichte_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_3.Name = "Text_Bauteil_Dichte_3"
        Me.Text_Bauteil_Dichte_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_3.TabIndex = 10
        Me.Text_Bauteil_Dichte_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_3
        '
        Me.Text_Bauteil_Dicke_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_3.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_3.Location = New System.Drawing.Point(601, 90)
        Me.Text_Bauteil_Dicke_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_3.Name = "Text_Bauteil_Dicke_3"
        Me.Text_Bauteil_Dicke_3.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_3.TabIndex = 9
        Me.Text_Bauteil_Dicke_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(6, 90)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(151, 22)
        Me.Label10.TabIndex = 208
        Me.Label10.Text = "Bauteil 3"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_3
        '
        Me.Text_Bauteil_Bezeichnung_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_3.Location = New System.Drawing.Point(163, 90)
        Me.Text_Bauteil_Bezeichnung_3.Name = "Text_Bauteil_Bezeichnung_3"
        Me.Text_Bauteil_Bezeichnung_3.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_3.TabIndex = 8
        '
        'Text_Bauteil_Lambda_2
        '
        Me.Text_Bauteil_Lambda_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_2.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_2.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_2.Location = New System.Drawing.Point(809, 62)
        Me.Text_Bauteil_Lambda_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_2.Name = "Text_Bauteil_Lambda_2"
        Me.Text_Bauteil_Lambda_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_2.TabIndex = 7
        Me.Text_Bauteil_Lambda_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_2
        '
        Me.Text_Bauteil_Dichte_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_2.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_2.Location = New System.Drawing.Point(705, 62)
        Me.Text_Bauteil_Dichte_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_2.Name = "Text_Bauteil_Dichte_2"
        Me.Text_Bauteil_Dichte_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_2.TabIndex = 6
        Me.Text_Bauteil_Dichte_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_2
        '
        Me.Text_Bauteil_Dicke_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_2.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_2.Location = New System.Drawing.Point(601, 62)
        Me.Text_Bauteil_Dicke_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_2.Name = "Text_Bauteil_Dicke_2"
        Me.Text_Bauteil_Dicke_2.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_2.TabIndex = 5
        Me.Text_Bauteil_Dicke_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(151, 22)
        Me.Label9.TabIndex = 203
        Me.Label9.Text = "Bauteil 2"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_2
        '
        Me.Text_Bauteil_Bezeichnung_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_2.Location = New System.Drawing.Point(163, 62)
        Me.Text_Bauteil_Bezeichnung_2.Name = "Text_Bauteil_Bezeichnung_2"
        Me.Text_Bauteil_Bezeichnung_2.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_2.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label8.Location = New System.Drawing.Point(806, 14)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 17)
        Me.Label8.TabIndex = 201
        Me.Label8.Text = "Lambda"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label7.Location = New System.Drawing.Point(702, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 17)
        Me.Label7.TabIndex = 200
        Me.Label7.Text = "Dichte"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label6.Location = New System.Drawing.Point(598, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 17)
        Me.Label6.TabIndex = 199
        Me.Label6.Text = "Dicke"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Bauteil_Lambda_1
        '
        Me.Text_Bauteil_Lambda_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Lambda_1.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Lambda_1.DecimalPlaces = 3
        Me.Text_Bauteil_Lambda_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Lambda_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Lambda_1.Location = New System.Drawing.Point(809, 34)
        Me.Text_Bauteil_Lambda_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Lambda_1.Name = "Text_Bauteil_Lambda_1"
        Me.Text_Bauteil_Lambda_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Lambda_1.TabIndex = 3
        Me.Text_Bauteil_Lambda_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dichte_1
        '
        Me.Text_Bauteil_Dichte_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dichte_1.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dichte_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dichte_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dichte_1.Location = New System.Drawing.Point(705, 34)
        Me.Text_Bauteil_Dichte_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dichte_1.Name = "Text_Bauteil_Dichte_1"
        Me.Text_Bauteil_Dichte_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dichte_1.TabIndex = 2
        Me.Text_Bauteil_Dichte_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Bauteil_Dicke_1
        '
        Me.Text_Bauteil_Dicke_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Dicke_1.BackColor = System.Drawing.Color.White
        Me.Text_Bauteil_Dicke_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Dicke_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Bauteil_Dicke_1.Location = New System.Drawing.Point(601, 34)
        Me.Text_Bauteil_Dicke_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Bauteil_Dicke_1.Name = "Text_Bauteil_Dicke_1"
        Me.Text_Bauteil_Dicke_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Bauteil_Dicke_1.TabIndex = 1
        Me.Text_Bauteil_Dicke_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(160, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(151, 17)
        Me.Label5.TabIndex = 195
        Me.Label5.Text = "Bezeichnung"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(151, 22)
        Me.Label4.TabIndex = 194
        Me.Label4.Text = "Bauteil 1"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bauteil_Bezeichnung_1
        '
        Me.Text_Bauteil_Bezeichnung_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bauteil_Bezeichnung_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bauteil_Bezeichnung_1.Location = New System.Drawing.Point(163, 34)
        Me.Text_Bauteil_Bezeichnung_1.Name = "Text_Bauteil_Bezeichnung_1"
        Me.Text_Bauteil_Bezeichnung_1.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bauteil_Bezeichnung_1.TabIndex = 0
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage6.Controls.Add(Me.Button_Monolitisch)
        Me.TabPage6.Controls.Add(Me.Button_Einfuegen_hinter_Nummer)
        Me.TabPage6.Controls.Add(Me.Text_Einfuegen_hinter_Nummer_V1)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_25)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_25)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_25)
        Me.TabPage6.Controls.Add(Me.Label46)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_25)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_24)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_24)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_24)
        Me.TabPage6.Controls.Add(Me.Label45)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_24)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_23)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_23)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_23)
        Me.TabPage6.Controls.Add(Me.Label44)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_23)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_22)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_22)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_22)
        Me.TabPage6.Controls.Add(Me.Label43)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_22)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_21)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_21)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_21)
        Me.TabPage6.Controls.Add(Me.Label42)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_21)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_20)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_20)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_20)
        Me.TabPage6.Controls.Add(Me.Label41)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_20)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_19)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_19)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_19)
        Me.TabPage6.Controls.Add(Me.Label40)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_19)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_18)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_18)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_18)
        Me.TabPage6.Controls.Add(Me.Label39)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_18)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_17)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_17)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_17)
        Me.TabPage6.Controls.Add(Me.Label38)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_17)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_16)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_16)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_16)
        Me.TabPage6.Controls.Add(Me.Label37)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_16)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_15)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_15)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_15)
        Me.TabPage6.Controls.Add(Me.Label36)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_15)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_14)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_14)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_14)
        Me.TabPage6.Controls.Add(Me.Label35)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_14)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_13)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_13)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_13)
        Me.TabPage6.Controls.Add(Me.Label34)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_13)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_12)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_12)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_12)
        Me.TabPage6.Controls.Add(Me.Label33)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_12)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_11)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_11)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_11)
        Me.TabPage6.Controls.Add(Me.Label32)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_11)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_10)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_10)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_10)
        Me.TabPage6.Controls.Add(Me.Label31)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_10)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_9)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_9)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_9)
        Me.TabPage6.Controls.Add(Me.Label30)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_9)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_8)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_8)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_8)
        Me.TabPage6.Controls.Add(Me.Label18)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_8)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_7)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_7)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_7)
        Me.TabPage6.Controls.Add(Me.Label19)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_7)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_6)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_6)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_6)
        Me.TabPage6.Controls.Add(Me.Label20)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_6)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_5)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_5)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_5)
        Me.TabPage6.Controls.Add(Me.Label21)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_5)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_4)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_4)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_4)
        Me.TabPage6.Controls.Add(Me.Label22)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_4)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_3)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_3)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_3)
        Me.TabPage6.Controls.Add(Me.Label23)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_3)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_2)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_2)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_2)
        Me.TabPage6.Controls.Add(Me.Label24)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_2)
        Me.TabPage6.Controls.Add(Me.Label25)
        Me.TabPage6.Controls.Add(Me.Label26)
        Me.TabPage6.Controls.Add(Me.Label27)
        Me.TabPage6.Controls.Add(Me.Text_Lambda_V1_1)
        Me.TabPage6.Controls.Add(Me.Text_Dichte_V1_1)
        Me.TabPage6.Controls.Add(Me.Text_Dicke_V1_1)
        Me.TabPage6.Controls.Add(Me.Label28)
        Me.TabPage6.Controls.Add(Me.Label29)
        Me.TabPage6.Controls.Add(Me.Text_Bezeichnung_V1_1)
        Me.TabPage6.Controls.Add(Me.Label16)
        Me.TabPage6.Controls.Add(Me.Text_Nummer_V1)
        Me.TabPage6.Controls.Add(Me.Label17)
        Me.TabPage6.Controls.Add(Me.Text_Anzahl_V1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(922, 797)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "Variable 1"
        '
        'Button_Einfuegen_hinter_Nummer
        '
        Me.Button_Einfuegen_hinter_Nummer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Einfuegen_hinter_Nummer.BackColor = System.Drawing.Color.White
        Me.Button_Einfuegen_hinter_Nummer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Einfuegen_hinter_Nummer.Location = New System.Drawing.Point(601, 11)
        Me.Button_Einfuegen_hinter_Nummer.Name = "Button_Einfuegen_hinter_Nummer"
        Me.Button_Einfuegen_hinter_Nummer.Size = New System.Drawing.Size(202, 31)
        Me.Button_Einfuegen_hinter_Nummer.TabIndex = 365
        Me.Button_Einfuegen_hinter_Nummer.Text = "Einfügen hinter Nummer:"
        Me.Button_Einfuegen_hinter_Nummer.UseVisualStyleBackColor = False
        '
        'Text_Einfuegen_hinter_Nummer_V1
        '
        Me.Text_Einfuegen_hinter_Nummer_V1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Einfuegen_hinter_Nummer_V1.BackColor = System.Drawing.Color.White
        Me.Text_Einfuegen_hinter_Nummer_V1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Einfuegen_hinter_Nummer_V1.Location = New System.Drawing.Point(809, 11)
        Me.Text_Einfuegen_hinter_Nummer_V1.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.Text_Einfuegen_hinter_Nummer_V1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Text_Einfuegen_hinter_Nummer_V1.Name = "Text_Einfuegen_hinter_Nummer_V1"
        Me.Text_Einfuegen_hinter_Nummer_V1.Size = New System.Drawing.Size(98, 31)
        Me.Text_Einfuegen_hinter_Nummer_V1.TabIndex = 363
        Me.Text_Einfuegen_hinter_Nummer_V1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_Einfuegen_hinter_Nummer_V1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Text_Lambda_V1_25
        '
        Me.Text_Lambda_V1_25.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_25.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_25.DecimalPlaces = 3
        Me.Text_Lambda_V1_25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_25.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_25.Location = New System.Drawing.Point(809, 764)
        Me.Text_Lambda_V1_25.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_25.Name = "Text_Lambda_V1_25"
        Me.Text_Lambda_V1_25.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_25.TabIndex = 101
        Me.Text_Lambda_V1_25.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_25
        '
        Me.Text_Dichte_V1_25.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_25.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_25.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_25.Location = New System.Drawing.Point(705, 764)
        Me.Text_Dichte_V1_25.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_25.Name = "Text_Dichte_V1_25"
        Me.Text_Dichte_V1_25.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_25.TabIndex = 100
        Me.Text_Dichte_V1_25.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_25
        '
        Me.Text_Dicke_V1_25.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_25.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_25.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_25.Location = New System.Drawing.Point(601, 764)
        Me.Text_Dicke_V1_25.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V1_25.Name = "Text_Dicke_V1_25"
        Me.Text_Dicke_V1_25.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V1_25.TabIndex = 99
        Me.Text_Dicke_V1_25.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(6, 764)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(151, 22)
        Me.Label46.TabIndex = 362
        Me.Label46.Text = "Bauteil 25"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V1_25
        '
        Me.Text_Bezeichnung_V1_25.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V1_25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V1_25.Location = New System.Drawing.Point(163, 764)
        Me.Text_Bezeichnung_V1_25.Name = "Text_Bezeichnung_V1_25"
        Me.Text_Bezeichnung_V1_25.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V1_25.TabIndex = 98
        '
        'Text_Lambda_V1_24
        '
        Me.Text_Lambda_V1_24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V1_24.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V1_24.DecimalPlaces = 3
        Me.Text_Lambda_V1_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V1_24.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V1_24.Location = New System.Drawing.Point(809, 736)
        Me.Text_Lambda_V1_24.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V1_24.Name = "Text_Lambda_V1_24"
        Me.Text_Lambda_V1_24.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V1_24.TabIndex = 97
        Me.Text_Lambda_V1_24.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V1_24
        '
        Me.Text_Dichte_V1_24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V1_24.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V1_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V1_24.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V1_24.Location = New System.Drawing.Point(705, 736)
        Me.Text_Dichte_V1_24.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V1_24.Name = "Text_Dichte_V1_24"
        Me.Text_Dichte_V1_24.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V1_24.TabIndex = 96
        Me.Text_Dichte_V1_24.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V1_24
        '
        Me.Text_Dicke_V1_24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V1_24.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V1_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V1_24.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V1_24.Location = New System.Drawing.Point(601, 736)
    End Sub

End Class
End Namespace
