Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()

        ' 
        ' Label69
        ' 
        Label69.TabIndex = 339
        Label69.Text = "Bauteil 4"
        Label69.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V3_4
        ' 
        Text_Bezeichnung_V3_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V3_4.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V3_4.Location = New Drawing.Point(163, 176)
        Text_Bezeichnung_V3_4.Name = "Text_Bezeichnung_V3_4"
        Text_Bezeichnung_V3_4.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V3_4.TabIndex = 14
        ' 
        ' Text_Lambda_V3_3
        ' 
        Text_Lambda_V3_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V3_3.BackColor = Drawing.Color.White
        Text_Lambda_V3_3.DecimalPlaces = 3
        Text_Lambda_V3_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V3_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V3_3.Location = New Drawing.Point(809, 148)
        Text_Lambda_V3_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V3_3.Name = "Text_Lambda_V3_3"
        Text_Lambda_V3_3.Size = New Drawing.Size(98, 22)
        Text_Lambda_V3_3.TabIndex = 13
        Text_Lambda_V3_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V3_3
        ' 
        Text_Dichte_V3_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V3_3.BackColor = Drawing.Color.White
        Text_Dichte_V3_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V3_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V3_3.Location = New Drawing.Point(705, 148)
        Text_Dichte_V3_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V3_3.Name = "Text_Dichte_V3_3"
        Text_Dichte_V3_3.Size = New Drawing.Size(98, 22)
        Text_Dichte_V3_3.TabIndex = 12
        Text_Dichte_V3_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V3_3
        ' 
        Text_Dicke_V3_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V3_3.BackColor = Drawing.Color.White
        Text_Dicke_V3_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V3_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V3_3.Location = New Drawing.Point(601, 148)
        Text_Dicke_V3_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V3_3.Name = "Text_Dicke_V3_3"
        Text_Dicke_V3_3.Size = New Drawing.Size(98, 22)
        Text_Dicke_V3_3.TabIndex = 11
        Text_Dicke_V3_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label70
        ' 
        Label70.BackColor = Drawing.Color.Transparent
        Label70.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label70.Location = New Drawing.Point(6, 148)
        Label70.Name = "Label70"
        Label70.Size = New Drawing.Size(151, 22)
        Label70.TabIndex = 338
        Label70.Text = "Bauteil 3"
        Label70.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V3_3
        ' 
        Text_Bezeichnung_V3_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V3_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V3_3.Location = New Drawing.Point(163, 148)
        Text_Bezeichnung_V3_3.Name = "Text_Bezeichnung_V3_3"
        Text_Bezeichnung_V3_3.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V3_3.TabIndex = 10
        ' 
        ' Text_Lambda_V3_2
        ' 
        Text_Lambda_V3_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V3_2.BackColor = Drawing.Color.White
        Text_Lambda_V3_2.DecimalPlaces = 3
        Text_Lambda_V3_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V3_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V3_2.Location = New Drawing.Point(809, 120)
        Text_Lambda_V3_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V3_2.Name = "Text_Lambda_V3_2"
        Text_Lambda_V3_2.Size = New Drawing.Size(98, 22)
        Text_Lambda_V3_2.TabIndex = 9
        Text_Lambda_V3_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V3_2
        ' 
        Text_Dichte_V3_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V3_2.BackColor = Drawing.Color.White
        Text_Dichte_V3_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V3_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V3_2.Location = New Drawing.Point(705, 120)
        Text_Dichte_V3_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V3_2.Name = "Text_Dichte_V3_2"
        Text_Dichte_V3_2.Size = New Drawing.Size(98, 22)
        Text_Dichte_V3_2.TabIndex = 8
        Text_Dichte_V3_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V3_2
        ' 
        Text_Dicke_V3_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V3_2.BackColor = Drawing.Color.White
        Text_Dicke_V3_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V3_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V3_2.Location = New Drawing.Point(601, 120)
        Text_Dicke_V3_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V3_2.Name = "Text_Dicke_V3_2"
        Text_Dicke_V3_2.Size = New Drawing.Size(98, 22)
        Text_Dicke_V3_2.TabIndex = 7
        Text_Dicke_V3_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label71
        ' 
        Label71.BackColor = Drawing.Color.Transparent
        Label71.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label71.Location = New Drawing.Point(6, 120)
        Label71.Name = "Label71"
        Label71.Size = New Drawing.Size(151, 22)
        Label71.TabIndex = 337
        Label71.Text = "Bauteil 2"
        Label71.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V3_2
        ' 
        Text_Bezeichnung_V3_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V3_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V3_2.Location = New Drawing.Point(163, 120)
        Text_Bezeichnung_V3_2.Name = "Text_Bezeichnung_V3_2"
        Text_Bezeichnung_V3_2.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V3_2.TabIndex = 6
        ' 
        ' Label72
        ' 
        Label72.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label72.BackColor = Drawing.Color.Transparent
        Label72.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label72.ImageAlign = Drawing.ContentAlignment.TopRight
        Label72.Location = New Drawing.Point(806, 72)
        Label72.Name = "Label72"
        Label72.Size = New Drawing.Size(101, 17)
        Label72.TabIndex = 336
        Label72.Text = "Lambda"
        Label72.TextAlign = Drawing.ContentAlignment.TopCenter
        ' 
        ' Label73
        ' 
        Label73.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label73.BackColor = Drawing.Color.Transparent
        Label73.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label73.ImageAlign = Drawing.ContentAlignment.TopRight
        Label73.Location = New Drawing.Point(702, 72)
        Label73.Name = "Label73"
        Label73.Size = New Drawing.Size(101, 17)
        Label73.TabIndex = 335
        Label73.Text = "Dichte"
        Label73.TextAlign = Drawing.ContentAlignment.TopCenter
        ' 
        ' Label74
        ' 
        Label74.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label74.BackColor = Drawing.Color.Transparent
        Label74.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label74.ImageAlign = Drawing.ContentAlignment.TopRight
        Label74.Location = New Drawing.Point(598, 72)
        Label74.Name = "Label74"
        Label74.Size = New Drawing.Size(101, 17)
        Label74.TabIndex = 334
        Label74.Text = "Dicke"
        Label74.TextAlign = Drawing.ContentAlignment.TopCenter
        ' 
        ' Text_Lambda_V3_1
        ' 
        Text_Lambda_V3_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V3_1.BackColor = Drawing.Color.White
        Text_Lambda_V3_1.DecimalPlaces = 3
        Text_Lambda_V3_1.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V3_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V3_1.Location = New Drawing.Point(809, 92)
        Text_Lambda_V3_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V3_1.Name = "Text_Lambda_V3_1"
        Text_Lambda_V3_1.Size = New Drawing.Size(98, 22)
        Text_Lambda_V3_1.TabIndex = 5
        Text_Lambda_V3_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V3_1
        ' 
        Text_Dichte_V3_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V3_1.BackColor = Drawing.Color.White
        Text_Dichte_V3_1.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V3_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V3_1.Location = New Drawing.Point(705, 92)
        Text_Dichte_V3_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V3_1.Name = "Text_Dichte_V3_1"
        Text_Dichte_V3_1.Size = New Drawing.Size(98, 22)
        Text_Dichte_V3_1.TabIndex = 4
        Text_Dichte_V3_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V3_1
        ' 
        Text_Dicke_V3_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V3_1.BackColor = Drawing.Color.White
        Text_Dicke_V3_1.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V3_1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V3_1.Location = New Drawing.Point(601, 92)
        Text_Dicke_V3_1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V3_1.Name = "Text_Dicke_V3_1"
        Text_Dicke_V3_1.Size = New Drawing.Size(98, 22)
        Text_Dicke_V3_1.TabIndex = 3
        Text_Dicke_V3_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label75
        ' 
        Label75.BackColor = Drawing.Color.Transparent
        Label75.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label75.Location = New Drawing.Point(160, 72)
        Label75.Name = "Label75"
        Label75.Size = New Drawing.Size(151, 17)
        Label75.TabIndex = 333
        Label75.Text = "Bezeichnung"
        ' 
        ' Label76
        ' 
        Label76.BackColor = Drawing.Color.Transparent
        Label76.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label76.Location = New Drawing.Point(6, 92)
        Label76.Name = "Label76"
        Label76.Size = New Drawing.Size(151, 22)
        Label76.TabIndex = 332
        Label76.Text = "Bauteil 1"
        Label76.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V3_1
        ' 
        Text_Bezeichnung_V3_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V3_1.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V3_1.Location = New Drawing.Point(163, 92)
        Text_Bezeichnung_V3_1.Name = "Text_Bezeichnung_V3_1"
        Text_Bezeichnung_V3_1.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V3_1.TabIndex = 2
        ' 
        ' Label77
        ' 
        Label77.BackColor = Drawing.Color.Transparent
        Label77.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label77.Location = New Drawing.Point(6, 42)
        Label77.Name = "Label77"
        Label77.Size = New Drawing.Size(148, 17)
        Label77.TabIndex = 331
        Label77.Text = "Nummer:"
        Label77.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Nummer_V3
        ' 
        Text_Nummer_V3.BackColor = Drawing.Color.White
        Text_Nummer_V3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Nummer_V3.Location = New Drawing.Point(163, 40)
        Text_Nummer_V3.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Text_Nummer_V3.Name = "Text_Nummer_V3"
        Text_Nummer_V3.Size = New Drawing.Size(98, 22)
        Text_Nummer_V3.TabIndex = 1
        Text_Nummer_V3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label78
        ' 
        Label78.BackColor = Drawing.Color.Transparent
        Label78.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label78.Location = New Drawing.Point(6, 14)
        Label78.Name = "Label78"
        Label78.Size = New Drawing.Size(148, 17)
        Label78.TabIndex = 330
        Label78.Text = "Anzahl:"
        Label78.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Anzahl_V3
        ' 
        Text_Anzahl_V3.BackColor = Drawing.Color.White
        Text_Anzahl_V3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Anzahl_V3.Location = New Drawing.Point(163, 12)
        Text_Anzahl_V3.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Text_Anzahl_V3.Name = "Text_Anzahl_V3"
        Text_Anzahl_V3.Size = New Drawing.Size(98, 22)
        Text_Anzahl_V3.TabIndex = 0
        Text_Anzahl_V3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' TabPage9
        ' 
        TabPage9.BackColor = Drawing.Color.FromArgb(CByte(224), CByte(224), CByte(224))
        TabPage9.Controls.Add(Text_Lambda_V4_10)
        TabPage9.Controls.Add(Text_Dichte_V4_10)
        TabPage9.Controls.Add(Text_Dicke_V4_10)
        TabPage9.Controls.Add(Label79)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_10)
        TabPage9.Controls.Add(Text_Lambda_V4_9)
        TabPage9.Controls.Add(Text_Dichte_V4_9)
        TabPage9.Controls.Add(Text_Dicke_V4_9)
        TabPage9.Controls.Add(Label80)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_9)
        TabPage9.Controls.Add(Text_Lambda_V4_8)
        TabPage9.Controls.Add(Text_Dichte_V4_8)
        TabPage9.Controls.Add(Text_Dicke_V4_8)
        TabPage9.Controls.Add(Label81)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_8)
        TabPage9.Controls.Add(Text_Lambda_V4_7)
        TabPage9.Controls.Add(Text_Dichte_V4_7)
        TabPage9.Controls.Add(Text_Dicke_V4_7)
        TabPage9.Controls.Add(Label82)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_7)
        TabPage9.Controls.Add(Text_Lambda_V4_6)
        TabPage9.Controls.Add(Text_Dichte_V4_6)
        TabPage9.Controls.Add(Text_Dicke_V4_6)
        TabPage9.Controls.Add(Label83)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_6)
        TabPage9.Controls.Add(Text_Lambda_V4_5)
        TabPage9.Controls.Add(Text_Dichte_V4_5)
        TabPage9.Controls.Add(Text_Dicke_V4_5)
        TabPage9.Controls.Add(Label84)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_5)
        TabPage9.Controls.Add(Text_Lambda_V4_4)
        TabPage9.Controls.Add(Text_Dichte_V4_4)
        TabPage9.Controls.Add(Text_Dicke_V4_4)
        TabPage9.Controls.Add(Label85)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_4)
        TabPage9.Controls.Add(Text_Lambda_V4_3)
        TabPage9.Controls.Add(Text_Dichte_V4_3)
        TabPage9.Controls.Add(Text_Dicke_V4_3)
        TabPage9.Controls.Add(Label86)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_3)
        TabPage9.Controls.Add(Text_Lambda_V4_2)
        TabPage9.Controls.Add(Text_Dichte_V4_2)
        TabPage9.Controls.Add(Text_Dicke_V4_2)
        TabPage9.Controls.Add(Label87)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_2)
        TabPage9.Controls.Add(Label88)
        TabPage9.Controls.Add(Label89)
        TabPage9.Controls.Add(Label90)
        TabPage9.Controls.Add(Text_Lambda_V4_1)
        TabPage9.Controls.Add(Text_Dichte_V4_1)
        TabPage9.Controls.Add(Text_Dicke_V4_1)
        TabPage9.Controls.Add(Label91)
        TabPage9.Controls.Add(Label92)
        TabPage9.Controls.Add(Text_Bezeichnung_V4_1)
        TabPage9.Controls.Add(Label93)
        TabPage9.Controls.Add(Text_Nummer_V4)
        TabPage9.Controls.Add(Label94)
        TabPage9.Controls.Add(Text_Anzahl_V4)
        TabPage9.Location = New Drawing.Point(4, 22)
        TabPage9.Name = "TabPage9"
        TabPage9.Padding = New System.Windows.Forms.Padding(3)
        TabPage9.Size = New Drawing.Size(922, 797)
        TabPage9.TabIndex = 4
        TabPage9.Text = "Variable 4"
        ' 
        ' Text_Lambda_V4_10
        ' 
        Text_Lambda_V4_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_10.BackColor = Drawing.Color.White
        Text_Lambda_V4_10.DecimalPlaces = 3
        Text_Lambda_V4_10.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_10.Location = New Drawing.Point(809, 344)
        Text_Lambda_V4_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_10.Name = "Text_Lambda_V4_10"
        Text_Lambda_V4_10.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_10.TabIndex = 41
        Text_Lambda_V4_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_10
        ' 
        Text_Dichte_V4_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_10.BackColor = Drawing.Color.White
        Text_Dichte_V4_10.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_10.Location = New Drawing.Point(705, 344)
        Text_Dichte_V4_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_10.Name = "Text_Dichte_V4_10"
        Text_Dichte_V4_10.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_10.TabIndex = 40
        Text_Dichte_V4_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_10
        ' 
        Text_Dicke_V4_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_10.BackColor = Drawing.Color.White
        Text_Dicke_V4_10.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_10.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_10.Location = New Drawing.Point(601, 344)
        Text_Dicke_V4_10.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_10.Name = "Text_Dicke_V4_10"
        Text_Dicke_V4_10.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_10.TabIndex = 39
        Text_Dicke_V4_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label79
        ' 
        Label79.BackColor = Drawing.Color.Transparent
        Label79.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label79.Location = New Drawing.Point(6, 344)
        Label79.Name = "Label79"
        Label79.Size = New Drawing.Size(151, 22)
        Label79.TabIndex = 345
        Label79.Text = "Bauteil 10"
        Label79.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_10
        ' 
        Text_Bezeichnung_V4_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_10.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_10.Location = New Drawing.Point(163, 344)
        Text_Bezeichnung_V4_10.Name = "Text_Bezeichnung_V4_10"
        Text_Bezeichnung_V4_10.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_10.TabIndex = 38
        ' 
        ' Text_Lambda_V4_9
        ' 
        Text_Lambda_V4_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_9.BackColor = Drawing.Color.White
        Text_Lambda_V4_9.DecimalPlaces = 3
        Text_Lambda_V4_9.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_9.Location = New Drawing.Point(809, 316)
        Text_Lambda_V4_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_9.Name = "Text_Lambda_V4_9"
        Text_Lambda_V4_9.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_9.TabIndex = 37
        Text_Lambda_V4_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_9
        ' 
        Text_Dichte_V4_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_9.BackColor = Drawing.Color.White
        Text_Dichte_V4_9.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_9.Location = New Drawing.Point(705, 316)
        Text_Dichte_V4_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_9.Name = "Text_Dichte_V4_9"
        Text_Dichte_V4_9.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_9.TabIndex = 36
        Text_Dichte_V4_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_9
        ' 
        Text_Dicke_V4_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_9.BackColor = Drawing.Color.White
        Text_Dicke_V4_9.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_9.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_9.Location = New Drawing.Point(601, 316)
        Text_Dicke_V4_9.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_9.Name = "Text_Dicke_V4_9"
        Text_Dicke_V4_9.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_9.TabIndex = 35
        Text_Dicke_V4_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label80
        ' 
        Label80.BackColor = Drawing.Color.Transparent
        Label80.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label80.Location = New Drawing.Point(6, 316)
        Label80.Name = "Label80"
        Label80.Size = New Drawing.Size(151, 22)
        Label80.TabIndex = 344
        Label80.Text = "Bauteil 9"
        Label80.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_9
        ' 
        Text_Bezeichnung_V4_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_9.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_9.Location = New Drawing.Point(163, 316)
        Text_Bezeichnung_V4_9.Name = "Text_Bezeichnung_V4_9"
        Text_Bezeichnung_V4_9.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_9.TabIndex = 34
        ' 
        ' Text_Lambda_V4_8
        ' 
        Text_Lambda_V4_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_8.BackColor = Drawing.Color.White
        Text_Lambda_V4_8.DecimalPlaces = 3
        Text_Lambda_V4_8.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_8.Location = New Drawing.Point(809, 288)
        Text_Lambda_V4_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_8.Name = "Text_Lambda_V4_8"
        Text_Lambda_V4_8.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_8.TabIndex = 33
        Text_Lambda_V4_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_8
        ' 
        Text_Dichte_V4_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_8.BackColor = Drawing.Color.White
        Text_Dichte_V4_8.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_8.Location = New Drawing.Point(705, 288)
        Text_Dichte_V4_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_8.Name = "Text_Dichte_V4_8"
        Text_Dichte_V4_8.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_8.TabIndex = 32
        Text_Dichte_V4_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_8
        ' 
        Text_Dicke_V4_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_8.BackColor = Drawing.Color.White
        Text_Dicke_V4_8.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_8.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_8.Location = New Drawing.Point(601, 288)
        Text_Dicke_V4_8.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_8.Name = "Text_Dicke_V4_8"
        Text_Dicke_V4_8.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_8.TabIndex = 31
        Text_Dicke_V4_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label81
        ' 
        Label81.BackColor = Drawing.Color.Transparent
        Label81.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label81.Location = New Drawing.Point(6, 288)
        Label81.Name = "Label81"
        Label81.Size = New Drawing.Size(151, 22)
        Label81.TabIndex = 343
        Label81.Text = "Bauteil 8"
        Label81.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_8
        ' 
        Text_Bezeichnung_V4_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_8.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_8.Location = New Drawing.Point(163, 288)
        Text_Bezeichnung_V4_8.Name = "Text_Bezeichnung_V4_8"
        Text_Bezeichnung_V4_8.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_8.TabIndex = 30
        ' 
        ' Text_Lambda_V4_7
        ' 
        Text_Lambda_V4_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_7.BackColor = Drawing.Color.White
        Text_Lambda_V4_7.DecimalPlaces = 3
        Text_Lambda_V4_7.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_7.Location = New Drawing.Point(809, 260)
        Text_Lambda_V4_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_7.Name = "Text_Lambda_V4_7"
        Text_Lambda_V4_7.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_7.TabIndex = 29
        Text_Lambda_V4_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_7
        ' 
        Text_Dichte_V4_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_7.BackColor = Drawing.Color.White
        Text_Dichte_V4_7.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_7.Location = New Drawing.Point(705, 260)
        Text_Dichte_V4_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_7.Name = "Text_Dichte_V4_7"
        Text_Dichte_V4_7.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_7.TabIndex = 28
        Text_Dichte_V4_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_7
        ' 
        Text_Dicke_V4_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_7.BackColor = Drawing.Color.White
        Text_Dicke_V4_7.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_7.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_7.Location = New Drawing.Point(601, 260)
        Text_Dicke_V4_7.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_7.Name = "Text_Dicke_V4_7"
        Text_Dicke_V4_7.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_7.TabIndex = 27
        Text_Dicke_V4_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label82
        ' 
        Label82.BackColor = Drawing.Color.Transparent
        Label82.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label82.Location = New Drawing.Point(6, 260)
        Label82.Name = "Label82"
        Label82.Size = New Drawing.Size(151, 22)
        Label82.TabIndex = 342
        Label82.Text = "Bauteil 7"
        Label82.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_7
        ' 
        Text_Bezeichnung_V4_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_7.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_7.Location = New Drawing.Point(163, 260)
        Text_Bezeichnung_V4_7.Name = "Text_Bezeichnung_V4_7"
        Text_Bezeichnung_V4_7.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_7.TabIndex = 26
        ' 
        ' Text_Lambda_V4_6
        ' 
        Text_Lambda_V4_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_6.BackColor = Drawing.Color.White
        Text_Lambda_V4_6.DecimalPlaces = 3
        Text_Lambda_V4_6.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_6.Location = New Drawing.Point(809, 232)
        Text_Lambda_V4_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_6.Name = "Text_Lambda_V4_6"
        Text_Lambda_V4_6.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_6.TabIndex = 25
        Text_Lambda_V4_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_6
        ' 
        Text_Dichte_V4_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_6.BackColor = Drawing.Color.White
        Text_Dichte_V4_6.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_6.Location = New Drawing.Point(705, 232)
        Text_Dichte_V4_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_6.Name = "Text_Dichte_V4_6"
        Text_Dichte_V4_6.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_6.TabIndex = 24
        Text_Dichte_V4_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_6
        ' 
        Text_Dicke_V4_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_6.BackColor = Drawing.Color.White
        Text_Dicke_V4_6.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_6.Location = New Drawing.Point(601, 232)
        Text_Dicke_V4_6.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_6.Name = "Text_Dicke_V4_6"
        Text_Dicke_V4_6.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_6.TabIndex = 23
        Text_Dicke_V4_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label83
        ' 
        Label83.BackColor = Drawing.Color.Transparent
        Label83.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label83.Location = New Drawing.Point(6, 232)
        Label83.Name = "Label83"
        Label83.Size = New Drawing.Size(151, 22)
        Label83.TabIndex = 341
        Label83.Text = "Bauteil 6"
        Label83.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_6
        ' 
        Text_Bezeichnung_V4_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_6.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_6.Location = New Drawing.Point(163, 232)
        Text_Bezeichnung_V4_6.Name = "Text_Bezeichnung_V4_6"
        Text_Bezeichnung_V4_6.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_6.TabIndex = 22
        ' 
        ' Text_Lambda_V4_5
        ' 
        Text_Lambda_V4_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_5.BackColor = Drawing.Color.White
        Text_Lambda_V4_5.DecimalPlaces = 3
        Text_Lambda_V4_5.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_5.Location = New Drawing.Point(809, 204)
        Text_Lambda_V4_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_5.Name = "Text_Lambda_V4_5"
        Text_Lambda_V4_5.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_5.TabIndex = 21
        Text_Lambda_V4_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_5
        ' 
        Text_Dichte_V4_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_5.BackColor = Drawing.Color.White
        Text_Dichte_V4_5.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_5.Location = New Drawing.Point(705, 204)
        Text_Dichte_V4_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_5.Name = "Text_Dichte_V4_5"
        Text_Dichte_V4_5.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_5.TabIndex = 20
        Text_Dichte_V4_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_5
        ' 
        Text_Dicke_V4_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_5.BackColor = Drawing.Color.White
        Text_Dicke_V4_5.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_5.Location = New Drawing.Point(601, 204)
        Text_Dicke_V4_5.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_5.Name = "Text_Dicke_V4_5"
        Text_Dicke_V4_5.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_5.TabIndex = 19
        Text_Dicke_V4_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label84
        ' 
        Label84.BackColor = Drawing.Color.Transparent
        Label84.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label84.Location = New Drawing.Point(6, 204)
        Label84.Name = "Label84"
        Label84.Size = New Drawing.Size(151, 22)
        Label84.TabIndex = 340
        Label84.Text = "Bauteil 5"
        Label84.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_5
        ' 
        Text_Bezeichnung_V4_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_5.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_5.Location = New Drawing.Point(163, 204)
        Text_Bezeichnung_V4_5.Name = "Text_Bezeichnung_V4_5"
        Text_Bezeichnung_V4_5.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_5.TabIndex = 18
        ' 
        ' Text_Lambda_V4_4
        ' 
        Text_Lambda_V4_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_4.BackColor = Drawing.Color.White
        Text_Lambda_V4_4.DecimalPlaces = 3
        Text_Lambda_V4_4.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_4.Location = New Drawing.Point(809, 176)
        Text_Lambda_V4_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_4.Name = "Text_Lambda_V4_4"
        Text_Lambda_V4_4.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_4.TabIndex = 17
        Text_Lambda_V4_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_4
        ' 
        Text_Dichte_V4_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_4.BackColor = Drawing.Color.White
        Text_Dichte_V4_4.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_4.Location = New Drawing.Point(705, 176)
        Text_Dichte_V4_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_4.Name = "Text_Dichte_V4_4"
        Text_Dichte_V4_4.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_4.TabIndex = 16
        Text_Dichte_V4_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_4
        ' 
        Text_Dicke_V4_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_4.BackColor = Drawing.Color.White
        Text_Dicke_V4_4.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_4.Location = New Drawing.Point(601, 176)
        Text_Dicke_V4_4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_4.Name = "Text_Dicke_V4_4"
        Text_Dicke_V4_4.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_4.TabIndex = 15
        Text_Dicke_V4_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label85
        ' 
        Label85.BackColor = Drawing.Color.Transparent
        Label85.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label85.Location = New Drawing.Point(6, 176)
        Label85.Name = "Label85"
        Label85.Size = New Drawing.Size(151, 22)
        Label85.TabIndex = 339
        Label85.Text = "Bauteil 4"
        Label85.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_4
        ' 
        Text_Bezeichnung_V4_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_4.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_4.Location = New Drawing.Point(163, 176)
        Text_Bezeichnung_V4_4.Name = "Text_Bezeichnung_V4_4"
        Text_Bezeichnung_V4_4.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_4.TabIndex = 14
        ' 
        ' Text_Lambda_V4_3
        ' 
        Text_Lambda_V4_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_3.BackColor = Drawing.Color.White
        Text_Lambda_V4_3.DecimalPlaces = 3
        Text_Lambda_V4_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_3.Location = New Drawing.Point(809, 148)
        Text_Lambda_V4_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_3.Name = "Text_Lambda_V4_3"
        Text_Lambda_V4_3.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_3.TabIndex = 13
        Text_Lambda_V4_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_3
        ' 
        Text_Dichte_V4_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_3.BackColor = Drawing.Color.White
        Text_Dichte_V4_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_3.Location = New Drawing.Point(705, 148)
        Text_Dichte_V4_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_3.Name = "Text_Dichte_V4_3"
        Text_Dichte_V4_3.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_3.TabIndex = 12
        Text_Dichte_V4_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_3
        ' 
        Text_Dicke_V4_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_3.BackColor = Drawing.Color.White
        Text_Dicke_V4_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_3.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_3.Location = New Drawing.Point(601, 148)
        Text_Dicke_V4_3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_3.Name = "Text_Dicke_V4_3"
        Text_Dicke_V4_3.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_3.TabIndex = 11
        Text_Dicke_V4_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label86
        ' 
        Label86.BackColor = Drawing.Color.Transparent
        Label86.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label86.Location = New Drawing.Point(6, 148)
        Label86.Name = "Label86"
        Label86.Size = New Drawing.Size(151, 22)
        Label86.TabIndex = 338
        Label86.Text = "Bauteil 3"
        Label86.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_3
        ' 
        Text_Bezeichnung_V4_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_3.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_3.Location = New Drawing.Point(163, 148)
        Text_Bezeichnung_V4_3.Name = "Text_Bezeichnung_V4_3"
        Text_Bezeichnung_V4_3.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_3.TabIndex = 10
        ' 
        ' Text_Lambda_V4_2
        ' 
        Text_Lambda_V4_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Lambda_V4_2.BackColor = Drawing.Color.White
        Text_Lambda_V4_2.DecimalPlaces = 3
        Text_Lambda_V4_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Lambda_V4_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Lambda_V4_2.Location = New Drawing.Point(809, 120)
        Text_Lambda_V4_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Lambda_V4_2.Name = "Text_Lambda_V4_2"
        Text_Lambda_V4_2.Size = New Drawing.Size(98, 22)
        Text_Lambda_V4_2.TabIndex = 9
        Text_Lambda_V4_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dichte_V4_2
        ' 
        Text_Dichte_V4_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dichte_V4_2.BackColor = Drawing.Color.White
        Text_Dichte_V4_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dichte_V4_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dichte_V4_2.Location = New Drawing.Point(705, 120)
        Text_Dichte_V4_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dichte_V4_2.Name = "Text_Dichte_V4_2"
        Text_Dichte_V4_2.Size = New Drawing.Size(98, 22)
        Text_Dichte_V4_2.TabIndex = 8
        Text_Dichte_V4_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Text_Dicke_V4_2
        ' 
        Text_Dicke_V4_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Dicke_V4_2.BackColor = Drawing.Color.White
        Text_Dicke_V4_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Dicke_V4_2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Text_Dicke_V4_2.Location = New Drawing.Point(601, 120)
        Text_Dicke_V4_2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Text_Dicke_V4_2.Name = "Text_Dicke_V4_2"
        Text_Dicke_V4_2.Size = New Drawing.Size(98, 22)
        Text_Dicke_V4_2.TabIndex = 7
        Text_Dicke_V4_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' Label87
        ' 
        Label87.BackColor = Drawing.Color.Transparent
        Label87.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label87.Location = New Drawing.Point(6, 120)
        Label87.Name = "Label87"
        Label87.Size = New Drawing.Size(151, 22)
        Label87.TabIndex = 337
        Label87.Text = "Bauteil 2"
        Label87.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ' 
        ' Text_Bezeichnung_V4_2
        ' 
        Text_Bezeichnung_V4_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Text_Bezeichnung_V4_2.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Text_Bezeichnung_V4_2.Location = New Drawing.Point(163, 120)
        Text_Bezeichnung_V4_2.Name = "Text_Bezeichnung_V4_2"
        Text_Bezeichnung_V4_2.Size = New Drawing.Size(432, 22)
        Text_Bezeichnung_V4_2.TabIndex = 6
        ' 
        ' Label88
        ' 
        Label88.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label88.BackColor = Drawing.Color.Transparent
        Label88.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label88.ImageAlign = Drawing.ContentAlignment.TopRight
        Label88.Location = New Drawing.Point(806, 72)
        Label88.Name = "Label88"
        Label88.Size = New Drawing.Size(101, 17)
        Label88.TabIndex = 336
        Label88.Text = "Lambda"
        Label88.TextAlign = Drawing.ContentAlignment.TopCenter
        ' 
        ' Label89
        ' 
        Label89.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label89.BackColor = Drawing.Color.Transparent
        Label89.Font = New Drawing.Font("Microsoft Sans Serif", 9.75F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Label89.ImageAlign = Drawing.ContentAlignment.TopRight
        Label89.Location = New Drawing.Point(702, 72)
        Label89.Name = "Label89"
        Label89.Size = New Drawing.Size(101, 17)
    End Sub
End Class
End Namespace
