' Lays out the control: a text box and a white, stretched picture box anchored to the right,
' beside two combo boxes limited to their list items, with component cleanup on dispose.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Steuerelement_Katalognummer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, and only if the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base control is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Anzahl = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Combo_Bereich_1 = New System.Windows.Forms.ComboBox()
        Me.Combo_Bereich_2 = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox_Anzahl
        '
        Me.TextBox_Anzahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Anzahl.Location = New System.Drawing.Point(808, 6)
        Me.TextBox_Anzahl.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox_Anzahl.Name = "TextBox_Anzahl"
        Me.TextBox_Anzahl.Size = New System.Drawing.Size(298, 26)
        Me.TextBox_Anzahl.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(808, 39)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(299, 307)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 138
        Me.PictureBox1.TabStop = False
        '
        'Combo_Bereich_1
        '
        Me.Combo_Bereich_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Bereich_1.FormattingEnabled = True
        Me.Combo_Bereich_1.Location = New System.Drawing.Point(207, 6)
        Me.Combo_Bereich_1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Combo_Bereich_1.Name = "Combo_Bereich_1"
        Me.Combo_Bereich_1.Size = New System.Drawing.Size(586, 28)
        Me.Combo_Bereich_1.TabIndex = 139
        '
        'Combo_Bereich_2
        '
        Me.Combo_Bereich_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Bereich_2.FormattingEnabled = True
        Me.Combo_Bereich_2.Location = New System.Drawing.Point(207, 48)
        Me.Combo_Bereich_2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Combo_Bereich_2.Name = "Combo_Bereich_2"
        Me.Combo_Bereich_2.Size = New System.Drawing.Size(586, 28)
        Me.Combo_Bereich_2.TabIndex = 140
        '
        'Steuerelement_Katalognummer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.Controls.Add(Me.Combo_Bereich_2)
        Me.Controls.Add(Me.Combo_Bereich_1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBox_Anzahl)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "Steuerelement_Katalognummer"
        Me.Size = New System.Drawing.Size(1111, 356)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox_Anzahl As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Combo_Bereich_1 As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_Bereich_2 As System.Windows.Forms.ComboBox

End Class
End Namespace
