' Designer half of a read-only detail form for an undisturbed U-value. It shows the name, short
' name, U-value, effective length, the Fx temperature correction factor with its long and short
' labels, orientation and X/Y coordinates, plus an OK button. InitializeComponent creates every
' input disabled inside one group box and fixes each numeric range.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_UWert_Detail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, and the container is skipped when
            ' it was never created.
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
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Group_ungestorter_U_Wert = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text_Y = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Text_X = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Ausrichtung = New System.Windows.Forms.Label()
        Me.Text_Ausrichtung = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_Temperaturkorrekturfaktor = New System.Windows.Forms.Label()
        Me.Label_Fx = New System.Windows.Forms.Label()
        Me.Text_Fx = New System.Windows.Forms.NumericUpDown()
        Me.Label_Wirkungslaenge = New System.Windows.Forms.Label()
        Me.Text_Wirkungslaenge = New System.Windows.Forms.NumericUpDown()
        Me.Label_UWert = New System.Windows.Forms.Label()
        Me.Text_UWert = New System.Windows.Forms.NumericUpDown()
        Me.Label_Fx_Kurzbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Fx_Kurzbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_Fx_Langbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Fx_Langbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_ShortName = New System.Windows.Forms.Label()
        Me.Text_ShortName = New System.Windows.Forms.TextBox()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        CType(Me.Group_ungestorter_U_Wert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_ungestorter_U_Wert.SuspendLayout()
        CType(Me.Text_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Ausrichtung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Fx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_Wirkungslaenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Text_UWert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(476, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 7
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Group_ungestorter_U_Wert
        '
        Me.Group_ungestorter_U_Wert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label6)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label7)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Y)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label4)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label5)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_X)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label1)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Ausrichtung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Ausrichtung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label9)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label10)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label11)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Temperaturkorrekturfaktor)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Fx)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Fx)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Wirkungslaenge)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Wirkungslaenge)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_UWert)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_UWert)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Fx_Kurzbezeichnung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Fx_Kurzbezeichnung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Fx_Langbezeichnung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Fx_Langbezeichnung)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_ShortName)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_ShortName)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Label_Name)
        Me.Group_ungestorter_U_Wert.Controls.Add(Me.Text_Name)
        Me.Group_ungestorter_U_Wert.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_ungestorter_U_Wert.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_ungestorter_U_Wert.Location = New System.Drawing.Point(15, 53)
        Me.Group_ungestorter_U_Wert.Name = "Group_ungestorter_U_Wert"
        Me.Group_ungestorter_U_Wert.Size = New System.Drawing.Size(567, 356)
        Me.Group_ungestorter_U_Wert.TabIndex = 0
        Me.Group_ungestorter_U_Wert.Text = "ungestörter U-Wert"
        Me.Group_ungestorter_U_Wert.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(276, 320)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(151, 17)
        Me.Label6.TabIndex = 218
        Me.Label6.Text = "[m]"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(15, 320)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(151, 17)
        Me.Label7.TabIndex = 217
        Me.Label7.Text = "Y:"
        '
        'Text_Y
        '
        Me.Text_Y.DecimalPlaces = 2
        Me.Text_Y.Enabled = False
        Me.Text_Y.Location = New System.Drawing.Point(172, 318)
        Me.Text_Y.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.Text_Y.Minimum = New Decimal(New Integer() {1000000000, 0, 0, -2147483648})
        Me.Text_Y.Name = "Text_Y"
        Me.Text_Y.Size = New System.Drawing.Size(98, 23)
        Me.Text_Y.TabIndex = 9
        Me.Text_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(276, 291)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(151, 17)
        Me.Label4.TabIndex = 215
        Me.Label4.Text = "[m]"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(15, 291)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(151, 17)
        Me.Label5.TabIndex = 214
        Me.Label5.Text = "X:"
        '
        'Text_X
        '
        Me.Text_X.DecimalPlaces = 2
        Me.Text_X.Enabled = False
        Me.Text_X.Location = New System.Drawing.Point(172, 289)
        Me.Text_X.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.Text_X.Minimum = New Decimal(New Integer() {1000000000, 0, 0, -2147483648})
        Me.Text_X.Name = "Text_X"
        Me.Text_X.Size = New System.Drawing.Size(98, 23)
        Me.Text_X.TabIndex = 8
        Me.Text_X.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(276, 262)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 17)
        Me.Label1.TabIndex = 212
        Me.Label1.Text = "[°]"
        '
        'Label_Ausrichtung
        '
        Me.Label_Ausrichtung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ausrichtung.Location = New System.Drawing.Point(15, 262)
        Me.Label_Ausrichtung.Name = "Label_Ausrichtung"
        Me.Label_Ausrichtung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Ausrichtung.TabIndex = 210
        Me.Label_Ausrichtung.Text = "Ausrichtung:"
        '
        'Text_Ausrichtung
        '
        Me.Text_Ausrichtung.Enabled = False
        Me.Text_Ausrichtung.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_Ausrichtung.Location = New System.Drawing.Point(172, 260)
        Me.Text_Ausrichtung.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.Text_Ausrichtung.Name = "Text_Ausrichtung"
        Me.Text_Ausrichtung.Size = New System.Drawing.Size(98, 23)
        Me.Text_Ausrichtung.TabIndex = 7
        Me.Text_Ausrichtung.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(276, 175)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(151, 17)
        Me.Label9.TabIndex = 207
        Me.Label9.Text = "[-]"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(276, 117)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(151, 17)
        Me.Label10.TabIndex = 206
        Me.Label10.Text = "[m]"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(276, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(151, 17)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "[W/(m²K)]"
        '
        'Label_Temperaturkorrekturfaktor
        '
        Me.Label_Temperaturkorrekturfaktor.BackColor = System.Drawing.Color.Transparent
        Me.Label_Temperaturkorrekturfaktor.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Temperaturkorrekturfaktor.Location = New System.Drawing.Point(15, 147)
        Me.Label_Temperaturkorrekturfaktor.Name = "Label_Temperaturkorrekturfaktor"
        Me.Label_Temperaturkorrekturfaktor.Size = New System.Drawing.Size(245, 17)
        Me.Label_Temperaturkorrekturfaktor.TabIndex = 204
        Me.Label_Temperaturkorrekturfaktor.Text = "Temperaturkorrekturfaktor:"
        '
        'Label_Fx
        '
        Me.Label_Fx.BackColor = System.Drawing.Color.Transparent
        Me.Label_Fx.Location = New System.Drawing.Point(15, 175)
        Me.Label_Fx.Name = "Label_Fx"
        Me.Label_Fx.Size = New System.Drawing.Size(151, 17)
        Me.Label_Fx.TabIndex = 202
        Me.Label_Fx.Text = "Fx:"
        '
        'Text_Fx
        '
        Me.Text_Fx.DecimalPlaces = 2
        Me.Text_Fx.Enabled = False
        Me.Text_Fx.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_Fx.Location = New System.Drawing.Point(172, 173)
        Me.Text_Fx.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Text_Fx.Name = "Text_Fx"
        Me.Text_Fx.Size = New System.Drawing.Size(98, 23)
        Me.Text_Fx.TabIndex = 4
        Me.Text_Fx.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Wirkungslaenge
        '
        Me.Label_Wirkungslaenge.BackColor = System.Drawing.Color.Transparent
        Me.Label_Wirkungslaenge.Location = New System.Drawing.Point(15, 117)
        Me.Label_Wirkungslaenge.Name = "Label_Wirkungslaenge"
        Me.Label_Wirkungslaenge.Size = New System.Drawing.Size(151, 17)
        Me.Label_Wirkungslaenge.TabIndex = 200
        Me.Label_Wirkungslaenge.Text = "Wirkungslänge:"
        '
        'Text_Wirkungslaenge
        '
        Me.Text_Wirkungslaenge.DecimalPlaces = 3
        Me.Text_Wirkungslaenge.Enabled = False
        Me.Text_Wirkungslaenge.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Text_Wirkungslaenge.Location = New System.Drawing.Point(172, 115)
        Me.Text_Wirkungslaenge.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Text_Wirkungslaenge.Name = "Text_Wirkungslaenge"
        Me.Text_Wirkungslaenge.Size = New System.Drawing.Size(98, 23)
        Me.Text_Wirkungslaenge.TabIndex = 3
        Me.Text_Wirkungslaenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_UWert
        '
        Me.Label_UWert.BackColor = System.Drawing.Color.Transparent
        Me.Label_UWert.Location = New System.Drawing.Point(15, 88)
        Me.Label_UWert.Name = "Label_UWert"
        Me.Label_UWert.Size = New System.Drawing.Size(151, 17)
        Me.Label_UWert.TabIndex = 198
        Me.Label_UWert.Text = "U-Wert:"
        '
        'Text_UWert
        '
        Me.Text_UWert.DecimalPlaces = 3
        Me.Text_UWert.Enabled = False
        Me.Text_UWert.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Text_UWert.Location = New System.Drawing.Point(172, 86)
        Me.Text_UWert.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Text_UWert.Name = "Text_UWert"
        Me.Text_UWert.Size = New System.Drawing.Size(98, 23)
        Me.Text_UWert.TabIndex = 2
        Me.Text_UWert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Fx_Kurzbezeichnung
        '
        Me.Label_Fx_Kurzbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Fx_Kurzbezeichnung.Location = New System.Drawing.Point(15, 234)
        Me.Label_Fx_Kurzbezeichnung.Name = "Label_Fx_Kurzbezeichnung"
        Me.Label_Fx_Kurzbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Fx_Kurzbezeichnung.TabIndex = 196
        Me.Label_Fx_Kurzbezeichnung.Text = "Kurzbezeichnung:"
        '
        'Text_Fx_Kurzbezeichnung
        '
        Me.Text_Fx_Kurzbezeichnung.Enabled = False
        Me.Text_Fx_Kurzbezeichnung.Location = New System.Drawing.Point(172, 231)
        Me.Text_Fx_Kurzbezeichnung.Name = "Text_Fx_Kurzbezeichnung"
        Me.Text_Fx_Kurzbezeichnung.Size = New System.Drawing.Size(98, 23)
        Me.Text_Fx_Kurzbezeichnung.TabIndex = 6
        '
        'Label_Fx_Langbezeichnung
        '
        Me.Label_Fx_Langbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Fx_Langbezeichnung.Location = New System.Drawing.Point(15, 205)
        Me.Label_Fx_Langbezeichnung.Name = "Label_Fx_Langbezeichnung"
        Me.Label_Fx_Langbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Fx_Langbezeichnung.TabIndex = 194
        Me.Label_Fx_Langbezeichnung.Text = "Langbezeichnung:"
        '
        'Text_Fx_Langbezeichnung
        '
        Me.Text_Fx_Langbezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Fx_Langbezeichnung.Enabled = False
        Me.Text_Fx_Langbezeichnung.Location = New System.Drawing.Point(172, 202)
        Me.Text_Fx_Langbezeichnung.Name = "Text_Fx_Langbezeichnung"
        Me.Text_Fx_Langbezeichnung.Size = New System.Drawing.Size(374, 23)
        Me.Text_Fx_Langbezeichnung.TabIndex = 5
        '
        'Label_ShortName
        '
        Me.Label_ShortName.BackColor = System.Drawing.Color.Transparent
        Me.Label_ShortName.Location = New System.Drawing.Point(15, 60)
        Me.Label_ShortName.Name = "Label_ShortName"
        Me.Label_ShortName.Size = New System.Drawing.Size(151, 17)
        Me.Label_ShortName.TabIndex = 192
        Me.Label_ShortName.Text = "Kurzbezeichnung:"
        '
        'Text_ShortName
        '
        Me.Text_ShortName.Enabled = False
        Me.Text_ShortName.Location = New System.Drawing.Point(172, 57)
        Me.Text_ShortName.Name = "Text_ShortName"
        Me.Text_ShortName.Size = New System.Drawing.Size(98, 23)
        Me.Text_ShortName.TabIndex = 1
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
        'Form_Waermebruecke_UWert_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 421)
        Me.Controls.Add(Me.Group_ungestorter_U_Wert)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_UWert_Detail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ungestörter U-Wert"
        CType(Me.Group_ungestorter_U_Wert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_ungestorter_U_Wert.ResumeLayout(False)
        Me.Group_ungestorter_U_Wert.PerformLayout()
        CType(Me.Text_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Ausrichtung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Fx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_Wirkungslaenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Text_UWert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button_Speichern As Button
    Friend WithEvents Group_ungestorter_U_Wert As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Fx_Kurzbezeichnung As Label
    Friend WithEvents Text_Fx_Kurzbezeichnung As TextBox
    Friend WithEvents Label_Fx_Langbezeichnung As Label
    Friend WithEvents Text_Fx_Langbezeichnung As TextBox
    Friend WithEvents Label_ShortName As Label
    Friend WithEvents Text_ShortName As TextBox
    Friend WithEvents Label_Name As Label
    Friend WithEvents Text_Name As TextBox
    Friend WithEvents Label_Wirkungslaenge As Label
    ''' <summary>
    ''' Accepts 0 to 1000, stepping 0.1, shown with three decimals.
    ''' </summary>
    Friend WithEvents Text_Wirkungslaenge As NumericUpDown
    Friend WithEvents Label_UWert As Label
    ''' <summary>
    ''' Accepts 0 to 10, stepping 0.01, shown with three decimals.
    ''' </summary>
    Friend WithEvents Text_UWert As NumericUpDown
    Friend WithEvents Label_Temperaturkorrekturfaktor As Label
    Friend WithEvents Label_Fx As Label
    ''' <summary>
    ''' Accepts 0 to 1, stepping 0.1, shown with two decimals.
    ''' </summary>
    Friend WithEvents Text_Fx As NumericUpDown
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Text_Y As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' X and Y both accept -1,000,000,000 to 100,000,000 with two decimals.
    ''' </summary>
    Friend WithEvents Text_X As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents Label_Ausrichtung As Label
    ''' <summary>
    ''' Accepts whole degrees from 0 to 360, stepping 10.
    ''' </summary>
    Friend WithEvents Text_Ausrichtung As NumericUpDown
End Class
End Namespace
