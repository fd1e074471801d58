' Declares the controls of a Windows Forms dialog that are built in the designer-generated part of
' this partial class, plus three private fields that are not controls. Every control field is
' Friend WithEvents, so event handlers elsewhere in the class can bind to them through Handles
' clauses. The layout combines standard Windows Forms controls with Infragistics group boxes and
' an Infragistics tab control with several page controls. Four list views each have their own menu
' strip with items named Neu, Bearbeiten, Loeschen, Hochschieben and Runterschieben.
Imports Infragistics.Win

Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new instance to one moves any Handles-bound
    ''' handlers to the new instance and unhooks them from the old one.
    ''' </summary>
    Friend WithEvents Text_Bezeichnung As TextBox
    Friend WithEvents Label_Name As Label
    Friend WithEvents Button_Speichern As Button

    Friend WithEvents Group_Allgemein As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' ListView_UWert goes with MenuStrip1 and the five Menu_UWert items below it. The same
    ''' grouping of list view, menu strip and five items is repeated for Material, Randbedingungen
    ''' and Randbedingungen2.
    ''' </summary>
    Friend WithEvents ListView_UWert As ListView
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents Menu_UWert_Neu As ToolStripMenuItem
    Friend WithEvents Menu_UWert_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_UWert_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_UWert_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_UWert_Runterschieben As ToolStripMenuItem
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Combo_Berechnungsart As ComboBox
    Friend WithEvents Label_Berechnungsart As Label
    ''' <summary>
    ''' The field is named TabControl, so inside this class that bare name resolves to this field,
    ''' not to the Windows Forms TabControl type. Any use of that type here must therefore be fully
    ''' qualified.
    ''' </summary>
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    ''' <summary>
    ''' In an UltraTabControl, controls placed on the shared controls page are shown on every tab,
    ''' unlike controls on the individual UltraTabPageControl fields.
    ''' </summary>
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_UWert As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Label_Bemerkung As Label
    ''' <summary>
    ''' Text_Bemerkung_1 is declared here, while Text_Bemerkung_2 to Text_Bemerkung_4 are declared
    ''' further down as separate fields, not as an array.
    ''' </summary>
    Friend WithEvents Text_Bemerkung_1 As TextBox
    Friend WithEvents Label_Positionsbezeichnung As Label
    Friend WithEvents Text_Positionsbezeichnung As TextBox
    Friend WithEvents Label_Position As Label
    Friend WithEvents Text_Position As TextBox
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Text_Bemerkung_4 As TextBox
    Friend WithEvents Text_Bemerkung_3 As TextBox
    Friend WithEvents Text_Bemerkung_2 As TextBox
    Friend WithEvents Group_Material As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents ListView_Material As ListView
    Friend WithEvents MenuStrip2 As MenuStrip
    Friend WithEvents Menu_Material_Neu As ToolStripMenuItem
    Friend WithEvents Menu_Material_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Material_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_Material_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_Material_Runterschieben As ToolStripMenuItem
    Friend WithEvents Group_Randbedingungen As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents ListView_Randbedingungen As ListView
    Friend WithEvents MenuStrip3 As MenuStrip
    Friend WithEvents Menu_Randbedingungen_Neu As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen_Runterschieben As ToolStripMenuItem
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Psi_1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Group_Psi_2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Group_f_RSI_Berechnung As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Einheit_Laenge As Label
    Friend WithEvents Label_Laenge As Label
    ''' <summary>
    ''' Despite the Text_ prefix, this is a NumericUpDown, so its number comes from the Decimal
    ''' Value property and is clamped to the control's Minimum and Maximum.
    ''' </summary>
    Friend WithEvents Text_Laenge As NumericUpDown
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' This second Randbedingungen list view has its own menu strip, MenuStrip7, and its own set of
    ''' item fields, separate from ListView_Randbedingungen.
    ''' </summary>
    Friend WithEvents ListView_Randbedingungen2 As ListView
    Friend WithEvents MenuStrip7 As MenuStrip
    Friend WithEvents Menu_Randbedingungen2_Neu As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen2_Bearbeiten As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen2_Loeschen As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen2_Hochschieben As ToolStripMenuItem
    Friend WithEvents Menu_Randbedingungen2_Runterschieben As ToolStripMenuItem
    Friend WithEvents Group_Kategorie As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_Abschnitt_Beiblatt_2_Nummer As TextBox
    Friend WithEvents Combo_Abschnitt_Beiblatt_2 As ComboBox
    Friend WithEvents Label_Kategorie As Label
    Friend WithEvents Text_Abschnitt_Beiblatt_2_Text As TextBox
    Friend WithEvents UltraTabPageControl12 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Group_Datei As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents Text_Datei_Datum As TextBox
    Friend WithEvents Label_Datei_Datum As Label
    Friend WithEvents Label_Datei_Name As Label
    Friend WithEvents Text_Datei_Name As TextBox
    Friend WithEvents Button_Neu_Laden As Button
    Friend WithEvents Label_Lage As Label
    Friend WithEvents Text_Lage As TextBox
    Friend WithEvents Label_Kennung As Label
    Friend WithEvents Text_Kennung As TextBox
    Friend WithEvents Label_Quelle As Label
    Friend WithEvents Combo_Quelle As ComboBox
    Friend WithEvents Text_Datei_Status As TextBox
    Friend WithEvents Hinweistext_Datei_Status As TextBox

    ''' <summary>
    ''' Form_Guid and Form_Guid_Nr are ordinary private fields, not WithEvents, so they hold
    ''' per-instance state and raise no events.
    ''' </summary>
    Private Form_Guid As String
    Private Form_Guid_Nr As Integer
    ''' <summary>
    ''' p is not declared WithEvents, so events of this Process, such as Exited, cannot be bound
    ''' with Handles and need AddHandler instead.
    ''' </summary>
    Private p As Process

End Class

End Namespace
