' Shows and edits one material of a thermal-bridge record, held in the shared VB_Waermebruecke
' array, together with that material's list of coordinate points. The constructor finds the record
' and the material by GUID and stores their array positions; every later handler reads and writes
' the shared data through those two positions. Loading fills the text fields and starts a timer
' whose first tick builds the coordinate list. The menu handlers add, edit, delete or reorder
' points in GeometryList slots 1 to 100, then rebuild the list. A point's GUID, kept in each list
' item's Tag, links the row back to its slot.
Namespace Start
Public Class Form_Waermebruecke_Material_Detail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GUID of the thermal-bridge record this form works on, passed on to the coordinate detail
    ''' dialog.
    ''' </summary>
    Private Form_Guid As String
    ''' <summary>
    ''' Array position of that record in VB_Waermebruecke, found once in the constructor and used by
    ''' every access.
    ''' </summary>
    Private Form_Guid_Nr As Integer
    Private Form_Guid_Material As String
    ''' <summary>
    ''' Position of the material within the record's InputDataAreaList, set in the constructor.
    ''' </summary>
    Private Form_Guid_Material_Nr As Integer
    Public Sub New(ByVal GUID As String,
                   ByVal GUID_UWert As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            FormHintergrundFarbe(VB_Version.Optik, Me)
            GroupBoxStyle(VB_Version.Optik, Group_Material)
            GroupBoxStyle(VB_Version.Optik, Group_Koordinaten)

            'Initialisierung der Datenbankvariablen für den Zugriff
            Form_Guid = GUID
            Form_Guid_Material = GUID_UWert

            'Aufnahme der Positionsnummer des aufrufenden Datensatzes
            Dim i As Integer
            ' Scans slots 0 to 200 without stopping early, so the last matching slot wins. If no
            ' slot matches, the number stays 0.
            For i = 0 To 200
                With VB_Waermebruecke(i)
                    If .GUID = Form_Guid Then
                        Form_Guid_Nr = i
                    End If
                End With
            Next i
            ' Same search within the found record's material list (slots 0 to 100). It depends on
            ' Form_Guid_Nr having been set by the loop above.
            For i = 0 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i)
                    If .GUID = Form_Guid_Material Then
                        Form_Guid_Material_Nr = i
                    End If
                End With
            Next i

            'Beschriftungsanpassungen
            Me.Text = MySprache(My.Settings.Beschriftung_Material)
            Group_Material.Text = MySprache(My.Settings.Beschriftung_Material)
            Group_Koordinaten.Text = MySprache(My.Settings.Beschriftung_Koordinaten)
            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_ShortName.Text = MySprache(My.Settings.Beschriftung_Kurzbezeichnung)
            Label_LambdaX.Text = MySprache(My.Settings.Beschriftung_LambdaX)
            Label_LambdaY.Text = MySprache(My.Settings.Beschriftung_LambdaY)
            Menu_Koordinaten_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Anzeigen)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the material's values into the text boxes and shows its picture if the file exists in
    ''' the temp folder.
    ''' </summary>
    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr)
                Text_Name.Text = .Name
                Text_ShortName.Text = .ShortName
                Text_LambdaX.Text = .Lambda
                Text_LambdaY.Text = .LambdaY
                If IO.File.Exists(VB_Version.TempPfad & "\" & .PictureMaterial) = True Then
                    UltraPictureBox1.Image = Image.FromFile(IO.Path.Combine(VB_Version.TempPfad, .PictureMaterial))
                End If
            End With
            Text_Name.Select()
            ' Filling the coordinate list is deferred to the first timer tick, so it runs after
            ' the form has finished loading.
            Timer1.Start()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Try
            ' Stopping first makes the timer fire only once.
            Timer1.Stop()
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Try
            ' An empty name blocks saving and returns focus to the name box. The other fields are
            ' written without checks.
            If Text_Name.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Bezeichnung))
                Text_Name.Select()
                Exit Sub
            End If
            ' Writes straight into the shared array. Closing without this button leaves the data
            ' unchanged.
            With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr)
                .Name = Text_Name.Text
                .ShortName = Text_ShortName.Text
                .Lambda = Text_LambdaX.Text
                .LambdaY = Text_LambdaY.Text
            End With
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Allgemeine Funktionen
    Private Sub ListView_fuellen()
        Try
            ListView_Koordinaten_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selects, scrolls to and focuses one item. The index is clamped to the list, so a position
    ''' past the end selects the last item. Any exception is swallowed.
    ''' </summary>
    Public Sub LV_SelectFocus(ByVal ListView As ListView,
                              ByVal Index As Integer,
                              Optional ByVal RemoveSelection As Boolean = True)
        'Markieren und Fokusieren eines Items
        Try
            With ListView
                'Abgleich, ob die Variable Index in einem zulässigen Wertebereich liegt.
                If Index < 0 Then
                    Index = 0
                End If
                ' Example: with 4 items an index of 7 becomes 3.
                If Index > .Items.Count - 1 Then
                    Index = .Items.Count - 1
                End If

                'Selection entfernen
                If RemoveSelection = True Then
                    .SelectedItems.Clear()
                End If

                If Index < .Items.Count Then
                    With .Items(Index)
                        'Markieren des in der Variable Index bezeichneten Elements.
                        .Selected = True

                        'Das in der Variable Index bezeichnete Element wird sichtbar gemacht.
                        .EnsureVisible()

                        'Fokussieren des in der Variable Index bezeichneten Elements.
                        .Focused = True
                    End With
                End If
            End With
        Catch
        End Try
    End Sub

    'Koordinaten
    Private Sub ListView_Koordinaten_fuellen()
        Try
            ' Clear also removes the columns, so they are rebuilt on every refill.
            ListView_Koordinaten.Clear()
            ' The name column takes the form width minus the two 150-pixel number columns and a
            ' 70-pixel margin. Example: a width of 900 gives 530.
            ListView_Koordinaten.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Me.Width - 300 - 70, HorizontalAlignment.Left)
            ListView_Koordinaten.Columns.Add("X", 150, HorizontalAlignment.Center)
            ListView_Koordinaten.Columns.Add("Y", 150, HorizontalAlignment.Center)

            Dim BackColor As Color
            Dim Counter As Integer
            Dim i As Integer

            ' Starting at 1 gives the first row Zeilenfarbe1, the second white, and so on
            ' alternately.
            Counter = 1
            With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr)
                ' Slot 0 is left out because the move handlers use it as swap space. Empty GUIDs
                ' mark free slots.
                For i = 1 To 100
                    With .GeometryList(i)
                        If .GUID <> "" Then
                            If Counter = 0 Then
                                BackColor = Color.White
                                Counter = 1
                            Else
                                BackColor = Zeilenfarbe1(VB_Version.Optik)
                                Counter = 0
                            End If
                            ListView_Koordinaten.Items.Add(ListViewItem_Koordinaten(.GUID, .Name, .xCoord, .yCoord, BackColor))
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a three-column row: name, then X and Y formatted to two decimals (1.5 becomes 1.50).
    ''' The GUID is stored in Tag so the handlers can find the slot again.
    ''' </summary>
    Public Function ListViewItem_Koordinaten(ByVal Guid As String,
                                             ByVal Bezeichnung As String,
                                             ByVal X As Double,
                                             ByVal Y As Double,
                                             ByVal Farbe As Color) As ListViewItem
        Dim Eintrag As New ListViewItem
        With Eintrag
            With .SubItems
                'Fügt die Bezeichnung und die Koordinaten X und Y hinzu.
                Eintrag.Text = Bezeichnung
                .Add(FormatNumber(X, 2))
                .Add(FormatNumber(Y, 2))

                Eintrag.BackColor = Farbe
                Eintrag.SubItems(1).BackColor = Farbe
                Eintrag.SubItems(2).BackColor = Farbe

            End With
            ' Without this, the subitem background colours set above would be ignored and the item
            ' style used instead.
            Eintrag.UseItemStyleForSubItems = False
            Eintrag.Tag = Guid
        End With
        Return Eintrag
    End Function


    Private Sub ListView_Koordinaten_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Koordinaten.DoubleClick
        Try
            Dim i As Integer
            ' Opens the detail dialog for every selected row, one after another, then refreshes
            ' the list once.
            For i = 0 To ListView_Koordinaten.Items.Count - 1 Step 1
                If ListView_Koordinaten.Items(i).Selected Then
                    Dim Form As New Form_Waermebruecke_Material_Koordinaten_Detail(Form_Guid, Form_Guid_Material, ListView_Koordinaten.Items(i).Tag)
                    Form.ShowDialog()
                    Form.Dispose()
                End If
            Next
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the first free slot. Because deleting closes gaps, this is the slot after the last
    ''' point. When all 100 slots are full, nothing happens.
    ''' </summary>
    Private Sub Menu_Koordinaten_Neu_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Neu.Click
        Try
            Dim i As Integer
            For i = 1 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                    If .GUID = "" Then
                        ' The new GUID is written before the dialog opens, since the dialog
                        ' locates the point by this GUID.
                        .GUID = Guid.NewGuid.ToString
                        Dim Form As New Form_Waermebruecke_Material_Koordinaten_Detail(Form_Guid, Form_Guid_Material, .GUID)
                        Form.ShowDialog()
                        Form.Dispose()
                        ListView_fuellen()
                        Exit Sub
                    End If
                End With
            Next i
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same behaviour as the double-click: edits every selected row, then refreshes.
    ''' </summary>
    Private Sub Menu_Koordinaten_Bearbeiten_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Bearbeiten.Click
        Try
            Dim i As Integer
            For i = 0 To ListView_Koordinaten.Items.Count - 1 Step 1
                If ListView_Koordinaten.Items(i).Selected Then
                    Dim Form As New Form_Waermebruecke_Material_Koordinaten_Detail(Form_Guid, Form_Guid_Material, ListView_Koordinaten.Items(i).Tag)
                    Form.ShowDialog()
                    Form.Dispose()
                End If
            Next
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Menu_Koordinaten_Loeschen_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Loeschen.Click
        Try
            Dim i As Integer
            Dim z As Integer
            ' Only the first selected row is deleted, because the handler exits after the first
            ' match.
            For z = 0 To ListView_Koordinaten.Items.Count - 1 Step 1
                If ListView_Koordinaten.Items(z).Selected Then
                    For i = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                            If .GUID = ListView_Koordinaten.Items(z).Tag Then
                                .GUID = ""
                                ' Closes the gap by shifting slots i+1 to 100 down one place and
                                ' freeing slot 100. Example: deleting
                                ' slot 3 moves 4 to 3, 5 to 4, and so on up to 100 to 99.
                                Positionsnummer_Koordinaten_Aufruecken(i, 100)
                                ListView_fuellen()
                                ' Selecting the old position highlights the point that moved into
                                ' it. When the last row was deleted, clamping selects the new last
                                ' row.
                                LV_SelectFocus(ListView_Koordinaten, z)
                                Exit Sub
                            End If
                        End With
                    Next i
                End If
            Next z
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The bounds are Single but drive an Integer loop counter. Callers pass slot numbers.
    ''' </summary>
    Private Sub Positionsnummer_Koordinaten_Aufruecken(von As Single,
                                                       bis As Single)
        Try
            Dim i As Integer
            For i = von To bis - 1 Step 1
                ' Each step copies slot i+1 down and then empties the GUID of slot i+1, so the
                ' free slot moves upward until it reaches the slot at bis.
                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i + 1)
                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i + 1).GUID = ""
            Next i
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Menu_Koordinaten_Hochschieben_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Hochschieben.Click
        Try
            Dim i As Integer
            Dim z As Integer
            ' Starting at 1 means the first row is never moved up, so the swap below never touches
            ' slot 0 as a neighbour.
            For z = 1 To ListView_Koordinaten.Items.Count - 1 Step 1
                If ListView_Koordinaten.Items(z).Selected Then
                    For i = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                            If .GUID = ListView_Koordinaten.Items(z).Tag Then
                                ' Swaps slot i with slot i-1, using slot 0 as temporary storage.
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i - 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i - 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(0)
                                ListView_fuellen()
                                ' Rows map to slots offset by one (row r shows slot r+1), so slot
                                ' i-1 appears at row i-2. Example: moving slot 3 up selects row 1.
                                LV_SelectFocus(ListView_Koordinaten, i - 2)
                                Exit Sub
                            End If
                        End With
                    Next i
                End If
            Next z
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Menu_Koordinaten_Runterschieben_Click(sender As Object, e As EventArgs) Handles Menu_Koordinaten_Runterschieben.Click
        Try
            Dim i As Integer
            Dim z As Integer
            ' Stops one short of the last row, which cannot move down.
            For z = 0 To ListView_Koordinaten.Items.Count - 2 Step 1
                If ListView_Koordinaten.Items(z).Selected Then
                    For i = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                            If .GUID = ListView_Koordinaten.Items(z).Tag Then
                                ' Swaps slot i with slot i+1 through slot 0.
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i + 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i + 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(i) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(0)
                                ListView_fuellen()
                                ' Slot i+1 appears at row i, so the moved point stays selected.
                                ' Example: moving slot 2 down selects row 2.
                                LV_SelectFocus(ListView_Koordinaten, i)
                                Exit Sub
                            End If
                        End With
                    Next i
                End If
            Next z
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


End Class
End Namespace
