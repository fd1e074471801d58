' Designer-generated half of the catalogue search dialog. InitializeComponent creates every
' control, pauses layout and ISupportInitialize while it sets properties, then resumes them in
' reverse order. Dispose releases the components container, which owns the context menu.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Katalog_Suche
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' ContextMenuStrip1 was created with this container, so disposing it frees the menu;
            ' this happens only on explicit disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base Dispose run even if disposing the container throws.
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
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Me.NavView = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Button_Alle_Einschalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Alle_Ausschalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Abbrechen = New System.Windows.Forms.Button()
        Me.BauteilTree = New DevComponents.AdvTree.AdvTree()
        Me.Node1 = New DevComponents.AdvTree.Node()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Datenbanklabel_3 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_1 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_2 = New System.Windows.Forms.Label()
        Me.Datenbanklabel_0 = New System.Windows.Forms.Label()
        Me.Label_Anzahl = New System.Windows.Forms.Label()
        Me.Node2 = New DevComponents.AdvTree.Node()
        Me.NavViewTyp = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.BauteilTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NavView
        '
        Me.NavView.CheckBoxes = True
        Me.NavView.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NavView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavView.FullRowSelect = True
        Me.NavView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.NavView.HideSelection = False
        ListViewItem1.Checked = True
        ListViewItem1.StateImageIndex = 1
        Me.NavView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.NavView.Location = New System.Drawing.Point(12, 12)
        Me.NavView.MultiSelect = False
        Me.NavView.Name = "NavView"
        Me.NavView.Size = New System.Drawing.Size(240, 497)
        Me.NavView.TabIndex = 96
        Me.NavView.UseCompatibleStateImageBehavior = False
        Me.NavView.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Button_Alle_Einschalten, Me.Button_Alle_Ausschalten})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(162, 48)
        '
        'Button_Alle_Einschalten
        '
        Me.Button_Alle_Einschalten.Name = "Button_Alle_Einschalten"
        Me.Button_Alle_Einschalten.Size = New System.Drawing.Size(161, 22)
        Me.Button_Alle_Einschalten.Text = "Alle Einschalten"
        '
        'Button_Alle_Ausschalten
        '
        Me.Button_Alle_Ausschalten.Name = "Button_Alle_Ausschalten"
        Me.Button_Alle_Ausschalten.Size = New System.Drawing.Size(161, 22)
        Me.Button_Alle_Ausschalten.Text = "Alle Ausschalten"
        '
        'Button_Abbrechen
        '
        Me.Button_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abbrechen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_Abbrechen.Location = New System.Drawing.Point(804, 668)
        Me.Button_Abbrechen.Name = "Button_Abbrechen"
        Me.Button_Abbrechen.Size = New System.Drawing.Size(110, 35)
        Me.Button_Abbrechen.TabIndex = 98
        Me.Button_Abbrechen.Text = "Abbrechen"
        Me.Button_Abbrechen.UseVisualStyleBackColor = True
        '
        'BauteilTree
        '
        Me.BauteilTree.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.BauteilTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BauteilTree.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.BauteilTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.BauteilTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BauteilTree.DragDropEnabled = False
        Me.BauteilTree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.BauteilTree.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.BauteilTree.Location = New System.Drawing.Point(261, 12)
        Me.BauteilTree.Margin = New System.Windows.Forms.Padding(6)
        Me.BauteilTree.Name = "BauteilTree"
        Me.BauteilTree.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1})
        Me.BauteilTree.NodesConnector = Me.NodeConnector1
        Me.BauteilTree.NodeStyleMouseOver = Me.ElementStyle1
        Me.BauteilTree.PathSeparator = ";"
        Me.BauteilTree.Size = New System.Drawing.Size(364, 691)
        Me.BauteilTree.Styles.Add(Me.ElementStyle1)
        Me.BauteilTree.TabIndex = 99
        Me.BauteilTree.Text = "AdvTree1"
        Me.BauteilTree.View = DevComponents.AdvTree.eView.Tile
        '
        'Node1
        '
        Me.Node1.Expanded = True
        Me.Node1.Name = "Node1"
        Me.Node1.Text = "Node1"
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElementStyle1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ElementStyle1.BackColorGradientAngle = 90
        Me.ElementStyle1.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderBottomWidth = 1
        Me.ElementStyle1.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle1.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderLeftWidth = 1
        Me.ElementStyle1.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderRightWidth = 1
        Me.ElementStyle1.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle1.BorderTopWidth = 1
        Me.ElementStyle1.CornerDiameter = 4
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Description = "BlueLight"
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.PaddingBottom = 1
        Me.ElementStyle1.PaddingLeft = 1
        Me.ElementStyle1.PaddingRight = 1
        Me.ElementStyle1.PaddingTop = 1
        Me.ElementStyle1.TextColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(115, Byte), Integer))
        '
        'PictureBox
        '
        Me.PictureBox.BackColor = System.Drawing.Color.White
        Me.PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox.Location = New System.Drawing.Point(630, 42)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(400, 400)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox.TabIndex = 100
        Me.PictureBox.TabStop = False
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(920, 668)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 35)
        Me.Button_OK.TabIndex = 101
        Me.Button_OK.Text = "Öffnen"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Datenbanklabel_3
        '
        Me.Datenbanklabel_3.AutoSize = True
        Me.Datenbanklabel_3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_3.Location = New System.Drawing.Point(701, 481)
        Me.Datenbanklabel_3.Name = "Datenbanklabel_3"
        Me.Datenbanklabel_3.Size = New System.Drawing.Size(11, 15)
        Me.Datenbanklabel_3.TabIndex = 105
        Me.Datenbanklabel_3.Text = "-"
        '
        'Datenbanklabel_1
        '
        Me.Datenbanklabel_1.AutoSize = True
        Me.Datenbanklabel_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_1.Location = New System.Drawing.Point(701, 456)
        Me.Datenbanklabel_1.Name = "Datenbanklabel_1"
        Me.Datenbanklabel_1.Size = New System.Drawing.Size(11, 15)
        Me.Datenbanklabel_1.TabIndex = 104
        Me.Datenbanklabel_1.Text = "-"
        '
        'Datenbanklabel_2
        '
        Me.Datenbanklabel_2.AutoSize = True
        Me.Datenbanklabel_2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_2.Location = New System.Drawing.Point(634, 481)
        Me.Datenbanklabel_2.Name = "Datenbanklabel_2"
        Me.Datenbanklabel_2.Size = New System.Drawing.Size(11, 15)
        Me.Datenbanklabel_2.TabIndex = 103
        Me.Datenbanklabel_2.Text = "-"
        '
        'Datenbanklabel_0
        '
        Me.Datenbanklabel_0.AutoSize = True
        Me.Datenbanklabel_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datenbanklabel_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Datenbanklabel_0.Location = New System.Drawing.Point(634, 456)
        Me.Datenbanklabel_0.Name = "Datenbanklabel_0"
        Me.Datenbanklabel_0.Size = New System.Drawing.Size(11, 15)
        Me.Datenbanklabel_0.TabIndex = 102
        Me.Datenbanklabel_0.Text = "-"
        '
        'Label_Anzahl
        '
        Me.Label_Anzahl.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Anzahl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label_Anzahl.Location = New System.Drawing.Point(630, 14)
        Me.Label_Anzahl.Name = "Label_Anzahl"
        Me.Label_Anzahl.Size = New System.Drawing.Size(399, 27)
        Me.Label_Anzahl.TabIndex = 106
        Me.Label_Anzahl.Text = "-"
        Me.Label_Anzahl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Node2
        '
        Me.Node2.Name = "Node2"
        '
        'NavViewTyp
        '
        Me.NavViewTyp.CheckBoxes = True
        Me.NavViewTyp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavViewTyp.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.NavViewTyp.HideSelection = False
        Me.NavViewTyp.Location = New System.Drawing.Point(12, 515)
        Me.NavViewTyp.MultiSelect = False
        Me.NavViewTyp.Name = "NavViewTyp"
        Me.NavViewTyp.Size = New System.Drawing.Size(240, 188)
        Me.NavViewTyp.TabIndex = 107
        Me.NavViewTyp.UseCompatibleStateImageBehavior = False
        Me.NavViewTyp.View = System.Windows.Forms.View.Details
        '
        'Form_Katalog_Suche
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(1039, 715)
        Me.Controls.Add(Me.NavViewTyp)
        Me.Controls.Add(Me.Label_Anzahl)
        Me.Controls.Add(Me.Datenbanklabel_3)
        Me.Controls.Add(Me.Datenbanklabel_1)
        Me.Controls.Add(Me.Datenbanklabel_2)
        Me.Controls.Add(Me.Datenbanklabel_0)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.PictureBox)
        Me.Controls.Add(Me.BauteilTree)
        Me.Controls.Add(Me.Button_Abbrechen)
        Me.Controls.Add(Me.NavView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Katalog_Suche"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Katalogsuche"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.BauteilTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Shows checkboxes, and its right-click menu holds the switch-all-on and switch-all-off items.
    ''' </summary>
    Friend WithEvents NavView As System.Windows.Forms.ListView
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    ''' <summary>
    ''' Full paths of its nodes are joined with ";" because PathSeparator is set to that.
    ''' </summary>
    Friend WithEvents BauteilTree As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node1 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Datenbanklabel_3 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_1 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_2 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_0 As System.Windows.Forms.Label
    Friend WithEvents Label_Anzahl As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Button_Alle_Einschalten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_Alle_Ausschalten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Node2 As DevComponents.AdvTree.Node
    ''' <summary>
    ''' Also shows checkboxes, but has no context menu, unlike NavView.
    ''' </summary>
    Friend WithEvents NavViewTyp As System.Windows.Forms.ListView
End Class
End Namespace
