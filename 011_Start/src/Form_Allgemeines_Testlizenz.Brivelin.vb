' Builds a small tool window in which the user enters a code in a text box. The text box and its
' caption sit inside an Infragistics group box, and an OK button sits below the group. The
' controls are declared WithEvents, so handlers in the other part of the class can attach to them
' with Handles clauses.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Allgemeines_Testlizenz
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never creates a components container for this form, so
            ' components stays Nothing and only the base dispose runs.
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
        Me.Group_Testlizenz = New Infragistics.Win.Misc.UltraGroupBox()
        Me.Label_Lizenzcode = New System.Windows.Forms.Label()
        Me.Text_Lizenzcode = New System.Windows.Forms.TextBox()
        Me.Button_OK = New System.Windows.Forms.Button()
        CType(Me.Group_Testlizenz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Testlizenz.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Testlizenz
        '
        Me.Group_Testlizenz.Controls.Add(Me.Label_Lizenzcode)
        Me.Group_Testlizenz.Controls.Add(Me.Text_Lizenzcode)
        Me.Group_Testlizenz.HeaderPosition = CType(3, Infragistics.Win.Misc.GroupBoxHeaderPosition)
        Me.Group_Testlizenz.Location = New System.Drawing.Point(12, 12)
        Me.Group_Testlizenz.Name = "Group_Testlizenz"
        Me.Group_Testlizenz.Size = New System.Drawing.Size(418, 82)
        Me.Group_Testlizenz.TabIndex = 178
        Me.Group_Testlizenz.Text = "Testlizenz"
        Me.Group_Testlizenz.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'Label_Lizenzcode
        '
        Me.Label_Lizenzcode.BackColor = System.Drawing.Color.Transparent
        Me.Label_Lizenzcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label_Lizenzcode.Location = New System.Drawing.Point(13, 39)
        Me.Label_Lizenzcode.Name = "Label_Lizenzcode"
        Me.Label_Lizenzcode.Size = New System.Drawing.Size(126, 16)
        Me.Label_Lizenzcode.TabIndex = 176
        Me.Label_Lizenzcode.Text = "Lizenzcode"
        Me.Label_Lizenzcode.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Text_Lizenzcode
        '
        Me.Text_Lizenzcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text_Lizenzcode.Location = New System.Drawing.Point(145, 38)
        Me.Text_Lizenzcode.Name = "Text_Lizenzcode"
        Me.Text_Lizenzcode.Size = New System.Drawing.Size(248, 20)
        Me.Text_Lizenzcode.TabIndex = 175
        Me.Text_Lizenzcode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button_OK.Location = New System.Drawing.Point(320, 100)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(110, 31)
        Me.Button_OK.TabIndex = 179
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Form_Allgemeines_Testlizenz
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(442, 142)
        Me.Controls.Add(Me.Group_Testlizenz)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_Allgemeines_Testlizenz"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Testlizenz"
        CType(Me.Group_Testlizenz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Testlizenz.ResumeLayout(False)
        Me.Group_Testlizenz.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Group_Testlizenz As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Lizenzcode As System.Windows.Forms.Label
    ''' <summary>
    ''' The text box is anchored on the left and right, so it widens with its group box.
    ''' </summary>
    Friend WithEvents Text_Lizenzcode As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The button is anchored top-right, so it stays aligned with the right edge of the group box
    ''' (both end at x = 430).
    ''' </summary>
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
End Namespace
