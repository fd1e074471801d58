Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Me.Label89.TabIndex = 335
        Me.Label89.Text = "Dichte"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label90
        '
        Me.Label90.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label90.BackColor = System.Drawing.Color.Transparent
        Me.Label90.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label90.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label90.Location = New System.Drawing.Point(598, 72)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(101, 17)
        Me.Label90.TabIndex = 334
        Me.Label90.Text = "Dicke"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Lambda_V4_1
        '
        Me.Text_Lambda_V4_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lambda_V4_1.BackColor = System.Drawing.Color.White
        Me.Text_Lambda_V4_1.DecimalPlaces = 3
        Me.Text_Lambda_V4_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Lambda_V4_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Lambda_V4_1.Location = New System.Drawing.Point(809, 92)
        Me.Text_Lambda_V4_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Lambda_V4_1.Name = "Text_Lambda_V4_1"
        Me.Text_Lambda_V4_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Lambda_V4_1.TabIndex = 5
        Me.Text_Lambda_V4_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dichte_V4_1
        '
        Me.Text_Dichte_V4_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dichte_V4_1.BackColor = System.Drawing.Color.White
        Me.Text_Dichte_V4_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dichte_V4_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dichte_V4_1.Location = New System.Drawing.Point(705, 92)
        Me.Text_Dichte_V4_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dichte_V4_1.Name = "Text_Dichte_V4_1"
        Me.Text_Dichte_V4_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dichte_V4_1.TabIndex = 4
        Me.Text_Dichte_V4_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Dicke_V4_1
        '
        Me.Text_Dicke_V4_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Dicke_V4_1.BackColor = System.Drawing.Color.White
        Me.Text_Dicke_V4_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Dicke_V4_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Dicke_V4_1.Location = New System.Drawing.Point(601, 92)
        Me.Text_Dicke_V4_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Dicke_V4_1.Name = "Text_Dicke_V4_1"
        Me.Text_Dicke_V4_1.Size = New System.Drawing.Size(98, 22)
        Me.Text_Dicke_V4_1.TabIndex = 3
        Me.Text_Dicke_V4_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label91
        '
        Me.Label91.BackColor = System.Drawing.Color.Transparent
        Me.Label91.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label91.Location = New System.Drawing.Point(160, 72)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(151, 17)
        Me.Label91.TabIndex = 333
        Me.Label91.Text = "Bezeichnung"
        '
        'Label92
        '
        Me.Label92.BackColor = System.Drawing.Color.Transparent
        Me.Label92.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(6, 92)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(151, 22)
        Me.Label92.TabIndex = 332
        Me.Label92.Text = "Bauteil 1"
        Me.Label92.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Bezeichnung_V4_1
        '
        Me.Text_Bezeichnung_V4_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung_V4_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Bezeichnung_V4_1.Location = New System.Drawing.Point(163, 92)
        Me.Text_Bezeichnung_V4_1.Name = "Text_Bezeichnung_V4_1"
        Me.Text_Bezeichnung_V4_1.Size = New System.Drawing.Size(432, 22)
        Me.Text_Bezeichnung_V4_1.TabIndex = 2
        '
        'Label93
        '
        Me.Label93.BackColor = System.Drawing.Color.Transparent
        Me.Label93.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(6, 42)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(148, 17)
        Me.Label93.TabIndex = 331
        Me.Label93.Text = "Nummer:"
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Nummer_V4
        '
        Me.Text_Nummer_V4.BackColor = System.Drawing.Color.White
        Me.Text_Nummer_V4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Nummer_V4.Location = New System.Drawing.Point(163, 40)
        Me.Text_Nummer_V4.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Text_Nummer_V4.Name = "Text_Nummer_V4"
        Me.Text_Nummer_V4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Nummer_V4.TabIndex = 1
        Me.Text_Nummer_V4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label94
        '
        Me.Label94.BackColor = System.Drawing.Color.Transparent
        Me.Label94.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(6, 14)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(148, 17)
        Me.Label94.TabIndex = 330
        Me.Label94.Text = "Anzahl:"
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Anzahl_V4
        '
        Me.Text_Anzahl_V4.BackColor = System.Drawing.Color.White
        Me.Text_Anzahl_V4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Anzahl_V4.Location = New System.Drawing.Point(163, 12)
        Me.Text_Anzahl_V4.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_Anzahl_V4.Name = "Text_Anzahl_V4"
        Me.Text_Anzahl_V4.Size = New System.Drawing.Size(98, 22)
        Me.Text_Anzahl_V4.TabIndex = 0
        Me.Text_Anzahl_V4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TabControl3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(942, 835)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "U-Wert"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabControl3
        '
        Me.TabControl3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl3.Controls.Add(Me.TabPage10)
        Me.TabControl3.Controls.Add(Me.TabPage11)
        Me.TabControl3.Location = New System.Drawing.Point(6, 6)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(930, 823)
        Me.TabControl3.TabIndex = 0
        '
        'TabPage10
        '
        Me.TabPage10.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_8)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_7)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_6)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_5)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_4)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_3)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_2)
        Me.TabPage10.Controls.Add(Me.Check_UWert_1_Bauteil_1)
        Me.TabPage10.Controls.Add(Me.Label95)
        Me.TabPage10.Controls.Add(Me.Text_UWert_1_RSE)
        Me.TabPage10.Controls.Add(Me.Label96)
        Me.TabPage10.Controls.Add(Me.Text_UWert_1_RSI)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(922, 797)
        Me.TabPage10.TabIndex = 0
        Me.TabPage10.Text = "U-Wert 1"
        '
        'Check_UWert_1_Bauteil_8
        '
        Me.Check_UWert_1_Bauteil_8.AutoSize = True
        Me.Check_UWert_1_Bauteil_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_8.Location = New System.Drawing.Point(170, 282)
        Me.Check_UWert_1_Bauteil_8.Name = "Check_UWert_1_Bauteil_8"
        Me.Check_UWert_1_Bauteil_8.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_8.TabIndex = 239
        Me.Check_UWert_1_Bauteil_8.Text = "Bauteil 8"
        Me.Check_UWert_1_Bauteil_8.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_7
        '
        Me.Check_UWert_1_Bauteil_7.AutoSize = True
        Me.Check_UWert_1_Bauteil_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_7.Location = New System.Drawing.Point(170, 256)
        Me.Check_UWert_1_Bauteil_7.Name = "Check_UWert_1_Bauteil_7"
        Me.Check_UWert_1_Bauteil_7.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_7.TabIndex = 238
        Me.Check_UWert_1_Bauteil_7.Text = "Bauteil 7"
        Me.Check_UWert_1_Bauteil_7.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_6
        '
        Me.Check_UWert_1_Bauteil_6.AutoSize = True
        Me.Check_UWert_1_Bauteil_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_6.Location = New System.Drawing.Point(170, 230)
        Me.Check_UWert_1_Bauteil_6.Name = "Check_UWert_1_Bauteil_6"
        Me.Check_UWert_1_Bauteil_6.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_6.TabIndex = 237
        Me.Check_UWert_1_Bauteil_6.Text = "Bauteil 6"
        Me.Check_UWert_1_Bauteil_6.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_5
        '
        Me.Check_UWert_1_Bauteil_5.AutoSize = True
        Me.Check_UWert_1_Bauteil_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_5.Location = New System.Drawing.Point(170, 204)
        Me.Check_UWert_1_Bauteil_5.Name = "Check_UWert_1_Bauteil_5"
        Me.Check_UWert_1_Bauteil_5.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_5.TabIndex = 236
        Me.Check_UWert_1_Bauteil_5.Text = "Bauteil 5"
        Me.Check_UWert_1_Bauteil_5.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_4
        '
        Me.Check_UWert_1_Bauteil_4.AutoSize = True
        Me.Check_UWert_1_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_4.Location = New System.Drawing.Point(170, 178)
        Me.Check_UWert_1_Bauteil_4.Name = "Check_UWert_1_Bauteil_4"
        Me.Check_UWert_1_Bauteil_4.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_4.TabIndex = 235
        Me.Check_UWert_1_Bauteil_4.Text = "Bauteil 4"
        Me.Check_UWert_1_Bauteil_4.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_3
        '
        Me.Check_UWert_1_Bauteil_3.AutoSize = True
        Me.Check_UWert_1_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_3.Location = New System.Drawing.Point(170, 152)
        Me.Check_UWert_1_Bauteil_3.Name = "Check_UWert_1_Bauteil_3"
        Me.Check_UWert_1_Bauteil_3.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_3.TabIndex = 234
        Me.Check_UWert_1_Bauteil_3.Text = "Bauteil 3"
        Me.Check_UWert_1_Bauteil_3.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_2
        '
        Me.Check_UWert_1_Bauteil_2.AutoSize = True
        Me.Check_UWert_1_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_2.Location = New System.Drawing.Point(170, 126)
        Me.Check_UWert_1_Bauteil_2.Name = "Check_UWert_1_Bauteil_2"
        Me.Check_UWert_1_Bauteil_2.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_2.TabIndex = 233
        Me.Check_UWert_1_Bauteil_2.Text = "Bauteil 2"
        Me.Check_UWert_1_Bauteil_2.UseVisualStyleBackColor = True
        '
        'Check_UWert_1_Bauteil_1
        '
        Me.Check_UWert_1_Bauteil_1.AutoSize = True
        Me.Check_UWert_1_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_1_Bauteil_1.Location = New System.Drawing.Point(170, 100)
        Me.Check_UWert_1_Bauteil_1.Name = "Check_UWert_1_Bauteil_1"
        Me.Check_UWert_1_Bauteil_1.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_1_Bauteil_1.TabIndex = 232
        Me.Check_UWert_1_Bauteil_1.Text = "Bauteil 1"
        Me.Check_UWert_1_Bauteil_1.UseVisualStyleBackColor = True
        '
        'Label95
        '
        Me.Label95.BackColor = System.Drawing.Color.Transparent
        Me.Label95.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(6, 42)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(148, 17)
        Me.Label95.TabIndex = 231
        Me.Label95.Text = "RSE:"
        Me.Label95.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_UWert_1_RSE
        '
        Me.Text_UWert_1_RSE.BackColor = System.Drawing.Color.White
        Me.Text_UWert_1_RSE.DecimalPlaces = 3
        Me.Text_UWert_1_RSE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_UWert_1_RSE.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_UWert_1_RSE.Location = New System.Drawing.Point(163, 40)
        Me.Text_UWert_1_RSE.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Text_UWert_1_RSE.Name = "Text_UWert_1_RSE"
        Me.Text_UWert_1_RSE.Size = New System.Drawing.Size(98, 22)
        Me.Text_UWert_1_RSE.TabIndex = 229
        Me.Text_UWert_1_RSE.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label96
        '
        Me.Label96.BackColor = System.Drawing.Color.Transparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(6, 14)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(148, 17)
        Me.Label96.TabIndex = 230
        Me.Label96.Text = "RSI:"
        Me.Label96.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_UWert_1_RSI
        '
        Me.Text_UWert_1_RSI.BackColor = System.Drawing.Color.White
        Me.Text_UWert_1_RSI.DecimalPlaces = 3
        Me.Text_UWert_1_RSI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_UWert_1_RSI.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_UWert_1_RSI.Location = New System.Drawing.Point(163, 12)
        Me.Text_UWert_1_RSI.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_UWert_1_RSI.Name = "Text_UWert_1_RSI"
        Me.Text_UWert_1_RSI.Size = New System.Drawing.Size(98, 22)
        Me.Text_UWert_1_RSI.TabIndex = 228
        Me.Text_UWert_1_RSI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage11
        '
        Me.TabPage11.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_8)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_7)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_6)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_5)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_4)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_3)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_2)
        Me.TabPage11.Controls.Add(Me.Check_UWert_2_Bauteil_1)
        Me.TabPage11.Controls.Add(Me.Label97)
        Me.TabPage11.Controls.Add(Me.Text_UWert_2_RSE)
        Me.TabPage11.Controls.Add(Me.Label98)
        Me.TabPage11.Controls.Add(Me.Text_UWert_2_RSI)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage11.Size = New System.Drawing.Size(922, 797)
        Me.TabPage11.TabIndex = 1
        Me.TabPage11.Text = "U-Wert 2"
        '
        'Check_UWert_2_Bauteil_8
        '
        Me.Check_UWert_2_Bauteil_8.AutoSize = True
        Me.Check_UWert_2_Bauteil_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_8.Location = New System.Drawing.Point(170, 282)
        Me.Check_UWert_2_Bauteil_8.Name = "Check_UWert_2_Bauteil_8"
        Me.Check_UWert_2_Bauteil_8.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_8.TabIndex = 247
        Me.Check_UWert_2_Bauteil_8.Text = "Bauteil 8"
        Me.Check_UWert_2_Bauteil_8.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_7
        '
        Me.Check_UWert_2_Bauteil_7.AutoSize = True
        Me.Check_UWert_2_Bauteil_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_7.Location = New System.Drawing.Point(170, 256)
        Me.Check_UWert_2_Bauteil_7.Name = "Check_UWert_2_Bauteil_7"
        Me.Check_UWert_2_Bauteil_7.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_7.TabIndex = 246
        Me.Check_UWert_2_Bauteil_7.Text = "Bauteil 7"
        Me.Check_UWert_2_Bauteil_7.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_6
        '
        Me.Check_UWert_2_Bauteil_6.AutoSize = True
        Me.Check_UWert_2_Bauteil_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_6.Location = New System.Drawing.Point(170, 230)
        Me.Check_UWert_2_Bauteil_6.Name = "Check_UWert_2_Bauteil_6"
        Me.Check_UWert_2_Bauteil_6.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_6.TabIndex = 245
        Me.Check_UWert_2_Bauteil_6.Text = "Bauteil 6"
        Me.Check_UWert_2_Bauteil_6.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_5
        '
        Me.Check_UWert_2_Bauteil_5.AutoSize = True
        Me.Check_UWert_2_Bauteil_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_5.Location = New System.Drawing.Point(170, 204)
        Me.Check_UWert_2_Bauteil_5.Name = "Check_UWert_2_Bauteil_5"
        Me.Check_UWert_2_Bauteil_5.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_5.TabIndex = 244
        Me.Check_UWert_2_Bauteil_5.Text = "Bauteil 5"
        Me.Check_UWert_2_Bauteil_5.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_4
        '
        Me.Check_UWert_2_Bauteil_4.AutoSize = True
        Me.Check_UWert_2_Bauteil_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_4.Location = New System.Drawing.Point(170, 178)
        Me.Check_UWert_2_Bauteil_4.Name = "Check_UWert_2_Bauteil_4"
        Me.Check_UWert_2_Bauteil_4.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_4.TabIndex = 243
        Me.Check_UWert_2_Bauteil_4.Text = "Bauteil 4"
        Me.Check_UWert_2_Bauteil_4.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_3
        '
        Me.Check_UWert_2_Bauteil_3.AutoSize = True
        Me.Check_UWert_2_Bauteil_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_3.Location = New System.Drawing.Point(170, 152)
        Me.Check_UWert_2_Bauteil_3.Name = "Check_UWert_2_Bauteil_3"
        Me.Check_UWert_2_Bauteil_3.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_3.TabIndex = 242
        Me.Check_UWert_2_Bauteil_3.Text = "Bauteil 3"
        Me.Check_UWert_2_Bauteil_3.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_2
        '
        Me.Check_UWert_2_Bauteil_2.AutoSize = True
        Me.Check_UWert_2_Bauteil_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_2.Location = New System.Drawing.Point(170, 126)
        Me.Check_UWert_2_Bauteil_2.Name = "Check_UWert_2_Bauteil_2"
        Me.Check_UWert_2_Bauteil_2.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_2.TabIndex = 241
        Me.Check_UWert_2_Bauteil_2.Text = "Bauteil 2"
        Me.Check_UWert_2_Bauteil_2.UseVisualStyleBackColor = True
        '
        'Check_UWert_2_Bauteil_1
        '
        Me.Check_UWert_2_Bauteil_1.AutoSize = True
        Me.Check_UWert_2_Bauteil_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check_UWert_2_Bauteil_1.Location = New System.Drawing.Point(170, 100)
        Me.Check_UWert_2_Bauteil_1.Name = "Check_UWert_2_Bauteil_1"
        Me.Check_UWert_2_Bauteil_1.Size = New System.Drawing.Size(78, 20)
        Me.Check_UWert_2_Bauteil_1.TabIndex = 240
        Me.Check_UWert_2_Bauteil_1.Text = "Bauteil 1"
        Me.Check_UWert_2_Bauteil_1.UseVisualStyleBackColor = True
        '
        'Label97
        '
        Me.Label97.BackColor = System.Drawing.Color.Transparent
        Me.Label97.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label97.Location = New System.Drawing.Point(6, 42)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(148, 17)
        Me.Label97.TabIndex = 235
        Me.Label97.Text = "RSE:"
        Me.Label97.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_UWert_2_RSE
        '
        Me.Text_UWert_2_RSE.BackColor = System.Drawing.Color.White
        Me.Text_UWert_2_RSE.DecimalPlaces = 3
        Me.Text_UWert_2_RSE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_UWert_2_RSE.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_UWert_2_RSE.Location = New System.Drawing.Point(163, 40)
        Me.Text_UWert_2_RSE.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Text_UWert_2_RSE.Name = "Text_UWert_2_RSE"
        Me.Text_UWert_2_RSE.Size = New System.Drawing.Size(98, 22)
        Me.Text_UWert_2_RSE.TabIndex = 233
        Me.Text_UWert_2_RSE.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label98
        '
        Me.Label98.BackColor = System.Drawing.Color.Transparent
        Me.Label98.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label98.Location = New System.Drawing.Point(6, 14)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(148, 17)
        Me.Label98.TabIndex = 234
        Me.Label98.Text = "RSI:"
        Me.Label98.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_UWert_2_RSI
        '
        Me.Text_UWert_2_RSI.BackColor = System.Drawing.Color.White
        Me.Text_UWert_2_RSI.DecimalPlaces = 3
        Me.Text_UWert_2_RSI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_UWert_2_RSI.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_UWert_2_RSI.Location = New System.Drawing.Point(163, 12)
        Me.Text_UWert_2_RSI.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_UWert_2_RSI.Name = "Text_UWert_2_RSI"
        Me.Text_UWert_2_RSI.Size = New System.Drawing.Size(98, 22)
        Me.Text_UWert_2_RSI.TabIndex = 232
        Me.Text_UWert_2_RSI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.Button_Phi_laden)
        Me.TabPage4.Controls.Add(Me.Label99)
        Me.TabPage4.Controls.Add(Me.Text_Phi_Korrektur)
        Me.TabPage4.Controls.Add(Me.Label100)
        Me.TabPage4.Controls.Add(Me.Text_Phi_Normvorgabe)
        Me.TabPage4.Controls.Add(Me.SuperGridControl)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(942, 835)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Phi-Wert"
        '
        'Button_Phi_laden
        '
        Me.Button_Phi_laden.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Phi_laden.BackColor = System.Drawing.Color.White
        Me.Button_Phi_laden.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Phi_laden.Location = New System.Drawing.Point(466, 14)
        Me.Button_Phi_laden.Name = "Button_Phi_laden"
        Me.Button_Phi_laden.Size = New System.Drawing.Size(238, 35)
        Me.Button_Phi_laden.TabIndex = 236
        Me.Button_Phi_laden.Text = "Phi Laden"
        Me.Button_Phi_laden.UseVisualStyleBackColor = False
        '
        'Label99
        '
        Me.Label99.BackColor = System.Drawing.Color.Transparent
        Me.Label99.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label99.Location = New System.Drawing.Point(6, 42)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(148, 17)
        Me.Label99.TabIndex = 235
        Me.Label99.Text = "Korrektur:"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Phi_Korrektur
        '
        Me.Text_Phi_Korrektur.BackColor = System.Drawing.Color.White
        Me.Text_Phi_Korrektur.DecimalPlaces = 3
        Me.Text_Phi_Korrektur.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Phi_Korrektur.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Phi_Korrektur.Location = New System.Drawing.Point(163, 40)
        Me.Text_Phi_Korrektur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_Phi_Korrektur.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Text_Phi_Korrektur.Name = "Text_Phi_Korrektur"
        Me.Text_Phi_Korrektur.Size = New System.Drawing.Size(98, 22)
        Me.Text_Phi_Korrektur.TabIndex = 233
        Me.Text_Phi_Korrektur.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label100
        '
        Me.Label100.BackColor = System.Drawing.Color.Transparent
        Me.Label100.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(6, 14)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(148, 17)
        Me.Label100.TabIndex = 234
        Me.Label100.Text = "Normvorgabe:"
        Me.Label100.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text_Phi_Normvorgabe
        '
        Me.Text_Phi_Normvorgabe.BackColor = System.Drawing.Color.White
        Me.Text_Phi_Normvorgabe.DecimalPlaces = 3
        Me.Text_Phi_Normvorgabe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text_Phi_Normvorgabe.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Phi_Normvorgabe.Location = New System.Drawing.Point(163, 12)
        Me.Text_Phi_Normvorgabe.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Text_Phi_Normvorgabe.Minimum = New Decimal(New Integer() {30, 0, 0, -2147483648})
        Me.Text_Phi_Normvorgabe.Name = "Text_Phi_Normvorgabe"
        Me.Text_Phi_Normvorgabe.Size = New System.Drawing.Size(98, 22)
        Me.Text_Phi_Normvorgabe.TabIndex = 232
        Me.Text_Phi_Normvorgabe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SuperGridControl
        '
        Me.SuperGridControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SuperGridControl.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperGridControl.Location = New System.Drawing.Point(6, 68)
        Me.SuperGridControl.Name = "SuperGridControl"
        Me.SuperGridControl.PrimaryGrid.ColumnHeader.RowHeight = 30
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn3)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn4)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn5)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn6)
        Me.SuperGridControl.PrimaryGrid.Columns.Add(Me.GridColumn7)
        Me.SuperGridControl.PrimaryGrid.MultiSelect = False
        Me.SuperGridControl.PrimaryGrid.RowHeaderWidth = 0
        Me.SuperGridControl.PrimaryGrid.SortLevel = CType(0, DevComponents.DotNetBar.SuperGrid.SortLevel)
        Me.SuperGridControl.PrimaryGrid.UseAlternateRowStyle = True
        Me.SuperGridControl.Size = New System.Drawing.Size(930, 761)
        Me.SuperGridControl.TabIndex = 0
        Me.SuperGridControl.Text = "SuperGridControl1"
        '
        'GridColumn1
        '
        Me.GridColumn1.Name = "Nr"
        Me.GridColumn1.Width = 150
        '
        'GridColumn2
        '
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridDoubleInputEditControl)
        Me.GridColumn2.Name = "Phi"
        Me.GridColumn2.Width = 150
        '
        'GridColumn3
        '
        Me.GridColumn3.CellStyles.Default.ImageAlignment = CType(4, DevComponents.DotNetBar.SuperGrid.Style.Alignment)
        Me.GridColumn3.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridIntegerInputEditControl)
        Me.GridColumn3.Name = "Art"
        Me.GridColumn3.Width = 110
        '
        'GridColumn4
        '
        Me.GridColumn4.Name = "Text 1"
        Me.GridColumn4.Width = 200
        '
        'GridColumn5
        '
        Me.GridColumn5.Name = "Text 2"
        '
        'GridColumn6
        '
        Me.GridColumn6.Name = "Text 3"
        '
        'GridColumn7
        '
        Me.GridColumn7.Name = "Text 4"
        '
        'Button_Laden
        '
        Me.Button_Laden.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Laden.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Laden.Location = New System.Drawing.Point(482, 12)
        Me.Button_Laden.Name = "Button_Laden"
        Me.Button_Laden.Size = New System.Drawing.Size(238, 35)
        Me.Button_Laden.TabIndex = 0
        Me.Button_Laden.Text = "Datei Laden"
        Me.Button_Laden.UseVisualStyleBackColor = True
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Speichern.Location = New System.Drawing.Point(726, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(236, 35)
        Me.Button_Speichern.TabIndex = 1
        Me.Button_Speichern.Text = "Datei Speichern"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Button_Monolitisch
        '
        Me.Button_Monolitisch.Location = New System.Drawing.Point(448, 14)
        Me.Button_Monolitisch.Name = "Button_Monolitisch"
        Me.Button_Monolitisch.Size = New System.Drawing.Size(147, 28)
        Me.Button_Monolitisch.TabIndex = 366
        Me.Button_Monolitisch.Text = "Monolitisch (große Liste)"
        Me.Button_Monolitisch.UseVisualStyleBackColor = True
        '
        'Form_Katalog_Datensatztool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(974, 922)
        Me.Controls.Add(Me.Button_Laden)
        Me.Controls.Add(Me.Button_Speichern)
        Me.Controls.Add(Me.TabControl1)
        Me.MinimumSize = New System.Drawing.Size(990, 39)
        Me.Name = "Form_Katalog_Datensatztool"
        Me.Text = "Datensatztool"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.Text_Gruppe_Nummer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Anzahl_Variablen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.Text_Bauteil_Lambda_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Lambda_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dichte_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Bauteil_Dicke_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.Text_Einfuegen_hinter_Nummer_V1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Nummer_V1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Anzahl_V1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.Text_Lambda_V2_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V2_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V2_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V2_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Nummer_V2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Anzahl_V2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        CType(Me.Text_Lambda_V3_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V3_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V3_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V3_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Nummer_V3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Anzahl_V3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        CType(Me.Text_Lambda_V4_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Lambda_V4_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dichte_V4_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Dicke_V4_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Nummer_V4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Anzahl_V4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        CType(Me.Text_UWert_1_RSE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_UWert_1_RSI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        CType(Me.Text_UWert_2_RSE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_UWert_2_RSI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.Text_Phi_Korrektur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Phi_Normvorgabe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
