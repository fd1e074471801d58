' Switches the layout of Form_Waermebruecke_Detail to match the mode chosen in
' Combo_Berechnungsart, and handles the length and formula fields. The mode is read from the
' combo's item data. Each mode shows or hides a fixed set of tabs, sets the group widths and sets
' the visibility of the label and input controls. In three modes it also enables up to three
' variant switches according to VB_Randbedingungen. A PDF named after Form_Guid can be opened from
' the temp folder. Leaving Text_Formel evaluates the formula: bracketed names are replaced with
' results from VB_Berechnungen, and Formel_Berechnen then fills Text_Laenge.
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The case is chosen by the item data stored with the selected entry, not by its position, so
    ''' reordering the combo entries does not change which layout a value produces. Each case
    ''' assigns its own list of controls, and any control a case leaves out keeps the state set by
    ''' the previous mode.
    ''' </summary>
    Private Sub Combo_Berechnungsart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Berechnungsart.SelectedIndexChanged
        Try
            ' A value outside 0 to 7 matches no case, so the form keeps its current layout. An
            ' exception from reading the item data ends in the Catch below.
            Select Case GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                ' Case 0 shows the Psi-1 tab and all calculation tabs. The length group and
                ' formula fields are visible and the manual psi fields are hidden.
                Case 0 'Berechnung
                    TabControl.Tabs("Psi-1").Visible = True
                    TabControl.Tabs("Psi-2").Visible = False
                    TabControl.Tabs("fRSI").Visible = False
                    TabControl.Tabs("uwert").Visible = True
                    TabControl.Tabs("material").Visible = True
                    TabControl.Tabs("module").Visible = True
                    TabControl.Tabs("CalcTable").Visible = True
                    TabControl.Tabs("randbedingungen").Visible = True
                    TabControl.Tabs("randbedingungen2").Visible = True
                    TabControl.Tabs("datei").Visible = True
                    ' Cases 0 to 2 use a width of 825 and keep the four picture boxes visible.
                    ' Cases 3 to 5 hide those boxes and use 962.
                    Group_Allgemein.Width = 825
                    Group_Kategorie.Width = 825
                    Group_Bauteillaenge.Width = 825
                    ' Each switch from 2 to 4 is enabled only when Varianten_Anzahl is at least
                    ' its number. For example, a count of 3 enables switches 2 and 3 and disables
                    ' switch 4. A switch that gets disabled is also set to False, so it cannot
                    ' stay on while the user can't reach it.
                    If VB_Randbedingungen.Varianten_Aktiv Then 'Variante sichtbar machen
                        TabControl.Tabs("varianten").Visible = True
                        If VB_Randbedingungen.Varianten_Anzahl >= 2 Then
                            Label_Varianten_2.Enabled = True
                            Switch_Variante_2.Enabled = True
                        Else
                            Label_Varianten_2.Enabled = False
                            Switch_Variante_2.Enabled = False
                            Switch_Variante_2.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 3 Then
                            Label_Varianten_3.Enabled = True
                            Switch_Variante_3.Enabled = True
                        Else
                            Label_Varianten_3.Enabled = False
                            Switch_Variante_3.Enabled = False
                            Switch_Variante_3.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 4 Then
                            Label_Varianten_4.Enabled = True
                            Switch_Variante_4.Enabled = True
                        Else
                            Label_Varianten_4.Enabled = False
                            Switch_Variante_4.Enabled = False
                            Switch_Variante_4.Value = False
                        End If
                    Else
                        ' With variants inactive the tab is hidden, but the switches keep their
                        ' previous Enabled and Value states.
                        TabControl.Tabs("varianten").Visible = False
                    End If
                    Group_Kategorie.Visible = True
                    Group_Bauteillaenge.Visible = True
                    Label_Laenge.Visible = True
                    Einheit_Laenge.Visible = True
                    UltraPictureBox1.Visible = True
                    UltraPictureBox2.Visible = True
                    UltraPictureBox3.Visible = True
                    UltraPictureBox4.Visible = True
                    Label_Kennung.Visible = True
                    Text_Kennung.Visible = True
                    Label_Lage.Visible = True
                    Text_Lage.Visible = True
                    Label_Quelle.Visible = True
                    Combo_Quelle.Visible = True
                    Label_Psi_Manuell.Visible = False
                    Text_Psi_Manuell.Visible = False
                    Einheit_Psi_Manuell.Visible = False
                    Text_Laenge.Visible = True
                    Label_Formel.Visible = True
                    Text_Formel.Visible = True
                    Text_Formel_Werte.Visible = True
                    PDFSymbol.Visible = False
                ' Case 1 is case 0 with the Psi-2 tab in place of Psi-1. The length group, length
                ' fields and formula fields are hidden, so no length is entered in this mode.
                Case 1 'Berechnung 2-dim.
                    TabControl.Tabs("Psi-1").Visible = False
                    TabControl.Tabs("Psi-2").Visible = True
                    TabControl.Tabs("fRSI").Visible = False
                    TabControl.Tabs("uwert").Visible = True
                    TabControl.Tabs("material").Visible = True
                    TabControl.Tabs("module").Visible = True
                    TabControl.Tabs("CalcTable").Visible = True
                    TabControl.Tabs("randbedingungen").Visible = True
                    TabControl.Tabs("randbedingungen2").Visible = True
                    TabControl.Tabs("datei").Visible = True
                    Group_Allgemein.Width = 825
                    Group_Kategorie.Width = 825
                    Group_Bauteillaenge.Width = 825
                    ' This is the same variant rule as in case 0; a change to the count limits has
                    ' to be made in all three copies, in cases 0, 1 and 3.
                    If VB_Randbedingungen.Varianten_Aktiv Then 'Variante sichtbar machen
                        TabControl.Tabs("varianten").Visible = True
                        If VB_Randbedingungen.Varianten_Anzahl >= 2 Then
                            Label_Varianten_2.Enabled = True
                            Switch_Variante_2.Enabled = True
                        Else
                            Label_Varianten_2.Enabled = False
                            Switch_Variante_2.Enabled = False
                            Switch_Variante_2.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 3 Then
                            Label_Varianten_3.Enabled = True
                            Switch_Variante_3.Enabled = True
                        Else
                            Label_Varianten_3.Enabled = False
                            Switch_Variante_3.Enabled = False
                            Switch_Variante_3.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 4 Then
                            Label_Varianten_4.Enabled = True
                            Switch_Variante_4.Enabled = True
                        Else
                            Label_Varianten_4.Enabled = False
                            Switch_Variante_4.Enabled = False
                            Switch_Variante_4.Value = False
                        End If
                    Else
                        TabControl.Tabs("varianten").Visible = False
                    End If
                    Group_Kategorie.Visible = True
                    UltraPictureBox1.Visible = True
                    UltraPictureBox2.Visible = True
                    UltraPictureBox3.Visible = True
                    UltraPictureBox4.Visible = True
                    Label_Kennung.Visible = True
                    Text_Kennung.Visible = True
                    Label_Lage.Visible = True
                    Text_Lage.Visible = True
                    Label_Quelle.Visible = True
                    Combo_Quelle.Visible = True
                    Group_Bauteillaenge.Visible = False
                    Label_Psi_Manuell.Visible = False
                    Text_Psi_Manuell.Visible = False
                    Einheit_Psi_Manuell.Visible = False
                    Text_Laenge.Visible = False
                    Label_Formel.Visible = False
                    Text_Formel.Visible = False
                    Text_Formel_Werte.Visible = False
                    Label_Laenge.Visible = False
                    Einheit_Laenge.Visible = False
                    PDFSymbol.Visible = False

                ' Case 2 shows only the fRSI, material, boundary-condition and file tabs. The
                ' variant tab is hidden whatever Varianten_Aktiv says, and the switches are left
                ' as they were.
                Case 2 'Oberflächentemperaturfaktor
                    TabControl.Tabs("Psi-1").Visible = False
                    TabControl.Tabs("Psi-2").Visible = False
                    TabControl.Tabs("fRSI").Visible = True
                    TabControl.Tabs("uwert").Visible = False
                    TabControl.Tabs("material").Visible = True
                    TabControl.Tabs("module").Visible = False
                    TabControl.Tabs("CalcTable").Visible = False
                    TabControl.Tabs("randbedingungen").Visible = True
                    TabControl.Tabs("randbedingungen2").Visible = True
                    TabControl.Tabs("varianten").Visible = False
                    TabControl.Tabs("datei").Visible = True
                    Group_Allgemein.Width = 825
                    Group_Kategorie.Width = 825
                    ' This case never sets Label_Laenge or Einheit_Laenge, so they stay visible
                    ' after case 0 and stay hidden after case 1.
                    Group_Bauteillaenge.Width = 825

                    Group_Kategorie.Visible = True
                    Group_Bauteillaenge.Visible = False
                    UltraPictureBox1.Visible = True
                    UltraPictureBox2.Visible = True
                    UltraPictureBox3.Visible = True
                    UltraPictureBox4.Visible = True
                    Label_Kennung.Visible = True
                    Text_Kennung.Visible = True
                    Label_Lage.Visible = True
                    Text_Lage.Visible = True
                    Label_Quelle.Visible = True
                    Combo_Quelle.Visible = True
                    Label_Psi_Manuell.Visible = False
                    Text_Psi_Manuell.Visible = False
                    Einheit_Psi_Manuell.Visible = False
                    Text_Laenge.Visible = False
                    Label_Formel.Visible = False
                    Text_Formel.Visible = False
                    Text_Formel_Werte.Visible = False
                    PDFSymbol.Visible = False


                ' Case 3 hides every tab except possibly the variant tab. It is the only mode that
                ' shows the manual psi input together with the length and formula fields.
                Case 3 'Sonderfall
                    TabControl.Tabs("Psi-1").Visible = False
                    TabControl.Tabs("Psi-2").Visible = False
                    TabControl.Tabs("fRSI").Visible = False
                    TabControl.Tabs("uwert").Visible = False
                    TabControl.Tabs("material").Visible = False
                    TabControl.Tabs("module").Visible = False
                    TabControl.Tabs("CalcTable").Visible = False
                    TabControl.Tabs("randbedingungen").Visible = False
                    TabControl.Tabs("randbedingungen2").Visible = False
                    TabControl.Tabs("datei").Visible = False
                    ' This block is the same variant enabling as in cases 0 and 1. It runs even
                    ' though all other tabs are hidden here.
                    If VB_Randbedingungen.Varianten_Aktiv Then 'Variante sichtbar machen
                        TabControl.Tabs("varianten").Visible = True
                        If VB_Randbedingungen.Varianten_Anzahl >= 2 Then
                            Label_Varianten_2.Enabled = True
                            Switch_Variante_2.Enabled = True
                        Else
                            Label_Varianten_2.Enabled = False
                            Switch_Variante_2.Enabled = False
                            Switch_Variante_2.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 3 Then
                            Label_Varianten_3.Enabled = True
                            Switch_Variante_3.Enabled = True
                        Else
                            Label_Varianten_3.Enabled = False
                            Switch_Variante_3.Enabled = False
                            Switch_Variante_3.Value = False
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 4 Then
                            Label_Varianten_4.Enabled = True
                            Switch_Variante_4.Enabled = True
                        Else
                            Label_Varianten_4.Enabled = False
                            Switch_Variante_4.Enabled = False
                            Switch_Variante_4.Value = False
                        End If
                    Else
                        TabControl.Tabs("varianten").Visible = False
                    End If
                    UltraPictureBox1.Visible = False
                    UltraPictureBox2.Visible = False
                    UltraPictureBox3.Visible = False
                    UltraPictureBox4.Visible = False
                    ' The picture boxes are hidden above, and the groups are widened to 962 for
                    ' this mode.
                    Group_Allgemein.Width = 962
                    Group_Kategorie.Width = 962
                    Group_Bauteillaenge.Width = 962
                    Group_Kategorie.Visible = True
                    Group_Bauteillaenge.Visible = True
                    Label_Laenge.Visible = True
                    Einheit_Laenge.Visible = True
                    Label_Kennung.Visible = True
                    Text_Kennung.Visible = True
                    Label_Lage.Visible = True
                    Text_Lage.Visible = True
                    Label_Quelle.Visible = True
                    Combo_Quelle.Visible = True
                    Label_Psi_Manuell.Visible = True
                    Text_Psi_Manuell.Visible = True
                    Einheit_Psi_Manuell.Visible = True
                    Text_Laenge.Visible = True
                    Label_Formel.Visible = True
                    Text_Formel.Visible = True
                    Text_Formel_Werte.Visible = True
                    PDFSymbol.Visible = False

                ' Case 4 hides all tabs, the category and length groups, and the identification,
                ' position and source fields. It also hides the PDF symbol.
                Case 4 'Sonderfall2
                    TabControl.Tabs("Psi-1").Visible = False
                    TabControl.Tabs("Psi-2").Visible = False
                    TabControl.Tabs("fRSI").Visible = False
                    TabControl.Tabs("uwert").Visible = False
                    TabControl.Tabs("material").Visible = False
                    TabControl.Tabs("module").Visible = False
                    TabControl.Tabs("CalcTable").Visible = False
                    TabControl.Tabs("randbedingungen").Visible = False
                    TabControl.Tabs("randbedingungen2").Visible = False
                    TabControl.Tabs("varianten").Visible = False
                    TabControl.Tabs("datei").Visible = False
                    Group_Allgemein.Width = 962
                    Group_Kategorie.Width = 962
                    Group_Bauteillaenge.Width = 962
                    UltraPictureBox1.Visible = False
                    UltraPictureBox2.Visible = False
                    UltraPictureBox3.Visible = False
                    UltraPictureBox4.Visible = False
                    Label_Kennung.Visible = False
                    Text_Kennung.Visible = False
                    Label_Lage.Visible = False
                    Text_Lage.Visible = False
                    Label_Quelle.Visible = False
                    Combo_Quelle.Visible = False
                    Group_Kategorie.Visible = False
                    Group_Bauteillaenge.Visible = False
                    Label_Psi_Manuell.Visible = False
                    Text_Psi_Manuell.Visible = False
                    Einheit_Psi_Manuell.Visible = False
                    Text_Laenge.Visible = False
                    Label_Formel.Visible = False
                    Text_Formel.Visible = False
                    Text_Formel_Werte.Visible = False
                    PDFSymbol.Visible = False

                ' Case 5 matches case 4 except that PDFSymbol is shown. It is the only case that
                ' makes PDFSymbol_Click reachable from this method.
                Case 5 'Sonderfall2
                    TabControl.Tabs("Psi-1").Visible = False
                    TabControl.Tabs("Psi-2").Visible = False
                    TabControl.Tabs("fRSI").Visible = False
                    TabControl.Tabs("uwert").Visible = False
                    TabControl.Tabs("material").Visible = False
                    TabControl.Tabs("module").Visible = False
                    TabControl.Tabs("CalcTable").Visible = False
                    TabControl.Tabs("randbedingungen").Visible = False
                    TabControl.Tabs("randbedingungen2").Visible = False
                    TabControl.Tabs("varianten").Visible = False
                    TabControl.Tabs("datei").Visible = False
                    Group_Allgemein.Width = 962
                    Group_Kategorie.Width = 962
                    Group_Bauteillaenge.Width = 962
                    UltraPictureBox1.Visible = False
                    UltraPictureBox2.Visible = False
                    UltraPictureBox3.Visible = False
                    UltraPictureBox4.Visible = False
                    Label_Kennung.Visible = False
                    Text_Kennung.Visible = False
                    Label_Lage.Visible = False
                    Text_Lage.Visible = False
                    Label_Quelle.Visible = False
                    Combo_Quelle.Visible = False
                    Group_Kategorie.Visible = False
                    Group_Bauteillaenge.Visible = False
                    Label_Psi_Manuell.Visible = False
                    Text_Psi_Manuell.Visible = False
                    Einheit_Psi_Manuell.Visible = False
                    Text_Laenge.Visible = False
                    Label_Formel.Visible = False
                    Text_Formel.Visible = False
                    Text_Formel_Werte.Visible = False
                    PDFSymbol.Visible = True
                ' Cases 6 and 7 only show a message. The layout of the previously chosen mode
                ' stays in place.
                Case 6 'Typ Katalog ist hier nicht richtig
                    MsgBox("Typ Katalog ist hier nicht richtig")
                Case 7
                    MsgBox("Typ Foto gibt es noch nicht")
            End Select
        Catch ex As Exception
            ' An exception stops the remaining assignments of the current case, so the form can be
            ' left half switched between two layouts.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Click and double-click both open the same file. With TempPfad T and Form_Guid G, the path is
    ''' T\G_PDF.PDF, so each form instance looks for its own file.
    ''' </summary>
    Private Sub PDFSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PDFSymbol.Click, PDFSymbol.DoubleClick
        ' The cursor reset at the end sits outside the Try, so the wait cursor is cleared both
        ' after the viewer closes and after an error.
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim filename As String = VB_Version.TempPfad & "\" & Form_Guid & "_PDF" & ".PDF"
            If File.Exists(filename) Then
                ' ShowDialog blocks until the viewer closes, and Using then disposes the viewer
                ' form.
                Using form As New Form_PDF(filename)
                    form.ShowDialog()
                End Using
            Else
                MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
            End If

        Catch ex As Exception
            ' Any exception, including one raised inside the viewer, shows the same not-found
            ' message as a missing file.
            MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only Text_Laenge is wired to this handler. It selects the whole text on entry, so typing
    ''' replaces the value instead of appending to it.
    ''' </summary>
    Private Sub Text_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Text_Laenge.GotFocus
        Try
            Text_Markieren(sender)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Select and Text are called late-bound on sender, which compiles only with Option Strict off.
    ''' A sender without Select(start, length) or Text fails at run time, and the Catch reports it.
    ''' </summary>
    Private Sub Text_Markieren(ByVal sender As Object)
        Try
            With sender
                ' Selecting from 0 with the full length marks all characters. With empty text, the
                ' length is 0 and nothing is selected.
                .Select(0, .Text.Length)
            End With

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the field with non-numeric text resets it to 0 and selects the control again. For
    ''' example, "abc" becomes "0", and an empty field also becomes "0" because IsNumeric("") is
    ''' False.
    ''' </summary>
    Private Sub Text_Laenge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text_Laenge.LostFocus
        Try
            If Not IsNumeric(sender.Text) Then
                ' The integer 0 is converted to the text "0" by the late-bound assignment.
                sender.text = 0
                sender.select()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The formula is evaluated every time Text_Formel loses focus, so Text_Formel_Werte and
    ''' Text_Laenge always reflect the last edited formula.
    ''' </summary>
    Private Sub Text_Formel_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Text_Formel.LostFocus
        Text_Formel_Berechnen()
    End Sub

    ''' <summary>
    ''' A non-numeric formula has each "[name]" replaced by the Ergebnis of the VB_Berechnungen
    ''' entry whose Variable is that name. The result is shown in Text_Formel_Werte and passed to
    ''' Formel_Berechnen. For example, "[a]*2" with Variable "a" and Ergebnis 3 becomes "3*2". A
    ''' numeric entry is shown unchanged and copied to Text_Laenge with two decimals.
    ''' </summary>
    Private Sub Text_Formel_Berechnen()
        If Not IsNumeric(Text_Formel.Text) Then
            Dim variable As String = Text_Formel.Text
            ' Entries 1 to 500 are checked in index order, so VB_Berechnungen must reach at least
            ' index 500, and index 0 is never used. A bracketed name with no matching entry stays
            ' in the text handed to Formel_Berechnen.
            For laufvar As Integer = 1 To 500
                variable = Replace(variable, "[" & VB_Berechnungen(laufvar).Variable & "]", VB_Berechnungen(laufvar).Ergebnis)
            Next
            Text_Formel_Werte.Text = variable
            Text_Laenge.Text = Formel_Berechnen(variable)
        Else
            Text_Formel_Werte.Text = Text_Formel.Text
            ' FormatNumber rounds to two decimal places in the current culture's number format, so
            ' an entry of 2 shows as 2 with two zero decimals.
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
        ' Empty text is non-numeric, so the substitution branch has already run on "" and called
        ' Formel_Berechnen with it. This block then overwrites all three fields, giving "0", "0"
        ' and 0 with two decimals.
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Laenge.Text = FormatNumber(Text_Formel.Text, 2)
        End If
    End Sub
End Class
End Namespace
