' Declares the designer-generated part of a catalog search form. The form is built from
' DevComponents DotNetBar items, an Infragistics tab control with five pages, and one AdvTree per
' page, plus labels, two buttons and a picture box. Every control is declared WithEvents, so
' methods in this class can attach to its events with Handles clauses. The plain fields at the end
' keep form state between event handlers.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar


Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Katalog_GWN_Suche
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The StyleManager applies one shared visual style to the DotNetBar and AdvTree components on
    ''' the form, so changing its style changes all of them together.
    ''' </summary>
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents ImageListExplorer As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The five ButtonItems numbered 24 to 28 are only declared here; their text and click
    ''' behaviour come from whatever sets them up and handles their events.
    ''' </summary>
    Friend WithEvents Button_7_24 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Button_7_25 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Button_7_26 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Button_7_27 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SideBarGruppeGewerbe As DevComponents.DotNetBar.SideBarPanelItem
    Friend WithEvents Button_7_28 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' The tab control owns one shared-controls page and five page controls, and each page control
    ''' hosts exactly one of the five AdvTree members below.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' Each tree is paired with one Node, one NodeConnector and two ElementStyles, and the same set
    ''' of four repeats for the other four trees, so a new tab needs the whole set.
    ''' </summary>
    Friend WithEvents BauteilTreeInnenwand As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node5 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector5 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle9 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle10 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents BauteilTreeMonolitisch As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node1 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents BauteilTreeAussengedaemmt As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node2 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector2 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle3 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle4 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents BauteilTreeZweischalig As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node3 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector3 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle5 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle6 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents BauteilTreeHolzbauweise As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node4 As DevComponents.AdvTree.Node
    Friend WithEvents NodeConnector4 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle7 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle8 As DevComponents.DotNetBar.ElementStyle
    ''' <summary>
    ''' The three category labels are separate Label controls, so each one is set and laid out on
    ''' its own.
    ''' </summary>
    Friend WithEvents Label_Kategorie As System.Windows.Forms.Label
    Friend WithEvents Label_Kategorie_B As System.Windows.Forms.Label
    Friend WithEvents Label_Kategorie_A As System.Windows.Forms.Label
    Friend WithEvents Button_Einfuegen As System.Windows.Forms.Button
    Friend WithEvents Button_Beenden As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The Textfeld_ members are Labels, not TextBoxes, so they only display values and the user
    ''' cannot edit them.
    ''' </summary>
    Friend WithEvents Textfeld_Quelle As System.Windows.Forms.Label
    Friend WithEvents Textfeld_Bemerkung As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Textfeld_Ausfuehrungsart As System.Windows.Forms.Label
    Friend WithEvents Textfeld_Referenzwert As System.Windows.Forms.Label
    Friend WithEvents Textfeld_Kategorie As System.Windows.Forms.Label
    Friend WithEvents Textfeld_Bezeichnung As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Textfeld_Abschnitt As System.Windows.Forms.Label

    ''' <summary>
    ''' XML_Nr is a Single, which holds about seven significant digits, so whole numbers stay exact
    ''' only up to 16777216; for example, 16777217 is stored as 16777216.
    ''' </summary>
    Dim XML_Nr As Single
    ''' <summary>
    ''' Class-level Dim fields are Private, and the String fields start as Nothing until something
    ''' assigns them.
    ''' </summary>
    Dim XML_Typ As String
    Dim XML_Wert As String

    ''' <summary>
    ''' Anzahl_Waermebruecken starts at 0 until something assigns it.
    ''' </summary>
    Dim Anzahl_Waermebruecken As Integer

    Dim VB_Verzeichnis_WB As String
    Dim VB_WB_Nr As String

    Dim VB_Nr As String
    'Variable für das Navigationsfenster

End Class
End Namespace
'Ende der Klasse
