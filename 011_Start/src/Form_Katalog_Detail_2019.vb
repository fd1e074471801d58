' Declares the controls and the private state of a Windows Forms dialog that shows one catalog
' entry in detail. The controls include four component pickers and a calculation-type picker, a
' tabbed area with a layer list and pictures, numeric inputs for length, Psi, reference Psi and
' three U values, five variant switches, and OK/cancel buttons. Beside the controls it keeps two
' groups of fields: one for the current component (type, number, name, length, Psi) and one for
' values taken from an XML description, which covers general data, a layer count and four variable
' blocks that each pair a count with a name and a number. Every control is declared WithEvents, so
' handlers can bind to it through Handles clauses.
Option Explicit On

Imports System.Xml.Serialization
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.ComponentModel


Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-control components as a group in the usual Windows Forms IContainer slot; it has
    ''' no initializer, so it starts as Nothing until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each of the four component pickers Auswahl_Bauteil_1 to _4 has a matching Label_Bauteil_n.
    ''' They are declared out of order, which has no effect, because tab order and layout come from
    ''' control properties and Controls collections, not from field order.
    ''' </summary>
    Friend WithEvents Auswahl_Bauteil_4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_4 As System.Windows.Forms.Label
    Friend WithEvents Combo_Berechnungsart As System.Windows.Forms.ComboBox
    Friend WithEvents Auswahl_Bauteil_3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Berechnungsart As System.Windows.Forms.Label
    Friend WithEvents Label_Bauteil_3 As System.Windows.Forms.Label
    Friend WithEvents Auswahl_Bauteil_2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_2 As System.Windows.Forms.Label
    Friend WithEvents Auswahl_Bauteil_1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Bauteil_1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The layer list uses the four column headers declared below (Nr, Bezeichnung, Rohdichte,
    ''' Lambda). A ColumnHeader shows only once it is in the ListView's Columns collection, and that
    ''' collection's order, not field order, sets the column sequence.
    ''' </summary>
    Friend WithEvents ListView_Konstruktion As System.Windows.Forms.ListView
    Friend WithEvents Nr As System.Windows.Forms.ColumnHeader
    Friend WithEvents Bezeichnung As System.Windows.Forms.ColumnHeader
    Friend WithEvents Rohdichte As System.Windows.Forms.ColumnHeader
    Friend WithEvents Lambda As System.Windows.Forms.ColumnHeader
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Temperaturverlauf As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents RichTextBox_Bedingungen As System.Windows.Forms.RichTextBox
    Friend WithEvents Text_Bemerkung_2 As System.Windows.Forms.TextBox
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents Text_Positionsbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents Label_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Label_Positionsbezeichnung As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Text_Bemerkung_4 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Bezeichnung As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Despite the Check prefix, this is a DevComponents SwitchButton and not a CheckBox, so
    ''' CheckBox members cannot be assumed on it.
    ''' </summary>
    Friend WithEvents Check_Aktiv As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Text_Bemerkung_3 As System.Windows.Forms.TextBox
    Friend WithEvents Label_Aktiv As System.Windows.Forms.Label
    Friend WithEvents Label_Position As System.Windows.Forms.Label
    Friend WithEvents Text_Position As System.Windows.Forms.TextBox
    Friend WithEvents Group_Berechnungsergebnis As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents RichTextBox_Ergebnis As System.Windows.Forms.RichTextBox
    Friend WithEvents Label_Psi_Manuell As System.Windows.Forms.Label
    Friend WithEvents UltraPictureBox3 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents Label_Formel As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is Decimal, so moving a Single such as VB_Bauteil_Psi into it needs a
    ''' conversion. Assigning a value outside Minimum..Maximum throws ArgumentOutOfRangeException,
    ''' and the same holds for Text_Laenge, Text_Psi_Referenz and the three U-value boxes.
    ''' </summary>
    Friend WithEvents Text_Psi As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Psi_Manuell As System.Windows.Forms.Label
    Friend WithEvents Text_Formel_Werte As System.Windows.Forms.TextBox
    Friend WithEvents Text_Formel As System.Windows.Forms.TextBox
    Friend WithEvents Text_Laenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Laenge As System.Windows.Forms.Label
    Friend WithEvents Einheit_Laenge As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Datenbanklabel_3 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_1 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_2 As System.Windows.Forms.Label
    Friend WithEvents Datenbanklabel_0 As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents Symbol_1 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Symbol_2 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Symbol_3 As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label_Kategorie As System.Windows.Forms.Label
    Friend WithEvents Text_Kategorie As System.Windows.Forms.TextBox
    Friend WithEvents Label_Psi_Referenz As System.Windows.Forms.Label
    Friend WithEvents Text_Psi_Referenz As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Psi_Referenz As System.Windows.Forms.Label
    Friend WithEvents PDFSymbol As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents Label_Uwert_3 As System.Windows.Forms.Label
    Friend WithEvents Text_Uwert_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Uwert_3 As System.Windows.Forms.Label
    Friend WithEvents Label_Uwert_2 As System.Windows.Forms.Label
    Friend WithEvents Text_Uwert_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Uwert_2 As System.Windows.Forms.Label
    Friend WithEvents Label_Uwert_1 As System.Windows.Forms.Label
    Friend WithEvents Text_Uwert_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Einheit_Uwert_1 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' The five variant switches are numbered 0 to 4: Switch_Variante_0 pairs with
    ''' Label_Hauptvariante, and 1 to 4 pair with Label_Varianten_n. They are declared here in the
    ''' order 2, 1, 0, 3, 4.
    ''' </summary>
    Friend WithEvents Switch_Variante_2 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_2 As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_1 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_1 As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_0 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Hauptvariante As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_3 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_3 As System.Windows.Forms.Label
    Friend WithEvents Switch_Variante_4 As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label_Varianten_4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel5 As Panel


    ' ------------------------------------------------------------------------------------------------------------------
    ' Deklaration der Objektvariablen
    ' ------------------------------------------------------------------------------------------------------------------

    Private VB_Jetzt_Fertig As Single

    ' Formulardeklarationsvariablen
    Private Form_Guid As String
    Private Form_Guid_Nr As Integer
    ''' <summary>
    ''' Type and number are Single, which holds whole numbers exactly only up to 2^24 = 16,777,216.
    ''' For example, 16,777,217 stored here reads back as 16,777,216, so comparing these with
    ''' Integer fields such as Form_Guid_Nr is exact only within that range.
    ''' </summary>
    Private VB_Bauteil_Typ As Single
    Private VB_Bauteil_Nr As Single
    Private VB_Bauteil_Bezeichnung As String
    Private VB_Bauteil_Laenge As Single
    Private VB_Bauteil_Psi As Single


    ' XMl Auslsesung
    ' Allgemeine Informationen
    Private XML_Allgemein_Bauteiltyp As Integer
    ''' <summary>
    ''' The reference value, element value and correction are Single, while the type codes
    ''' (Bauteiltyp, Bauelement_Typ, Randbedingung) are Integer. All of them start at 0, so a type
    ''' code of 0 cannot be told apart from one that was never set.
    ''' </summary>
    Private XML_Allgemein_Referenzwert As Single
    Private XML_Allgemein_Bauelement_Typ As Integer
    Private XML_Allgemein_Bauelement_Wert As Single
    Private XML_Allgemein_Bauelement_Korrekturwert As Single
    Private XML_Allgemein_Kategorie As String
    Private XML_Allgemein_Randbedingung As Integer
    ''' <summary>
    ''' The String fields in this block start as Nothing rather than empty, so code that reads them
    ''' before any XML is loaded has to handle Nothing.
    ''' </summary>
    Private XML_Allgemein_Bauteilname_1 As String
    Private XML_Allgemein_Bauteilname_2 As String
    Private XML_Allgemein_Bauteilname_3 As String
    Private XML_Allgemein_Bauteilname_4 As String
    ''' <summary>
    ''' Text and RTF are held as separate strings; RTF markup is what RichTextBox.Rtf accepts, while
    ''' plain characters go through the Text property.
    ''' </summary>
    Private XML_Allgemein_Text As String
    Private XML_Allgemein_RTF As String

    ' Bauteilstrukturen
    Private XML_Bauteil_Anzahl_Schichten As Integer

    ' Variable 1
    Private XML_Anzahl_Variablen As Integer
    ''' <summary>
    ''' Each of the four variable blocks repeats the same trio of fields: a count, a name and a
    ''' number. XML_Anzahl_Variablen above is a separate field from these four per-block counts.
    ''' </summary>
    Private XML_Anzahl_Variablen_1 As Integer
    Private XML_Bauteil_Bezeichnung_Variable_1 As String
    Private XML_Bauteil_Nummer_Variable_1 As Integer

    ' Variable 2
    Private XML_Anzahl_Variablen_2 As Integer
    ''' <summary>
    ''' Second block, laid out exactly like the first, so code handling one block can be copied for
    ''' the others field by field.
    ''' </summary>
    Private XML_Bauteil_Bezeichnung_Variable_2 As String
    Private XML_Bauteil_Nummer_Variable_2 As Integer

    ' Variable 3
    Private XML_Anzahl_Variablen_3 As Integer
    ''' <summary>
    ''' Third block; its count, name and number fields start at 0, Nothing and 0 like the other
    ''' blocks.
    ''' </summary>
    Private XML_Bauteil_Bezeichnung_Variable_3 As String
    Private XML_Bauteil_Nummer_Variable_3 As Integer

    ' Variable 4
    Private XML_Anzahl_Variablen_4 As Integer
    ''' <summary>
    ''' Fourth and last block. Because the blocks are separate named fields rather than an array, a
    ''' fifth variable would need another trio declared here, along with code that addresses it by
    ''' name.
    ''' </summary>
    Private XML_Bauteil_Bezeichnung_Variable_4 As String
    Private XML_Bauteil_Nummer_Variable_4 As Integer

    ' UWert Ergebnis

End Class
End Namespace
