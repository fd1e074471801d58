' Loads one thermal-bridge record from the shared VB_Waermebruecke array into the detail form,
' writes it back on save, and fills the list views for its U-value, material and module
' sub-entries. Load copies the fields into the controls and starts Timer1. The first tick then
' fills the lists, sets focus and checks whether the imported source file has changed. Saving
' checks the required fields, then Daten_speichern writes the controls back to the matching record
' before the form closes. The double-click handlers open a modal detail dialog for a sub-entry and
' rebuild all lists afterwards so that edits show.
Imports System.IO
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    Private Sub Form_Bauelemente_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Load reads the record through the index Form_Guid_Nr, while Daten_speichern finds it
            ' again by comparing GUIDs. Both must point to the same array entry, or the form would
            ' show one record and save into another.
            With VB_Waermebruecke(Form_Guid_Nr)


                'Prüfung ob eine Datei importiert wurde
                If .Geladene_Datei_Pruefung = True Then
                    ' The file name and date are shown only when an import was recorded; otherwise
                    ' both boxes are blanked. Datei_pruefen later compares this stored date with
                    ' the file on disk.
                    Text_Datei_Name.Text = .Geladene_Datei_Name
                    Text_Datei_Datum.Text = .Geladene_Datei_Datum
                Else
                    Text_Datei_Name.Text = ""
                    Text_Datei_Datum.Text = ""
                End If


                ' --------------------------------
                ' Variablen
                ' --------------------------------

                Text_Bezeichnung.Text = .Bezeichnung
                Check_Aktiv.Value = .Aktiv
                Text_Lage.Text = .Lage
                Text_Kennung.Text = .Kennung

                Text_Laenge.Text = .Laenge
                Text_Formel.Text = .Laenge_Formel
                ' Runs right after the formula text is set, so anything it derives reflects the
                ' loaded formula and not the designer default.
                Text_Formel_Berechnen()

                Text_Psi_Manuell.Text = .Psi_Manuell

                ' --------------------------------
                ' Berechnungs-Art
                ' --------------------------------

                Dim Position_Art As Integer
                ' Maps the stored type string (plus the multi-temperature flag for psi) to the
                ' item data used in Combo_Berechnungsart: psiValue gives 0 or 1, fValue 2,
                ' ManValue 3, Textzeile 4, PDF 5. For an unknown string, the message appears and
                ' Position_Art keeps its default of 0, so the plain psi entry is selected.
                Select Case .CalcType

                    Case "psiValue"
                        If .CalcWithMultiTemp = False Then
                            Position_Art = 0
                        ElseIf .CalcWithMultiTemp = True Then
                            Position_Art = 1
                        End If

                    Case "fValue"
                        Position_Art = 2

                    Case "ManValue"
                        Position_Art = 3

                    Case "Textzeile"
                        Position_Art = 4

                    Case "PDF"
                        Position_Art = 5

                    Case Else
                        MsgBox("Diesen Typ gibt es hier nicht")

                End Select

                ' Picks the combo item whose VB6-style item data equals Position_Art. If several
                ' items match, the last one wins because the loop never exits early. If none
                ' matches, the current selection stays as it is. The same lookup pattern is used
                ' for Quelle, the L2D choice and the Beiblatt 2 section.
                For i = 0 To Combo_Berechnungsart.Items.Count - 1
                    If GetItemData(Combo_Berechnungsart, i) = Position_Art Then Combo_Berechnungsart.SelectedIndex = i
                Next

                'Quelle
                For i = 0 To Combo_Quelle.Items.Count - 1
                    If GetItemData(Combo_Quelle, i) = .Quelle Then Combo_Quelle.SelectedIndex = i
                Next

                With .Generell
                    Text_Position.Text = .PositionNum
                    Text_Positionsbezeichnung.Text = .PositionName
                    Text_Bemerkung_1.Text = .Remark1
                    Text_Bemerkung_2.Text = .Remark2
                    Text_Bemerkung_3.Text = .Remark3
                    Text_Bemerkung_4.Text = .Remark4
                End With

                ' --------------------------------
                ' Ergebnisse
                ' --------------------------------

                With .ResultsPsiValueCalculation
                    ' Result values are only displayed here. Daten_speichern writes them back only
                    ' when it is called with Art 0.
                    Text_Psi_Wert.Text = .Value_Psi
                    Text_Leitwert_L2D.Text = .Value_L2D
                End With

                With .ResultsFValueCalculation
                    Text_CriticalTemperature.Text = .CriticalTemperature
                    Text_f_Rsi.Text = .Value_f_Rsi
                End With

                ' --------------------------------
                ' Bilder
                ' --------------------------------

                Bilder_laden()

                ' --------------------------------
                ' Ergebnis L2D-Vergleich
                ' --------------------------------
                For i = 0 To Auswahl_L2D_Psi_Wert.Items.Count - 1
                    ' Restores which psi value was chosen for the L2D comparison. Daten_speichern
                    ' keeps this choice only for calculation type 1 and resets it to 0 otherwise.
                    If GetItemData(Auswahl_L2D_Psi_Wert, i) = .L2dCalculation.Auswahl_PsiValue Then Auswahl_L2D_Psi_Wert.SelectedIndex = i
                Next


                ' --------------------------------
                ' Varianten
                ' --------------------------------
                Switch_Variante_0.Value = .Variante_0
                Switch_Variante_1.Value = .Variante_1
                Switch_Variante_2.Value = .Variante_2
                Switch_Variante_3.Value = .Variante_3
                Switch_Variante_4.Value = .Variante_4

                ' --------------------------------
                ' Beiblatt 2
                ' --------------------------------

                For i = 0 To Combo_Abschnitt_Beiblatt_2.Items.Count - 1
                    If GetItemData(Combo_Abschnitt_Beiblatt_2, i) = .Abschnitt_Beiblatt_2 Then Combo_Abschnitt_Beiblatt_2.SelectedIndex = i
                Next

                ' --------------------------------
                ' Timer
                ' --------------------------------
                Timer1.Start()

            End With

        Catch ex As Exception
            ' Any failure while filling the controls stops the rest of the load; controls that are
            ' not reached keep their designer values.
            MsgBox(ex.Message & " / " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Started at the end of Load, this tick stops the timer first so its work runs exactly once.
    ''' The list filling, focus and file check therefore happen after the load handler has returned.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Timer1.Stop()

            ListView_fuellen()

            ' Focus goes to the formula box when it is visible, and otherwise to the name field.
            If Text_Formel.Visible = True Then
                Text_Formel.Select()
            Else
                Text_Bezeichnung.Select()
            End If

            Datei_pruefen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the imported project file still exists and whether it was written after the
    ''' date stored at import. A missing file is checked first, so the date comparison only runs on
    ''' an existing path with an import flag set.
    ''' </summary>
    Private Sub Datei_pruefen()

        Try

            'Prüfung öb Datei noch vorhanden ist
            Dim Datei_DateiVorhanden As Boolean = System.IO.File.Exists(VB_Waermebruecke(Form_Guid_Nr).Geladene_Datei_Name)
            If Datei_DateiVorhanden = True Then

                If VB_Waermebruecke(Form_Guid_Nr).Geladene_Datei_Pruefung = True Then

                    'Prüfung Datei ist aktuell?
                    Dim DateiAktuellVersion_Datum_LWP As DateTime = File.GetLastWriteTime(VB_Waermebruecke(Form_Guid_Nr).Geladene_Datei_Name)

                    Dim Datei_Datum As DateTime
                    Datei_Datum = VB_Waermebruecke(Form_Guid_Nr).Geladene_Datei_Datum

                    ' Counts the minutes from the stored import date to the file's last write
                    ' time; the week arguments only matter for week-based intervals. For example,
                    ' stored 10:00 and written 10:05 gives 5, which shows the hint. An equal or
                    ' earlier write time gives 0 or less and counts as current.
                    Dim Datei_Aktualität As Long = DateDiff(DateInterval.Minute, Datei_Datum, DateiAktuellVersion_Datum_LWP, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If Datei_Aktualität > 0 Then
                        ' The same warning goes to both labels, but only Hinweistext_Datei_Status
                        ' is made visible or hidden, depending on the outcome.
                        Text_Datei_Status.Text = "Hinweis: Die importierte Projektdatei wurde mit einem neuerem Datum gespeichert."
                        Hinweistext_Datei_Status.Text = "Hinweis: Die importierte Projektdatei wurde mit einem neuerem Datum gespeichert."
                        Hinweistext_Datei_Status.Visible = True
                    Else
                        Text_Datei_Status.Text = "Die importierte Projektdatei ist aktuell."
                        Hinweistext_Datei_Status.Visible = False
                    End If

                Else
                    Text_Datei_Status.Text = "Es wurde keine Statusprüfung durchgeführt."
                    Hinweistext_Datei_Status.Visible = False
                End If

            Else
                Text_Datei_Status.Text = "Die Quelldatei konnte nicht gefunden werden. Es konnte keine Statusprüfung durchgeführt werden."
                Hinweistext_Datei_Status.Visible = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " / " & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Checks the required fields before saving. A name is always needed. A Kennung is only needed
    ''' for the psi, multi-temperature psi, f and manual types (0 to 3), not for Textzeile or PDF.
    ''' On a failed check the offending box gets focus and nothing is saved.
    ''' </summary>
    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click

        Try

            '-------------------------------------
            'Prüfen ob Daten vorhanden sind

            'Name
            If Text_Bezeichnung.Text = "" Then
                MsgBox("Bitte geben Sie eine Bezeichnung ein.")
                Text_Bezeichnung.Select()
                Exit Sub
            End If

            'Berechnungsart
            Select Case GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)

                Case 0, 1, 2, 3

                    'Kennung (Kurzbezeichnung)
                    If Text_Kennung.Text = "" Then
                        MsgBox("Bitte geben Sie eine Kennung (Kurzbezeichnung) ein.")
                        Text_Kennung.Select()
                        Exit Sub
                    End If

            End Select

            '-------------------------------------
            Daten_speichern(0)

            ' The form closes only after Daten_speichern has returned. Exceptions raised there are
            ' caught inside it, so the form closes even then.
            Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the control values into every VB_Waermebruecke entry from index 0 to 200 whose GUID
    ''' equals Form_Guid. The loop does not stop at the first match. Art 0, as passed by
    ''' Button_Speichern_Click, also writes the Generell block and both result groups; any other
    ''' value leaves those untouched.
    ''' </summary>
    Private Sub Daten_speichern(ByVal Art As Integer)
        Try

            'Waermebruecke suchen
            For lauf = 0 To 200

                With VB_Waermebruecke(lauf)

                    If .GUID = Form_Guid Then

                        ' --------------------------------
                        ' Variablen
                        ' --------------------------------

                        .Bezeichnung = Text_Bezeichnung.Text
                        .Aktiv = Check_Aktiv.Value
                        .Lage = Text_Lage.Text
                        .Kennung = Text_Kennung.Text

                        .Laenge = Text_Laenge.Text
                        .Laenge_Formel = Text_Formel.Text
                        .Psi_Manuell = Text_Psi_Manuell.Text

                        ' This is the inverse of the mapping in Load. For example, item data 1
                        ' stores "psiValue" with CalcWithMultiTemp True, while every non-psi type
                        ' clears the flag.
                        Select Case GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                            Case 0
                                .CalcType = "psiValue"
                                .CalcWithMultiTemp = False
                            Case 1
                                .CalcType = "psiValue"
                                .CalcWithMultiTemp = True
                            Case 2
                                .CalcType = "fValue"
                                .CalcWithMultiTemp = False
                            Case 3
                                .CalcType = "ManValue"
                                .CalcWithMultiTemp = False
                            Case 4
                                .CalcType = "Textzeile"
                                .CalcWithMultiTemp = False
                            Case 5
                                .CalcType = "PDF"
                                .CalcWithMultiTemp = False
                            Case Else
                                MsgBox("Diesen Typ gibt es hier nicht")
                        End Select


                        ' Stores the item data of the selected Quelle entry, not its index or its
                        ' text.
                        .Quelle = GetItemData(Combo_Quelle, Combo_Quelle.SelectedIndex)

                        If Art = 0 Then
                            With .Generell
                                .PositionNum = Text_Position.Text
                                .PositionName = Text_Positionsbezeichnung.Text
                                .Remark1 = Text_Bemerkung_1.Text
                                .Remark2 = Text_Bemerkung_2.Text
                                .Remark3 = Text_Bemerkung_3.Text
                                .Remark4 = Text_Bemerkung_4.Text
                            End With

                            ' --------------------------------
                            ' Ergebnisse
                            ' --------------------------------
                            With .ResultsPsiValueCalculation
                                .Value_Psi = Text_Psi_Wert.Text
                                .Value_L2D = Text_Leitwert_L2D.Text
                            End With

                            With .ResultsFValueCalculation
                                .CriticalTemperature = Text_CriticalTemperature.Text
                                .Value_f_Rsi = Text_f_Rsi.Text
                            End With

                        End If

                        ' --------------------------------
                        ' Ergebnis L2D-Vergleich
                        ' --------------------------------
                        Select Case GetItemData(Combo_Berechnungsart, Combo_Berechnungsart.SelectedIndex)
                            ' Only the multi-temperature psi type (1) keeps the chosen L2D psi
                            ' value; every other type stores 0.
                            Case 1
                                .L2dCalculation.Auswahl_PsiValue = GetItemData(Auswahl_L2D_Psi_Wert, Auswahl_L2D_Psi_Wert.SelectedIndex)
                            Case Else
                                .L2dCalculation.Auswahl_PsiValue = 0
                        End Select


                        ' --------------------------------
                        ' Varianten
                        ' --------------------------------
                        .Variante_0 = Switch_Variante_0.Value
                        .Variante_1 = Switch_Variante_1.Value
                        .Variante_2 = Switch_Variante_2.Value
                        .Variante_3 = Switch_Variante_3.Value
                        .Variante_4 = Switch_Variante_4.Value

                        ' --------------------------------
                        ' Beiblatt 2
                        ' --------------------------------
                        .Abschnitt_Beiblatt_2 = GetItemData(Combo_Abschnitt_Beiblatt_2, Combo_Abschnitt_Beiblatt_2.SelectedIndex)
                        .Abschnitt_Beiblatt_2_Nummer = Text_Abschnitt_Beiblatt_2_Nummer.Text
                        .Abschnitt_Beiblatt_2_Text = Text_Abschnitt_Beiblatt_2_Text.Text

                        ' Every save through this form sets Gleichwertigkeit.Art to 2, whatever it
                        ' was before.
                        .Gleichwertigkeit.Art = 2

                    End If

                End With

            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads up to four pictures (boundary, hatched, gradient, isotherm) from the temp folder into
    ''' the four picture boxes. A picture whose file does not exist is skipped, and its box keeps
    ''' whatever image it had. Image.FromFile keeps the file open until the image is disposed.
    ''' Unlike the other loaders, this method has no Try block, so its exceptions reach the Load
    ''' handler's catch.
    ''' </summary>
    Private Sub Bilder_laden()

        With VB_Waermebruecke(Form_Guid_Nr)

            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureBoundary) Then UltraPictureBox1.Image = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureBoundary))

            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureHatched) Then UltraPictureBox2.Image = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureHatched))

            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureGradient) Then UltraPictureBox3.Image = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureGradient))

            If System.IO.File.Exists(VB_Version.TempPfad & "\" & .SystemPictures.PictureIsotherm) Then UltraPictureBox4.Image = System.Drawing.Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .SystemPictures.PictureIsotherm))


        End With


    End Sub

    ''' <summary>
    ''' Rebuilds every list view from the current record data. The timer tick calls it, and so do
    ''' the double-click handlers after a detail dialog closes.
    ''' </summary>
    Private Sub ListView_fuellen()
        ListView_UWert_fuellen()
        ListView_Material_fuellen()
        ListView_Module_fuellen()
        ListView_Berechnungen_fuellen()
        ListView_Randbedingungen_fuellen()
        ListView_L2D_fuellen()
    End Sub

    ''' <summary>
    ''' Selects and scrolls to one row, first clamping Index into the range 0 to Count-1. For
    ''' example, Index 7 with 5 items becomes 4, and -3 becomes 0. On an empty list the clamp gives
    ''' -1, so the guard below skips selection; a cleared selection stays cleared.
    ''' </summary>
    Public Sub LV_SelectFocus(ListView As ListView, Index As Integer, Optional RemoveSelection As Boolean = True)

        Try
            With ListView
                If Index < 0 Then Index = 0
                If Index > .Items.Count - 1 Then Index = .Items.Count - 1
                If RemoveSelection = True Then .SelectedItems.Clear()
                If Index >= 0 AndAlso Index < .Items.Count Then
                    With .Items(Index)
                        .Selected = True
                        .EnsureVisible()
                        .Focused = True
                    End With
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ListView_UWert_fuellen()

        Try

            ' ListView.Clear removes the columns as well as the items, which is why all columns
            ' are added again on every refresh.
            ListView_UWert.Clear()
            ' The name column takes the form width minus 390 pixels, leaving room for the three
            ' 100-pixel value columns plus some margin. The width is recalculated on each refresh.
            ListView_UWert.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Width - 300 - 90, HorizontalAlignment.Left)
            ListView_UWert.Columns.Add(MySprache(My.Settings.Beschriftung_U_Wert), 100, HorizontalAlignment.Center)
            ListView_UWert.Columns.Add(MySprache(My.Settings.Beschriftung_Fx), 100, HorizontalAlignment.Center)
            ListView_UWert.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 100, HorizontalAlignment.Center)

            ' Row shading alternates, starting with the tint from Zeilenfarbe1 on the first shown
            ' row. Entries skipped for an empty GUID do not switch the colour, so the stripes stay
            ' regular across the visible rows.
            Dim RowColor As Integer = 1
            Dim RowColorCode As Color

            With VB_Waermebruecke(Form_Guid_Nr)

                ' Slots 1 to 20 of InputDataUValueList are scanned and slot 0 is not read. An
                ' empty GUID marks a free slot.
                For lauf = 1 To 20
                    With .InputDataUValueList(lauf)

                        'Prüfung ob Listeneintrag vorhanden ist
                        If .GUID = "" Then Continue For

                        'Farbe festlegen
                        If RowColor = 0 Then
                            RowColorCode = Color.White
                            RowColor = 1
                        Else
                            RowColorCode = Zeilenfarbe1(VB_Version.Optik)
                            RowColor = 0
                        End If

                        ListView_UWert.Items.Add(ListViewItem_UWert(.GUID, .Name, .ValueU, .Fx, .ValueLength, RowColorCode))
                    End With
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one row with the name as the item text and U-value, Fx and length as sub-items. The
    ''' values are formatted with 3, 2 and 3 decimals, so a U-value of 0.2 becomes 0.200 with the
    ''' current culture's separator.
    ''' </summary>
    Function ListViewItem_UWert(ByVal Guid As String, ByVal Bezeichnung As String, ByVal ValueU As Double, ByVal Fx As Double, ByVal ValueLength As Double, ByVal Farbe As Color) As ListViewItem

        Dim item As New ListViewItem()

        With item.SubItems
            item.Text = Bezeichnung

            .Add(FormatNumber(ValueU, 3))
            .Add(FormatNumber(Fx, 2))
            .Add(FormatNumber(ValueLength, 3))
            item.BackColor = Farbe
            item.SubItems.Item(1).BackColor = Farbe
            item.SubItems.Item(2).BackColor = Farbe
            item.SubItems.Item(3).BackColor = Farbe
        End With
        ' Without this setting, the sub-items would take the item's style and their own back
        ' colours would be ignored.
        item.UseItemStyleForSubItems = False

        'ItemValue für die enthaltene ID...
        item.Tag = Guid

        Return item
    End Function

    ''' <summary>
    ''' A modal U-value detail dialog opens for each selected row in turn, given the parent GUID and
    ''' the row's GUID. After the last dialog closes, every list is rebuilt.
    ''' </summary>
    Private Sub ListView_UWert_DoubleClick(sender As Object, e As EventArgs) Handles ListView_UWert.DoubleClick

        Try

            For i = 0 To ListView_UWert.Items.Count - 1
                If ListView_UWert.Items(i).Selected = True Then
                    Dim OpenGuid As String = ListView_UWert.Items(i).Tag

                    Dim openform1 As New Form_Waermebruecke_UWert_Detail(Form_Guid, OpenGuid)
                    openform1.ShowDialog()
                    ' Dispose is needed because a form shown with ShowDialog is not disposed when
                    ' it closes.
                    openform1.Dispose()
                End If
            Next

            ListView_fuellen()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same scheme as the U-value list, but scans InputDataAreaList slots 1 to 100 and
    ''' shows short name and both lambda values.
    ''' </summary>
    Private Sub ListView_Material_fuellen()

        Try

            ListView_Material.Clear()
            ListView_Material.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Width - 300 - 90, HorizontalAlignment.Left)
            ListView_Material.Columns.Add(MySprache(My.Settings.Beschriftung_Kurzname), 100, HorizontalAlignment.Center)
            ListView_Material.Columns.Add(MySprache(My.Settings.Beschriftung_Lambda_X), 100, HorizontalAlignment.Center)
            ListView_Material.Columns.Add(MySprache(My.Settings.Beschriftung_Lambda_Y), 100, HorizontalAlignment.Center)

            Dim RowColor As Integer = 1
            Dim RowColorCode As Color

            With VB_Waermebruecke(Form_Guid_Nr)

                For lauf = 1 To 100
                    With .InputDataAreaList(lauf)

                        'Prüfung ob Listeneintrag vorhanden ist
                        If .GUID = "" Then Continue For

                        'Farbe festlegen
                        If RowColor = 0 Then
                            RowColorCode = Color.White
                            RowColor = 1
                        Else
                            RowColorCode = Zeilenfarbe1(VB_Version.Optik)
                            RowColor = 0
                        End If

                        ListView_Material.Items.Add(ListViewItem_Material(.GUID, .Name, .ShortName, .Lambda, .LambdaY, RowColorCode))
                    End With
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Lambda and LambdaY are shown with 3 decimals, while the short name is shown unformatted.
    ''' </summary>
    Function ListViewItem_Material(ByVal Guid As String, ByVal Name As String, ByVal ShortName As String, ByVal Lambda As Double, ByVal LambdaY As Double, ByVal Farbe As Color) As ListViewItem

        Dim item As New ListViewItem()

        With item.SubItems
            item.Text = Name
            .Add(ShortName)
            .Add(FormatNumber(Lambda, 3))
            .Add(FormatNumber(LambdaY, 3))
            item.BackColor = Farbe
            item.SubItems.Item(1).BackColor = Farbe
            item.SubItems.Item(2).BackColor = Farbe
            item.SubItems.Item(3).BackColor = Farbe
        End With
        item.UseItemStyleForSubItems = False

        'ItemValue für die enthaltene ID...
        item.Tag = Guid

        Return item
    End Function

    ''' <summary>
    ''' Same pattern as the U-value double-click, opening the material detail dialog for each
    ''' selected row.
    ''' </summary>
    Private Sub ListView_Material_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Material.DoubleClick

        Try

            For i = 0 To ListView_Material.Items.Count - 1
                If ListView_Material.Items(i).Selected = True Then
                    Dim OpenGuid As String = ListView_Material.Items(i).Tag

                    Dim openform1 As New Form_Waermebruecke_Material_Detail(Form_Guid, OpenGuid)
                    openform1.ShowDialog()
                    openform1.Dispose()
                End If
            Next

            ListView_fuellen()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The module list puts a 40-pixel number column first, so the name column is 340 pixels
    ''' narrower than the form width, minus the same 90-pixel margin. Slots 1 to 20 of ModuleList
    ''' are scanned.
    ''' </summary>
    Private Sub ListView_Module_fuellen()

        Try

            ListView_Module.Clear()

            ListView_Module.Columns.Add("Nr.", 40, HorizontalAlignment.Center)
            ListView_Module.Columns.Add("Name", Width - 340 - 90, HorizontalAlignment.Left)
            ListView_Module.Columns.Add("L_mod", 100, HorizontalAlignment.Center)
            ListView_Module.Columns.Add("L2D_Mod", 100, HorizontalAlignment.Center)
            ListView_Module.Columns.Add("L_x", 100, HorizontalAlignment.Center)

            Dim RowColor As Integer = 1
            Dim RowColorCode As Color

            With VB_Waermebruecke(Form_Guid_Nr)

                For lauf = 1 To 20
                    With .ModuleList(lauf)

                        ' An empty GUID marks an unused module slot, which is skipped without
                        ' switching the row colour.
                        If .GUID = "" Then Continue For

                        'Farbe festlegen
                        If RowColor = 0 Then
                            RowColorCode = Color.White
                            RowColor = 1
                        Else
                            RowColorCode = Zeilenfarbe1(VB_Version.Optik)
                            RowColor = 0
                        End If

                        ListView_Module.Items.Add(ListViewItem_Module(.GUID, .Name, .Nr, .L_mod, .L2D_mod, .L_x, RowColorCode))

                    End With
                Next

            End With

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other row builders, the module number is the item text and the name is the first
    ''' sub-item, followed by L_mod, L2D_mod and L_x with 3 decimals each. All four sub-items get
    ''' the row colour.
    ''' </summary>
    Function ListViewItem_Module(ByVal Guid As String, ByVal Name As String, ByVal Nr As String, L_mod As Double, L2D_mod As Double, L_x As Double, ByVal Farbe As Color) As ListViewItem

        Dim item As New ListViewItem()

        With item.SubItems
            item.Text = Nr
            .Add(Name)
            .Add(FormatNumber(L_mod, 3))
            .Add(FormatNumber(L2D_mod, 3))
            .Add(FormatNumber(L_x, 3))
            item.BackColor = Farbe
            item.SubItems.Item(1).BackColor = Farbe
            item.SubItems.Item(2).BackColor = Farbe
            item.SubItems.Item(3).BackColor = Farbe
            item.SubItems.Item(4).BackColor = Farbe
        End With
        item.UseItemStyleForSubItems = False

        'ItemValue für die enthaltene ID...
        item.Tag = Guid

        Return item
    End Function

End Class

End Namespace
