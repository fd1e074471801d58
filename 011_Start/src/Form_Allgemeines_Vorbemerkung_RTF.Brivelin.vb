' Designer half of a dialog: InitializeComponent lays out OK and cancel buttons above one tab
' holding a JA/NEIN switch and an RTF editor whose ParentComponent is listLabel1, and Dispose
' frees the components container both reporting components are created in.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Vorbemerkung_RTF
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only on explicit disposal; when called from finalization (disposing False) managed
            ' objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if the container throws.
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
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Check_Ausdruck = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.listLabel1 = New combit.Reporting.ListLabel(Me.components)
        Me.listLabelRTFControl1 = New combit.Reporting.ListLabelRTFControl(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Controls.Add(Me.listLabelRTFControl1)
        Me.UltraTabPageControl1.Controls.Add(Me.Check_Ausdruck)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(1015, 357)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(77, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Vorbemerkung ausdrucken"
        '
        'Check_Ausdruck
        '
        '
        '
        '
        Me.Check_Ausdruck.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Ausdruck.Location = New System.Drawing.Point(0, 0)
        Me.Check_Ausdruck.Name = "Check_Ausdruck"
        Me.Check_Ausdruck.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Ausdruck.OffText = "NEIN"
        Me.Check_Ausdruck.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Ausdruck.OnText = "JA"
        Me.Check_Ausdruck.Size = New System.Drawing.Size(71, 22)
        Me.Check_Ausdruck.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.Check_Ausdruck.TabIndex = 14
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(939, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 26
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(823, 12)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 31)
        Me.Button_Abbrechen.TabIndex = 25
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 49)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(1037, 400)
        Me.TabControl.TabIndex = 27
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab9.TabPage = Me.UltraTabPageControl1
        UltraTab9.Text = "Vorbemerkung"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab9})
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(1015, 357)
        '
        'listLabel1
        '
        Me.listLabel1.AutoPrinterSettingsStream = Nothing
        Me.listLabel1.AutoProjectStream = Nothing
        Me.listLabel1.DrilldownAvailable = True
        Me.listLabel1.EMFResolution = 100
        Me.listLabel1.LockNextChar = CType(8288, Short)
        Me.listLabel1.MaxRTFVersion = 1280
        Me.listLabel1.NewDataBindingMode = True
        Me.listLabel1.PhantomSpace = CType(8203, Short)
        Me.listLabel1.PreviewControl = Nothing
        Me.listLabel1.Unit = combit.Reporting.LlUnits.SysDefault
        Me.listLabel1.UseHardwareCopiesForLabels = False
        Me.listLabel1.UseTableSchemaForDesignMode = False
        '
        'listLabelRTFControl1
        '
        Me.listLabelRTFControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listLabelRTFControl1.Location = New System.Drawing.Point(0, 28)
        Me.listLabelRTFControl1.Name = "listLabelRTFControl1"
        Me.listLabelRTFControl1.ParentComponent = Me.listLabel1
        Me.listLabelRTFControl1.Size = New System.Drawing.Size(1015, 329)
        Me.listLabelRTFControl1.TabIndex = 28
        Me.listLabelRTFControl1.Text = "listLabelRTFControl1"
        '
        'Form_Allgemeines_Vorbemerkung_RTF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1061, 461)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.TabControl)
        Me.Name = "Form_Allgemeines_Vorbemerkung_RTF"
        Me.Text = "Vorbemerkung"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label1 As Label
    Friend WithEvents Check_Ausdruck As DevComponents.DotNetBar.Controls.SwitchButton
    Private WithEvents listLabel1 As combit.Reporting.ListLabel
    ''' <summary>
    ''' Needs listLabel1 as its ParentComponent.
    ''' </summary>
    Private WithEvents listLabelRTFControl1 As combit.Reporting.ListLabelRTFControl
End Class
End Namespace
