' Designer half of a project boundary-conditions dialog. It builds a single "Allgemein" tab
' holding four group boxes: printout what/how choices, print-template choices, the building's
' enclosing area, and a variants switch with a count selector. OK and Abbrechen buttons sit above
' the tab. Each combo box is a DropDownList, so only listed items can be chosen.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Randbedingungen_Projekt
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone.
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
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Group_Druckvorlage = New Infragistics.Win.Misc.UltraGroupBox
        Me.Combo_Vorlage_fRSI_Ausdruck = New System.Windows.Forms.ComboBox
        Me.Label_Vorlage_fRSI_Ausdruck = New System.Windows.Forms.Label
        Me.Combo_Vorlage_Psi_Ausdruck = New System.Windows.Forms.ComboBox
        Me.Label_Vorlage_Psi_Ausdruck = New System.Windows.Forms.Label
        Me.Group_Umfassungsflaeche = New Infragistics.Win.Misc.UltraGroupBox
        Me.Label_Umfassungsflaeche_Einheit = New System.Windows.Forms.Label
        Me.Label_Umfassungsflaeche = New System.Windows.Forms.Label
        Me.Text_Umfassungsflaeche = New System.Windows.Forms.NumericUpDown
        Me.Group_Varianten = New Infragistics.Win.Misc.UltraGroupBox
        Me.Check_Varianten_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton
        Me.Label_Varianten_Aktiv = New System.Windows.Forms.Label
        Me.Auswahl_Varianten_Anzahl = New System.Windows.Forms.ComboBox
        Me.Label_Varianten_Anzahl = New System.Windows.Forms.Label
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox
        Me.Combo_Was_Ausdruck = New System.Windows.Forms.ComboBox
        Me.Label_Was_Ausdruck = New System.Windows.Forms.Label
        Me.Combo_Wie_Ausdruck = New System.Windows.Forms.ComboBox
        Me.Label_Wie_Ausdruck = New System.Windows.Forms.Label
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Abbrechen = New System.Windows.Forms.Button
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Druckvorlage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Druckvorlage.SuspendLayout()
        CType(Me.Group_Umfassungsflaeche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Umfassungsflaeche.SuspendLayout()
        CType(Me.Text_Umfassungsflaeche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Group_Varianten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Varianten.SuspendLayout()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Druckvorlage)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Umfassungsflaeche)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Varianten)
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(742, 389)
        '
        'Group_Druckvorlage
        '
        Me.Group_Druckvorlage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Druckvorlage.Controls.Add(Me.Combo_Vorlage_fRSI_Ausdruck)
        Me.Group_Druckvorlage.Controls.Add(Me.Label_Vorlage_fRSI_Ausdruck)
        Me.Group_Druckvorlage.Controls.Add(Me.Combo_Vorlage_Psi_Ausdruck)
        Me.Group_Druckvorlage.Controls.Add(Me.Label_Vorlage_Psi_Ausdruck)
        Me.Group_Druckvorlage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Druckvorlage.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Druckvorlage.Location = New System.Drawing.Point(0, 105)
        Me.Group_Druckvorlage.Name = "Group_Druckvorlage"
        Me.Group_Druckvorlage.Size = New System.Drawing.Size(742, 99)
        Me.Group_Druckvorlage.TabIndex = 3
        Me.Group_Druckvorlage.Text = "Auswahl Druckvorlage für Ausdruck"
        Me.Group_Druckvorlage.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Combo_Vorlage_fRSI_Ausdruck
        '
        Me.Combo_Vorlage_fRSI_Ausdruck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Vorlage_fRSI_Ausdruck.FormattingEnabled = True
        Me.Combo_Vorlage_fRSI_Ausdruck.Location = New System.Drawing.Point(154, 62)
        Me.Combo_Vorlage_fRSI_Ausdruck.Name = "Combo_Vorlage_fRSI_Ausdruck"
        Me.Combo_Vorlage_fRSI_Ausdruck.Size = New System.Drawing.Size(575, 24)
        Me.Combo_Vorlage_fRSI_Ausdruck.TabIndex = 1
        '
        'Label_Vorlage_fRSI_Ausdruck
        '
        Me.Label_Vorlage_fRSI_Ausdruck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Vorlage_fRSI_Ausdruck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Vorlage_fRSI_Ausdruck.Location = New System.Drawing.Point(22, 63)
        Me.Label_Vorlage_fRSI_Ausdruck.Name = "Label_Vorlage_fRSI_Ausdruck"
        Me.Label_Vorlage_fRSI_Ausdruck.Size = New System.Drawing.Size(126, 16)
        Me.Label_Vorlage_fRSI_Ausdruck.TabIndex = 194
        Me.Label_Vorlage_fRSI_Ausdruck.Text = "Vorlage f-RSI Wert"
        Me.Label_Vorlage_fRSI_Ausdruck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Combo_Vorlage_Psi_Ausdruck
        '
        Me.Combo_Vorlage_Psi_Ausdruck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Vorlage_Psi_Ausdruck.FormattingEnabled = True
        Me.Combo_Vorlage_Psi_Ausdruck.Location = New System.Drawing.Point(154, 32)
        Me.Combo_Vorlage_Psi_Ausdruck.Name = "Combo_Vorlage_Psi_Ausdruck"
        Me.Combo_Vorlage_Psi_Ausdruck.Size = New System.Drawing.Size(575, 24)
        Me.Combo_Vorlage_Psi_Ausdruck.TabIndex = 0
        '
        'Label_Vorlage_Psi_Ausdruck
        '
        Me.Label_Vorlage_Psi_Ausdruck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Vorlage_Psi_Ausdruck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Vorlage_Psi_Ausdruck.Location = New System.Drawing.Point(22, 33)
        Me.Label_Vorlage_Psi_Ausdruck.Name = "Label_Vorlage_Psi_Ausdruck"
        Me.Label_Vorlage_Psi_Ausdruck.Size = New System.Drawing.Size(126, 16)
        Me.Label_Vorlage_Psi_Ausdruck.TabIndex = 192
        Me.Label_Vorlage_Psi_Ausdruck.Text = "Vorlage Psi-Wert"
        Me.Label_Vorlage_Psi_Ausdruck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Group_Umfassungsflaeche
        '
        Me.Group_Umfassungsflaeche.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Umfassungsflaeche.Controls.Add(Me.Label_Umfassungsflaeche_Einheit)
        Me.Group_Umfassungsflaeche.Controls.Add(Me.Label_Umfassungsflaeche)
        Me.Group_Umfassungsflaeche.Controls.Add(Me.Text_Umfassungsflaeche)
        Me.Group_Umfassungsflaeche.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Umfassungsflaeche.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Umfassungsflaeche.Location = New System.Drawing.Point(0, 210)
        Me.Group_Umfassungsflaeche.Name = "Group_Umfassungsflaeche"
        Me.Group_Umfassungsflaeche.Size = New System.Drawing.Size(742, 68)
        Me.Group_Umfassungsflaeche.TabIndex = 2
        Me.Group_Umfassungsflaeche.Text = "Umfassungsfläche Gebäude"
        Me.Group_Umfassungsflaeche.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Label_Umfassungsflaeche_Einheit
        '
        Me.Label_Umfassungsflaeche_Einheit.BackColor = System.Drawing.Color.Transparent
        Me.Label_Umfassungsflaeche_Einheit.Location = New System.Drawing.Point(248, 32)
        Me.Label_Umfassungsflaeche_Einheit.Name = "Label_Umfassungsflaeche_Einheit"
        Me.Label_Umfassungsflaeche_Einheit.Size = New System.Drawing.Size(151, 17)
        Me.Label_Umfassungsflaeche_Einheit.TabIndex = 207
        Me.Label_Umfassungsflaeche_Einheit.Text = "[m²]"
        '
        'Label_Umfassungsflaeche
        '
        Me.Label_Umfassungsflaeche.BackColor = System.Drawing.Color.Transparent
        Me.Label_Umfassungsflaeche.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Umfassungsflaeche.Location = New System.Drawing.Point(22, 33)
        Me.Label_Umfassungsflaeche.Name = "Label_Umfassungsflaeche"
        Me.Label_Umfassungsflaeche.Size = New System.Drawing.Size(126, 16)
        Me.Label_Umfassungsflaeche.TabIndex = 178
        Me.Label_Umfassungsflaeche.Text = "Umfassungsfläche"
        Me.Label_Umfassungsflaeche.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Umfassungsflaeche
        '
        Me.Text_Umfassungsflaeche.DecimalPlaces = 2
        Me.Text_Umfassungsflaeche.Location = New System.Drawing.Point(154, 30)
        Me.Text_Umfassungsflaeche.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Text_Umfassungsflaeche.Name = "Text_Umfassungsflaeche"
        Me.Text_Umfassungsflaeche.Size = New System.Drawing.Size(88, 22)
        Me.Text_Umfassungsflaeche.TabIndex = 0
        Me.Text_Umfassungsflaeche.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Group_Varianten
        '
        Me.Group_Varianten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Varianten.Controls.Add(Me.Check_Varianten_Aktiv)
        Me.Group_Varianten.Controls.Add(Me.Label_Varianten_Aktiv)
        Me.Group_Varianten.Controls.Add(Me.Auswahl_Varianten_Anzahl)
        Me.Group_Varianten.Controls.Add(Me.Label_Varianten_Anzahl)
        Me.Group_Varianten.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Varianten.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Varianten.Location = New System.Drawing.Point(0, 284)
        Me.Group_Varianten.Name = "Group_Varianten"
        Me.Group_Varianten.Size = New System.Drawing.Size(742, 102)
        Me.Group_Varianten.TabIndex = 1
        Me.Group_Varianten.Text = "Varianten"
        Me.Group_Varianten.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Check_Varianten_Aktiv
        '
        '
        '
        '
        Me.Check_Varianten_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Varianten_Aktiv.Location = New System.Drawing.Point(154, 32)
        Me.Check_Varianten_Aktiv.Name = "Check_Varianten_Aktiv"
        Me.Check_Varianten_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Varianten_Aktiv.OffText = "NEIN"
        Me.Check_Varianten_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Varianten_Aktiv.OnText = "JA"
        Me.Check_Varianten_Aktiv.Size = New System.Drawing.Size(88, 24)
        Me.Check_Varianten_Aktiv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Check_Varianten_Aktiv.TabIndex = 0
        '
        'Label_Varianten_Aktiv
        '
        Me.Label_Varianten_Aktiv.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_Aktiv.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Varianten_Aktiv.Location = New System.Drawing.Point(22, 33)
        Me.Label_Varianten_Aktiv.Name = "Label_Varianten_Aktiv"
        Me.Label_Varianten_Aktiv.Size = New System.Drawing.Size(126, 16)
        Me.Label_Varianten_Aktiv.TabIndex = 190
        Me.Label_Varianten_Aktiv.Text = "Aktiv"
        Me.Label_Varianten_Aktiv.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Auswahl_Varianten_Anzahl
        '
        Me.Auswahl_Varianten_Anzahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Auswahl_Varianten_Anzahl.Enabled = False
        Me.Auswahl_Varianten_Anzahl.FormattingEnabled = True
        Me.Auswahl_Varianten_Anzahl.Location = New System.Drawing.Point(154, 62)
        Me.Auswahl_Varianten_Anzahl.Name = "Auswahl_Varianten_Anzahl"
        Me.Auswahl_Varianten_Anzahl.Size = New System.Drawing.Size(88, 24)
        Me.Auswahl_Varianten_Anzahl.TabIndex = 1
        '
        'Label_Varianten_Anzahl
        '
        Me.Label_Varianten_Anzahl.BackColor = System.Drawing.Color.Transparent
        Me.Label_Varianten_Anzahl.Enabled = False
        Me.Label_Varianten_Anzahl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Varianten_Anzahl.Location = New System.Drawing.Point(22, 63)
        Me.Label_Varianten_Anzahl.Name = "Label_Varianten_Anzahl"
        Me.Label_Varianten_Anzahl.Size = New System.Drawing.Size(126, 16)
        Me.Label_Varianten_Anzahl.TabIndex = 175
        Me.Label_Varianten_Anzahl.Text = "Anzahl Varianten"
        Me.Label_Varianten_Anzahl.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.Combo_Was_Ausdruck)
        Me.Group_Allgemein.Controls.Add(Me.Label_Was_Ausdruck)
        Me.Group_Allgemein.Controls.Add(Me.Combo_Wie_Ausdruck)
        Me.Group_Allgemein.Controls.Add(Me.Label_Wie_Ausdruck)
        Me.Group_Allgemein.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(742, 99)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Allgemein"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Combo_Was_Ausdruck
        '
        Me.Combo_Was_Ausdruck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Was_Ausdruck.FormattingEnabled = True
        Me.Combo_Was_Ausdruck.Location = New System.Drawing.Point(154, 32)
        Me.Combo_Was_Ausdruck.Name = "Combo_Was_Ausdruck"
        Me.Combo_Was_Ausdruck.Size = New System.Drawing.Size(575, 24)
        Me.Combo_Was_Ausdruck.TabIndex = 0
        '
        'Label_Was_Ausdruck
        '
        Me.Label_Was_Ausdruck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Was_Ausdruck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Was_Ausdruck.Location = New System.Drawing.Point(22, 33)
        Me.Label_Was_Ausdruck.Name = "Label_Was_Ausdruck"
        Me.Label_Was_Ausdruck.Size = New System.Drawing.Size(126, 16)
        Me.Label_Was_Ausdruck.TabIndex = 190
        Me.Label_Was_Ausdruck.Text = "Ausdruck (Was)"
        Me.Label_Was_Ausdruck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Combo_Wie_Ausdruck
        '
        Me.Combo_Wie_Ausdruck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Wie_Ausdruck.FormattingEnabled = True
        Me.Combo_Wie_Ausdruck.Location = New System.Drawing.Point(154, 62)
        Me.Combo_Wie_Ausdruck.Name = "Combo_Wie_Ausdruck"
        Me.Combo_Wie_Ausdruck.Size = New System.Drawing.Size(575, 24)
        Me.Combo_Wie_Ausdruck.TabIndex = 1
        '
        'Label_Wie_Ausdruck
        '
        Me.Label_Wie_Ausdruck.BackColor = System.Drawing.Color.Transparent
        Me.Label_Wie_Ausdruck.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Wie_Ausdruck.Location = New System.Drawing.Point(22, 63)
        Me.Label_Wie_Ausdruck.Name = "Label_Wie_Ausdruck"
        Me.Label_Wie_Ausdruck.Size = New System.Drawing.Size(126, 16)
        Me.Label_Wie_Ausdruck.TabIndex = 175
        Me.Label_Wie_Ausdruck.Text = "Ausdruck (Wie)"
        Me.Label_Wie_Ausdruck.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 49)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(764, 432)
        Me.TabControl.TabIndex = 6
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab2.Key = "Allgemein"
        UltraTab2.TabPage = Me.UltraTabPageControl1
        UltraTab2.Text = "Allgemein"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab2})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(742, 389)
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(666, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 1
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(550, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 0
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'Form_Allgemeines_Randbedingungen_Projekt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(788, 661)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Name = "Form_Allgemeines_Randbedingungen_Projekt"
        Me.Text = "Randbedingungen Projekt"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Druckvorlage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Druckvorlage.ResumeLayout(False)
        CType(Me.Group_Umfassungsflaeche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Umfassungsflaeche.ResumeLayout(False)
        CType(Me.Text_Umfassungsflaeche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Group_Varianten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Varianten.ResumeLayout(False)
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Umfassungsflaeche As System.Windows.Forms.Label
    Friend WithEvents Label_Wie_Ausdruck As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    ''' <summary>
    ''' Accepts 0 to 100000 with two decimal places, shown with the unit label "[m²]".
    ''' </summary>
    Friend WithEvents Text_Umfassungsflaeche As System.Windows.Forms.NumericUpDown
    Friend WithEvents Combo_Wie_Ausdruck As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_Was_Ausdruck As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Was_Ausdruck As System.Windows.Forms.Label
    Friend WithEvents Label_Umfassungsflaeche_Einheit As System.Windows.Forms.Label
    Friend WithEvents Group_Varianten As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Varianten_Aktiv As System.Windows.Forms.Label
    ''' <summary>
    ''' The count combo and its label start disabled while the variants switch shows "NEIN".
    ''' </summary>
    Friend WithEvents Auswahl_Varianten_Anzahl As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Varianten_Anzahl As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the other controls this switch is Private, so other classes in the assembly cannot
    ''' reach it.
    ''' </summary>
    Private WithEvents Check_Varianten_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Group_Druckvorlage As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Combo_Vorlage_fRSI_Ausdruck As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Vorlage_fRSI_Ausdruck As System.Windows.Forms.Label
    Friend WithEvents Combo_Vorlage_Psi_Ausdruck As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Vorlage_Psi_Ausdruck As System.Windows.Forms.Label
    Friend WithEvents Group_Umfassungsflaeche As Infragistics.Win.Misc.UltraGroupBox
End Class
End Namespace
