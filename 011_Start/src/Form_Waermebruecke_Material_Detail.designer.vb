Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_Material_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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
        Dim ListViewGroup7 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup8 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Me.Group_Material = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Label_ShortName = New System.Windows.Forms.Label()
        Me.Text_ShortName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_LambdaY = New System.Windows.Forms.Label()
        Me.Text_LambdaY = New System.Windows.Forms.NumericUpDown()
        Me.Label_LambdaX = New System.Windows.Forms.Label()
        Me.Text_LambdaX = New System.Windows.Forms.NumericUpDown()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Group_Koordinaten = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView_Koordinaten = New System.Windows.Forms.ListView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Koordinaten_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Koordinaten_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Group_Material, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Material.SuspendLayout()
        CType(Me.Text_LambdaY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_LambdaX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Koordinaten.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Material
        '
        Me.Group_Material.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Material.Controls.Add(Me.UltraPictureBox1)
        Me.Group_Material.Controls.Add(Me.Label_ShortName)
        Me.Group_Material.Controls.Add(Me.Text_ShortName)
        Me.Group_Material.Controls.Add(Me.Label10)
        Me.Group_Material.Controls.Add(Me.Label11)
        Me.Group_Material.Controls.Add(Me.Label_LambdaY)
        Me.Group_Material.Controls.Add(Me.Text_LambdaY)
        Me.Group_Material.Controls.Add(Me.Label_LambdaX)
        Me.Group_Material.Controls.Add(Me.Text_LambdaX)
        Me.Group_Material.Controls.Add(Me.Label_Name)
        Me.Group_Material.Controls.Add(Me.Text_Name)
        Me.Group_Material.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Material.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Material.Location = New System.Drawing.Point(15, 53)
        Me.Group_Material.Name = "Group_Material"
        Me.Group_Material.Size = New System.Drawing.Size(567, 147)
        Me.Group_Material.TabIndex = 0
        Me.Group_Material.Text = "Material"
        Me.Group_Material.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UltraPictureBox1.Location = New System.Drawing.Point(465, 57)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.ScaleImage = Infragistics.Win.ScaleImage.Always
        Me.UltraPictureBox1.Size = New System.Drawing.Size(81, 81)
        Me.UltraPictureBox1.TabIndex = 210
        '
        'Label_ShortName
        '
        Me.Label_ShortName.BackColor = System.Drawing.Color.Transparent
        Me.Label_ShortName.Location = New System.Drawing.Point(15, 60)
        Me.Label_ShortName.Name = "Label_ShortName"
        Me.Label_ShortName.Size = New System.Drawing.Size(151, 17)
        Me.Label_ShortName.TabIndex = 208
        Me.Label_ShortName.Text = "Kurzbezeichnung:"
        '
        'Text_ShortName
        '
        Me.Text_ShortName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_ShortName.Enabled = False
        Me.Text_ShortName.Location = New System.Drawing.Point(172, 57)
        Me.Text_ShortName.Name = "Text_ShortName"
        Me.Text_ShortName.Size = New System.Drawing.Size(98, 23)
        Me.Text_ShortName.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(276, 117)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(151, 17)
        Me.Label10.TabIndex = 206
        Me.Label10.Text = "[W/(mK)]"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(276, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 17)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "[W/(mK)]"
        '
        'Label_LambdaY
        '
        Me.Label_LambdaY.BackColor = System.Drawing.Color.Transparent
        Me.Label_LambdaY.Location = New System.Drawing.Point(15, 117)
        Me.Label_LambdaY.Name = "Label_LambdaY"
        Me.Label_LambdaY.Size = New System.Drawing.Size(151, 17)
        Me.Label_LambdaY.TabIndex = 200
        Me.Label_LambdaY.Text = "Lambda (y):"
        '
        'Text_LambdaY
        '
        Me.Text_LambdaY.DecimalPlaces = 3
        Me.Text_LambdaY.Enabled = False
        Me.Text_LambdaY.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_LambdaY.Location = New System.Drawing.Point(172, 115)
        Me.Text_LambdaY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_LambdaY.Name = "Text_LambdaY"
        Me.Text_LambdaY.Size = New System.Drawing.Size(98, 23)
        Me.Text_LambdaY.TabIndex = 3
        Me.Text_LambdaY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_LambdaX
        '
        Me.Label_LambdaX.BackColor = System.Drawing.Color.Transparent
        Me.Label_LambdaX.Location = New System.Drawing.Point(15, 88)
        Me.Label_LambdaX.Name = "Label_LambdaX"
        Me.Label_LambdaX.Size = New System.Drawing.Size(151, 17)
        Me.Label_LambdaX.TabIndex = 198
        Me.Label_LambdaX.Text = "Lambda (x):"
        '
        'Text_LambdaX
        '
        Me.Text_LambdaX.DecimalPlaces = 3
        Me.Text_LambdaX.Enabled = False
        Me.Text_LambdaX.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_LambdaX.Location = New System.Drawing.Point(172, 86)
        Me.Text_LambdaX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_LambdaX.Name = "Text_LambdaX"
        Me.Text_LambdaX.Size = New System.Drawing.Size(98, 23)
        Me.Text_LambdaX.TabIndex = 2
        Me.Text_LambdaX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Location = New System.Drawing.Point(15, 31)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(151, 17)
        Me.Label_Name.TabIndex = 4
        Me.Label_Name.Text = "Name:"
        '
        'Text_Name
        '
        Me.Text_Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name.Enabled = False
        Me.Text_Name.Location = New System.Drawing.Point(172, 28)
        Me.Text_Name.Name = "Text_Name"
        Me.Text_Name.Size = New System.Drawing.Size(374, 23)
        Me.Text_Name.TabIndex = 0
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(476, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 9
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
        Me.Group_Koordinaten.Location = New System.Drawing.Point(15, 206)
        Me.Group_Koordinaten.Name = "Group_Koordinaten"
        Me.Group_Koordinaten.Size = New System.Drawing.Size(567, 254)
        Me.Group_Koordinaten.TabIndex = 10
        Me.Group_Koordinaten.Text = "Koordinaten"
        Me.Group_Koordinaten.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'ListView_Koordinaten
        '
        Me.ListView_Koordinaten.AllowDrop = True
        Me.ListView_Koordinaten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView_Koordinaten.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_Koordinaten.FullRowSelect = True
        ListViewGroup7.Header = "Group 1"
        ListViewGroup7.Name = "Group1"
        ListViewGroup7.Tag = "1"
        ListViewGroup8.Header = "Group 2"
        ListViewGroup8.Name = "Group2"
        ListViewGroup8.Tag = "2"
        Me.ListView_Koordinaten.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup7, ListViewGroup8})
        Me.ListView_Koordinaten.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_Koordinaten.Location = New System.Drawing.Point(5, 50)
        Me.ListView_Koordinaten.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView_Koordinaten.MultiSelect = False
        Me.ListView_Koordinaten.Name = "ListView_Koordinaten"
        Me.ListView_Koordinaten.ShowGroups = False
        Me.ListView_Koordinaten.Size = New System.Drawing.Size(554, 196)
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
        'Timer1
        '
        '
        'Form_Waermebruecke_Material_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 472)
        Me.Controls.Add(Me.Group_Koordinaten)
        Me.Controls.Add(Me.Group_Material)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_Material_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Material"
        CType(Me.Group_Material, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Material.ResumeLayout(False)
        Me.Group_Material.PerformLayout()
        CType(Me.Text_LambdaY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_LambdaX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Koordinaten.ResumeLayout(False)
        Me.Group_Koordinaten.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Group_Material As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label_LambdaY As Label
    Friend WithEvents Text_LambdaY As NumericUpDown
    Friend WithEvents Label_LambdaX As Label
    Friend WithEvents Text_LambdaX As NumericUpDown
    Friend WithEvents Label_Name As Label
    Friend WithEvents Text_Name As TextBox
    Friend WithEvents Button_Speichern As Button
    Friend WithEvents Label_ShortName As Label
    Friend WithEvents Text_ShortName As TextBox
    Friend WithEvents Group_Koordinaten As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents ListView_Koordinaten As ListView
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents Menu_Koordinaten_Neu As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_Koordinaten_Runterschieben As ToolStripMenuItem
    Friend WithEvents Timer1 As Timer
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
End Class
End Namespace
