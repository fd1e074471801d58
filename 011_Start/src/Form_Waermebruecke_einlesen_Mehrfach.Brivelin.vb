' Designer-generated layout for a fixed-size form with a "Wärmebrücken" list group on the left, a
' "Details" group on the right and a "Wärmebrücke importieren" button above them. The detail text
' boxes and the combo box are created disabled, so they only display values. Dispose releases the
' components container, which owns ImageList1 and Timer1.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_einlesen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, and the Nothing check covers a
            ' form disposed before InitializeComponent ran.
            If disposing AndAlso components IsNot Nothing Then
                ' This also disposes ImageList1 and Timer1, because both were constructed with
                ' Me.components as their container.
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
        Me.Label_Bezeichnung = New System.Windows.Forms.Label()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.Combo_Berechnungsart = New System.Windows.Forms.ComboBox()
        Me.Group_Uebersicht = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label_Berechnungsart = New System.Windows.Forms.Label()
        Me.UltraPictureBox4 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Text_Bemerkung_4 = New System.Windows.Forms.TextBox()
        Me.Text_Bemerkung_3 = New System.Windows.Forms.TextBox()
        Me.Group_Details = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Text_Bemerkung_2 = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_1 = New System.Windows.Forms.TextBox()
        Me.Label_Positionsbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Positionsbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_Position = New System.Windows.Forms.Label()
        Me.Text_Position = New System.Windows.Forms.TextBox()
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Group_Uebersicht, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Uebersicht.SuspendLayout()
        CType(Me.Group_Details, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Details.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_Bezeichnung
        '
        Me.Label_Bezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bezeichnung.Location = New System.Drawing.Point(5, 34)
        Me.Label_Bezeichnung.Name = "Label_Bezeichnung"
        Me.Label_Bezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bezeichnung.TabIndex = 210
        Me.Label_Bezeichnung.Text = "Bezeichnung:"
        '
        'Text_Bezeichnung
        '
        Me.Text_Bezeichnung.Enabled = False
        Me.Text_Bezeichnung.Location = New System.Drawing.Point(162, 31)
        Me.Text_Bezeichnung.Name = "Text_Bezeichnung"
        Me.Text_Bezeichnung.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bezeichnung.TabIndex = 0
        '
        'Combo_Berechnungsart
        '
        Me.Combo_Berechnungsart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Berechnungsart.Enabled = False
        Me.Combo_Berechnungsart.FormattingEnabled = True
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(162, 216)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(462, 24)
        Me.Combo_Berechnungsart.TabIndex = 5
        '
        'Group_Uebersicht
        '
        Me.Group_Uebersicht.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.Group_Uebersicht.Controls.Add(Me.ListView)
        Me.Group_Uebersicht.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Uebersicht.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Uebersicht.Location = New System.Drawing.Point(13, 53)
        Me.Group_Uebersicht.Name = "Group_Uebersicht"
        Me.Group_Uebersicht.Size = New System.Drawing.Size(203, 427)
        Me.Group_Uebersicht.TabIndex = 0
        Me.Group_Uebersicht.Text = "Wärmebrücken"
        Me.Group_Uebersicht.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ListView
        '
        Me.ListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView.CheckBoxes = True
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView.LargeImageList = Me.ImageList1
        Me.ListView.Location = New System.Drawing.Point(6, 27)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(191, 394)
        Me.ListView.TabIndex = 0
        Me.ListView.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Wärmebrücke"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(120, 120)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label_Berechnungsart
        '
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(5, 217)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(148, 16)
        Me.Label_Berechnungsart.TabIndex = 208
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UltraPictureBox4
        '
        Me.UltraPictureBox4.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox4.Location = New System.Drawing.Point(474, 60)
        Me.UltraPictureBox4.Name = "UltraPictureBox4"
        Me.UltraPictureBox4.Size = New System.Drawing.Size(150, 150)
        Me.UltraPictureBox4.TabIndex = 4
        '
        'Text_Bemerkung_4
        '
        Me.Text_Bemerkung_4.Enabled = False
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(162, 391)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_4.TabIndex = 11
        '
        'Text_Bemerkung_3
        '
        Me.Text_Bemerkung_3.Enabled = False
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(162, 362)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_3.TabIndex = 10
        '
        'Group_Details
        '
        Me.Group_Details.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Details.Controls.Add(Me.Label_Bezeichnung)
        Me.Group_Details.Controls.Add(Me.Text_Bezeichnung)
        Me.Group_Details.Controls.Add(Me.Combo_Berechnungsart)
        Me.Group_Details.Controls.Add(Me.Label_Berechnungsart)
        Me.Group_Details.Controls.Add(Me.UltraPictureBox4)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_4)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_3)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_2)
        Me.Group_Details.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_1)
        Me.Group_Details.Controls.Add(Me.Label_Positionsbezeichnung)
        Me.Group_Details.Controls.Add(Me.Text_Positionsbezeichnung)
        Me.Group_Details.Controls.Add(Me.Label_Position)
        Me.Group_Details.Controls.Add(Me.Text_Position)
        Me.Group_Details.Controls.Add(Me.UltraPictureBox3)
        Me.Group_Details.Controls.Add(Me.UltraPictureBox2)
        Me.Group_Details.Controls.Add(Me.UltraPictureBox1)
        Me.Group_Details.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Details.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder
        Me.Group_Details.Location = New System.Drawing.Point(222, 53)
        Me.Group_Details.Name = "Group_Details"
        Me.Group_Details.Size = New System.Drawing.Size(633, 427)
        Me.Group_Details.TabIndex = 1
        Me.Group_Details.Text = "Details"
        Me.Group_Details.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'Text_Bemerkung_2
        '
        Me.Text_Bemerkung_2.Enabled = False
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(162, 333)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_2.TabIndex = 9
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(5, 307)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bemerkung.TabIndex = 205
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Text_Bemerkung_1
        '
        Me.Text_Bemerkung_1.Enabled = False
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(162, 304)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_1.TabIndex = 8
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(5, 278)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Positionsbezeichnung.TabIndex = 204
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Positionsbezeichnung
        '
        Me.Text_Positionsbezeichnung.Enabled = False
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(162, 275)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(462, 23)
        Me.Text_Positionsbezeichnung.TabIndex = 7
        '
        'Label_Position
        '
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(5, 249)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(151, 17)
        Me.Label_Position.TabIndex = 203
        Me.Label_Position.Text = "Position:"
        '
        'Text_Position
        '
        Me.Text_Position.Enabled = False
        Me.Text_Position.Location = New System.Drawing.Point(162, 246)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(166, 23)
        Me.Text_Position.TabIndex = 6
        '
        'UltraPictureBox3
        '
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox3.Location = New System.Drawing.Point(318, 60)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.UltraPictureBox3.Size = New System.Drawing.Size(150, 150)
        Me.UltraPictureBox3.TabIndex = 3
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox2.Location = New System.Drawing.Point(162, 60)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Size = New System.Drawing.Size(150, 150)
        Me.UltraPictureBox2.TabIndex = 2
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Black
        Me.UltraPictureBox1.Location = New System.Drawing.Point(6, 60)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(150, 150)
        Me.UltraPictureBox1.TabIndex = 1
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(696, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(159, 35)
        Me.Button_Speichern.TabIndex = 2
        Me.Button_Speichern.Text = "Wärmebrücke importieren"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Form_Waermebruecke_einlesen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(869, 492)
        Me.Controls.Add(Me.Group_Uebersicht)
        Me.Controls.Add(Me.Group_Details)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_einlesen_Mehrfach"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Waermebrücken einlesen"
        CType(Me.Group_Uebersicht, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Uebersicht.ResumeLayout(False)
        CType(Me.Group_Details, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Details.ResumeLayout(False)
        Me.Group_Details.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label_Bezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Combo_Berechnungsart As System.Windows.Forms.ComboBox
    Friend WithEvents Group_Uebersicht As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' Check boxes allow several entries to be marked at once, and large icons come from ImageList1
    ''' at 120 by 120 pixels.
    ''' </summary>
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label_Berechnungsart As System.Windows.Forms.Label
    Friend WithEvents UltraPictureBox4 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents Text_Bemerkung_4 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bemerkung_3 As System.Windows.Forms.TextBox
    Friend WithEvents Group_Details As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_Bemerkung_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Positionsbezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Positionsbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Position As System.Windows.Forms.Label
    Friend WithEvents Text_Position As System.Windows.Forms.TextBox
    Friend WithEvents UltraPictureBox3 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents Button_Speichern As System.Windows.Forms.Button
    ''' <summary>
    ''' Timer1 gets no interval or Enabled setting in InitializeComponent, so it stays stopped until
    ''' code starts it.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
