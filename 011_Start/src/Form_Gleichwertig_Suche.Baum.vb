' Builds and reads the five construction trees of the equivalence search. BauteilTree_fuellen
' scans slots 1 to 500 of VB_NavLabel against the three section levels and the two category
' switches, and hangs one child node per matching entry under a root in the tree chosen by its
' Bauteil number. Selection and double-click hand a node's Name to BauteilTree_Auswerten, which
' fills the picture and text boxes and stores the folder in VB_Verzeichnis_WB. Button_OK_Click
' reads that folder, so a detail must be shown before inserting.
Namespace Start
Partial Public Class Form_Gleichwertig_Suche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the five construction trees with the active "Position" entries of the chosen section
    ''' (Auswahl_Gliederung_1 to _3). The entry's Bauteil number picks the tree: 1 monolithic,
    ''' 2 externally insulated, 3 double-leaf, 4 timber, 5 inner wall. Kategorie "A" or "B" shows only
    ''' while its switch is on. The node Name is the catalogue folder that BauteilTree_Auswerten
    ''' receives.
    ''' </summary>
    Public Sub BauteilTree_fuellen()
        ' An exception ends the rebuild at once, so trees after the failing entry may stay partly
        ' filled.
        Try
            ' The array order matches Bauteil numbers 1 to 5 through the index Bauteil - 1.
            Dim Baeume() As DevComponents.AdvTree.AdvTree = {BauteilTreeMonolitisch, BauteilTreeAussengedaemmt, BauteilTreeZweischalig, BauteilTreeHolzbauweise, BauteilTreeInnenwand}
            Dim Wurzel(4) As DevComponents.AdvTree.Node

            For t As Integer = 0 To 4
                ' Every call rebuilds from scratch, so calling it twice in a row gives the same
                ' trees rather than duplicate nodes.
                Baeume(t).ClearAndDisposeAllNodes()
                ' The root text is copied from Label_Kategorie, so callers set the label before
                ' calling. The root gets no folder in Name.
                Wurzel(t) = New DevComponents.AdvTree.Node(Label_Kategorie.Text)
                Wurzel(t).Expanded = True
                Baeume(t).Nodes.Add(Wurzel(t))
            Next

            ' Index 0 of VB_NavLabel is never read.
            For I As Integer = 1 To 500
                With VB_NavLabel(I)
                    If .Art = "Position" And .Aktiv = 1 Then
                        If .Gliederung1 = Auswahl_Gliederung_1 And .Gliederung2 = Auswahl_Gliederung_2 And .Gliederung3 = Auswahl_Gliederung_3 Then
                            ' Entries with any category other than "A" or "B" are never shown. A
                            ' "B" entry is hidden while the B switch is off, even if A is on.
                            If (.Kategorie = "A" And Check_Kategorie_A.Value) Or (.Kategorie = "B" And Check_Kategorie_B.Value) Then
                                If .Bauteil >= 1 And .Bauteil <= 5 Then
                                    ' Example: Bauteil 3 gives index 2, so the node goes under the
                                    ' root of BauteilTreeZweischalig. Numbers outside 1 to 5 are
                                    ' dropped by the check above.
                                    Wurzel(CInt(.Bauteil) - 1).Nodes.Add(CreateChildNode(Baeume(CInt(.Bauteil) - 1), .Bezeichnung, "Bbl.2 Nr. " & .BB2Nr, .Kategorie, .Verzeichnis))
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
    ''' Baum only supplies the font family. Each node gets its own pair of styles.
    ''' </summary>
    Private Function CreateChildNode(ByVal Baum As DevComponents.AdvTree.AdvTree, ByVal nodeText As String, ByVal subText1 As String, ByVal subText2 As String, ByVal TextName As String) As DevComponents.AdvTree.Node
        Dim cellLayout1 As New DevComponents.DotNetBar.ElementStyle
        cellLayout1.Font = New Font(Baum.Font.FontFamily, 10, FontStyle.Regular)
        cellLayout1.TextColor = Color.Black
        Dim cellLayout2 As New DevComponents.DotNetBar.ElementStyle
        cellLayout2.Font = New Font(Baum.Font.FontFamily, 8, FontStyle.Regular)
        cellLayout2.TextColor = Color.SlateGray

        Dim n As New DevComponents.AdvTree.Node(nodeText)
        With n
            ' The selection and double-click handlers read the catalogue folder back from Name.
            .Name = TextName
            .Style = cellLayout1
            .Cells.Add(New DevComponents.AdvTree.Cell(subText1, cellLayout2))
            .Cells.Add(New DevComponents.AdvTree.Cell(subText2, cellLayout2))
        End With
        Return n
    End Function

    ''' <summary>
    ''' Selecting a node shows its detail; the section node (no folder) clears the texts.
    ''' </summary>
    Private Sub BauteilTree_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles BauteilTreeInnenwand.SelectedIndexChanged, BauteilTreeMonolitisch.SelectedIndexChanged, BauteilTreeAussengedaemmt.SelectedIndexChanged, BauteilTreeZweischalig.SelectedIndexChanged, BauteilTreeHolzbauweise.SelectedIndexChanged
        ' One handler serves all five trees, so the tree is taken from sender.
        Dim Knoten As DevComponents.AdvTree.Node = CType(sender, DevComponents.AdvTree.AdvTree).SelectedNode
        ' When the selection becomes empty, nothing is cleared and the last detail stays shown.
        If Knoten IsNot Nothing Then Call BauteilTree_Auswerten(Knoten.Name)
    End Sub

    ''' <summary>
    ''' A double-click shows the node's detail and inserts it as Button_OK does.
    ''' </summary>
    Private Sub BauteilTree_NodeDoubleClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) _
    Handles BauteilTreeInnenwand.NodeDoubleClick, BauteilTreeMonolitisch.NodeDoubleClick, BauteilTreeAussengedaemmt.NodeDoubleClick, BauteilTreeZweischalig.NodeDoubleClick, BauteilTreeHolzbauweise.NodeDoubleClick
        Call BauteilTree_Auswerten(e.Node.Name)
        ' Must follow the line above, which sets VB_Verzeichnis_WB that Button_OK_Click reads.
        Call Button_OK_Click(Button_OK, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shows the entry whose catalogue folder is Verzeichnis: its picture (Bild-1.gif in
    ''' Katalog2019\DIN\folder) and texts. VB_Verzeichnis_WB keeps the folder for Button_OK. An empty
    ''' name clears the texts.
    ''' </summary>
    Private Sub BauteilTree_Auswerten(ByVal Verzeichnis As String)
        Try
            If Verzeichnis <> "" Then
                ' Stored before the picture loads. If the picture file is missing, the folder
                ' stays set but the catch skips the text update.
                VB_Verzeichnis_WB = Verzeichnis

                PictureBox1.Image = Image.FromFile(My.Application.Info.DirectoryPath & "/Katalog2019/DIN/" & VB_Verzeichnis_WB & "/Bild-1.gif")

                ' Only the first active Position with this folder is shown. If none matches, the
                ' texts keep their previous values.
                For b = 1 To 500
                    With VB_NavLabel(b)
                        If .Art = "Position" And .Aktiv = 1 And .Verzeichnis = Verzeichnis Then
                            Textfeld_Bezeichnung.Text = .Bezeichnung

                            Dim VBAusfuehrungsart As String = .Ausfuehrungsart1
                            ' Empty parts are skipped. Example: parts "a", "" and "c" give "a", a
                            ' blank line, then "c".
                            If .Ausfuehrungsart2 <> "" Then VBAusfuehrungsart = VBAusfuehrungsart & vbCrLf & vbCrLf & .Ausfuehrungsart2
                            If .Ausfuehrungsart3 <> "" Then VBAusfuehrungsart = VBAusfuehrungsart & vbCrLf & vbCrLf & .Ausfuehrungsart3
                            Textfeld_Ausfuehrungsart.Text = VBAusfuehrungsart

                            Textfeld_Bemerkung.Text = .Bemerkung
                            ' Two decimals in the current culture, e.g. 0.05 shows as "≤ 0.05
                            ' W/mK" or "≤ 0,05 W/mK".
                            Textfeld_Referenzwert.Text = "≤ " & FormatNumber(.Referenz, 2) & " W/mK"
                            Textfeld_Kategorie.Text = .Kategorie
                            Textfeld_Quelle.Text = "DIN 4108 Bbl.2 Nr. " & .BB2Nr
                            Exit For
                        End If
                    End With
                Next
            Else
                ' Only the six texts are cleared. The picture and VB_Verzeichnis_WB keep their
                ' last values.
                Textfeld_Bezeichnung.Text = ""
                Textfeld_Ausfuehrungsart.Text = ""
                Textfeld_Bemerkung.Text = ""
                Textfeld_Referenzwert.Text = ""
                Textfeld_Kategorie.Text = ""
                Textfeld_Quelle.Text = ""
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

End Class
End Namespace
