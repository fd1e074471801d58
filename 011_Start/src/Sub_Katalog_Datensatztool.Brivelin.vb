' Declares the controls of a Windows Forms form as Friend WithEvents fields: a run of labels, a
' NumericUpDown named Text_Nummer_V1, and input rows repeated per suffix from V2_10 down to V2_7.
' The V2_10, V2_9 and V2_8 rows each pair a Bezeichnung TextBox with NumericUpDown fields for
' Dicke, Dichte and Lambda. WithEvents lets methods of the class bind to control events through
' Handles clauses.
Namespace Start
Partial Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' A NumericUpDown keeps its Value as a Decimal clamped between Minimum and Maximum, so readers
    ''' of Text_Nummer_V1 get a number instead of text to parse.
    ''' </summary>
    Friend WithEvents Text_Nummer_V1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Handles clause or other code that names one of these fields by its suffix must be changed
    ''' along with the field when it is renamed.
    ''' </summary>
    Friend WithEvents Text_Lambda_V2_10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V2_10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V2_10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung_V2_10 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V2_9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V2_9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V2_9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung_V2_9 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V2_8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V2_8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V2_8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung_V2_8 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The V2_7 row declares only Lambda and Dichte at this point.
    ''' </summary>
    Friend WithEvents Text_Lambda_V2_7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V2_7 As System.Windows.Forms.NumericUpDown
End Class
End Namespace
