' Builds a fixed-size dialog centered on screen, with a group box holding a name field, a
' psi-value spinner, a length spinner, an editable formula box and a read-only formula-values box,
' plus an OK button above it. Name, psi value and length start disabled, so only the formula box
' takes input when the form opens.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_L2D_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit dispose, and the field stays Nothing if
            ' InitializeComponent never ran.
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
        Me.Group_Psi_Wert = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Label_Laenge = New System.Windows.Forms.Label()
        Me.Text_Laenge = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_Psi_Wert = New System.Windows.Forms.Label()
        Me.Text_Psi_Wert = New System.Windows.Forms.NumericUpDown()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Group_Psi_Wert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Psi_Wert.SuspendLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Psi_Wert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Group_Psi_Wert
        '
        Me.Group_Psi_Wert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Psi_Wert.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Psi_Wert.Controls.Add(Me.Label1)
        Me.Group_Psi_Wert.Controls.Add(Me.Label_Formel)
        Me.Group_Psi_Wert.Controls.Add(Me.Text_Formel)
        Me.Group_Psi_Wert.Controls.Add(Me.Label_Laenge)
        Me.Group_Psi_Wert.Controls.Add(Me.Text_Laenge)
        Me.Group_Psi_Wert.Controls.Add(Me.Label11)
        Me.Group_Psi_Wert.Controls.Add(Me.Label_Psi_Wert)
        Me.Group_Psi_Wert.Controls.Add(Me.Text_Psi_Wert)
        Me.Group_Psi_Wert.Controls.Add(Me.Label_Name)
        Me.Group_Psi_Wert.Controls.Add(Me.Text_Name)
        Me.Group_Psi_Wert.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Psi_Wert.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Psi_Wert.Location = New System.Drawing.Point(15, 53)
        Me.Group_Psi_Wert.Name = "Group_Psi_Wert"
        Me.Group_Psi_Wert.Size = New System.Drawing.Size(567, 182)
        Me.Group_Psi_Wert.TabIndex = 10
        Me.Group_Psi_Wert.Text = "Psi-Wert"
        Me.Group_Psi_Wert.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Text_Formel_Werte
        '
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(172, 144)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(374, 23)
        Me.Text_Formel_Werte.TabIndex = 4
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(276, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 17)
        Me.Label1.TabIndex = 208
        Me.Label1.Text = "[m]"
        '
        'Label_Formel
        '
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(15, 118)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(151, 17)
        Me.Label_Formel.TabIndex = 225
        Me.Label_Formel.Text = "Formel:"
        '
        'Text_Formel
        '
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(172, 115)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(374, 23)
        Me.Text_Formel.TabIndex = 3
        '
        'Label_Laenge
        '
        Me.Label_Laenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Laenge.Location = New System.Drawing.Point(15, 88)
        Me.Label_Laenge.Name = "Label_Laenge"
        Me.Label_Laenge.Size = New System.Drawing.Size(151, 17)
        Me.Label_Laenge.TabIndex = 207
        Me.Label_Laenge.Text = "Länge:"
        '
        'Text_Laenge
        '
        Me.Text_Laenge.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Laenge.DecimalPlaces = 2
        Me.Text_Laenge.Enabled = False
        Me.Text_Laenge.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Laenge.Location = New System.Drawing.Point(172, 86)
        Me.Text_Laenge.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Text_Laenge.Name = "Text_Laenge"
        Me.Text_Laenge.Size = New System.Drawing.Size(98, 23)
        Me.Text_Laenge.TabIndex = 2
        Me.Text_Laenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(276, 59)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 17)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "[W/mK]"
        '
        'Label_Psi_Wert
        '
        Me.Label_Psi_Wert.BackColor = System.Drawing.Color.Transparent
        Me.Label_Psi_Wert.Location = New System.Drawing.Point(15, 59)
        Me.Label_Psi_Wert.Name = "Label_Psi_Wert"
        Me.Label_Psi_Wert.Size = New System.Drawing.Size(151, 17)
        Me.Label_Psi_Wert.TabIndex = 198
        Me.Label_Psi_Wert.Text = "Psi-Wert:"
        '
        'Text_Psi_Wert
        '
        Me.Text_Psi_Wert.DecimalPlaces = 3
        Me.Text_Psi_Wert.Enabled = False
        Me.Text_Psi_Wert.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_Psi_Wert.Location = New System.Drawing.Point(172, 57)
        Me.Text_Psi_Wert.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Psi_Wert.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.Text_Psi_Wert.Name = "Text_Psi_Wert"
        Me.Text_Psi_Wert.Size = New System.Drawing.Size(98, 23)
        Me.Text_Psi_Wert.TabIndex = 1
        Me.Text_Psi_Wert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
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
        Me.Button_Speichern.TabIndex = 11
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Form_Waermebruecke_L2D_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 472)
        Me.Controls.Add(Me.Group_Psi_Wert)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_L2D_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Psi-Werte"
        CType(Me.Group_Psi_Wert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Psi_Wert.ResumeLayout(False)
        Me.Group_Psi_Wert.PerformLayout()
        CType(Me.Text_Laenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Psi_Wert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Group_Psi_Wert As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Laenge As System.Windows.Forms.Label
    ''' <summary>
    ''' Accepts 0 to 10000 in steps of 0.01, shown with two decimals.
    ''' </summary>
    Friend WithEvents Text_Laenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label_Psi_Wert As System.Windows.Forms.Label
    ''' <summary>
    ''' Accepts -10 to 10 in steps of 0.01, shown with three decimals.
    ''' </summary>
    Friend WithEvents Text_Psi_Wert As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Name As System.Windows.Forms.TextBox
    Friend WithEvents Button_Speichern As System.Windows.Forms.Button
    ''' <summary>
    ''' Created with the components container, so the Dispose override releases it.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Text_Formel_Werte As System.Windows.Forms.TextBox
    Friend WithEvents Label_Formel As System.Windows.Forms.Label
    Friend WithEvents Text_Formel As System.Windows.Forms.TextBox
End Class
End Namespace
