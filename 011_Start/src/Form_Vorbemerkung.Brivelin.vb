' Declares the designer half of a dialog with a rich text editor on the single tab of an
' Infragistics tab control. The tab also holds a yes/no switch captioned about printing, and the
' form has OK and Abbrechen buttons at the top right. InitializeComponent suspends layout on the
' tab page, the tab control and the form, builds and nests the controls, then resumes them. The
' tab control's BeginInit/EndInit pair brackets its whole configuration.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Vorbemerkung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Disposing the container also releases the tooltip manager, which was constructed
            ' with this container.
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
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label_Vorbemerkung_drucken = New System.Windows.Forms.Label()
        Me.Check_Ausdruck = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.TextBox_Vorbemerkung = New System.Windows.Forms.RichTextBox()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Label_Vorbemerkung_drucken)
        Me.UltraTabPageControl1.Controls.Add(Me.Check_Ausdruck)
        Me.UltraTabPageControl1.Controls.Add(Me.TextBox_Vorbemerkung)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(638, 357)
        '
        'Label_Vorbemerkung_drucken
        '
        Me.Label_Vorbemerkung_drucken.AutoSize = True
        Me.Label_Vorbemerkung_drucken.Location = New System.Drawing.Point(80, 4)
        Me.Label_Vorbemerkung_drucken.Name = "Label_Vorbemerkung_drucken"
        Me.Label_Vorbemerkung_drucken.Size = New System.Drawing.Size(135, 13)
        Me.Label_Vorbemerkung_drucken.TabIndex = 13
        Me.Label_Vorbemerkung_drucken.Text = "Vorbemerkung ausdrucken"
        '
        'Check_Ausdruck
        '
        Me.Check_Ausdruck.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Ausdruck.Location = New System.Drawing.Point(3, 0)
        Me.Check_Ausdruck.Name = "Check_Ausdruck"
        Me.Check_Ausdruck.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Ausdruck.OffText = "NEIN"
        Me.Check_Ausdruck.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Ausdruck.OnText = "JA"
        Me.Check_Ausdruck.Size = New System.Drawing.Size(71, 22)
        Me.Check_Ausdruck.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Check_Ausdruck.TabIndex = 12
        '
        'TextBox_Vorbemerkung
        '
        Me.TextBox_Vorbemerkung.AcceptsTab = True
        Me.TextBox_Vorbemerkung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Vorbemerkung.Location = New System.Drawing.Point(3, 28)
        Me.TextBox_Vorbemerkung.Name = "TextBox_Vorbemerkung"
        Me.TextBox_Vorbemerkung.Size = New System.Drawing.Size(635, 329)
        Me.TextBox_Vorbemerkung.TabIndex = 11
        Me.TextBox_Vorbemerkung.Text = ""
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(638, 357)
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(562, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 23
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(446, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 22
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.ContainingControl = Me
        Me.UltraToolTipManager1.DisplayStyle = CType(2, Infragistics.Win.ToolTipDisplayStyle)
        Me.UltraToolTipManager1.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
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
        Me.TabControl.Size = New System.Drawing.Size(660, 400)
        Me.TabControl.TabIndex = 24
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Vorbemerkung"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Vorbemerkung"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.TabControl.ViewStyle = CType(4, Infragistics.Win.UltraWinTabControl.ViewStyle)
        '
        'Form_Vorbemerkung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(684, 461)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.TabControl)
        Me.Name = "Form_Allgemeines_Vorbemerkung"
        Me.Text = "Vorbemerkung"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Placed off-screen at (-10000, -10000) and registered as the tab control's SharedControlsPage
    ''' in InitializeComponent.
    ''' </summary>
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TextBox_Vorbemerkung As System.Windows.Forms.RichTextBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents UltraToolTipManager1 As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    ''' <summary>
    ''' Shows JA on light green when on and NEIN on light red when off.
    ''' </summary>
    Friend WithEvents Check_Ausdruck As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Vorbemerkung_drucken As Label
End Class
End Namespace
