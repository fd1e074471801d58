' Lays out a fixed-size dialog centred on screen. A group box holds a name row and a position row,
' each with a main text box, a JA/NEIN switch, a <Nr> label and an extra text box. A button sits
' at the top right. The name switch starts on, while both position text boxes start disabled.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_Texte_Automatik
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is never assigned in InitializeComponent, so the Nothing check keeps
            ' Dispose from failing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base form release its controls even if disposing the container
            ' throws.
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
        Me.Group_Texte_erstellen = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Text_Position_Zusatz = New System.Windows.Forms.TextBox()
        Me.Check_Position_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Positionsbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Position = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text_Name_Zusatz = New System.Windows.Forms.TextBox()
        Me.Check_Name_Aktiv = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        CType(Me.Group_Texte_erstellen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Texte_erstellen.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Texte_erstellen
        '
        Me.Group_Texte_erstellen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Group_Texte_erstellen.Controls.Add(Me.Label3)
        Me.Group_Texte_erstellen.Controls.Add(Me.Text_Position_Zusatz)
        Me.Group_Texte_erstellen.Controls.Add(Me.Check_Position_Aktiv)
        Me.Group_Texte_erstellen.Controls.Add(Me.Label_Positionsbezeichnung)
        Me.Group_Texte_erstellen.Controls.Add(Me.Text_Position)
        Me.Group_Texte_erstellen.Controls.Add(Me.Label1)
        Me.Group_Texte_erstellen.Controls.Add(Me.Text_Name_Zusatz)
        Me.Group_Texte_erstellen.Controls.Add(Me.Check_Name_Aktiv)
        Me.Group_Texte_erstellen.Controls.Add(Me.Label_Name)
        Me.Group_Texte_erstellen.Controls.Add(Me.Text_Name)
        Me.Group_Texte_erstellen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Texte_erstellen.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Texte_erstellen.Location = New System.Drawing.Point(12, 53)
        Me.Group_Texte_erstellen.Name = "Group_Texte_erstellen"
        Me.Group_Texte_erstellen.Size = New System.Drawing.Size(570, 170)
        Me.Group_Texte_erstellen.TabIndex = 8
        Me.Group_Texte_erstellen.Text = "Texte erstellen"
        Me.Group_Texte_erstellen.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(332, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 17)
        Me.Label3.TabIndex = 226
        Me.Label3.Text = "<Nr>"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Position_Zusatz
        '
        Me.Text_Position_Zusatz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Position_Zusatz.Enabled = False
        Me.Text_Position_Zusatz.Location = New System.Drawing.Point(377, 129)
        Me.Text_Position_Zusatz.Name = "Text_Position_Zusatz"
        Me.Text_Position_Zusatz.Size = New System.Drawing.Size(177, 23)
        Me.Text_Position_Zusatz.TabIndex = 225
        '
        'Check_Position_Aktiv
        '
        Me.Check_Position_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Position_Aktiv.Location = New System.Drawing.Point(182, 101)
        Me.Check_Position_Aktiv.Name = "Check_Position_Aktiv"
        Me.Check_Position_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Position_Aktiv.OffText = "NEIN"
        Me.Check_Position_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Position_Aktiv.OnText = "JA"
        Me.Check_Position_Aktiv.Size = New System.Drawing.Size(79, 22)
        Me.Check_Position_Aktiv.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Check_Position_Aktiv.TabIndex = 224
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(15, 103)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(161, 17)
        Me.Label_Positionsbezeichnung.TabIndex = 223
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Position
        '
        Me.Text_Position.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Position.Enabled = False
        Me.Text_Position.Location = New System.Drawing.Point(18, 129)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(311, 23)
        Me.Text_Position.TabIndex = 222
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(332, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 17)
        Me.Label1.TabIndex = 221
        Me.Label1.Text = "<Nr>"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Text_Name_Zusatz
        '
        Me.Text_Name_Zusatz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name_Zusatz.Location = New System.Drawing.Point(377, 57)
        Me.Text_Name_Zusatz.Name = "Text_Name_Zusatz"
        Me.Text_Name_Zusatz.Size = New System.Drawing.Size(177, 23)
        Me.Text_Name_Zusatz.TabIndex = 220
        '
        'Check_Name_Aktiv
        '
        Me.Check_Name_Aktiv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Check_Name_Aktiv.Location = New System.Drawing.Point(182, 29)
        Me.Check_Name_Aktiv.Name = "Check_Name_Aktiv"
        Me.Check_Name_Aktiv.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Name_Aktiv.OffText = "NEIN"
        Me.Check_Name_Aktiv.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Check_Name_Aktiv.OnText = "JA"
        Me.Check_Name_Aktiv.Size = New System.Drawing.Size(79, 22)
        Me.Check_Name_Aktiv.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Check_Name_Aktiv.TabIndex = 219
        Me.Check_Name_Aktiv.Value = True
        Me.Check_Name_Aktiv.ValueObject = "Y"
        '
        'Label_Name
        '
        Me.Label_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Name.Location = New System.Drawing.Point(15, 31)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(161, 17)
        Me.Label_Name.TabIndex = 211
        Me.Label_Name.Text = "Name:"
        '
        'Text_Name
        '
        Me.Text_Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Name.Location = New System.Drawing.Point(18, 57)
        Me.Text_Name.Name = "Text_Name"
        Me.Text_Name.Size = New System.Drawing.Size(311, 23)
        Me.Text_Name.TabIndex = 0
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(476, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(106, 35)
        Me.Button_Speichern.TabIndex = 9
        Me.Button_Speichern.Text = "Texte erstellen"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Form_Waermebruecke_Texte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(594, 235)
        Me.Controls.Add(Me.Group_Texte_erstellen)
        Me.Controls.Add(Me.Button_Speichern)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_Texte"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Texte erstellen"
        CType(Me.Group_Texte_erstellen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Texte_erstellen.ResumeLayout(False)
        Me.Group_Texte_erstellen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Group_Texte_erstellen As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Name As Label
    Friend WithEvents Text_Name As TextBox
    Friend WithEvents Button_Speichern As Button
    ''' <summary>
    ''' InitializeComponent sets this switch to True, while Check_Position_Aktiv keeps its default
    ''' value.
    ''' </summary>
    Friend WithEvents Check_Name_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Text_Name_Zusatz As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Text_Position_Zusatz As TextBox
    Friend WithEvents Check_Position_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Positionsbezeichnung As Label
    Friend WithEvents Text_Position As TextBox
End Class
End Namespace
