' Fills the Phi grid from BauteilDaten.dat in VB_Verzeichnis, one row per combination of four
' counts, and lets the user choose a save folder that is handed to Daten_Speichern. Phi_Laden
' reads every value under the "Phi" section with keys built from the row ID; the save handler
' wraps dialog and save in one error box.
Imports System.IO

Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Folder whose BauteilDaten.dat Phi_Laden reads; it must hold that folder before loading runs.
    ''' </summary>
    Private VB_Verzeichnis As String

    Friend WithEvents Text_Anzahl_V1 As NumericUpDown
    Friend WithEvents Text_Anzahl_V2 As NumericUpDown
    Friend WithEvents Text_Anzahl_V3 As NumericUpDown

    Private Sub Button_Phi_laden_Click(sender As Object, e As EventArgs) Handles Button_Phi_laden.Click
        Phi_Laden()
    End Sub

    Public Sub Phi_Laden()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim v As Integer
        Dim ID As String
        Dim Wert As Single
        Dim Art As Integer
        Dim Text1 As String
        Dim Text2 As String
        Dim Text3 As String
        Dim Text4 As String

        Dim ini As New Modul_INI(VB_Verzeichnis & "\BauteilDaten.dat")         ' ini-Datei benutzen

        Dim gc As DevComponents.DotNetBar.SuperGrid.GridPanel = SuperGridControl.PrimaryGrid
        ' Clearing first makes each load replace the rows instead of appending to them.
        SuperGridControl.PrimaryGrid.Rows.Clear()
        ' x is innermost, so the first count varies fastest: with counts 2,2,1,1 the IDs run
        ' 1-1-1-1, 2-1-1-1, 1-2-1-1, 2-2-1-1; a count of 0 yields no rows.
        For v = 1 To CInt(Text_Anzahl_V4.Text)
            For z = 1 To CInt(Text_Anzahl_V3.Text)
                For y = 1 To CInt(Text_Anzahl_V2.Text)
                    For x = 1 To CInt(Text_Anzahl_V1.Text)
                        ID = x & "-" & y & "-" & z & "-" & v
                        ' Stored numbers are divided by 1000, so 2500 shows as 2.5; a missing key
                        ' gives 0.
                        Wert = CDbl(ini.ReadSingle("Phi", "Wert-Variable-" & ID, CStr(0))) / 1000
                        Art = ini.ReadInteger("Phi", "Art-" & ID, 0)
                        Text1 = ini.ReadString("Phi", "Text1-" & ID, "")
                        Text2 = ini.ReadString("Phi", "Text2-" & ID, "")
                        Text3 = ini.ReadString("Phi", "Text3-" & ID, "")
                        Text4 = ini.ReadString("Phi", "Text4-" & ID, "")


                        ' Cells go in order ID, Wert, Art, Text1 to Text4, matching the grid's
                        ' columns.
                        Dim row1 As New DevComponents.DotNetBar.SuperGrid.GridRow(ID, Wert, Art, Text1, Text2, Text3, Text4)
                        gc.Rows.Add(row1)
                    Next
                Next
            Next
        Next

    End Sub

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Try
            Dim Datei As New SaveFileDialog
            Datei.AddExtension = True
            Datei.CheckPathExists = True
            Datei.CreatePrompt = False
            Datei.OverwritePrompt = True
            Datei.ValidateNames = True
            Datei.ShowHelp = False
            Datei.DefaultExt = "dat"
            Datei.FileName = "BauteilDaten.dat"
            Datei.Filter = "WBK Datei|*.dat"
            Datei.Title = MySprache(My.Settings.Beschriftung_Datei_speichern)
            Datei.FilterIndex = 1
            If Datei.ShowDialog = Windows.Forms.DialogResult.OK Then    'Wenn OK gedrückt wurde
                ' Only the chosen folder is passed on; a file name the user types is not.
                Daten_Speichern(Path.GetDirectoryName(Datei.FileName))
            End If
        Catch ex As Exception
            ' The message joins the localized texts with error number, description and stack
            ' trace.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

End Class
End Namespace
