' Shows and edits one boundary-condition record of a thermal bridge in the shared VB_Waermebruecke
' array, together with its list of coordinate points. The constructor turns the two GUIDs into
' array positions once, and every later handler reads and writes the record through those two
' indices. Load copies the record into the text boxes and starts a timer whose first tick fills
' the coordinate list. Saving writes the boxes back and closes the form. The coordinate handlers
' open a modal detail dialog per point, add a point in the first free slot, delete with shifting,
' or swap a point with a neighbour, then rebuild the list.
Namespace Start
Public Class Form_Waermebruecke_Randbedingungen_Detail

    'Form Variablen
    Dim Form_Guid As String
    ''' <summary>
    ''' Position of the thermal bridge in VB_Waermebruecke, set by the constructor scan; it stays 0
    ''' if no entry matches Form_Guid.
    ''' </summary>
    Dim Form_Guid_Nr As Integer
    ''' <summary>
    ''' GUID of the boundary record; it is handed on to the coordinate detail dialog together with
    ''' Form_Guid.
    ''' </summary>
    Dim Form_Guid_Randbedingungen As String
    ''' <summary>
    ''' Position of the boundary record in InputDataBoundaryList of the bridge at Form_Guid_Nr; it
    ''' stays 0 if no entry matches.
    ''' </summary>
    Dim Form_Guid_Randbedingungen_Nr As Integer


    ''' <summary>
    ''' Must be called with both GUIDs, because the indices found here are used unchanged by Load,
    ''' Save and every coordinate handler.
    ''' </summary>
    Sub New(ByVal GUID As String, ByVal GUID_Randbedingungen As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            'Hintergrundfarbe setzen
            Call FormHintergrundFarbe(VB_Version.Optik, Me)
            Call GroupBoxStyle(VB_Version.Optik, Group_Randbedingungen)
            Call GroupBoxStyle(VB_Version.Optik, Group_Koordinaten)

            'lokale Variablen initialisieren
            Me.Form_Guid = GUID
            Me.Form_Guid_Randbedingungen = GUID_Randbedingungen
            Dim Counter As Integer = 0

            'Arrayposition GUID suchen
            Do
                ' The scan covers indices 0 to 200 and does not stop at a hit, so if a GUID
                ' occurred twice the last match would win.
                With VB_Waermebruecke(Counter)
                    If .GUID = Me.Form_Guid Then
                        Me.Form_Guid_Nr = Counter
                    End If
                End With
                Counter = Counter + 1
            Loop Until Counter > 200

            'Arrayposition GUID_Randbedingungen suchen
            Counter = 0
            Do
                ' Searches only inside the bridge just found, over indices 0 to 100; it runs after
                ' the first loop because it depends on Form_Guid_Nr.
                With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Counter)
                    If .GUID = Me.Form_Guid_Randbedingungen Then
                        Me.Form_Guid_Randbedingungen_Nr = Counter
                    End If
                End With
                Counter = Counter + 1
            Loop Until Counter > 100

            'Mehrsprachigkeit

            Me.Text = MySprache(My.Settings.Beschriftung_Material)
            ' The form caption and this group box both use the material caption setting.
            Me.Group_Randbedingungen.Text = MySprache(My.Settings.Beschriftung_Material)
            Me.Group_Koordinaten.Text = MySprache(My.Settings.Beschriftung_Koordinaten)

            Me.Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Me.Label_ShortName.Text = MySprache(My.Settings.Beschriftung_Kurzbezeichnung)
            Me.Label_Nummer.Text = MySprache(My.Settings.Beschriftung_Nummer)
            Me.Label_Temperatur.Text = MySprache(My.Settings.Beschriftung_Temperatur)
            Me.Label_Rs.Text = MySprache(My.Settings.Beschriftung_RS)
            Me.Label_Laenge.Text = MySprache(My.Settings.Beschriftung_Laenge)
            Me.Label_Waermestrom.Text = MySprache(My.Settings.Beschriftung_Waermestrom)
            Me.Label_Typ.Text = MySprache(My.Settings.Beschriftung_Typ)
            Me.Check_Adiabat.Text = MySprache(My.Settings.Beschriftung_Adiabat)
            Me.Menu_Koordinaten_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)

        Catch ex As Exception
            ' Any failure during lookup or labelling is only shown; the form is still constructed
            ' with whatever indices were found so far.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Fills the editors from the record located by the constructor; nothing here converts
            ' or checks values before putting them in the boxes.
            With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr)
                Me.Text_Name.Text = .Name
                Me.Text_ShortName.Text = .ShortName
                Me.Text_Number.Text = .Number
                Me.Text_Temp.Text = .Temp
                Me.Text_Rs.Text = .Rs
                Me.Text_Laenge.Text = .Length
                Me.Text_Typ.Text = .Typ
                Me.Text_HeatFlow_q.Text = .HeatFlow_q
                Me.Check_Adiabat.Checked = .isAdiabat
                ' Puts the caret in the number field, which Save requires to be non-empty.
                Me.Text_Number.Select()
                ' Filling the list is left to Timer1 instead of being done here, so the record
                ' fields appear first and the list follows on the first tick.
                Me.Timer1.Start()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Stopping first makes the timer a one-shot, so the list is filled once after Load and
            ' later only by explicit refreshes.
            Timer1.Stop()
            'Daten laden
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Try
            ' The number is the only required field; an empty one keeps the form open and returns
            ' focus to it, while all other boxes are saved as typed.
            If Me.Text_Number.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Nummer))
                Me.Text_Number.Select()
                'ansonsten Werte Speichern und Fenster Schließen
            Else
                ' Writes every editor back into the same array slot that Load read from, then
                ' closes; cancelling by closing the window skips this step.
                With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr)
                    .Name = Me.Text_Name.Text
                    .ShortName = Me.Text_ShortName.Text
                    .Number = Me.Text_Number.Text
                    .Temp = Me.Text_Temp.Text
                    .Rs = Me.Text_Rs.Text
                    .Length = Me.Text_Laenge.Text
                    .Typ = Me.Text_Typ.Text
                    .HeatFlow_q = Me.Text_HeatFlow_q.Text
                    .isAdiabat = Me.Check_Adiabat.Checked
                End With
                ' Coordinate edits were already written to the array by the dialogs, so only the
                ' record fields are written here.
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Single refresh point used after load and after every coordinate change.
    ''' </summary>
    Private Sub ListView_fuellen()
        Try
            Call ListView_Koordinaten_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects and scrolls to a row after the list has been rebuilt. The index is clamped into
    ''' range, e.g. with 5 rows, 7 becomes 4 and -2 becomes 0.
    ''' </summary>
    Public Sub LV_SelectFocus(ByVal ListView As ListView, ByVal Index As Integer, Optional RemoveSelection As Boolean = True)
        Try
            With ListView
                'Prüfe auf fehlerhaften Index
                If Index < 0 Then Index = 0
                ' Any exception in this method is swallowed without a message, so a failed
                ' selection never interrupts the calling handler.
                If Index > .Items.Count - 1 Then Index = .Items.Count - 1
                'Auswahl entfernen
                If RemoveSelection Then .SelectedItems.Clear()
                'Prüfe auf leere Liste
                If Index < .Items.Count Then
                    'Neuen Index selektieren
                    With .Items(Index)
                        .Selected = True
                        .EnsureVisible()
                        .Focused = True
                    End With
                End If
            End With
        Catch ex As Exception
            'Nichts tun, ohne Fehlermeldung
        End Try
    End Sub

    Private Sub ListView_Koordinaten_fuellen()
        Try
            ' Clear removes the columns as well as the items, so the three columns are rebuilt on
            ' every refresh.
            Me.ListView_Koordinaten.Clear()
            ' The name column takes the form width minus 370 (two fixed 150-pixel columns plus
            ' 70), e.g. a 900-pixel form gives 530.
            Me.ListView_Koordinaten.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Me.Width - 300 - 70, HorizontalAlignment.Left)
            Me.ListView_Koordinaten.Columns.Add("X", 150, HorizontalAlignment.Center)
            Me.ListView_Koordinaten.Columns.Add("Y", 150, HorizontalAlignment.Center)
            Dim ZeilenFarbe As Color
            ' Starting at 1 gives the first row Zeilenfarbe1, the second row white, and so on
            ' alternately.
            Dim GewaehlteFarbe As Integer = 1

            With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr)
                ' Slot 0 is never listed because the move handlers use it as temporary storage;
                ' only slots 1 to 100 hold points.
                For index As Integer = 1 To 100
                    With .GeometryList(index)
                        ' An empty GUID marks a free slot, so deleted or never-used slots are
                        ' skipped.
                        If .GUID <> "" Then
                            'Farbe wählen
                            If GewaehlteFarbe = 0 Then
                                ZeilenFarbe = Color.White
                                GewaehlteFarbe = 1
                            Else
                                ZeilenFarbe = Zeilenfarbe1(VB_Version.Optik)
                                GewaehlteFarbe = 0
                            End If
                            'Eintrag erstellen
                            Me.ListView_Koordinaten.Items.Add(ListViewItem_Koordinaten(.GUID, .Name, .xCoord, .yCoord, ZeilenFarbe))
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row: the name as item text, then X and Y rounded to two decimals in the current
    ''' number format.
    ''' </summary>
    Function ListViewItem_Koordinaten(ByVal Guid As String, ByVal Bezeichnung As String, ByVal X As Double, ByVal Y As Double, ByVal Farbe As Color) As ListViewItem
        Dim listItem As New ListViewItem()
        With listItem.SubItems
            listItem.Text = Bezeichnung
            .Add(FormatNumber(X, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
            .Add(FormatNumber(Y, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
            listItem.BackColor = Farbe
            listItem.SubItems(1).BackColor = Farbe
            listItem.SubItems(2).BackColor = Farbe
        End With

        ' Turned off so the back colours set on the subitems are used instead of the item style.
        listItem.UseItemStyleForSubItems = False
        ' The GUID in Tag is how every handler maps a row back to its GeometryList slot, since row
        ' and slot numbers differ.
        listItem.Tag = Guid

        Return listItem
    End Function

    ''' <summary>
    ''' Opens a modal dialog for each selected row in turn; the list is rebuilt once after all
    ''' dialogs close.
    ''' </summary>
    Private Sub ListView_Koordinaten_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Koordinaten.DoubleClick
        Try
            Dim auswahl As Integer
            For auswahl = 0 To Me.ListView_Koordinaten.Items.Count - 1
                If Me.ListView_Koordinaten.Items(auswahl).Selected = True Then
                    Dim frmWaermebruecke_Randbedingungen_Koordinaten_Detail As New Form_Waermebruecke_Randbedingungen_Koordinaten_Detail(Me.Form_Guid, Me.Form_Guid_Randbedingungen, Me.ListView_Koordinaten.Items(auswahl).Tag)
                    frmWaermebruecke_Randbedingungen_Koordinaten_Detail.ShowDialog()
                    frmWaermebruecke_Randbedingungen_Koordinaten_Detail.Dispose()
                End If
            Next auswahl
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reserves the first free slot by giving it a fresh GUID before the dialog opens, so the
    ''' dialog can find that slot by GUID. When all 100 slots are in use, nothing happens.
    ''' </summary>
    Private Sub Menu_Koordinaten_Neu_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Neu.Click
        Try
            With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr)
                For index As Integer = 1 To 100
                    With .GeometryList(index)
                        If .GUID = "" Then
                            .GUID = Guid.NewGuid.ToString
                            Dim frmWaermebruecke_Randbedingungen_Koordinaten_Detail As New Form_Waermebruecke_Randbedingungen_Koordinaten_Detail(Me.Form_Guid, Me.Form_Guid_Randbedingungen, .GUID)
                            frmWaermebruecke_Randbedingungen_Koordinaten_Detail.ShowDialog()
                            frmWaermebruecke_Randbedingungen_Koordinaten_Detail.Dispose()
                            'Nach Bearbeitung Liste auffrischen
                            ListView_fuellen()
                            ' Only one point is added per click.
                            Exit For
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the double-click, started from the context menu.
    ''' </summary>
    Private Sub Menu_Koordinaten_Bearbeiten_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Bearbeiten.Click
        Try
            Dim auswahl As Integer
            For auswahl = 0 To Me.ListView_Koordinaten.Items.Count - 1
                If Me.ListView_Koordinaten.Items(auswahl).Selected = True Then
                    Dim frmWaermebruecke_Randbedingungen_Koordinaten_Detail As New Form_Waermebruecke_Randbedingungen_Koordinaten_Detail(Me.Form_Guid, Me.Form_Guid_Randbedingungen, Me.ListView_Koordinaten.Items(auswahl).Tag)
                    frmWaermebruecke_Randbedingungen_Koordinaten_Detail.ShowDialog()
                    frmWaermebruecke_Randbedingungen_Koordinaten_Detail.Dispose()
                End If
            Next auswahl
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the slot of the first selected row only, because the handler leaves as soon as it
    ''' has found it.
    ''' </summary>
    Private Sub Menu_Koordinaten_Loeschen_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Loeschen.Click
        Try
            Dim auswahl As Integer
            Dim index As Integer

            For auswahl = 0 To Me.ListView_Koordinaten.Items.Count - 1
                If Me.ListView_Koordinaten.Items(auswahl).Selected = True Then
                    For index = 1 To 100
                        With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(index)
                            If .GUID = Me.ListView_Koordinaten.Items(auswahl).Tag Then
                                .GUID = ""
                                ' Shifts the later slots down one place so filled slots stay
                                ' together from slot 1 upward.
                                Call Positionsnummer_Koordinaten_Aufruecken(index, 100)
                                ListView_fuellen()
                                ' Reselects the same row position, which now shows the following
                                ' point; on the last row the clamp selects the new last row.
                                Call LV_SelectFocus(ListView_Koordinaten, auswahl)
                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next auswahl

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves every slot from von+1 to bis one place down. E.g. deleting slot 3: slot 3 gets slot 4,
    ''' then slot 4's GUID is cleared, and so on, until slot 100's GUID is cleared.
    ''' </summary>
    Private Sub Positionsnummer_Koordinaten_Aufruecken(von As Single, bis As Single)
        Try
            Dim index As Integer

            ' The Single bounds are converted to Integer for the loop.
            For index = von To bis - 1
                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(index) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(index + 1)
                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(index + 1).GUID = ""
            Next index

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The loop starts at row 1, so the top row cannot move up; only the first selected row is
    ''' moved.
    ''' </summary>
    Private Sub Menu_Koordinaten_Hochschieben_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Hochschieben.Click
        Try
            Dim zaehler As Integer
            Dim auswahl As Integer
            For auswahl = 1 To Me.ListView_Koordinaten.Items.Count - 1
                If Me.ListView_Koordinaten.Items(auswahl).Selected = True Then
                    For zaehler = 1 To 100
                        With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler)
                            If .GUID = Me.ListView_Koordinaten.Items(auswahl).Tag Then
                                ' Swaps the slot with the one above it, using slot 0 as the
                                ' temporary copy.
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(0) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler)
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler - 1)
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler - 1) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(0)
                                ListView_fuellen()
                                ' Rows count from 0 and slots from 1, so a point now in slot
                                ' zaehler-1 is shown in row zaehler-2 when filled slots have no
                                ' gaps. E.g. slot 4 moves to slot 3, which is row 2.
                                Call LV_SelectFocus(ListView_Koordinaten, zaehler - 2)
                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next auswahl
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The loop stops at the next-to-last row, so the last row cannot move down; only the first
    ''' selected row is moved.
    ''' </summary>
    Private Sub Menu_Koordinaten_Runterschieben_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Runterschieben.Click
        Try
            Dim zaehler As Integer
            Dim auswahl As Integer
            For auswahl = 0 To Me.ListView_Koordinaten.Items.Count - 2
                If Me.ListView_Koordinaten.Items(auswahl).Selected = True Then
                    For zaehler = 1 To 100
                        With VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler)
                            If .GUID = Me.ListView_Koordinaten.Items(auswahl).Tag Then
                                ' Swaps the slot with the one below it, again using slot 0 as the
                                ' temporary copy.
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(0) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler + 1)
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler + 1) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler)
                                VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(zaehler) = VB_Waermebruecke(Me.Form_Guid_Nr).InputDataBoundaryList(Me.Form_Guid_Randbedingungen_Nr).GeometryList(0)
                                ListView_fuellen()
                                ' The point now sits in slot zaehler+1, which is row zaehler in
                                ' the rebuilt list. E.g. slot 2 moves to slot 3, which is row 2.
                                Call LV_SelectFocus(ListView_Koordinaten, zaehler)
                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next auswahl
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
