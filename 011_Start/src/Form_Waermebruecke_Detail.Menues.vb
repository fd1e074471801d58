' Menu and button handlers for the thermal bridge detail form, working on the entry
' `VB_Waermebruecke(Form_Guid_Nr)`. They add, edit, delete and reorder material and boundary
' condition entries, edit L2D entries, reload the input file, and fill the section fields from a
' combo box. The entry lists use slots 1 to 100 for records and slot 0 as a scratch slot for
' swaps. A slot counts as empty when its GUID is "". Each change to the lists is followed by
' `ListView_fuellen()`, so the views are rebuilt from the arrays and never edited directly.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Start.Modul_Variablen
Imports Start.Modul_Funktionen

Namespace Start
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    Private Sub Menu_Material_Runterschieben_Click(sender As Object, e As System.EventArgs) Handles Menu_Material_Runterschieben.Click

        Try

            Dim i As Integer
            Dim k As Integer

            ' The last row is left out of the scan because it has no row below it. The list row's
            ' Tag is matched against the GUID of each slot to find the array position of the
            ' selected row.
            For i = 0 To ListView_Material.Items.Count - 2
                If ListView_Material.Items.Item(i).Selected Then
                    For k = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(k)
                            If .GUID = ListView_Material.Items.Item(i).Tag Then
                                ' Slot k trades places with slot k+1, using slot 0 as the
                                ' temporary holder.
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(k + 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(k + 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(k)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(k) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(0)
                                ListView_fuellen()
                                ' Row index k is the 0-based row of slot k+1, where the moved
                                ' entry now sits. For example, slot 3 moves to slot 4 and row 3 is
                                ' selected. Only the first selected row is moved, because of the
                                ' Exit Sub below.
                                LV_SelectFocus(ListView_Material, k, True)

                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub Menu_Randbedingungen_Neu_Click(sender As Object, e As System.EventArgs) Handles Menu_Randbedingungen_Neu.Click

        Try
            Dim i As Integer

            ' The new entry takes the first slot whose GUID is empty. If all 100 slots are taken,
            ' nothing happens and no message is shown.
            For i = 1 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(i)
                    If .GUID = "" Then
                        ' The GUID is set before the dialog opens, because the dialog finds the
                        ' entry by this GUID.
                        .GUID = Guid.NewGuid.ToString()

                        Dim WB_1 As New Form_Waermebruecke_Randbedingungen_Detail(Form_Guid, .GUID)
                        WB_1.ShowDialog()

                        ListView_fuellen()

                        Exit Sub
                    End If

                End With
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Menu_Randbedingungen_Bearbeiten_Click(sender As Object, e As System.EventArgs) Handles Menu_Randbedingungen_Bearbeiten.Click

        Try

            Dim i As Integer

            ' Every selected row gets its own modal dialog, one after another. The list is rebuilt
            ' once, after all of them have closed.
            For i = 0 To ListView_Randbedingungen.Items.Count - 1
                If ListView_Randbedingungen.Items.Item(i).Selected Then
                    Dim WB_1 As New Form_Waermebruecke_Randbedingungen_Detail(Form_Guid, ListView_Randbedingungen.Items.Item(i).Tag)
                    WB_1.ShowDialog()
                End If
            Next

            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Menu_Randbedingungen_Loeschen_Click(sender As Object, e As System.EventArgs) Handles Menu_Randbedingungen_Loeschen.Click

        Try

            Dim i As Integer
            Dim k As Integer

            For i = 0 To ListView_Randbedingungen.Items.Count - 1
                If ListView_Randbedingungen.Items.Item(i).Selected Then
                    For k = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k)
                            If .GUID = ListView_Randbedingungen.Items.Item(i).Tag Then
                                ' Clearing the GUID marks the slot as free before the later
                                ' entries are moved up over it.
                                .GUID = ""

                                Positionsnummer_Randbedingungen_Aufruecken(k, 100)

                                ListView_fuellen()
                                ' Row i stays selected, so after the shift the selection lands on
                                ' the entry that followed the deleted one.
                                LV_SelectFocus(ListView_Randbedingungen, i, True)

                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shifts slots von+1 through bis one slot up, so that no gap is left in the list. Example: for
    ''' von=3 and bis=100, slot 3 receives slot 4, then slot 4 receives slot 5, and so on until slot
    ''' 99 receives slot 100. After each move, the GUID of the higher slot is set to "", so slot 100
    ''' ends up free. Any exception is ignored without a message.
    ''' </summary>
    Private Sub Positionsnummer_Randbedingungen_Aufruecken(von As Single, bis As Single)


        Try

            Dim k As Integer
            For k = von To bis - 1
                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k + 1)
                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k + 1).GUID = ""
            Next

        Catch ex As Exception
        End Try

    End Sub


    Private Sub Menu_Randbedingungen_Hochschieben_Click(sender As Object, e As System.EventArgs) Handles Menu_Randbedingungen_Hochschieben.Click

        Try

            Dim i As Integer
            Dim k As Integer

            ' The scan starts at row 1, because the top row cannot move up.
            For i = 1 To ListView_Randbedingungen.Items.Count - 1
                If ListView_Randbedingungen.Items.Item(i).Selected Then
                    For k = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k)
                            If .GUID = ListView_Randbedingungen.Items.Item(i).Tag Then
                                ' Slot k trades places with slot k-1, using slot 0 as the
                                ' temporary holder.
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k - 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k - 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(0)
                                ListView_fuellen()
                                ' The moved entry now sits in slot k-1, which is row k-2. For
                                ' example, an entry moved from slot 3 to slot 2 ends up in row 1.
                                LV_SelectFocus(ListView_Randbedingungen, k - 2, True)

                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Menu_Randbedingungen_Runterschieben_Click(sender As Object, e As System.EventArgs) Handles Menu_Randbedingungen_Runterschieben.Click

        Try

            Dim i As Integer
            Dim k As Integer

            ' The last row is left out, as in the material handler, because it has no row below
            ' it.
            For i = 0 To ListView_Randbedingungen.Items.Count - 2
                If ListView_Randbedingungen.Items.Item(i).Selected Then
                    For k = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k)
                            If .GUID = ListView_Randbedingungen.Items.Item(i).Tag Then
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k + 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k + 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(k) = VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(0)
                                ListView_fuellen()
                                ' The entry moved to slot k+1, which is row k, so that row is
                                ' selected.
                                LV_SelectFocus(ListView_Randbedingungen, k, True)

                                Exit Sub
                            End If
                        End With
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub Menu_L2D_Bearbeiten_Click(sender As Object, e As System.EventArgs) Handles Menu_L2D_Bearbeiten.Click

        Try

            Dim i As Integer

            ' Works like the boundary condition edit handler: one modal L2D dialog per selected
            ' row, then a single rebuild of the list.
            For i = 0 To ListView_L2D.Items.Count - 1

                If ListView_L2D.Items.Item(i).Selected Then
                    Dim WB_1 As New Form_Waermebruecke_L2D_Detail(Form_Guid, ListView_L2D.Items.Item(i).Tag)
                    WB_1.ShowDialog()
                End If
            Next

            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub Button_Neu_Laden_Click(sender As System.Object, e As System.EventArgs) Handles Button_Neu_Laden.Click

        ' The import form receives mode 2, the form's GUID and the current file name. It runs
        ' modally, so saving waits until the import has finished.
        Dim FL As New Form_Waermebruecke_einlesen(2, Form_Guid, Text_Datei_Name.Text)
        FL.ShowDialog()
        ' The data is saved before the form closes, so the reloaded values are written back first.
        Daten_speichern(1)
        Me.Close()

    End Sub


    Private Sub Combo_Abschnitt_Beiblatt_2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Combo_Abschnitt_Beiblatt_2.SelectedIndexChanged

        ' The section number comes from the item data of the selected entry, not from its index.
        ' Both text fields are then filled from this number.
        Dim Nr_Abschnitt As Integer = GetItemData(Combo_Abschnitt_Beiblatt_2, Combo_Abschnitt_Beiblatt_2.SelectedIndex)
        Text_Abschnitt_Beiblatt_2_Nummer.Text = Auswahl_Abschnitt_Beiblatt_2_auswerten_Gliederung(Nr_Abschnitt)
        Text_Abschnitt_Beiblatt_2_Text.Text = Auswahl_Abschnitt_Beiblatt_2_auswerten_Bezeichnung(Nr_Abschnitt)

    End Sub

End Class
End Namespace
