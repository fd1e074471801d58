' Shows the heat-bridge records held in the shared VB_Waermebruecke array (slots 1 to 200) as rows
' of ListView1, and offers commands that add, edit, delete, reorder, check and print those
' records. The constructor sets which toolbar buttons are visible from VB_Version.HerstellerNummer
' and fills all captions through MySprache. Load, Activated, GotFocus and Resize start Timer1,
' whose tick rebuilds the list. Every row builder stores the record's GUID in the item's Tag, and
' each command handler maps the selected row back to its array slot by that GUID, changes the
' array, then calls ListView_Waermebruecken_fuellen again. Slot 0 of the array is used as the
' temporary slot when two records swap places.
Imports System.Runtime.InteropServices
Imports DevExpress.Office.Utils
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraPdfViewer
Imports DevExpress.XtraPdfViewer.Commands
Imports DevComponents.DotNetBar.Rendering
Namespace Start
Public Class Form_Waermebruecke_Uebersicht
    Private Font_Bold_Underline As Font = New Font("Arial Black", 10, FontStyle.Underline)
    Private Font_Underline As Font = New Font("Arial", 10, FontStyle.Underline)
    ''' <summary>
    ''' Font_Bold is the single Font instance shared by every text row and summary row builder
    ''' below, so no Font object is created per row.
    ''' </summary>
    Private Font_Bold As Font = New Font("Arial", 10, FontStyle.Bold)

    '****************************************************************************************************************************
    '**************************************** Definition der Grundeinstellungen *************************************************
    '****************************************************************************************************************************

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            ' Die Symbolleiste wird angezeigt
            ToolStripUebersicht.Visible = True
            ' The menu strip is hidden, but its items still receive captions below because every
            ' command handler is bound to both a menu item and a toolbar button.
            MenuStripUebersicht.Visible = False

            ' Anzeige der Menueeintraege
            Select Case (VB_Version.HerstellerNummer)
                ' The four branches differ only in which toolbar buttons and which parts of the
                ' variant switch are visible; the range 11 to 15 and Case Else set identical
                ' visibility.
                Case 11 To 15
                    Tool_Katalog.Visible = False
                    Tool_Beiblatt_2.Visible = False
                    Tool_Psi_Therm.Visible = True
                    Tool_Manuell.Visible = True
                    Tool_PDF.Visible = True
                    Tool_Texte.Visible = True
                    Tool_KfW.Visible = True
                    Tool_Aktualisieren.Visible = True
                    Label_Varianten.Visible = True
                    Check_Varianten.Visible = True

                ' Number 16 shows catalogue selection and manual entry but hides the Psi-Therm
                ' import, PDF attachment, texts, KfW form and refresh buttons.
                Case 16
                    Tool_Katalog.Visible = True
                    Tool_Beiblatt_2.Visible = False
                    Tool_Psi_Therm.Visible = False
                    Tool_Manuell.Visible = True
                    Tool_PDF.Visible = False
                    Tool_Texte.Visible = False
                    Tool_KfW.Visible = False
                    Tool_Aktualisieren.Visible = False
                    Label_Varianten.Visible = True
                    Check_Varianten.Visible = True

                ' The range 17 to 19 hides manual entry and the whole variant switch; the list
                ' builder for this range also never reads Check_Varianten, so the switch would
                ' have no effect there anyway.
                Case 17 To 19
                    Tool_Katalog.Visible = True
                    Tool_Beiblatt_2.Visible = True
                    Tool_Psi_Therm.Visible = True
                    Tool_Manuell.Visible = False
                    Tool_PDF.Visible = True
                    Tool_Texte.Visible = False
                    Tool_KfW.Visible = True
                    Tool_Aktualisieren.Visible = False
                    Label_Varianten.Visible = False
                    Check_Varianten.Visible = False

                Case Else
                    Tool_Katalog.Visible = False
                    Tool_Beiblatt_2.Visible = False
                    Tool_Psi_Therm.Visible = True
                    Tool_Manuell.Visible = True
                    Tool_PDF.Visible = True
                    Tool_Texte.Visible = True
                    Tool_KfW.Visible = True
                    Tool_Aktualisieren.Visible = True
                    Label_Varianten.Visible = True
                    Check_Varianten.Visible = True


            End Select


            ' *************** Farben, die auf alle Formulare wirken ******************

            ' ---------- Hintergrundfarbe -------
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)

            ' ---------- Grundeinstellung TabControl -------
            TabStyle(VB_Version.Optik, TabControl)

            ' ---------- Grundeinstellung GroupBox -------
            GroupBoxStyle(VB_Version.Optik, Group_Allgemein)

            ' *************** Texte ******************

            Me.Text = MySprache(My.Settings.Beschriftung_Uebersicht_WB)
            ' All caption assignments sit in one Try block and run in order, so an exception at
            ' any point (for example from looking up the tab by the name "Uebersicht") leaves
            ' every later caption at its designer value.
            TabControl.Tabs("Uebersicht").Text = MySprache(My.Settings.Beschriftung_Uebersicht_WB)

            ' The tab and the group box get the same caption as the window title.
            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Uebersicht_WB)


            ' ------- Werte einlesen -------
            Label_Varianten.Text = MySprache(My.Settings.Beschriftung_Variantendarstellung)
            ' OnText and OffText are the labels the switch shows for its two states.
            Check_Varianten.OnText = MySprache(My.Settings.Beschriftung_AN)
            Check_Varianten.OffText = MySprache(My.Settings.Beschriftung_AUS)

            ' ----- Menue --------
            Menue_Neu.Text = MySprache(My.Settings.Beschriftung_Neu)
            ' The " (Psi-Therm)" suffix is appended as a literal after translation, so it stays
            ' the same in every language.
            Menu_Importieren.Text = MySprache(My.Settings.Beschriftung_Importieren) & " (Psi-Therm)"
            ' The catalogue suffix is likewise a fixed literal appended after the translated word.
            Menu_Neu_Katalog.Text = MySprache(My.Settings.Beschriftung_Auswahl) & " Wärmebückenkatalog"
            Menu_Neu_Manuell.Text = MySprache(My.Settings.Beschriftung_Manuell)
            Menu_Neu_Textzeile.Text = MySprache(My.Settings.Beschriftung_Textzeile)
            Menu_Neu_PDF_Anhang.Text = MySprache(My.Settings.Beschriftung_PDF_Anhang)

            ' The top-level menu entry and its first sub-entry share the same translated caption.
            Obermenu_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Bearbeiten)
            Menu_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Bearbeiten)
            Menu_Aktualisieren.Text = MySprache(My.Settings.Beschriftung_Aktualisieren)
            Menu_WB_Pruefen.Text = MySprache(My.Settings.Beschriftung_Alle_WB_pruefen)
            Menu_Loeschen.Text = MySprache(My.Settings.Beschriftung_Loeschen)
            Menu_Hochschieben.Text = MySprache(My.Settings.Beschriftung_Hochschieben)
            Menu_Runterschieben.Text = MySprache(My.Settings.Beschriftung_Runterschieben)
            Menu_Drucken.Text = MySprache(My.Settings.Beschriftung_Drucken)
            Menu_Texte.Text = MySprache(My.Settings.Beschriftung_Texte)


            ' ----- Werkzeugleiste --------

            Tool_Psi_Therm.ToolTipText = MySprache(My.Settings.Beschriftung_Importieren) & " (Psi-Therm)"
            ' Tool_Katalog is the only toolbar button given a visible Text besides its tooltip;
            ' the others show only an icon and tooltip.
            Tool_Katalog.ToolTipText = MySprache(My.Settings.Beschriftung_Auswahl) & " Wärmebückenkatalog"
            Tool_Katalog.Text = MySprache(My.Settings.Beschriftung_Katalog)
            Tool_Manuell.ToolTipText = MySprache(My.Settings.Beschriftung_Manuell)
            Tool_Textzeile.ToolTipText = MySprache(My.Settings.Beschriftung_Textzeile)
            Tool_PDF.ToolTipText = MySprache(My.Settings.Beschriftung_PDF_Anhang)
            Tool_Bearbeiten.ToolTipText = MySprache(My.Settings.Beschriftung_Bearbeiten)
            Tool_Aktualisieren.ToolTipText = MySprache(My.Settings.Beschriftung_Aktualisieren)
            Tool_Loeschen.ToolTipText = MySprache(My.Settings.Beschriftung_Loeschen)
            Tool_Hochschieben.ToolTipText = MySprache(My.Settings.Beschriftung_Hochschieben)
            Tool_Runterschieben.ToolTipText = MySprache(My.Settings.Beschriftung_Runterschieben)
            Tool_Drucken.ToolTipText = MySprache(My.Settings.Beschriftung_Drucken)
            Tool_Texte.ToolTipText = MySprache(My.Settings.Beschriftung_Texte)
            ' The KfW button's tooltip uses its own caption key, separate from the print command.
            Tool_KfW.ToolTipText = MySprache(My.Settings.Beschriftung_Ausgabe_KfW_Formular)

            ' ----- Schalter ---
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            ' A failure here only shows the message; the form is still constructed and can be
            ' shown with whatever was set before the error.
            MsgBox(ex.Message)
        End Try


    End Sub


    '****************************************************************************************************************************
    '**************************************** Definition der Zu- und Abschaltungen *************************************************
    '****************************************************************************************************************************

    Private Sub Form_Angebot_Auswahl_Load(sender As Object, e As EventArgs) Handles Me.GotFocus, Me.Resize, MyBase.Load, MyBase.Activated

        Try
            ' Column widths are computed from Me.Width, so resizing needs a rebuild; starting the
            ' timer defers it instead of rebuilding on every event. Starting an already running
            ' Windows Forms timer does not queue a second tick, so a burst of Resize or Activated
            ' events leads to one rebuild at the next tick.
            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Try
            ' The timer is stopped first so the rebuild runs once per start; the next Load,
            ' Resize, Activated or GotFocus event starts it again.
            Timer1.Stop()
            ' ListView_Waermebruecken_fuellen catches its own exceptions, so the Catch here is
            ' reached only by an error from stopping the timer.
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub


    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click

        ' Closing the form is all the OK button does.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from the shared data each time: it sets the variant switch state,
    ''' clears items and columns, picks a column layout by HerstellerNummer (and by Check_Varianten
    ''' or Gleichwertigkeit_Art), calls Alles_Berechnen, adds one row per occupied slot in slot
    ''' order, and finally adds summary rows. Row order therefore equals slot order, which the move
    ''' and delete handlers rely on when they compute the row index to reselect.
    ''' </summary>
    Public Sub ListView_Waermebruecken_fuellen()

        Dim first As Boolean = True
        Dim i As Integer
        ' i_a counts rows that carry a length-based value (psi, manual, catalogue and GWN rows).
        ' Text, PDF and f rows never raise it, so a list holding only those gets no summary row.
        Dim i_a As Integer = 0
        Try

            ' Abschalten
            If VB_Randbedingungen.Varianten_Aktiv = True Then
                ' The variant switch is usable only when VB_Randbedingungen.Varianten_Aktiv is
                ' True.
                Label_Varianten.Enabled = True
                Check_Varianten.Enabled = True
            Else
                Label_Varianten.Enabled = False
                Check_Varianten.Enabled = False
                ' Forcing the switch off makes the single-variant layout below the one used. If
                ' the control raises ValueChanged for this assignment,
                ' Check_Varianten_ValueChanged runs a full nested rebuild first; the outer call
                ' then clears and rebuilds again, so the end result is the same.
                Check_Varianten.Value = False
            End If


            ' ListView.Clear removes columns as well as items, which is why every branch below
            ' adds its columns again on each rebuild.
            ListView1.Clear()

            ' ***************************************************************************************
            ' ***************************** Überschriften und Spaltenbreiten definieren *************
            ' ***************************************************************************************
            Select Case VB_Version.HerstellerNummer
                ' Numbers 11 to 16 use the table with number, code, assignment, name, position,
                ' type, value, length and loss columns; the switch adds four variant columns.
                Case 11 To 16
                    If Check_Varianten.Value = False Then
                        ' Spaltenbreiten definieren
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Nummer), 75, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Kennung), 100, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Zuordnung), 250, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Name), 250, HorizontalAlignment.Left)
                        ' The fixed columns add up to 75+100+250+250+50+150+150+150 = 1175 px, so
                        ' the position column gets the rest of the form width minus a 75 px
                        ' margin; a form 1600 px wide gives 1600 - 1175 - 75 = 350 px.
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Positionsbezeichnung), Me.Width - 1175 - 75, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Art), 50, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Wert), 150, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 150, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_HT), 150, HorizontalAlignment.Center)

                        ' ***************************************************************************************
                        ' ***************************** Einlesen  *************
                        ' ***************************************************************************************

                        Dim Farbe As Drawing.Color

                        ' Farben festlegen
                        Dim Zeilenfarbwechsel As Integer = 1
                        ' Alles_Berechnen runs once per rebuild, before any record field or
                        ' summary value is read in the loop and sum section below.
                        Alles_Berechnen()

                        ' Only slots 1 to 200 are listed; slot 0 is skipped because the move
                        ' handlers use it as the temporary slot during a swap. A slot with an
                        ' empty GUID is free and produces no row.
                        For i = 1 To 200
                            With VB_Waermebruecke(i)
                                If .GUID <> "" Then
                                    ' Erste Farbe
                                    If Zeilenfarbwechsel = 0 Then
                                        Farbe = Color.White
                                        Zeilenfarbwechsel = 1
                                        ' Zweite Farbe
                                    Else
                                        Farbe = Zeilenfarbe1(VB_Version.Optik)
                                        Zeilenfarbwechsel = 0
                                    End If
                                    ' Farbe des Eintrages abhängig von der Prüfung
                                    If .Fehler = True Then
                                        ' The error colour replaces the alternating colour for the
                                        ' whole row, but does not change the alternation of the
                                        ' rows after it.
                                        Farbe = Color.OrangeRed
                                    End If

                                    ' Psi-Therm Manual Textzeile PDF-Anhang Foto
                                    Select Case .CalcType
                                        ' For a plain psi calculation the record's own Laenge and
                                        ' ResultsPsiValueCalculation.Value_Psi are shown. With
                                        ' CalcWithMultiTemp set, both length and psi value come
                                        ' instead from the l2dPsiCalcList entry chosen by
                                        ' l2dCalculation.Auswahl_PsiValue. Any CalcType not listed
                                        ' in this Select (for example "GWN" or "Foto") produces no
                                        ' row in this layout.
                                        Case "psiValue"
                                            If .CalcWithMultiTemp = False Then
                                                ' Daten aus Weladung
                                                ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .ResultsPsiValueCalculation.Value_Psi, .Berechnung_Verlust, Farbe))
                                                i_a = i_a + 1
                                            Else
                                                'Achtung multiTemp
                                                If .CalcWithMultiTemp = True Then
                                                    ' Daten aus Weladung
                                                    ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .l2dCalculation.l2dPsiCalcList(.l2dCalculation.Auswahl_PsiValue).Laenge, .l2dCalculation.l2dPsiCalcList(.l2dCalculation.Auswahl_PsiValue).PsiValue, .Berechnung_Verlust, Farbe))
                                                    i_a = i_a + 1
                                                End If
                                            End If

                                        ' f rows show the f-RSI value only and do not raise i_a.
                                        Case "fValue"
                                            ListView1.Items.Add(ListViewItemfWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .ResultsFValueCalculation.Value_f_Rsi, Farbe))

                                        ' Manual entries reuse the psi row builder with
                                        ' Psi_Manuell in place of a calculated value.
                                        Case "ManValue"
                                            ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .Psi_Manuell, .Berechnung_Verlust, Farbe))
                                            i_a = i_a + 1

                                        ' Text rows are passed no colour; their builder always
                                        ' uses light grey with bold font.
                                        Case "Textzeile"
                                            ListView1.Items.Add(ListViewItemTextzeile(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung))

                                        Case "PDF"
                                            ListView1.Items.Add(ListViewItemPDF(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, Farbe))

                                        ' Catalogue entries use the catalogue builder, which
                                        ' appends the category to the name and leaves the number
                                        ' column empty.
                                        Case "Katalog2019"
                                            ListView1.Items.Add(ListViewItemPsiWertKatalog(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .Psi_Manuell, .Berechnung_Verlust, .Kategorie, Farbe))
                                            i_a = i_a + 1

                                    End Select
                                End If
                            End With
                        Next i
                        ' ***************************************************************************************
                        ' ***************************** Summe einlesen *************
                        ' ***************************************************************************************
                        If i_a > 0 Then
                            With VB_Randbedingungen
                                ' Index 0 of Waermebrueckenzuschlag_Variante holds the main
                                ' variant's total, shown under the loss column.
                                ListView1.Items.Add(ListViewItemSumme("", "", .Waermebrueckenzuschlag_Variante(0)))
                                ' The per-area surcharge row is skipped when Umfassungsflaeche is
                                ' zero.
                                If Not VB_Randbedingungen.Umfassungsflaeche = 0 Then
                                    ListView1.Items.Add(ListViewItemSummeDelta("", "", .Waermebrueckenzuschlag_Delta_Variante(0)))
                                End If
                            End With
                        End If
                    Else
                        ' Spaltenbreiten definieren
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Nummer), 75, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Kennung), 100, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Zuordnung), 250, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Name), 250, HorizontalAlignment.Left)
                        ' Here the fixed columns add up to 75+100+250+250+50+150+100+125 = 1100
                        ' px, and each active variant takes 125 px. With a width of 1800 px and
                        ' Varianten_Anzahl = 2 the position column gets 1800 - 1100 - 250 - 75 =
                        ' 375 px.
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Positionsbezeichnung), Me.Width - 1100 - VB_Randbedingungen.Varianten_Anzahl * 125 - 75, HorizontalAlignment.Left)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Art), 50, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Wert), 150, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 100, HorizontalAlignment.Center)
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_HT), 125, HorizontalAlignment.Center)

                        ' Weitere Varianten
                        ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 1", 125, HorizontalAlignment.Center)
                        If VB_Randbedingungen.Varianten_Anzahl >= 2 Then
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 2", 125, HorizontalAlignment.Center)
                        Else
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 2", 0, HorizontalAlignment.Center)
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 3 Then
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 3", 125, HorizontalAlignment.Center)
                        Else
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 3", 0, HorizontalAlignment.Center)
                        End If
                        If VB_Randbedingungen.Varianten_Anzahl >= 4 Then
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 4", 125, HorizontalAlignment.Center)
                        Else
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variante) & " 4", 0, HorizontalAlignment.Center)
                        End If

                        ' ***************************************************************************************
                        ' ***************************** Einlesen  *************
                        ' ***************************************************************************************

                        Dim Farbe As Drawing.Color

                        ' Farben festlegen
                        Dim Zeilenfarbwechsel As Integer = 1
                        ' As in the single-variant branch, calculation runs once before the loop
                        ' reads any value.
                        Alles_Berechnen()

                        ' The loop, colour alternation and error colouring repeat the
                        ' single-variant branch; only the builders called differ, each receiving
                        ' the five per-variant flags Variante_0 to Variante_4.
                        For i = 1 To 200
                            With VB_Waermebruecke(i)
                                If .GUID <> "" Then
                                    ' Erste Farbe
                                    If Zeilenfarbwechsel = 0 Then
                                        Farbe = Color.White
                                        Zeilenfarbwechsel = 1
                                        ' Zweite Farbe
                                    Else
                                        Farbe = Zeilenfarbe1(VB_Version.Optik)
                                        Zeilenfarbwechsel = 0
                                    End If
                                    ' Farbe des Eintrages abhängig von der Prüfung
                                    If .Fehler = True Then
                                        Farbe = Color.OrangeRed
                                    End If

                                    Select Case .CalcType
                                        Case "psiValue"
                                            If .CalcWithMultiTemp = False Then
                                                ' The five flags decide in which of the loss and
                                                ' variant columns this record's loss is shown.
                                                ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .ResultsPsiValueCalculation.Value_Psi, .Berechnung_Verlust, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))
                                                i_a = i_a + 1
                                            Else
                                                'Achtung multiTemp
                                                If .CalcWithMultiTemp = True Then
                                                    ' The multi-temperature case again takes length and
                                                    ' psi value from the selected l2dPsiCalcList entry.
                                                    ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .l2dCalculation.l2dPsiCalcList(.l2dCalculation.Auswahl_PsiValue).Laenge, .l2dCalculation.l2dPsiCalcList(.l2dCalculation.Auswahl_PsiValue).PsiValue, .Berechnung_Verlust, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))
                                                    i_a = i_a + 1
                                                End If
                                            End If

                                        Case "fValue"
                                            ' f rows receive the flags but their builder leaves
                                            ' all variant columns blank.
                                            ListView1.Items.Add(ListViewItemfWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .ResultsFValueCalculation.Value_f_Rsi, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))

                                        Case "ManValue"
                                            ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .Psi_Manuell, .Berechnung_Verlust, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))
                                            i_a = i_a + 1

                                        Case "Textzeile"
                                            ' Text rows get blank variant cells in grey like the
                                            ' rest of the row.
                                            ListView1.Items.Add(ListViewItemTextzeile(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4))

                                        Case "PDF"
                                            ' PDF rows also receive the flags but show nothing in
                                            ' the variant columns.
                                            ListView1.Items.Add(ListViewItemPDF(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))

                                        Case "Katalog2019"
                                            ' In the variant layout catalogue entries use the
                                            ' plain psi builder, so no category suffix appears and
                                            ' the number column shows PositionNum.
                                            ListView1.Items.Add(ListViewItemPsiWert(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Kennung, .Abschnitt_Beiblatt_2_Nummer, .Abschnitt_Beiblatt_2_Text, .Laenge, .Psi_Manuell, .Berechnung_Verlust, .Variante_0, .Variante_1, .Variante_2, .Variante_3, .Variante_4, Farbe))
                                            i_a = i_a + 1

                                    End Select
                                End If
                            End With
                        Next i
                        ' ***************************************************************************************
                        ' ***************************** Summe einlesen *************
                        ' ***************************************************************************************
                        If i_a > 0 Then
                            With VB_Randbedingungen
                                ' The summary row carries all five totals, one per variant column,
                                ' including hidden ones.
                                ListView1.Items.Add(ListViewItemSumme("", "", .Waermebrueckenzuschlag_Variante(0), .Waermebrueckenzuschlag_Variante(1), .Waermebrueckenzuschlag_Variante(2), .Waermebrueckenzuschlag_Variante(3), .Waermebrueckenzuschlag_Variante(4)))
                                If Not VB_Randbedingungen.Umfassungsflaeche = 0 Then
                                    ' The surcharge row likewise carries five per-area values and
                                    ' appears only when Umfassungsflaeche is non-zero.
                                    ListView1.Items.Add(ListViewItemSummeDelta("", "", .Waermebrueckenzuschlag_Delta_Variante(0), .Waermebrueckenzuschlag_Delta_Variante(1), .Waermebrueckenzuschlag_Delta_Variante(2), .Waermebrueckenzuschlag_Delta_Variante(3), .Waermebrueckenzuschlag_Delta_Variante(4)))
                                End If
                            End With
                        End If
                    End If

                    ' ***************************************************************************************
                    ' ***************************** Varianten Gleichwertigkeitsnachweis *********************
                    ' ***************************************************************************************
                Case 17 To 19

                    ' For numbers 17 to 19 the layout depends only on Gleichwertigkeit_Art; a
                    ' value other than 0 or 1 leaves the list with no columns and no rows.
                    Select Case VB_Randbedingungen.Gleichwertigkeit_Art
                        Case 0 ' Gleichwertigkeitsnachweis A
                            ' Spaltenbreiten definieren
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Name), Me.Width - 650 - 75, HorizontalAlignment.Left)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Positionsbezeichnung), 200, HorizontalAlignment.Left)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Nummer), 100, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Kategorie), 150, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Referenzwert), 200, HorizontalAlignment.Center)


                            ' Farben festlegen
                            Dim Farbe As Drawing.Color
                            Dim Zeilenfarbwechsel As Integer = 1
                            ' Calculation runs once before any record is read, as in the other
                            ' layouts.
                            Alles_Berechnen()

                            ' Same loop, colour alternation and error colouring as in the other
                            ' layouts.
                            For i = 1 To 200
                                With VB_Waermebruecke(i)
                                    If .GUID <> "" Then
                                        ' Erste Farbe
                                        If Zeilenfarbwechsel = 0 Then
                                            Farbe = Color.White
                                            Zeilenfarbwechsel = 1
                                            ' Zweite Farbe
                                        Else
                                            Farbe = Zeilenfarbe1(VB_Version.Optik)
                                            Zeilenfarbwechsel = 0
                                        End If
                                        ' Farbe des Eintrages abhängig von der Prüfung
                                        If .Fehler = True Then
                                            Farbe = Color.OrangeRed
                                        End If

                                        Select Case .CalcType

                                            Case "Textzeile"
                                                ' Text rows in this layout show name, position name
                                                ' and number in grey and bold.
                                                ListView1.Items.Add(ListViewItemTextzeileGWN_A(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum))

                                            Case "PDF"
                                                ListView1.Items.Add(ListViewItemPDFGWN_A(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, Farbe))

                                            ' GWN, psiValue and Katalog2019 records all use the
                                            ' same builder and read only the Gleichwertigkeit
                                            ' fields; fValue and ManValue records get no row here.
                                            ' Layout A adds no summary row after the loop.
                                            Case "GWN"
                                                ' Daten aus GWN
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_A(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, Farbe))
                                                i_a = i_a + 1
                                            Case "psiValue"
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_A(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, Farbe))
                                                i_a = i_a + 1

                                            Case "Katalog2019"
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_A(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, Farbe))
                                                i_a = i_a + 1

                                        End Select
                                    End If
                                End With
                            Next i

                        ' Layout C adds length and loss columns to layout A and a per-area summary
                        ' row.
                        Case 1 ' Gleichwertigkeitsnachweis C
                            ' Spaltenbreiten definieren
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Name), Me.Width - 950 - 75, HorizontalAlignment.Left)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Positionsbezeichnung), 200, HorizontalAlignment.Left)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Nummer), 100, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Kategorie), 150, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Referenzwert), 200, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 150, HorizontalAlignment.Center)
                            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_HT), 150, HorizontalAlignment.Center)

                            ' Farben festlegen
                            Dim Farbe As Drawing.Color
                            Dim Zeilenfarbwechsel As Integer = 1
                            ' Calculation again runs once before reading any record.
                            Alles_Berechnen()

                            For i = 1 To 200
                                With VB_Waermebruecke(i)
                                    If .GUID <> "" Then
                                        ' Erste Farbe
                                        If Zeilenfarbwechsel = 0 Then
                                            Farbe = Color.White
                                            Zeilenfarbwechsel = 1
                                            ' Zweite Farbe
                                        Else
                                            Farbe = Zeilenfarbe1(VB_Version.Optik)
                                            Zeilenfarbwechsel = 0
                                        End If
                                        ' Farbe des Eintrages abhängig von der Prüfung
                                        If .Fehler = True Then
                                            Farbe = Color.OrangeRed
                                        End If

                                        Select Case .CalcType

                                            Case "Textzeile"
                                                ListView1.Items.Add(ListViewItemTextzeileGWN_C(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum))

                                            Case "PDF"
                                                ListView1.Items.Add(ListViewItemPDFGWN_C(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, Farbe))

                                            Case "GWN"
                                                ' Daten aus GWN
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_C(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, .Gleichwertigkeit.Zuschlag_HT, Farbe))
                                                i_a = i_a + 1

                                            Case "psiValue"
                                                ' Daten aus psiValue
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_C(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, .Gleichwertigkeit.Zuschlag_HT, Farbe))
                                                i_a = i_a + 1

                                            Case "Katalog2019"
                                                ' Daten aus psiValue
                                                ListView1.Items.Add(ListViewItemPsiWertGWN_C(.GUID, .Bezeichnung, .Generell.PositionName, .Generell.PositionNum, .Laenge, .Gleichwertigkeit.Bauelement_Typ, .Gleichwertigkeit.Bauelement_Referenzwert_Ersatz, .Gleichwertigkeit.Bauelement_Referenzwert_Detailliert, .Gleichwertigkeit.Kategorie_Beiblatt, .Gleichwertigkeit.Zuschlag_HT, Farbe))
                                                i_a = i_a + 1

                                        End Select
                                    End If
                                End With
                            Next i

                            ' ***************************************************************************************
                            ' ***************************** Summe einlesen *************
                            ' ***************************************************************************************
                            If i_a > 0 Then
                                ' The only summary row in layout C is the per-area surcharge,
                                ' built with the GWN variant of the summary builder so it matches
                                ' the seven columns.
                                With VB_Randbedingungen
                                    If Not VB_Randbedingungen.Umfassungsflaeche = 0 Then
                                        ListView1.Items.Add(ListViewItemGWNSummeDelta("", "", .Waermebrueckenzuschlag_Delta_Variante(0)))
                                    End If
                                End With
                            End If

                    End Select

                ' Other HerstellerNummer values leave the list empty with no columns.
                Case Else

            End Select

        Catch ex As Exception
            ' Unlike the other handlers in this form, the message also includes the stack trace.
            MsgBox(ex.Message & ex.StackTrace)

        End Try

    End Sub

    Private Sub Check_Varianten_ValueChanged(sender As Object, e As EventArgs) Handles Check_Varianten.ValueChanged
        ' Toggling the switch changes the column layout, so the whole list is rebuilt.
        ListView_Waermebruecken_fuellen()
    End Sub

    ''' <summary>
    ''' Builds a nine-cell row for the single-variant table: number, code, Beiblatt section number
    ''' and text joined by a space, name, position name, type "Psi", psi value, length and loss.
    ''' Cells are filled by position, so this order must match the column order in
    ''' ListView_Waermebruecken_fuellen.
    ''' </summary>
    Public Function ListViewItemPsiWert(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String, Laenge As Single,
                                PsiWert As Single, Zuschlag As Single, Farbe As Drawing.Color) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung

        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(Abschnitt_Beiblatt_2_Nummer & " " & Abschnitt_Beiblatt_2_Text)
        collection.Add(Bezeichnung)
        collection.Add(PositionName)
        collection.Add("Psi")

        ' Number 16 shows the psi value with 2 decimals, every other number with 5; a value of
        ' 0.043218 appears as 0.04 or 0.04322, with the decimal separator taken from the current
        ' culture by FormatNumber.
        Select Case (VB_Version.HerstellerNummer)
            Case 16
                collection.Add(FormatNumber(PsiWert, 2) & " W/(mK)")
            Case Else
                collection.Add(FormatNumber(PsiWert, 5) & " W/(mK)")
        End Select


        ' Length is always shown with 2 decimals in metres.
        collection.Add(FormatNumber(Laenge, 2) & " m")
        ' The loss is shown with 3 decimals in W/K.
        collection.Add(FormatNumber(Zuschlag, 3) & " W/K")

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        ' Exactly eight sub-items were added after the item text, so indices 1 to 8 exist; adding
        ' or removing a cell above shifts every index here.
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        ' Wenn 0 dann Zeile warnen
        If Laenge = 0 Then
            item.SubItems(8).ForeColor = Color.DarkRed
        Else
            item.SubItems(8).ForeColor = Color.Black
        End If

        ' Setting the local to Nothing only drops this variable; the item keeps its sub-items.
        collection = Nothing

        ' Without this setting the ListView draws every cell with the item's own style, and the
        ' per-cell colours set above would not show.
        item.UseItemStyleForSubItems = False
        ' The GUID in Tag is the only link from a row back to its array slot; the edit, refresh,
        ' delete and move handlers all search the array for it.
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds the f-RSI row: the value is shown with 2 decimals and no unit, and the length and
    ''' loss cells stay empty. Laenge is still used, but only to pick the text colour of the empty
    ''' loss cell.
    ''' </summary>
    Public Function ListViewItemfWert(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String, Laenge As Single,
                                  fWert As Single, Farbe As Drawing.Color) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung
        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(Abschnitt_Beiblatt_2_Nummer & " " & Abschnitt_Beiblatt_2_Text)
        collection.Add(Bezeichnung)
        collection.Add(PositionName)
        collection.Add("f-RSI")
        collection.Add(FormatNumber(fWert, 2) & "")
        collection.Add("")
        collection.Add("")

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        ' Wenn 0 dann Zeile warnen
        If Laenge = 0 Then
            item.SubItems(8).ForeColor = Color.DarkRed
        Else
            item.SubItems(8).ForeColor = Color.Black
        End If

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function


    ''' <summary>
    ''' Builds a catalogue row. item.Text is never assigned, so the number column stays empty and
    ''' PositionNum is not shown. The name cell gets " (Kategorie: x)" appended, and the psi value
    ''' follows the same 2-or-5 decimal rule as ListViewItemPsiWert.
    ''' </summary>
    Public Function ListViewItemPsiWertKatalog(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String,
                                               Laenge As Single, PsiWert As Single, Zuschlag As Single, Kategorie As String, Farbe As Drawing.Color) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung
        collection.Add(Kennung)
        collection.Add(Abschnitt_Beiblatt_2_Nummer & " " & Abschnitt_Beiblatt_2_Text)
        collection.Add(Bezeichnung & " (Kategorie: " & Kategorie & ")")
        collection.Add(PositionName)
        collection.Add("Psi")
        Select Case (VB_Version.HerstellerNummer)
            Case 16
                collection.Add(FormatNumber(PsiWert, 2) & " W/(mK)")
            Case Else
                collection.Add(FormatNumber(PsiWert, 5) & " W/(mK)")
        End Select

        collection.Add(FormatNumber(Laenge, 2) & " m")
        collection.Add(FormatNumber(Zuschlag, 3) & " W/K")

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        ' Wenn 0 dann Zeile warnen
        If Laenge = 0 Then
            item.SubItems(8).ForeColor = Color.DarkRed
        Else
            item.SubItems(8).ForeColor = Color.Black
        End If

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function


    ''' <summary>
    ''' Builds a heading-like text row. Position name goes in the assignment column and the name in
    ''' the name column, the reverse of the value rows. The row is always light grey and bold,
    ''' whatever colour the caller would have chosen.
    ''' </summary>
    Public Function ListViewItemTextzeile(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(PositionName)
        collection.Add(Bezeichnung)
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")


        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        ' Font_Bold is the shared form-level font, so every text row refers to the same Font
        ' object.
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.LightGray

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds a PDF attachment row with position name in the name column, the name in the position
    ''' column and "PDF" as type; the value columns stay empty.
    ''' </summary>
    Public Function ListViewItemPDF(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Farbe As Drawing.Color) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = PositionNum
        collection.Add("")
        collection.Add("")
        collection.Add(PositionName)
        collection.Add(Bezeichnung)
        collection.Add("PDF")
        collection.Add("")
        collection.Add("")
        collection.Add("")


        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds the grey total row. "Summe" goes in the length column and the formatted total in the
    ''' loss column, so the total sits under the per-row losses. The caller passes an empty GUID, so
    ''' the edit handler skips this row and the move-down handler will not move a record below it.
    ''' </summary>
    Public Function ListViewItemSumme(GUID As String, Bezeichnung As String, Hauptvariante As Single) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Summe")
        ' The total is formatted like the per-row losses, with 3 decimals in W/K.
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/K")


        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        ' White text on grey marks the row as a summary.
        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift
        item.SubItems(7).ForeColor = Farbe_Schrift
        item.SubItems(8).ForeColor = Farbe_Schrift


        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds the per-area surcharge row with the same styling as the total row; the label is
    ''' "Zuschlag" and the value is shown with 3 decimals in W/(m²K).
    ''' </summary>
    Public Function ListViewItemSummeDelta(GUID As String, Bezeichnung As String, Hauptvariante As Single) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Zuschlag")
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/(m²K)")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe

        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift
        item.SubItems(7).ForeColor = Farbe_Schrift
        item.SubItems(8).ForeColor = Farbe_Schrift


        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function


    ''' <summary>
    ''' Variant overload with twelve cells. The loss is written into the main loss column and into
    ''' each variant column whose flag is True, otherwise left blank; flags True, False, True,
    ''' False, False fill the loss column and the Variante 2 column. The psi value always uses 5
    ''' decimals here regardless of HerstellerNummer, and no zero-length colouring is applied.
    ''' </summary>
    Public Function ListViewItemPsiWert(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String, Laenge As Single,
                                    PsiWert As Single, Zuschlag As Single, Aktiv_Hauptvariante As Boolean, Aktiv_Variante_1 As Boolean, Aktiv_Variante_2 As Boolean, Aktiv_Variante_3 As Boolean, Aktiv_Variante_4 As Boolean, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung
        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(Abschnitt_Beiblatt_2_Nummer & " " & Abschnitt_Beiblatt_2_Text)
        collection.Add(Bezeichnung)
        collection.Add(PositionName)
        collection.Add("Psi")
        collection.Add(FormatNumber(PsiWert, 5) & " W/(mK)")
        collection.Add(FormatNumber(Laenge, 2) & " m")
        If Aktiv_Hauptvariante = True Then
            collection.Add(FormatNumber(Zuschlag, 3) & " W/K")
        Else
            collection.Add("")
        End If
        If Aktiv_Variante_1 = True Then
            collection.Add(FormatNumber(Zuschlag, 3) & " W/K")
        Else
            collection.Add("")
        End If
        If Aktiv_Variante_2 = True Then
            collection.Add(FormatNumber(Zuschlag, 3) & " W/K")
        Else
            collection.Add("")
        End If
        If Aktiv_Variante_3 = True Then
            collection.Add(FormatNumber(Zuschlag, 3) & " W/K")
        Else
            collection.Add("")
        End If
        If Aktiv_Variante_4 = True Then
            collection.Add(FormatNumber(Zuschlag, 3) & " W/K")
        Else
            collection.Add("")
        End If


        ' Farbgebung der Einträge
        item.BackColor = Farbe
        ' Indices 1 to 12 match the twelve sub-items added above; all take the caller's colour.
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Variant overload of the f-RSI row: the flags are accepted but every length, loss and variant
    ''' cell stays blank.
    ''' </summary>
    Public Function ListViewItemfWert(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String, Abschnitt_Beiblatt_2_Nummer As String, Abschnitt_Beiblatt_2_Text As String, Laenge As Single,
                                   fWert As Single, Aktiv_Hauptvariante As Boolean, Aktiv_Variante_1 As Boolean, Aktiv_Variante_2 As Boolean, Aktiv_Variante_3 As Boolean, Aktiv_Variante_4 As Boolean, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung
        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(Abschnitt_Beiblatt_2_Nummer & " " & Abschnitt_Beiblatt_2_Text)
        collection.Add(Bezeichnung)
        collection.Add(PositionName)
        collection.Add("f-RSI")
        collection.Add(FormatNumber(fWert, 2) & "")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Variant overload of the text row: thirteen cells in grey and bold, with the same swapped
    ''' position name and name cells as the single-variant text row; the flags are not used.
    ''' </summary>
    Public Function ListViewItemTextzeile(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Kennung As String,
        Aktiv_Hauptvariante As Boolean, Aktiv_Variante_1 As Boolean, Aktiv_Variante_2 As Boolean, Aktiv_Variante_3 As Boolean, Aktiv_Variante_4 As Boolean) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = PositionNum
        collection.Add(Kennung)
        collection.Add(PositionName)
        collection.Add(Bezeichnung)
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.LightGray

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font
        item.SubItems(9).Font = Font
        item.SubItems(10).Font = Font
        item.SubItems(11).Font = Font
        item.SubItems(12).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Variant overload of the PDF row: the same cells as the single-variant PDF row plus four
    ''' blank variant cells; the flags are not used.
    ''' </summary>
    Public Function ListViewItemPDF(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Aktiv_Hauptvariante As Boolean, Aktiv_Variante_1 As Boolean, Aktiv_Variante_2 As Boolean, Aktiv_Variante_3 As Boolean, Aktiv_Variante_4 As Boolean, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = PositionNum
        collection.Add("")
        collection.Add("")
        collection.Add(PositionName)
        collection.Add(Bezeichnung)
        collection.Add("PDF")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Variant total row: the main total goes in the loss column and Variante_1 to Variante_4 in
    ''' the four variant columns, each with 3 decimals in W/K, even when a variant column has width
    ''' 0.
    ''' </summary>
    Public Function ListViewItemSumme(GUID As String, Bezeichnung As String, Hauptvariante As Single, Variante_1 As Single, Variante_2 As Single, Variante_3 As Single, Variante_4 As Single) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Summe")
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/K")
        collection.Add(FormatNumber(Variante_1, 3) & " W/K")
        collection.Add(FormatNumber(Variante_2, 3) & " W/K")
        collection.Add(FormatNumber(Variante_3, 3) & " W/K")
        collection.Add(FormatNumber(Variante_4, 3) & " W/K")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift
        item.SubItems(7).ForeColor = Farbe_Schrift
        item.SubItems(8).ForeColor = Farbe_Schrift
        item.SubItems(9).ForeColor = Farbe_Schrift
        item.SubItems(10).ForeColor = Farbe_Schrift
        item.SubItems(11).ForeColor = Farbe_Schrift
        item.SubItems(12).ForeColor = Farbe_Schrift

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font
        item.SubItems(9).Font = Font
        item.SubItems(10).Font = Font
        item.SubItems(11).Font = Font
        item.SubItems(12).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function
    ''' <summary>
    ''' Variant surcharge row: five per-area values with 3 decimals in W/(m²K), aligned with the
    ''' loss and variant columns.
    ''' </summary>
    Public Function ListViewItemSummeDelta(GUID As String, Bezeichnung As String, Hauptvariante As Single, Variante_1 As Single, Variante_2 As Single, Variante_3 As Single, Variante_4 As Single) As ListViewItem

        Dim item As New ListViewItem

        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Zuschlag")
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/(m²K)")
        collection.Add(FormatNumber(Variante_1, 3) & " W/(m²K)")
        collection.Add(FormatNumber(Variante_2, 3) & " W/(m²K)")
        collection.Add(FormatNumber(Variante_3, 3) & " W/(m²K)")
        collection.Add(FormatNumber(Variante_4, 3) & " W/(m²K)")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe
        item.SubItems(7).BackColor = Farbe
        item.SubItems(8).BackColor = Farbe
        item.SubItems(9).BackColor = Farbe
        item.SubItems(10).BackColor = Farbe
        item.SubItems(11).BackColor = Farbe
        item.SubItems(12).BackColor = Farbe

        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift
        item.SubItems(7).ForeColor = Farbe_Schrift
        item.SubItems(8).ForeColor = Farbe_Schrift
        item.SubItems(9).ForeColor = Farbe_Schrift
        item.SubItems(10).ForeColor = Farbe_Schrift
        item.SubItems(11).ForeColor = Farbe_Schrift
        item.SubItems(12).ForeColor = Farbe_Schrift

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font
        item.SubItems(7).Font = Font
        item.SubItems(8).Font = Font
        item.SubItems(9).Font = Font
        item.SubItems(10).Font = Font
        item.SubItems(11).Font = Font
        item.SubItems(12).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds a five-cell row for Gleichwertigkeitsnachweis A: name, position name, number,
    ''' category and reference value. Bauelement_Typ must be 0 or 1. With 0 only the substitute
    ''' reference is shown; with 1 both values are shown, e.g. 0.10 and 0.05 give "≤ 0.10 / ≤ 0.05
    ''' W/(mK)". For any other type no fifth cell is added, and the colour assignment to SubItems(4)
    ''' below throws into the caller's Catch.
    ''' </summary>
    Public Function ListViewItemPsiWertGWN_A(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Laenge As Single,
                                             Bauelement_Typ As Integer, Referenzwert_Ersatz As Single, Referenzwert_Detailliert As Single, Kategorie As String, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        ' Dateneinspaltung

        item.Text = Bezeichnung
        collection.Add(PositionName)
        collection.Add(PositionNum)
        collection.Add(Kategorie)

        Select Case Bauelement_Typ
            Case 0
                collection.Add("≤ " & FormatNumber(Referenzwert_Ersatz, 2) & " W/(mK)")
            Case 1
                collection.Add("≤ " & FormatNumber(Referenzwert_Ersatz, 2) & " / ≤ " & FormatNumber(Referenzwert_Detailliert, 2) & " W/(mK)")
        End Select

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Text row for layout A: name, position name and number, then two blank cells, all grey and
    ''' bold.
    ''' </summary>
    Public Function ListViewItemTextzeileGWN_A(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add(PositionName)
        collection.Add(PositionNum)
        collection.Add("")
        collection.Add("")
        collection.Add("")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.LightGray

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' PDF row for layout A: the name fills the first column, then PositionNum and "PDF" go in the
    ''' second and third cells; the position name parameter is not placed in the row.
    ''' </summary>
    Public Function ListViewItemPDFGWN_A(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add(PositionNum)
        collection.Add("PDF")
        collection.Add("")
        collection.Add("")

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Builds a seven-cell row for Gleichwertigkeitsnachweis C: the five cells of layout A, then
    ''' length with 2 decimals and the loss. The same 0-or-1 rule for Bauelement_Typ applies as in
    ''' ListViewItemPsiWertGWN_A.
    ''' </summary>
    Public Function ListViewItemPsiWertGWN_C(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Laenge As Single,
                                          Bauelement_Typ As Integer, Referenzwert_Ersatz As Single, Referenzwert_Detailliert As Single, Kategorie As String, Zuschlag_HT As Single, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add(PositionName)
        collection.Add(PositionNum)
        collection.Add(Kategorie)
        Select Case Bauelement_Typ
            Case 0
                collection.Add("≤ " & FormatNumber(Referenzwert_Ersatz, 2) & " W/(mK)")
            Case 1
                collection.Add("≤ " & FormatNumber(Referenzwert_Ersatz, 2) & " / ≤ " & FormatNumber(Referenzwert_Detailliert, 2) & " W/(mK)")
        End Select
        collection.Add(FormatNumber(Laenge, 2) & " m")
        If Zuschlag_HT > 0 Then
            ' A digit count of -1 makes FormatNumber use the number of decimals from the regional
            ' settings. A loss of zero or below leaves the cell empty instead of showing 0.
            collection.Add(FormatNumber(Zuschlag_HT, -1) & " W/K")
        Else
            collection.Add("")
        End If

        ' Farbgebung der Einträge
        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe

        ' Wenn 0 dann Zeile warnen
        If Laenge = 0 Then
            item.SubItems(5).ForeColor = Color.DarkRed
        Else
            item.SubItems(5).ForeColor = Color.Black
        End If

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Text row for layout C: name, position name, number and four blank cells, grey and bold.
    ''' </summary>
    Public Function ListViewItemTextzeileGWN_C(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add(PositionName)
        collection.Add(PositionNum)
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")


        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.LightGray

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' PDF row for layout C, with the same cell order as the layout A PDF row plus two more blank
    ''' cells.
    ''' </summary>
    Public Function ListViewItemPDFGWN_C(GUID As String, Bezeichnung As String, PositionName As String, PositionNum As String, Farbe As Drawing.Color) As ListViewItem
        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add(PositionNum)
        collection.Add("PDF")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe

        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    ''' <summary>
    ''' Total row sized for the seven-column layout C: "Summe" in the length column and the total,
    ''' with 3 decimals in W/K, in the loss column.
    ''' </summary>
    Public Function ListViewItemGWNSumme(GUID As String, Bezeichnung As String, Hauptvariante As Single) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Summe")
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/K")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe

        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font


        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function
    ''' <summary>
    ''' Per-area surcharge row sized for layout C, placed under the length and loss columns.
    ''' </summary>
    Public Function ListViewItemGWNSummeDelta(GUID As String, Bezeichnung As String, Hauptvariante As Single) As ListViewItem

        Dim item As New ListViewItem
        Dim collection = item.SubItems

        item.Text = Bezeichnung
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("")
        collection.Add("Zuschlag")
        collection.Add(FormatNumber(Hauptvariante, 3) & " W/(m²K)")

        ' Farbe und Schitt festlegen: Grau
        Dim Farbe As Drawing.Color
        Dim Farbe_Schrift As Drawing.Color
        Dim Font As Drawing.Font = Font_Bold
        Farbe = Color.Gray
        Farbe_Schrift = Color.White

        item.BackColor = Farbe
        item.SubItems(1).BackColor = Farbe
        item.SubItems(2).BackColor = Farbe
        item.SubItems(3).BackColor = Farbe
        item.SubItems(4).BackColor = Farbe
        item.SubItems(5).BackColor = Farbe
        item.SubItems(6).BackColor = Farbe

        item.ForeColor = Farbe_Schrift
        item.SubItems(1).ForeColor = Farbe_Schrift
        item.SubItems(2).ForeColor = Farbe_Schrift
        item.SubItems(3).ForeColor = Farbe_Schrift
        item.SubItems(4).ForeColor = Farbe_Schrift
        item.SubItems(5).ForeColor = Farbe_Schrift
        item.SubItems(6).ForeColor = Farbe_Schrift

        item.Font = Font
        item.SubItems(1).Font = Font
        item.SubItems(2).Font = Font
        item.SubItems(3).Font = Font
        item.SubItems(4).Font = Font
        item.SubItems(5).Font = Font
        item.SubItems(6).Font = Font


        collection = Nothing

        item.UseItemStyleForSubItems = False
        item.Tag = GUID

        Return item
    End Function

    Private Sub Menu_Neu_Click(sender As Object, e As EventArgs) Handles Tool_Psi_Therm.Click, Menu_Importieren.Click

        Try
            ' The import form is opened with the arguments 0, 0 and ""; the refresh handler opens
            ' the same form with 1 and the selected record's GUID.
            Dim Waermebruecken_einlesen As New Form_Waermebruecke_einlesen(0, 0, "")
            Waermebruecken_einlesen.ShowDialog()
            ' The modal dialog is disposed explicitly because a form shown with ShowDialog is not
            ' disposed when it closes.
            Waermebruecken_einlesen.Dispose()
            ' The list is rebuilt after the dialog closes so records it added or changed appear.
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub Menu_Neu_Katalog_Click(sender As Object, e As EventArgs) Handles Tool_Katalog.Click, Menu_Neu_Katalog.Click

        Try
            ' The catalogue search dialog is modal; the list is rebuilt once it closes.
            Dim Katalog_einlesen As New Form_Gleichwertig_Suche
            Katalog_einlesen.ShowDialog()
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Tool_Beiblatt_2_Click(sender As Object, e As EventArgs) Handles Tool_Beiblatt_2.Click

        Try
            ' Same pattern with the GWN catalogue search dialog.
            Dim Katalog_einlesen As New Form_Katalog_GWN_Suche
            Katalog_einlesen.ShowDialog()
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Menu_Neu_Manuell_Click(sender As Object, e As EventArgs) Handles Menu_Neu_Manuell.Click, Tool_Manuell.Click
        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            Dim z As Integer
            ' Claims the first free slot (empty GUID) in 1 to 200, so new records fill gaps first
            ' and otherwise go at the end. When all 200 slots are taken the loop ends without
            ' effect.
            For z = 1 To 200
                With VB_Waermebruecke(z)

                    If .GUID = "" Then
                        ' The slot is marked used before the editor opens, so the detail form can
                        ' find the record by this GUID.
                        .GUID = System.Guid.NewGuid.ToString()
                        .Aktiv = True
                        .CalcType = "ManValue"
                        .CalcWithMultiTemp = False
                        ' The detail form receives only the GUID and finds the record itself.
                        Dim Detail As New Form_Waermebruecke_Detail(.GUID)
                        Detail.ShowDialog()
                        ListView_Waermebruecken_fuellen()
                        Exit For
                    End If
                End With
            Next z
            ' Any exception in this handler is swallowed without a message.
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Menu_Neu_Textzeile_Click(sender As Object, e As EventArgs) Handles Menu_Neu_Textzeile.Click, Tool_Textzeile.Click

        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            Dim z As Integer
            ' Same first-free-slot search as for manual entries, but the new record gets the type
            ' "Textzeile" and no multi-temperature flag is set.
            For z = 1 To 200
                With VB_Waermebruecke(z)

                    If .GUID = "" Then
                        .GUID = System.Guid.NewGuid.ToString()
                        .Aktiv = True
                        .CalcType = "Textzeile"
                        Dim Detail As New Form_Waermebruecke_Detail(.GUID)
                        Detail.ShowDialog()
                        ListView_Waermebruecken_fuellen()
                        Exit For
                    End If
                End With
            Next z
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Menu_Neu_PDF_Anhang_Click(sender As Object, e As EventArgs) Handles Menu_Neu_PDF_Anhang.Click, Tool_PDF.Click

        Try
            ' The PDF import dialog creates its own records; the list is rebuilt after it closes.
            Dim Waermebruecken_einlesen As New Form_Waermebruecke_PDF_einlesen
            Waermebruecken_einlesen.ShowDialog()
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Also runs on a double-click in the list. Each selected row with a non-empty Tag (summary
    ''' rows have an empty one) is looked up by GUID and opened in the editor that matches its
    ''' CalcType, one modal dialog after another.
    ''' </summary>
    Private Sub Menu_Bearbeiten_Click(sender As Object, e As EventArgs) Handles Menu_Bearbeiten.Click, Tool_Bearbeiten.Click, ListView1.DoubleClick
        Dim i As Integer
        Dim j As Integer
        Dim Variable As Integer
        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            For j = 0 To ListView1.Items.Count - 1
                If ListView1.Items(j).Selected = True Then
                    If ListView1.Items(j).Tag <> "" Then

                        ' Suchen der Variablen
                        i = 0
                        ' Linear search over slots 0 to 200 by GUID. If no slot matches, Variable
                        ' keeps the value from the last match, or 0 if there was none.
                        Do
                            If VB_Waermebruecke(i).GUID = ListView1.Items(j).Tag Then
                                Variable = i
                                Exit Do
                            End If
                            i = i + 1
                        Loop Until i > 200

                        Select Case VB_Waermebruecke(Variable).CalcType

                            ' All record types built by the detail form share one editor;
                            ' catalogue and GWN records each have their own.
                            Case "psiValue", "fValue", "ManValue", "Textzeile", "PDF", "Foto"
                                Dim Detail As New Form_Waermebruecke_Detail(ListView1.Items(j).Tag)
                                Detail.ShowDialog()

                            Case "Katalog2019"
                                Dim Katalog As New Form_Katalog_Detail_2019(ListView1.Items(j).Tag)
                                Katalog.ShowDialog()

                            Case "GWN"
                                Dim Katalog As New Form_Katalog_GWN_Detail(ListView1.Items(j).Tag)
                                Katalog.ShowDialog()

                        End Select
                    End If
                End If
            Next j
            ' A single rebuild after all selected rows have been edited.
            ListView_Waermebruecken_fuellen()
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Menu_Aktualisieren_Click(sender As Object, e As EventArgs) Handles Menu_Aktualisieren.Click, Tool_Aktualisieren.Click
        Dim positionszaehler As Integer
        Dim WB_GUID As String
        Try

            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            For positionszaehler = 0 To ListView1.Items.Count - 1
                If ListView1.Items(positionszaehler).Selected = True Then
                    ' Only the first selected row is used, and its Tag is passed to the import
                    ' form in mode 1.
                    WB_GUID = ListView1.Items(positionszaehler).Tag
                    Exit For
                End If
            Next positionszaehler
            Dim Waermebruecken_einlesen As New Form_Waermebruecke_einlesen(1, WB_GUID, "")
            Waermebruecken_einlesen.ShowDialog()
            Waermebruecken_einlesen.Dispose()
            ListView_Waermebruecken_fuellen()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Menu_WB_Pruefen_Click(sender As Object, e As EventArgs) Handles Menu_WB_Pruefen.Click
        ' Runs the check over all records and rebuilds the list, so any record whose Fehler flag
        ' is set is shown in OrangeRed.
        Class_Fehlerpruefung.WB_Pruefen(1)
        ListView_Waermebruecken_fuellen()
    End Sub




    Private Sub Menu_Loeschen_Click(sender As Object, e As EventArgs) Handles Menu_Loeschen.Click, Tool_Loeschen.Click
        Dim i As Integer
        Dim j As Integer
        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            For j = 0 To ListView1.Items.Count - 1
                If ListView1.Items(j).Selected = True Then
                    i = 1
                    Do
                        With VB_Waermebruecke(i)
                            If .GUID <> "" Then
                                If .GUID = ListView1.Items(j).Tag Then
                                    ' Clearing the GUID frees the slot, and the shift below closes
                                    ' the gap so occupied slots stay contiguous from slot 1.
                                    .GUID = ""
                                    .Aktiv = False
                                    ' Schieben ' ********
                                    Positionsnummer_Aufruecken(i, 200)
                                    ListView_Waermebruecken_fuellen()
                                    ' Reselecting index j keeps the cursor at the same position,
                                    ' which now holds the record that followed the deleted one, or
                                    ' the last row if the deleted one was at the end.
                                    LV_SelectFocus(ListView1, j, True)
                                    Exit Sub
                                End If
                            End If
                            i = i + 1
                        End With
                    Loop Until i > 200
                End If
            Next j
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Moves every slot above von down by one to close the gap at von: with von = 3 and bis = 200,
    ''' slot 4 goes to 3, 5 to 4 and so on up to 200 to 199, and slot 200 ends up free. The Single
    ''' parameters are converted to the Integer loop variable.
    ''' </summary>
    Private Sub Positionsnummer_Aufruecken(ByVal von As Single, ByVal bis As Single)
        ' ***************************************************************************************
        ' ***************************** Berechnungsprogramm  neu ********************************
        ' ***************************************************************************************
        Dim i As Integer
        Try
            For i = von To bis - 1
                VB_Waermebruecke(i) = VB_Waermebruecke(i + 1)
                ' Each source slot is marked free right after being copied, so the last slot in
                ' the range is left free when the loop ends.
                VB_Waermebruecke(i + 1).GUID = ""
                VB_Waermebruecke(i + 1).Aktiv = False
            Next i
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Selects and scrolls to one row, clamping Index to the item range so callers can pass an
    ''' index that has run past either end.
    ''' </summary>
    Public Sub LV_SelectFocus(ListView As ListView, Index As Integer, Optional RemoveSelection As Boolean = True)


        Try
            Dim LV As ListView = ListView

            ' Negative indices become 0 and indices past the end become the last row.
            If Index < 0 Then Index = 0
            ' On an empty list this clamping leaves Index at -1, the item access below throws, and
            ' the empty Catch absorbs it, so nothing is selected.
            If Index > LV.Items.Count - 1 Then Index = LV.Items.Count - 1
            ' Clearing first means the new row ends up as the only selected one.
            If RemoveSelection Then LV.SelectedItems.Clear()
            If Index < LV.Items.Count Then
                With LV.Items(Index)
                    .Selected = True
                    .EnsureVisible()
                    .Focused = True
                End With
            End If
            LV = Nothing
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Menu_Hochschieben_Click(sender As Object, e As EventArgs) Handles Menu_Hochschieben.Click, Tool_Hochschieben.Click
        Dim i As Integer
        Dim j As Integer
        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            For j = 1 To ListView1.Items.Count - 1
                If ListView1.Items(j).Selected = True Then
                    i = 1
                    Do
                        With VB_Waermebruecke(i)
                            If .GUID <> "" Then
                                If .GUID = ListView1.Items(j).Tag Then
                                    ' Swaps slot i with slot i-1 through slot 0 as the temporary
                                    ' slot; slot 0 is never listed, so its content does not show.
                                    VB_Waermebruecke(0) = VB_Waermebruecke(i)
                                    VB_Waermebruecke(i) = VB_Waermebruecke(i - 1)
                                    VB_Waermebruecke(i - 1) = VB_Waermebruecke(0)
                                    ListView_Waermebruecken_fuellen()
                                    ' Rows follow the occupied slots in order from slot 1, so the
                                    ' record now in slot i-1 is at row i-2; moving a record from
                                    ' slot 5 to slot 4 selects row 3.
                                    LV_SelectFocus(ListView1, i - 2, True)
                                    Exit Sub
                                End If
                            End If
                            i = i + 1
                        End With
                    Loop Until i > 200
                End If
            Next j
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Menu_Runterschieben_Click(sender As Object, e As EventArgs) Handles Menu_Runterschieben.Click, Tool_Runterschieben.Click
        Dim i As Integer
        Dim j As Integer

        Try
            ' ***************************************************************************************
            ' ***************************** Zeilen Zählen *******************************************
            ' ***************************************************************************************
            For j = 0 To ListView1.Items.Count - 2
                If ListView1.Items(j).Selected = True AndAlso ListView1.Items(j + 1).Tag <> "" Then
                    i = 1
                    Do
                        With VB_Waermebruecke(i)
                            If .GUID <> "" Then
                                If .GUID = ListView1.Items(j).Tag Then
                                    ' Swaps slot i with slot i+1 through slot 0 as the temporary
                                    ' slot.
                                    VB_Waermebruecke(0) = VB_Waermebruecke(i + 1)
                                    VB_Waermebruecke(i + 1) = VB_Waermebruecke(i)
                                    VB_Waermebruecke(i) = VB_Waermebruecke(0)
                                    ListView_Waermebruecken_fuellen()
                                    ' The record now sits in slot i+1, which is row i; moving from
                                    ' slot 3 to slot 4 selects row 3.
                                    LV_SelectFocus(ListView1, i, True)
                                    Exit Sub
                                End If
                            End If
                            i = i + 1
                        End With
                    Loop Until i > 200
                End If
            Next j
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Menu_Drucken_Click(sender As Object, e As EventArgs) Handles Menu_Drucken.Click, Tool_Drucken.Click

        Try
            ' Printing is handled by Form_Zentrale; this form only triggers it.
            Form_Zentrale.Aktion_Menu_Drucken()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Tool_KfW_Click(sender As Object, e As EventArgs) Handles Tool_KfW.Click
        Try
            ' Numbers 11 to 16 always open form C. For 17 to 19 the form follows
            ' Gleichwertigkeit_Art in the same way as the list layout: 0 opens form A and 1 opens
            ' form C. Other values open nothing. The forms are used through their VB default
            ' instances.
            Select Case (VB_Version.HerstellerNummer)
                Case 11 To 16
                    Form_Formblatt_KfW_C.ShowDialog()
                Case 16

                Case 17 To 19
                    Select Case VB_Randbedingungen.Gleichwertigkeit_Art
                        Case 0
                            Form_Formblatt_KfW_A.ShowDialog()
                        Case 1
                            Form_Formblatt_KfW_C.ShowDialog()
                    End Select
            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub Menu_Texte_Click(sender As Object, e As EventArgs) Handles Menu_Texte.Click, Tool_Texte.Click

        Try
            ' The texts dialog is used through its default instance; the list is rebuilt after it
            ' closes.
            Form_Waermebruecke_Texte_Automatik.ShowDialog()
            ListView_Waermebruecken_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ListView_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        Dim ListView As ListView = CType(sender, ListView)
    End Sub

    Private Sub ListView_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
    End Sub

    Private Sub ListView_DragLeave(sender As System.Object, e As System.EventArgs) Handles ListView1.DragLeave
        Dim ListView As ListView = CType(sender, ListView)
    End Sub

    Private Sub ListView_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragOver
        Dim ListView As ListView = CType(sender, ListView)
    End Sub

    Private Sub ListView_ItemDrag(sender As System.Object, e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Dim ListView As ListView = CType(sender, ListView)
    End Sub


    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
End Namespace
