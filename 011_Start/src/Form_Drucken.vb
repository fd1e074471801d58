' Declares the designer-side half of the print form Form_Drucken: the controls and components it
' holds, their disposal, and a few fields of print state. The WithEvents fields cover a split
' container, a menu strip of template and export items, a style combo box, a refresh button, a
' selection list view, a List & Label preview control and report engine, three timers, and a
' progress indicator with a panel and text box. Dispose releases the designer's component
' container before the base form. The fields at the end hold a list of Class_Druck entries, two
' counters and a Boolean flag, which the rest of the partial class can share.
Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's Dispose still runs if disposing the component
        ' container throws, so the form's own handles and child controls are released either way.
        Try
            ' Managed components are released only when disposing is True, meaning an explicit
            ' Dispose call. The null check covers a designer that created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control below is declared WithEvents, so its events can be bound with Handles clauses
    ''' on methods elsewhere in the partial class.
    ''' </summary>
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents Obermenu_Vorlage As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Kopf_Fusszeile As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Kopf_Fusszeile_0 As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Kopf_Fusszeile_1 As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Kopf_Fusszeile_2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents Menu_Vorlage_Deckblatt As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Inhaltsverzeichnis As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Vorbemerkung As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Projektdaten As ToolStripMenuItem
    Friend WithEvents Obermenu_Export As ToolStripMenuItem
    Friend WithEvents Menu_Export_Deckblatt As ToolStripMenuItem
    Friend WithEvents Menu_Export_Vorbemerkung As ToolStripMenuItem
    Friend WithEvents Menu_Export_Projektdaten As ToolStripMenuItem
    Friend WithEvents Auswahl_Style As ComboBox
    Friend WithEvents Button_Aktualisieren As Button
    Friend WithEvents ListView_Auswahl As ListView
    ''' <summary>
    ''' PreviewControl is the List &amp; Label preview surface, and ListLabel (declared further
    ''' down) is the List &amp; Label reporting component of the same library.
    ''' </summary>
    Friend WithEvents PreviewControl As combit.Reporting.ListLabelPreviewControl
    ''' <summary>
    ''' Three separate Timer components are declared, so each can run on its own interval and have
    ''' its own Tick handler.
    ''' </summary>
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Timer3 As Timer
    Friend WithEvents Circular_Druckvorgang As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents ListLabel As combit.Reporting.ListLabel
    Friend WithEvents Menu_Vorlage_Uebersicht_Psi As ToolStripMenuItem
    Friend WithEvents Menu_Export_Uebersicht_Psi As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_Psi As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Uebersicht_f As ToolStripMenuItem
    Friend WithEvents Menu_Export_Uebersicht_f As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_f As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_L2D As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Normen As ToolStripMenuItem
    Friend WithEvents Panel_Druckvorgang As Panel
    Friend WithEvents Text_Druckvorgang As TextBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ImageList2 As ImageList
    Friend WithEvents Menu_Vorlage_Berechnungen As ToolStripMenuItem
    Friend WithEvents Menu_Export_Berechnungen As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PDF As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Bericht As ToolStripMenuItem
    Friend WithEvents Menu_Export_Bericht As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Deckblatt_Bericht As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_Katalog As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_Psi_Varianten As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Uebersicht_GWN_Anh_A As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_Uebersicht_GWN_Anh_C As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_GWN_Anh_A As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_GWN_Anh_C As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_Psi_2 As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_Psi_3 As ToolStripMenuItem
    Friend WithEvents Menue_KFW_Formblatt_A As ToolStripMenuItem
    Friend WithEvents Menue_KFW_Formblatt_B As ToolStripMenuItem
    Friend WithEvents Menue_KFW_Formblatt_C As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_f_2 As ToolStripMenuItem
    Friend WithEvents Menu_Vorlage_PsiTherm_f_3 As ToolStripMenuItem


    ' --------------------------------------------------------------------------------------------
    ' Eigenschaften
    ' --------------------------------------------------------------------------------------------

    ' Druckvorlagen --------------------------------------------------------------------------------
    ''' <summary>
    ''' The list is Nothing until it is created with New.
    ''' </summary>
    Private Druck_Vorlage_List As List(Of Class_Druck)
    ''' <summary>
    ''' Both counters start at 0 as Integer fields and keep that value until code in the class
    ''' assigns them.
    ''' </summary>
    Private Anzahl_Seiten As Integer
    Private Anzahl_Druckvorlagen As Integer
    ''' <summary>
    ''' Design starts as False by Visual Basic default and stays so until set.
    ''' </summary>
    Private Design As Boolean

End Class

End Namespace
