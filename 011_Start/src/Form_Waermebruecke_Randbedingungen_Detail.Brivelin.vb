' Lays out a boundary-condition detail form whose fields (name, short name, number, temperature,
' Rs, length, heat flow, type, adiabatic flag) are all created disabled, so they display values
' rather than accept input. A coordinate list sits below it, with a menu strip in which only the
' display item starts visible. Dispose releases the component container, which holds Timer1,
' before disposing the base form.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_Randbedingungen_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' disposing is False on the finalizer path, where managed components must not be
            ' touched.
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
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Me.Group_Randbedingungen = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_ShortName = New System.Windows.Forms.Label()
        Me.Text_ShortName = New System.Windows.Forms.TextBox()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Check_Adiabat = New System.Windows.Forms.CheckBox()
        Me.Label_Typ = New System.Windows.Forms.Label()
        Me.Text_Typ = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label_Waermestrom = New System.Windows.Forms.Label()
        Me.Text_HeatFlow_q = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Text_Number = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_Rs = New System.Windows.Forms.Label()
        Me.Text_Rs = New System.Windows.Forms.NumericUpDown()
        Me.Label_Temperatur = New System.Windows.Forms.Label()
        Me.Text_Temp = New System.Windows.Forms.NumericUpDown()
        Me.Label_Nummer = New System.Windows.Forms.Label()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Group_Koordinaten = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Koordinaten = New System.Windows.Forms.ListView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Koordinaten_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.Group_Randbedingungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Randbedingungen.SuspendLayout()
        CType(Me.Text_HeatFlow_q, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Number, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Rs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Temp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Koordinaten.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Randbedingungen
        '
        Me.Group_Randbedingungen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_ShortName)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_ShortName)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Name)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Name)
        Me.Group_Randbedingungen.Controls.Add(Me.Check_Adiabat)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Typ)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Typ)
        Me.Group_Randbedingungen.Controls.Add(Me.Label3)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Waermestrom)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_HeatFlow_q)
        Me.Group_Randbedingungen.Controls.Add(Me.Label1)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Laenge)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Laenge)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Number)
        Me.Group_Randbedingungen.Controls.Add(Me.Label10)
        Me.Group_Randbedingungen.Controls.Add(Me.Label11)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Rs)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Rs)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Temperatur)
        Me.Group_Randbedingungen.Controls.Add(Me.Text_Temp)
        Me.Group_Randbedingungen.Controls.Add(Me.Label_Nummer)
        Me.Group_Randbedingungen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Randbedingungen.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Randbedingungen.Location = New System.Drawing.Point(15, 53)
        Me.Group_Randbedingungen.Name = "Group_Randbedingungen"
        Me.Group_Randbedingungen.Size = New System.Drawing.Size(567, 288)
        Me.Group_Randbedingungen.TabIndex = 0
        Me.Group_Randbedingungen.Text = "Randbedingung"
        Me.Group_Randbedingungen.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Label_ShortName
        '
        Me.Label_ShortName.BackColor = System.Drawing.Color.Transparent
        Me.Label_ShortName.Location = New System.Drawing.Point(15, 61)
        Me.Label_ShortName.Name = "Label_ShortName"
        Me.Label_ShortName.Size = New System.Drawing.Size(151, 17)
        Me.Label_ShortName.TabIndex = 219
        Me.Label_ShortName.Text = "Kurzbezeichnung:"
        '
        'Text_ShortName
        '
        Me.Text_ShortName.Enabled = False
        Me.Text_ShortName.Location = New System.Drawing.Point(172, 58)
        Me.Text_ShortName.Name = "Text_ShortName"
        Me.Text_ShortName.Size = New System.Drawing.Size(98, 23)
        Me.Text_ShortName.TabIndex = 1
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(15, 32)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(151, 17)
        Me.Label_Name.TabIndex = 217
        Me.Label_Name.Text = "Name:"
        '
        'Text_Name
        '
        Me.Text_Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name.Enabled = False
        Me.Text_Name.Location = New System.Drawing.Point(172, 29)
        Me.Text_Name.Name = "Text_Name"
        Me.Text_Name.Size = New System.Drawing.Size(374, 23)
        Me.Text_Name.TabIndex = 0
        '
        'Check_Adiabat
        '
        Me.Check_Adiabat.AutoSize = True
        Me.Check_Adiabat.BackColor = System.Drawing.Color.Transparent
        Me.Check_Adiabat.Enabled = False
        Me.Check_Adiabat.Location = New System.Drawing.Point(172, 260)
        Me.Check_Adiabat.Name = "Check_Adiabat"
        Me.Check_Adiabat.Size = New System.Drawing.Size(75, 21)
        Me.Check_Adiabat.TabIndex = 8
        Me.Check_Adiabat.Text = "Adiabat"
        Me.Check_Adiabat.UseVisualStyleBackColor = False
        '
        'Label_Typ
        '
        Me.Label_Typ.BackColor = System.Drawing.Color.Transparent
        Me.Label_Typ.Location = New System.Drawing.Point(15, 234)
        Me.Label_Typ.Name = "Label_Typ"
        Me.Label_Typ.Size = New System.Drawing.Size(151, 17)
        Me.Label_Typ.TabIndex = 215
        Me.Label_Typ.Text = "Typ:"
        '
        'Text_Typ
        '
        Me.Text_Typ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Typ.Enabled = False
        Me.Text_Typ.Location = New System.Drawing.Point(172, 231)
        Me.Text_Typ.Name = "Text_Typ"
        Me.Text_Typ.Size = New System.Drawing.Size(374, 23)
        Me.Text_Typ.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(276, 204)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(151, 17)
        Me.Label3.TabIndex = 213
        Me.Label3.Text = "[W/m]"
        '
        'Label_Waermestrom
        '
        Me.Label_Waermestrom.BackColor = System.Drawing.Color.Transparent
        Me.Label_Waermestrom.Location = New System.Drawing.Point(15, 204)
        Me.Label_Waermestrom.Name = "Label_Waermestrom"
        Me.Label_Waermestrom.Size = New System.Drawing.Size(151, 17)
        Me.Label_Waermestrom.TabIndex = 212
        Me.Label_Waermestrom.Text = "Wärmestrom:"
        '
        'Text_HeatFlow_q
        '
        Me.Text_HeatFlow_q.DecimalPlaces = 3
        Me.Text_HeatFlow_q.Enabled = False
        Me.Text_HeatFlow_q.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_HeatFlow_q.Location = New System.Drawing.Point(172, 202)
        Me.Text_HeatFlow_q.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_HeatFlow_q.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Text_HeatFlow_q.Name = "Text_HeatFlow_q"
        Me.Text_HeatFlow_q.Size = New System.Drawing.Size(98, 23)
        Me.Text_HeatFlow_q.TabIndex = 6
        Me.Text_HeatFlow_q.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(276, 175)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 17)
        Me.Label1.TabIndex = 210
        Me.Label1.Text = "[m]"
        '
        'Label_Laenge
        '
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(15, 175)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(151, 17)
        Me.Label_Laenge.TabIndex = 209
        Me.Label_Laenge.Text = "Länge:"
        '
        'Text_Laenge
        '
        Me.Text_Laenge.DecimalPlaces = 3
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_Laenge.Location = New System.Drawing.Point(172, 173)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(98, 23)
        Me.Text_Laenge.TabIndex = 5
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_Number
        '
        Me.Text_Number.Enabled = False
        Me.Text_Number.Location = New System.Drawing.Point(172, 87)
        Me.Text_Number.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.Text_Number.Name = "Text_Number"
        Me.Text_Number.Size = New System.Drawing.Size(98, 23)
        Me.Text_Number.TabIndex = 2
        Me.Text_Number.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(276, 146)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(151, 17)
        Me.Label10.TabIndex = 206
        Me.Label10.Text = "[-]"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(276, 117)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 17)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "[°C]"
        '
        'Label_Rs
        '
        Me.Label_Rs.BackColor = System.Drawing.Color.Transparent
        Me.Label_Rs.Location = New System.Drawing.Point(15, 146)
        Me.Label_Rs.Name = "Label_Rs"
        Me.Label_Rs.Size = New System.Drawing.Size(151, 17)
        Me.Label_Rs.TabIndex = 200
        Me.Label_Rs.Text = "Rs:"
        '
        'Text_Rs
        '
        Me.Text_Rs.DecimalPlaces = 2
        Me.Text_Rs.Enabled = False
        Me.Text_Rs.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Rs.Location = New System.Drawing.Point(172, 144)
        Me.Text_Rs.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Text_Rs.Name = "Text_Rs"
        Me.Text_Rs.Size = New System.Drawing.Size(98, 23)
        Me.Text_Rs.TabIndex = 4
        Me.Text_Rs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Temperatur
        '
        Me.Label_Temperatur.BackColor = System.Drawing.Color.Transparent
        Me.Label_Temperatur.Location = New System.Drawing.Point(15, 117)
        Me.Label_Temperatur.Name = "Label_Temperatur"
        Me.Label_Temperatur.Size = New System.Drawing.Size(151, 17)
        Me.Label_Temperatur.TabIndex = 198
        Me.Label_Temperatur.Text = "Temperatur:"
        '
        'Text_Temp
        '
        Me.Text_Temp.DecimalPlaces = 1
        Me.Text_Temp.Enabled = False
        Me.Text_Temp.Location = New System.Drawing.Point(172, 115)
        Me.Text_Temp.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.Text_Temp.Name = "Text_Temp"
        Me.Text_Temp.Size = New System.Drawing.Size(98, 23)
        Me.Text_Temp.TabIndex = 3
        Me.Text_Temp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Nummer
        '
        Me.Label_Nummer.BackColor = System.Drawing.Color.Transparent
        Me.Label_Nummer.Location = New System.Drawing.Point(15, 89)
        Me.Label_Nummer.Name = "Label_Nummer"
        Me.Label_Nummer.Size = New System.Drawing.Size(151, 17)
        Me.Label_Nummer.TabIndex = 4
        Me.Label_Nummer.Text = "Nummer:"
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(476, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 11
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Group_Koordinaten
        '
        Me.Group_Koordinaten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Koordinaten.Controls.Add(Me.ListView_Koordinaten)
        Me.Group_Koordinaten.Controls.Add(Me.MenuStrip1)
        Me.Group_Koordinaten.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Koordinaten.Location = New System.Drawing.Point(14, 347)
        Me.Group_Koordinaten.Name = "Group_Koordinaten"
        Me.Group_Koordinaten.Size = New System.Drawing.Size(567, 172)
        Me.Group_Koordinaten.TabIndex = 12
        Me.Group_Koordinaten.Text = "Koordinaten"
        Me.Group_Koordinaten.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ListView_Koordinaten
        '
        Me.ListView_Koordinaten.AllowDrop = True
        Me.ListView_Koordinaten.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Koordinaten.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Koordinaten.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        ListViewGroup2.Header = "Group 2"
        ListViewGroup2.Name = "Group2"
        ListViewGroup2.Tag = "2"
        Me.ListView_Koordinaten.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.ListView_Koordinaten.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Koordinaten.Location = New System.Drawing.Point(5, 50)
        Me.ListView_Koordinaten.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView_Koordinaten.MultiSelect = False
        Me.ListView_Koordinaten.Name = "ListView_Koordinaten"
        Me.ListView_Koordinaten.ShowGroups = False
        Me.ListView_Koordinaten.Size = New System.Drawing.Size(554, 114)
        Me.ListView_Koordinaten.TabIndex = 99
        Me.ListView_Koordinaten.UseCompatibleStateImageBehavior = False
        Me.ListView_Koordinaten.View = System.Windows.Forms.View.Details
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Koordinaten_Neu, Me.Menu_Koordinaten_Bearbeiten, Me.Menu_Koordinaten_Loeschen, Me.Menu_Koordinaten_Hochschieben, Me.Menu_Koordinaten_Runterschieben})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 21)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(561, 24)
        Me.MenuStrip1.TabIndex = 100
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Menu_Koordinaten_Neu
        '
        Me.Menu_Koordinaten_Neu.Name = "Menu_Koordinaten_Neu"
        Me.Menu_Koordinaten_Neu.Size = New System.Drawing.Size(41, 20)
        Me.Menu_Koordinaten_Neu.Text = "Neu"
        Me.Menu_Koordinaten_Neu.Visible = False
        '
        'Menu_Koordinaten_Bearbeiten
        '
        Me.Menu_Koordinaten_Bearbeiten.Name = "Menu_Koordinaten_Bearbeiten"
        Me.Menu_Koordinaten_Bearbeiten.Size = New System.Drawing.Size(68, 20)
        Me.Menu_Koordinaten_Bearbeiten.Text = "Anzeigen"
        '
        'Menu_Koordinaten_Loeschen
        '
        Me.Menu_Koordinaten_Loeschen.Name = "Menu_Koordinaten_Loeschen"
        Me.Menu_Koordinaten_Loeschen.Size = New System.Drawing.Size(63, 20)
        Me.Menu_Koordinaten_Loeschen.Text = "Löschen"
        Me.Menu_Koordinaten_Loeschen.Visible = False
        '
        'Menu_Koordinaten_Hochschieben
        '
        Me.Menu_Koordinaten_Hochschieben.Name = "Menu_Koordinaten_Hochschieben"
        Me.Menu_Koordinaten_Hochschieben.Size = New System.Drawing.Size(95, 20)
        Me.Menu_Koordinaten_Hochschieben.Text = "Hochschieben"
        Me.Menu_Koordinaten_Hochschieben.Visible = False
        '
        'Menu_Koordinaten_Runterschieben
        '
        Me.Menu_Koordinaten_Runterschieben.Name = "Menu_Koordinaten_Runterschieben"
        Me.Menu_Koordinaten_Runterschieben.Size = New System.Drawing.Size(101, 20)
        Me.Menu_Koordinaten_Runterschieben.Text = "Runterschieben"
        Me.Menu_Koordinaten_Runterschieben.Visible = False
        '
        'Form_Waermebruecke_Randbedingungen_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 531)
        Me.Controls.Add(Me.Group_Koordinaten)
        Me.Controls.Add(Me.Group_Randbedingungen)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_Randbedingungen_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Randbedingung"
        CType(Me.Group_Randbedingungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Randbedingungen.ResumeLayout(False)
        Me.Group_Randbedingungen.PerformLayout()
        CType(Me.Text_HeatFlow_q, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Number, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Rs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Temp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Koordinaten.ResumeLayout(False)
        Me.Group_Koordinaten.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Group_Randbedingungen As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label_Rs As System.Windows.Forms.Label
    ''' <summary>
    ''' Range 0 to 1 in steps of 0.01, with two decimals.
    ''' </summary>
    Friend WithEvents Text_Rs As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Temperatur As System.Windows.Forms.Label
    ''' <summary>
    ''' Range -100 to the NumericUpDown default maximum of 100, with one decimal.
    ''' </summary>
    Friend WithEvents Text_Temp As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Nummer As System.Windows.Forms.Label
    Friend WithEvents Button_Speichern As System.Windows.Forms.Button
    Friend WithEvents Text_Number As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label_Waermestrom As System.Windows.Forms.Label
    ''' <summary>
    ''' The decimal bit arrays give a range of -1000 to 1000, a step of 0.1 and three decimals.
    ''' </summary>
    Friend WithEvents Text_HeatFlow_q As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Laenge As System.Windows.Forms.Label
    Friend WithEvents Text_Laenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Typ As System.Windows.Forms.Label
    Friend WithEvents Text_Typ As System.Windows.Forms.TextBox
    Friend WithEvents Check_Adiabat As System.Windows.Forms.CheckBox
    Friend WithEvents Label_ShortName As System.Windows.Forms.Label
    Friend WithEvents Text_ShortName As System.Windows.Forms.TextBox
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Name As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Group_Koordinaten As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' Two groups are defined, but ShowGroups is False, so they are not displayed.
    ''' </summary>
    Friend WithEvents ListView_Koordinaten As ListView
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents Menu_Koordinaten_Neu As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Runterschieben As ToolStripMenuItem
End Class
End Namespace
