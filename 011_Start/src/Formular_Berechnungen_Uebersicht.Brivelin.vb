' Declares the controls of a window titled "Übersicht der Berechnungen", which the other part of
' this partial class drives through the WithEvents fields. InitializeComponent places a group box
' inside the single tab of a tab control. The group box holds a menu strip with the entries Neu,
' Bearbeiten, Löschen, Hochschieben and Runterschieben above a list view. An OK button and a timer
' sit beside the tab control.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Berechnungen_Uebersicht
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only the managed container is released, and only on explicit disposal; the container
            ' owns Timer1.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally runs base disposal even if a component's Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 1", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Group 2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Group_Allgemein = New Infragistics.Win.Misc.UltraGroupBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Hochschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Runterschieben = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Allgemein.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Group_Allgemein)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(11, 32)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(788, 353)
        '
        'Group_Allgemein
        '
        Me.Group_Allgemein.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Allgemein.Controls.Add(Me.MenuStrip1)
        Me.Group_Allgemein.Controls.Add(Me.ListView1)
        Me.Group_Allgemein.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.Group_Allgemein.Name = "Group_Allgemein"
        Me.Group_Allgemein.Size = New System.Drawing.Size(788, 353)
        Me.Group_Allgemein.TabIndex = 0
        Me.Group_Allgemein.Text = "Übersicht der Berechnungen"
        Me.Group_Allgemein.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Neu, Me.Menu_Bearbeiten, Me.Menu_Loeschen, Me.Menu_Hochschieben, Me.Menu_Runterschieben})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 21)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(782, 24)
        Me.MenuStrip1.TabIndex = 99
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Menu_Neu
        '
        Me.Menu_Neu.Name = "Menu_Neu"
        Me.Menu_Neu.Size = New System.Drawing.Size(41, 20)
        Me.Menu_Neu.Text = "Neu"
        '
        'Menu_Bearbeiten
        '
        Me.Menu_Bearbeiten.Name = "Menu_Bearbeiten"
        Me.Menu_Bearbeiten.Size = New System.Drawing.Size(75, 20)
        Me.Menu_Bearbeiten.Text = "Bearbeiten"
        '
        'Menu_Loeschen
        '
        Me.Menu_Loeschen.Name = "Menu_Loeschen"
        Me.Menu_Loeschen.Size = New System.Drawing.Size(63, 20)
        Me.Menu_Loeschen.Text = "Löschen"
        '
        'Menu_Hochschieben
        '
        Me.Menu_Hochschieben.Name = "Menu_Hochschieben"
        Me.Menu_Hochschieben.Size = New System.Drawing.Size(95, 20)
        Me.Menu_Hochschieben.Text = "Hochschieben"
        '
        'Menu_Runterschieben
        '
        Me.Menu_Runterschieben.Name = "Menu_Runterschieben"
        Me.Menu_Runterschieben.Size = New System.Drawing.Size(101, 20)
        Me.Menu_Runterschieben.Text = "Runterschieben"
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        ListViewGroup1.Header = "Group 1"
        ListViewGroup1.Name = "Group1"
        ListViewGroup1.Tag = "1"
        ListViewGroup2.Header = "Group 2"
        ListViewGroup2.Name = "Group2"
        ListViewGroup2.Tag = "2"
        Me.ListView1.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(8, 50)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(5)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowGroups = False
        Me.ListView1.Size = New System.Drawing.Size(772, 295)
        Me.ListView1.TabIndex = 98
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(12, 53)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(810, 396)
        Me.TabControl.TabIndex = 102
        Me.TabControl.TabPageMargins.Bottom = 10
        Me.TabControl.TabPageMargins.Left = 10
        Me.TabControl.TabPageMargins.Right = 10
        Me.TabControl.TabPageMargins.Top = 10
        UltraTab1.Key = "Allgemein"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Übersicht der Berechnungen"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.TabControl.TabStop = False
        Me.TabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(788, 353)
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(712, 12)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 35)
        Me.Button_OK.TabIndex = 101
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Form_Berechnungen_Uebersicht
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(834, 461)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_OK)
        Me.Name = "Form_Berechnungen_Uebersicht"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Übersicht der Berechnungen"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.Group_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Allgemein.ResumeLayout(False)
        Me.Group_Allgemein.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_Neu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Bearbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Loeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Hochschieben As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Runterschieben As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Single-select, full-row Details view; its two groups exist but stay hidden because
    ''' ShowGroups is False.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    ''' <summary>
    ''' No interval is set here and the timer is not enabled here.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
