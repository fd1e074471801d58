' Lets the user choose one existing .DAT file through an open-file dialog and passes its full path
' to Daten_Laden. The handler reports any exception in a message box instead of letting it escape.
' The controls are declared WithEvents so event handlers can attach to them through Handles
' clauses. These cover numeric layer inputs, two groups of eight check boxes each with RSI and RSE
' fields, a seven-column SuperGrid, and several buttons.
Imports System.IO
Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    Friend WithEvents Text_Lambda_V4_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V4_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V4_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Text_Bezeichnung_V4_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Text_Nummer_V4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Text_Anzahl_V4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The eight Bauteil check boxes and the RSI/RSE fields below them come in two parallel sets,
    ''' the UWert_1 set after TabPage10 and the UWert_2 set after TabPage11, so a change to one set
    ''' usually needs the same change in the other.
    ''' </summary>
    Friend WithEvents Check_UWert_1_Bauteil_8 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_7 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_6 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_5 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_4 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_1_Bauteil_1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Text_UWert_1_RSE As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents Text_UWert_1_RSI As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents Check_UWert_2_Bauteil_8 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_7 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_6 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_5 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_4 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UWert_2_Bauteil_1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents Text_UWert_2_RSE As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Text_UWert_2_RSI As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' A DevComponents DotNetBar SuperGrid whose seven column fields are declared separately so
    ''' code can reach each column by name.
    ''' </summary>
    Friend WithEvents SuperGridControl As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn4 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn5 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn6 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn7 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Text_Phi_Korrektur As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Text_Phi_Normvorgabe As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_Phi_laden As System.Windows.Forms.Button
    Friend WithEvents Button_Einfuegen_hinter_Nummer As System.Windows.Forms.Button
    Friend WithEvents Text_Einfuegen_hinter_Nummer_V1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_Monolitisch As System.Windows.Forms.Button

    ''' <summary>
    ''' If the user cancels the dialog, nothing is loaded and the form keeps its current data.
    ''' </summary>
    Private Sub Button_Laden_Click(sender As Object, e As EventArgs) Handles Button_Laden.Click
        Try
            Dim Dialog_Laden As New OpenFileDialog

            'Einstellung vom Dialog '----------------------------------------------------------------------------------------------------
            Dialog_Laden.CheckFileExists = True
            ' With both checks on, the dialog itself refuses a nonexistent file or folder before
            ' it can return OK.
            Dialog_Laden.CheckPathExists = True
            ' When a shortcut is chosen, FileName holds the path of the shortcut's target rather
            ' than the link file.
            Dialog_Laden.DereferenceLinks = True
            ' With single selection, FileName holds exactly one path.
            Dialog_Laden.Multiselect = False
            ' Restores the process's current directory after the dialog closes, so relative paths
            ' used elsewhere keep their meaning.
            Dialog_Laden.RestoreDirectory = True
            Dialog_Laden.ShowHelp = False
            Dialog_Laden.ShowReadOnly = False
            Dialog_Laden.ReadOnlyChecked = False
            Dialog_Laden.ValidateNames = True
            ' If the user types a name without an extension, the dialog appends this default
            ' extension.
            Dialog_Laden.DefaultExt = VB_Version.Dateiendung
            Dialog_Laden.Filter = "WBK Datei|*.DAT"
            ' The title, like every text shown in this handler, is looked up through MySprache
            ' from a settings key.
            Dialog_Laden.Title = MySprache(My.Settings.Meldung_Datei_auswaehlen)

            If Dialog_Laden.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Checks again because the file could be removed between closing the dialog and
                ' this line; in that case nothing happens and no message appears.
                If File.Exists(Dialog_Laden.FileName) Then
                    Daten_Laden(Dialog_Laden.FileName)
                End If
            End If
        Catch ex As Exception
            ' Err.Number and Err.Description are filled from the caught exception. The exception
            ' is swallowed after the message, so the form stays open and usable.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & CStr(Err.Number) & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

End Class
End Namespace
