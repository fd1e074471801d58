Namespace Start
Partial Public Class Form_Katalog_GWN_Suche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the five construction trees with the active "Position" entries of the chosen section
    ''' (Auswahl_Gliederung_1 to _3). The entry's Bauteil number picks the tree: 1 monolithic,
    ''' 2 externally insulated, 3 double-leaf, 4 timber, 5 inner wall. Kategorie "A" or "B" shows only
    ''' while its switch is on. The node Name is the folder that BauteilTree_Auswerten receives.
    ''' </summary>
    Private Sub BauteilTree()
        Try
            Dim Baeume() As DevComponents.AdvTree.AdvTree = {BauteilTreeMonolitisch, BauteilTreeAussengedaemmt, BauteilTreeZweischalig, BauteilTreeHolzbauweise, BauteilTreeInnenwand}
            Dim Wurzel(4) As DevComponents.AdvTree.Node

            For t As Integer = 0 To 4
                Baeume(t).ClearAndDisposeAllNodes()
                Wurzel(t) = New DevComponents.AdvTree.Node(Label_Kategorie.Text)
                Wurzel(t).Expanded = True
                Baeume(t).Nodes.Add(Wurzel(t))
            Next

            For I As Integer = 1 To 500
                With VB_NavLabel(I)
                    If .Art = "Position" And .Aktiv = 1 Then
                        If .Gliederung1 = Auswahl_Gliederung_1 And .Gliederung2 = Auswahl_Gliederung_2 And .Gliederung3 = Auswahl_Gliederung_3 Then
                            If (.Kategorie = "A" And Check_Kategorie_A.Value) Or (.Kategorie = "B" And Check_Kategorie_B.Value) Then
                                If .Bauteil >= 1 And .Bauteil <= 5 Then
                                    Dim n As New DevComponents.AdvTree.Node(.Bezeichnung)
                                    n.Name = .Verzeichnis
                                    n.Cells.Add(New DevComponents.AdvTree.Cell("Bbl.2 Nr. " & .BB2Nr))
                                    n.Cells.Add(New DevComponents.AdvTree.Cell(.Kategorie))
                                    Wurzel(CInt(.Bauteil) - 1).Nodes.Add(n)
                                End If
                            End If
                        End If
                    End If
                End With
            Next I

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a node shows its detail before Button_Einfuegen or a double-click inserts it; the
    ''' section node (no folder) clears the texts.
    ''' </summary>
    Private Sub BauteilTree_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles BauteilTreeInnenwand.SelectedIndexChanged, BauteilTreeMonolitisch.SelectedIndexChanged, BauteilTreeAussengedaemmt.SelectedIndexChanged, BauteilTreeZweischalig.SelectedIndexChanged, BauteilTreeHolzbauweise.SelectedIndexChanged
        Dim Knoten As DevComponents.AdvTree.Node = CType(sender, DevComponents.AdvTree.AdvTree).SelectedNode
        If Knoten IsNot Nothing Then Call BauteilTree_Auswerten(Knoten.Name)
    End Sub

End Class
End Namespace
