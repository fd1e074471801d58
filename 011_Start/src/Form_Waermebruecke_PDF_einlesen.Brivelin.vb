' Designer half of a dialog titled "PDF importieren": it builds a details group with text boxes
' for designation, position, position description and four remark lines, a calculation-type
' dropdown, a clickable PDF symbol and an import button. It also creates a hidden text box and a
' timer. InitializeComponent suspends layout while it adds and places the controls, then resumes
' it.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Waermebruecke_PDF_einlesen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is released only on an explicit Dispose, not from a finalizer.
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
        Me.Group_Details = New Infragistics.Win.Misc.UltraGroupBox()
        Me.PDFSymbol = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.Label_Bezeichnung = New System.Windows.Forms.Label()
        Me.Text_Bezeichnung = New System.Windows.Forms.TextBox()
        Me.Combo_Berechnungsart = New System.Windows.Forms.ComboBox()
        Me.Label_Berechnungsart = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_4 = New System.Windows.Forms.TextBox()
        Me.Text_Bemerkung_3 = New System.Windows.Forms.TextBox()
        Me.Text_Bemerkung_2 = New System.Windows.Forms.TextBox()
        Me.Label_Bemerkung = New System.Windows.Forms.Label()
        Me.Text_Bemerkung_1 = New System.Windows.Forms.TextBox()
        Me.Label_Positionsbezeichnung = New System.Windows.Forms.Label()
        Me.Text_Positionsbezeichnung = New System.Windows.Forms.TextBox()
        Me.Label_Position = New System.Windows.Forms.Label()
        Me.Text_Position = New System.Windows.Forms.TextBox()
        Me.Button_Speichern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Text_PDF = New System.Windows.Forms.TextBox()
        CType(Me.Group_Details, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Details.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Details
        '
        Me.Group_Details.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group_Details.Controls.Add(Me.PDFSymbol)
        Me.Group_Details.Controls.Add(Me.Label_Bezeichnung)
        Me.Group_Details.Controls.Add(Me.Text_Bezeichnung)
        Me.Group_Details.Controls.Add(Me.Combo_Berechnungsart)
        Me.Group_Details.Controls.Add(Me.Label_Berechnungsart)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_4)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_3)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_2)
        Me.Group_Details.Controls.Add(Me.Label_Bemerkung)
        Me.Group_Details.Controls.Add(Me.Text_Bemerkung_1)
        Me.Group_Details.Controls.Add(Me.Label_Positionsbezeichnung)
        Me.Group_Details.Controls.Add(Me.Text_Positionsbezeichnung)
        Me.Group_Details.Controls.Add(Me.Label_Position)
        Me.Group_Details.Controls.Add(Me.Text_Position)
        Me.Group_Details.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Details.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Details.Location = New System.Drawing.Point(12, 53)
        Me.Group_Details.Name = "Group_Details"
        Me.Group_Details.Size = New System.Drawing.Size(630, 269)
        Me.Group_Details.TabIndex = 3
        Me.Group_Details.Text = "Details"
        Me.Group_Details.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'PDFSymbol
        '
        Me.PDFSymbol.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.PDFSymbol.BackgroundStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PDFSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFSymbol.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PDFSymbol.ForeColor = System.Drawing.Color.Red
        Me.PDFSymbol.Location = New System.Drawing.Point(81, 177)
        Me.PDFSymbol.Name = "PDFSymbol"
        Me.PDFSymbol.Size = New System.Drawing.Size(75, 81)
        Me.PDFSymbol.Symbol = ChrW(&HF1C1)
        Me.PDFSymbol.TabIndex = 211
        Me.PDFSymbol.Text = "PDF öffnen"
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
        Me.Combo_Berechnungsart.Location = New System.Drawing.Point(162, 60)
        Me.Combo_Berechnungsart.Name = "Combo_Berechnungsart"
        Me.Combo_Berechnungsart.Size = New System.Drawing.Size(462, 24)
        Me.Combo_Berechnungsart.TabIndex = 1
        '
        'Label_Berechnungsart
        '
        Me.Label_Berechnungsart.BackColor = System.Drawing.Color.Transparent
        Me.Label_Berechnungsart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Berechnungsart.Location = New System.Drawing.Point(5, 61)
        Me.Label_Berechnungsart.Name = "Label_Berechnungsart"
        Me.Label_Berechnungsart.Size = New System.Drawing.Size(148, 16)
        Me.Label_Berechnungsart.TabIndex = 208
        Me.Label_Berechnungsart.Text = "Berechnungsart"
        Me.Label_Berechnungsart.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Bemerkung_4
        '
        Me.Text_Bemerkung_4.Location = New System.Drawing.Point(162, 235)
        Me.Text_Bemerkung_4.Name = "Text_Bemerkung_4"
        Me.Text_Bemerkung_4.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_4.TabIndex = 7
        '
        'Text_Bemerkung_3
        '
        Me.Text_Bemerkung_3.Location = New System.Drawing.Point(162, 206)
        Me.Text_Bemerkung_3.Name = "Text_Bemerkung_3"
        Me.Text_Bemerkung_3.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_3.TabIndex = 6
        '
        'Text_Bemerkung_2
        '
        Me.Text_Bemerkung_2.Location = New System.Drawing.Point(162, 177)
        Me.Text_Bemerkung_2.Name = "Text_Bemerkung_2"
        Me.Text_Bemerkung_2.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_2.TabIndex = 5
        '
        'Label_Bemerkung
        '
        Me.Label_Bemerkung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Bemerkung.Location = New System.Drawing.Point(5, 151)
        Me.Label_Bemerkung.Name = "Label_Bemerkung"
        Me.Label_Bemerkung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Bemerkung.TabIndex = 205
        Me.Label_Bemerkung.Text = "Bemerkung:"
        '
        'Text_Bemerkung_1
        '
        Me.Text_Bemerkung_1.Location = New System.Drawing.Point(162, 148)
        Me.Text_Bemerkung_1.Name = "Text_Bemerkung_1"
        Me.Text_Bemerkung_1.Size = New System.Drawing.Size(462, 23)
        Me.Text_Bemerkung_1.TabIndex = 4
        '
        'Label_Positionsbezeichnung
        '
        Me.Label_Positionsbezeichnung.BackColor = System.Drawing.Color.Transparent
        Me.Label_Positionsbezeichnung.Location = New System.Drawing.Point(5, 122)
        Me.Label_Positionsbezeichnung.Name = "Label_Positionsbezeichnung"
        Me.Label_Positionsbezeichnung.Size = New System.Drawing.Size(151, 17)
        Me.Label_Positionsbezeichnung.TabIndex = 204
        Me.Label_Positionsbezeichnung.Text = "Positionsbezeichnung:"
        '
        'Text_Positionsbezeichnung
        '
        Me.Text_Positionsbezeichnung.Location = New System.Drawing.Point(162, 119)
        Me.Text_Positionsbezeichnung.Name = "Text_Positionsbezeichnung"
        Me.Text_Positionsbezeichnung.Size = New System.Drawing.Size(462, 23)
        Me.Text_Positionsbezeichnung.TabIndex = 3
        '
        'Label_Position
        '
        Me.Label_Position.BackColor = System.Drawing.Color.Transparent
        Me.Label_Position.Location = New System.Drawing.Point(5, 93)
        Me.Label_Position.Name = "Label_Position"
        Me.Label_Position.Size = New System.Drawing.Size(151, 17)
        Me.Label_Position.TabIndex = 203
        Me.Label_Position.Text = "Position:"
        '
        'Text_Position
        '
        Me.Text_Position.Location = New System.Drawing.Point(162, 90)
        Me.Text_Position.Name = "Text_Position"
        Me.Text_Position.Size = New System.Drawing.Size(166, 23)
        Me.Text_Position.TabIndex = 2
        '
        'Button_Speichern
        '
        Me.Button_Speichern.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Speichern.Location = New System.Drawing.Point(483, 12)
        Me.Button_Speichern.Name = "Button_Speichern"
        Me.Button_Speichern.Size = New System.Drawing.Size(159, 35)
        Me.Button_Speichern.TabIndex = 0
        Me.Button_Speichern.Text = "PDF importieren"
        Me.Button_Speichern.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Text_PDF
        '
        Me.Text_PDF.Enabled = False
        Me.Text_PDF.Location = New System.Drawing.Point(20, 18)
        Me.Text_PDF.Name = "Text_PDF"
        Me.Text_PDF.Size = New System.Drawing.Size(405, 20)
        Me.Text_PDF.TabIndex = 8
        Me.Text_PDF.Visible = False
        '
        'Form_Waermebruecke_PDF_einlesen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(654, 337)
        Me.Controls.Add(Me.Text_PDF)
        Me.Controls.Add(Me.Group_Details)
        Me.Controls.Add(Me.Button_Speichern)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Waermebruecke_PDF_einlesen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PDF importieren"
        CType(Me.Group_Details, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Details.ResumeLayout(False)
        Me.Group_Details.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Group_Details As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Bezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Starts disabled, and as a DropDownList it accepts only items from its list, never typed
    ''' text.
    ''' </summary>
    Friend WithEvents Combo_Berechnungsart As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Berechnungsart As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_4 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bemerkung_3 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bemerkung_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Positionsbezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Positionsbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Position As System.Windows.Forms.Label
    Friend WithEvents Text_Position As System.Windows.Forms.TextBox
    Friend WithEvents Button_Speichern As System.Windows.Forms.Button
    ''' <summary>
    ''' Created inside the components container, so Dispose releases it. Its Enabled and Interval
    ''' stay at their defaults here, so it starts stopped.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Both invisible and disabled, so whatever text it holds is never shown to or edited by the
    ''' user.
    ''' </summary>
    Friend WithEvents Text_PDF As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The hand cursor marks this symbol as clickable. Its caption is "PDF öffnen".
    ''' </summary>
    Friend WithEvents PDFSymbol As DevComponents.DotNetBar.Controls.SymbolBox
End Class
End Namespace
