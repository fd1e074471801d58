Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Berechnungen_Detail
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
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Ergebnis = New System.Windows.Forms.NumericUpDown()
        Me.Label_Ergebnis = New System.Windows.Forms.Label()
        Me.Text_Formel_Werte = New System.Windows.Forms.TextBox()
        Me.Label_Aktiv = New System.Windows.Forms.Label()
        Me.Check_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Formel = New System.Windows.Forms.Label()
        Me.Text_Formel = New System.Windows.Forms.TextBox()
        Me.Label_Variable = New System.Windows.Forms.Label()
        Me.Text_Variable = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.TextBox_Hilfe = New System.Windows.Forms.RichTextBox()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        CType(Me.Text_Ergebnis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(638, 211)
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.Text_Ergebnis)
        Me.Group_Allgemein.Controls.Add(Me.Label_Ergebnis)
        Me.Group_Allgemein.Controls.Add(Me.Text_Formel_Werte)
        Me.Group_Allgemein.Controls.Add(Me.Label_Aktiv)
        Me.Group_Allgemein.Controls.Add(Me.Check_Aktiv)
        Me.Group_Allgemein.Controls.Add(Me.Label_Formel)
        Me.Group_Allgemein.Controls.Add(Me.Text_Formel)
        Me.Group_Allgemein.Controls.Add(Me.Label_Variable)
        Me.Group_Allgemein.Controls.Add(Me.Text_Variable)
        Me.Group_Allgemein.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Allgemein.Controls.Add(Me.Text_Bezeichnung)
        Me.Group_Allgemein.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(638, 211)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Allgemein"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'Text_Ergebnis
        '
        Me.Text_Ergebnis.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Ergebnis.DecimalPlaces = 2
        Me.Text_Ergebnis.Enabled = False
        Me.Text_Ergebnis.Location = New System.Drawing.Point(172, 85)
        Me.Text_Ergebnis.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Text_Ergebnis.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.Text_Ergebnis.Name = "Text_Ergebnis"
        Me.Text_Ergebnis.Size = New System.Drawing.Size(98, 23)
        Me.Text_Ergebnis.TabIndex = 2
        Me.Text_Ergebnis.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Ergebnis
        '
        Me.Label_Ergebnis.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ergebnis.Location = New System.Drawing.Point(15, 88)
        Me.Label_Ergebnis.Name = "Label_Ergebnis"
        Me.Label_Ergebnis.Size = New System.Drawing.Size(151, 17)
        Me.Label_Ergebnis.TabIndex = 223
        Me.Label_Ergebnis.Text = "Ergebnis:"
        '
        'Text_Formel_Werte
        '
        Me.Text_Formel_Werte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel_Werte.BackColor = System.Drawing.Color.AliceBlue
        Me.Text_Formel_Werte.Enabled = False
        Me.Text_Formel_Werte.ForeColor = System.Drawing.Color.Gray
        Me.Text_Formel_Werte.Location = New System.Drawing.Point(172, 143)
        Me.Text_Formel_Werte.Name = "Text_Formel_Werte"
        Me.Text_Formel_Werte.ReadOnly = True
        Me.Text_Formel_Werte.Size = New System.Drawing.Size(449, 23)
        Me.Text_Formel_Werte.TabIndex = 4
        Me.Text_Formel_Werte.TabStop = False
        Me.Text_Formel_Werte.Text = "0"
        '
        'Label_Aktiv
        '
        Me.Label_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Aktiv.Location = New System.Drawing.Point(15, 58)
        Me.Label_Aktiv.Name = "Label_Aktiv"
        Me.Label_Aktiv.Size = New System.Drawing.Size(151, 17)
        Me.Label_Aktiv.TabIndex = 219
        Me.Label_Aktiv.Text = "Aktiv:"
        '
        'Check_Aktiv
        '
        Me.Check_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Aktiv.Location = New System.Drawing.Point(172, 57)
        Me.Check_Aktiv.Name = "Check_Aktiv"
        Me.Check_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OffText = "NEIN"
        Me.Check_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Aktiv.OnText = "JA"
        Me.Check_Aktiv.Size = New System.Drawing.Size(79, 22)
        Me.Check_Aktiv.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Check_Aktiv.TabIndex = 1
        '
        'Label_Formel
        '
        Me.Label_Formel.BackColor = System.Drawing.Color.Transparent
        Me.Label_Formel.Location = New System.Drawing.Point(15, 117)
        Me.Label_Formel.Name = "Label_Formel"
        Me.Label_Formel.Size = New System.Drawing.Size(151, 17)
        Me.Label_Formel.TabIndex = 194
        Me.Label_Formel.Text = "Formel:"
        '
        'Text_Formel
        '
        Me.Text_Formel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Formel.Location = New System.Drawing.Point(172, 114)
        Me.Text_Formel.Name = "Text_Formel"
        Me.Text_Formel.Size = New System.Drawing.Size(449, 23)
        Me.Text_Formel.TabIndex = 3
        '
        'Label_Variable
        '
        Me.Label_Variable.BackColor = System.Drawing.Color.Transparent
        Me.Label_Variable.Location = New System.Drawing.Point(15, 31)
        Me.Label_Variable.Name = "Label_Variable"
        Me.Label_Variable.Size = New System.Drawing.Size(151, 17)
        Me.Label_Variable.TabIndex = 192
        Me.Label_Variable.Text = "Variable:"
        '
        'Text_Variable
        '
        Me.Text_Variable.Location = New System.Drawing.Point(172, 28)
        Me.Text_Variable.Name = "Text_Variable"
        Me.Text_Variable.Size = New System.Drawing.Size(166, 23)
        Me.Text_Variable.TabIndex = 0
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(15, 175)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bemerkung.TabIndex = 4
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(172, 172)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(449, 23)
        Me.Text_Bezeichnung.TabIndex = 5
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(566, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 9
        Me.Button_Speichern.Text = "OK"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(638, 211)
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 53)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(660, 254)
        Me.TabControl.TabIndex = 10
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Allgemein"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Allgemein"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'TextBox_Hilfe
        '
        Me.TextBox_Hilfe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Hilfe.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_Hilfe.Location = New System.Drawing.Point(12, 328)
        Me.TextBox_Hilfe.Name = "TextBox_Hilfe"
        Me.TextBox_Hilfe.Size = New System.Drawing.Size(660, 302)
        Me.TextBox_Hilfe.TabIndex = 11
        Me.TextBox_Hilfe.Text = ""
        '
        'Form_Berechnungen_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(684, 661)
        Me.Controls.Add(Me.TextBox_Hilfe)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_Speichern)
        Me.Name = "Form_Berechnungen_Detail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_Berechnungen_Detail"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        CType(Me.Text_Ergebnis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_Speichern As Windows.Forms.Button
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Aktiv As Windows.Forms.Label
    Friend WithEvents Check_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Formel As Windows.Forms.Label
    Friend WithEvents Text_Formel As Windows.Forms.TextBox
    Friend WithEvents Label_Variable As Windows.Forms.Label
    Friend WithEvents Text_Variable As Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As Windows.Forms.TextBox
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents Label_Ergebnis As Windows.Forms.Label
    Friend WithEvents Text_Formel_Werte As Windows.Forms.TextBox
    Friend WithEvents Text_Ergebnis As Windows.Forms.NumericUpDown
    Friend WithEvents TextBox_Hilfe As Windows.Forms.RichTextBox
End Class
End Namespace
