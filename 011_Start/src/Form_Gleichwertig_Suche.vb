' Declares the designer-maintained half of a Windows Forms dialog: a disposal override, the
' controls the designer creates, and a few private fields for the form's own state. Every control
' is declared WithEvents, so handlers can attach to it with Handles clauses. The Textfeld_ fields
' are Labels rather than text boxes, so the user can read their text but not edit it.
Imports System.Xml
Imports Start.modProjektbaum
Imports Start.modZeichnungstool
Imports Start.modWaermebruecken
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Text

Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Gleichwertig_Suche
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container can be Nothing, so it is checked before use. It is released
            ' only when disposing is True, which is the case for calls through Dispose and not for
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call sits in Finally so the Form still releases its handle and child
            ' controls if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageListExplorer As System.Windows.Forms.ImageList
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label_Kategorie As Label
    Friend WithEvents Label_Kategorie_B As Label
    Friend WithEvents Label_Kategorie_A As Label
    ''' <summary>
    ''' Each NodeConnector and ElementStyle pair belongs to DotNetBar AdvTree styling: connectors
    ''' draw the lines between tree nodes, and element styles set how nodes look.
    ''' </summary>
    Friend WithEvents NodeConnector5 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle9 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle10 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents NodeConnector4 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle7 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle8 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents NodeConnector3 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle5 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle6 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents NodeConnector2 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle3 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle4 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents Textfeld_Bezeichnung As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button_OK As Button
    Friend WithEvents Button_Abbrechen As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents Textfeld_Quelle As Label
    Friend WithEvents Textfeld_Bemerkung As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Textfeld_Ausfuehrungsart As Label
    Friend WithEvents Textfeld_Referenzwert As Label
    Friend WithEvents Textfeld_Kategorie As Label

    'XML / Eigenschaftsdialog
    Private XML_Nr As Single
    ''' <summary>
    ''' XML_Nr above is a Single, so it keeps fractions but loses exactness for whole numbers above
    ''' 16,777,216 (2^24). XML_Typ and XML_Wert hold their values as plain strings.
    ''' </summary>
    Private XML_Typ As String
    Private XML_Wert As String

    Private Anzahl_Waermebruecken As Integer                    'Anzahl der Wärmebrücken
    Private VB_Verzeichnis_WB As String                         'Verzeichnis für die Wärmebrückenkonstruktionen

End Class
End Namespace
