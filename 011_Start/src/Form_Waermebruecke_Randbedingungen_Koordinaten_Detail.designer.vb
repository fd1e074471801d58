Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_Waermebruecke_Randbedingungen_Koordinaten_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Group_Koordinaten = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Nummer = New System.Windows.Forms.NumericUpDown()
        Me.Label_Nummer = New System.Windows.Forms.Label()
        Me.Label_Y = New System.Windows.Forms.Label()
        Me.Text_Y = New System.Windows.Forms.NumericUpDown()
        Me.Label_X = New System.Windows.Forms.Label()
        Me.Text_X = New System.Windows.Forms.NumericUpDown()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Koordinaten.SuspendLayout()
        CType(Me.Text_Nummer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Group_Koordinaten
        '
        Me.Group_Koordinaten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Koordinaten.Controls.Add(Me.Text_Nummer)
        Me.Group_Koordinaten.Controls.Add(Me.Label_Nummer)
        Me.Group_Koordinaten.Controls.Add(Me.Label_Y)
        Me.Group_Koordinaten.Controls.Add(Me.Text_Y)
        Me.Group_Koordinaten.Controls.Add(Me.Label_X)
        Me.Group_Koordinaten.Controls.Add(Me.Text_X)
        Me.Group_Koordinaten.Controls.Add(Me.Label_Name)
        Me.Group_Koordinaten.Controls.Add(Me.Text_Name)
        Me.Group_Koordinaten.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Koordinaten.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Koordinaten.Location = New System.Drawing.Point(12, 53)
        Me.Group_Koordinaten.Name = "Group_Koordinaten"
        Me.Group_Koordinaten.Size = New System.Drawing.Size(570, 151)
        Me.Group_Koordinaten.TabIndex = 0
        Me.Group_Koordinaten.Text = "Material"
        Me.Group_Koordinaten.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Text_Nummer
        '
        Me.Text_Nummer.Enabled = False
        Me.Text_Nummer.Location = New System.Drawing.Point(172, 58)
        Me.Text_Nummer.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_Nummer.Name = "Text_Nummer"
        Me.Text_Nummer.Size = New System.Drawing.Size(98, 23)
        Me.Text_Nummer.TabIndex = 1
        Me.Text_Nummer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Nummer
        '
        Me.Label_Nummer.BackColor = System.Drawing.Color.Transparent
        Me.Label_Nummer.Location = New System.Drawing.Point(15, 60)
        Me.Label_Nummer.Name = "Label_Nummer"
        Me.Label_Nummer.Size = New System.Drawing.Size(151, 17)
        Me.Label_Nummer.TabIndex = 208
        Me.Label_Nummer.Text = "Nummer:"
        '
        'Label_Y
        '
        Me.Label_Y.BackColor = System.Drawing.Color.Transparent
        Me.Label_Y.Location = New System.Drawing.Point(15, 117)
        Me.Label_Y.Name = "Label_Y"
        Me.Label_Y.Size = New System.Drawing.Size(151, 17)
        Me.Label_Y.TabIndex = 200
        Me.Label_Y.Text = "Y:"
        '
        'Text_Y
        '
        Me.Text_Y.DecimalPlaces = 3
        Me.Text_Y.Enabled = False
        Me.Text_Y.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_Y.Location = New System.Drawing.Point(172, 115)
        Me.Text_Y.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_Y.Name = "Text_Y"
        Me.Text_Y.Size = New System.Drawing.Size(98, 23)
        Me.Text_Y.TabIndex = 3
        Me.Text_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_X
        '
        Me.Label_X.BackColor = System.Drawing.Color.Transparent
        Me.Label_X.Location = New System.Drawing.Point(15, 88)
        Me.Label_X.Name = "Label_X"
        Me.Label_X.Size = New System.Drawing.Size(151, 17)
        Me.Label_X.TabIndex = 198
        Me.Label_X.Text = "X:"
        '
        'Text_X
        '
        Me.Text_X.DecimalPlaces = 3
        Me.Text_X.Enabled = False
        Me.Text_X.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_X.Location = New System.Drawing.Point(172, 86)
        Me.Text_X.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_X.Name = "Text_X"
        Me.Text_X.Size = New System.Drawing.Size(98, 23)
        Me.Text_X.TabIndex = 2
        Me.Text_X.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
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
        Me.Text_Name.Size = New System.Drawing.Size(377, 23)
        Me.Text_Name.TabIndex = 0
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(476, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 13
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Form_Waermebruecke_Randbedingungen_Koordinaten_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 216)
        Me.Controls.Add(Me.Group_Koordinaten)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Form_Waermebruecke_Randbedingungen_Koordinaten_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Koordinate"
        CType(Me.Group_Koordinaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Koordinaten.ResumeLayout(False)
        Me.Group_Koordinaten.PerformLayout()
        CType(Me.Text_Nummer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Group_Koordinaten As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_Nummer As NumericUpDown
    Friend WithEvents Label_Nummer As Label
    Friend WithEvents Label_Y As Label
    Friend WithEvents Text_Y As NumericUpDown
    Friend WithEvents Label_X As Label
    Friend WithEvents Text_X As NumericUpDown
    Friend WithEvents Label_Name As Label
    Friend WithEvents Text_Name As TextBox
    Friend WithEvents Button_Speichern As Button
End Class
End Namespace
