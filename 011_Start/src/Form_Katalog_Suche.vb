' Lets the user filter and browse a catalog and start a new calculation from the chosen entry. On
' load, Nav_XML_Laden parses NavDaten.XML into the shared VB_NavLabel array and totals the entry
' count for the title. NavView_fuellen then builds two checkbox lists from NavDaten.dat, and
' BauteilTree_fuellen fills the tree with active "Position" entries whose region and type are both
' checked. Selecting a tree node loads that entry's BauteilDaten.dat and preview image and
' remembers its directory. Button_OK later copies that directory into a free VB_Waermebruecke
' slot. Checkbox states are saved to the registry on closing and restored on the next fill.
Namespace Start
Public Class Form_Katalog_Suche

    ''' <summary>
    ''' Index of the VB_NavLabel entry being filled during parsing; it rises once per NavTyp
    ''' element, so text that comes before the first NavTyp lands in slot 0, which the 1-to-500
    ''' loops never read.
    ''' </summary>
    Private XML_Nr As Single
    ''' <summary>
    ''' Name of the most recent non-NavTyp element; XML_NavDaten_Zuweisen reads it to decide which
    ''' field receives XML_Wert.
    ''' </summary>
    Private XML_Typ As String
    Private XML_Wert As String
    Private Anzahl_Waermebruecken As Integer
    ''' <summary>
    ''' Gate for the tree's click and selection handlers, kept False while the tree is rebuilt so
    ''' half-built nodes are not evaluated.
    ''' </summary>
    Private Nav_Fertig As Boolean = False
    ''' <summary>
    ''' Catalog subdirectory of the last evaluated tree node; Button_OK copies it into the new slot,
    ''' so it stays unset if no node was evaluated.
    ''' </summary>
    Private VB_Verzeichnis_WB As String

    ''' <summary>
    ''' Localizes captions; a failure only shows a message box, and the form is still created.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        'Sprache
        Try
            Me.Text = MySprache(My.Settings.Beschriftung_Katalog_Suche)
            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The XML must be read first because NavView_fuellen ends by building the tree from
    ''' VB_NavLabel, and the title needs the total, for example "&lt;title&gt; (37 &lt;label&gt;)".
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Nav_XML_Laden()
            Call NavView_fuellen()
            Me.Text = MySprache(My.Settings.Beschriftung_Katalogsuche) & " (" & Anzahl_Waermebruecken & " " & MySprache(My.Settings.Beschriftung_Waermebruecken) & ")"
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button_Abbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Abbrechen.Click
        Me.Close()
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click

        For a As Integer = 1 To 200

            With VB_Waermebruecke(a)

                ' An empty GUID marks a free slot; the first free slot of 1 to 200 is taken, and
                ' if none is free the click does nothing.
                If .GUID = "" Then

                    .GUID = System.Guid.NewGuid.ToString
                    .Aktiv = True
                    .CalcType = "Katalog"
                    .Bezeichnung = ""
                    .Katalog.Verzeichnis = VB_Verzeichnis_WB

                    Dim Katalog_WB As Form_Katalog_Detail
                    ' Closing first runs OnClosing, so the checkbox states are saved before the
                    ' modal detail form opens; that form finds its slot by the GUID passed in.
                    Me.Close()
                    Katalog_WB = New Form_Katalog_Detail(.GUID)
                    Katalog_WB.ShowDialog()

                    Exit For

                End If

            End With

        Next a

    End Sub

    ''' <summary>
    ''' Persists each checkbox under the registry section "Suchen", using the same "Frame"/"Art"
    ''' plus tag keys that NavView_fuellen reads back.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        MyBase.OnClosing(e)

        Dim CL_INI As Modul_INI

        CL_INI = New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\" & "NavDaten.dat")

        For Each NavSucheBox As ListViewItem In NavView.Items
            SaveSetting("WBK-2016", "Suchen", "Frame" & CInt(NavSucheBox.Tag), NavSucheBox.Checked)
        Next

        For Each NavSucheBox As ListViewItem In NavViewTyp.Items
            SaveSetting("WBK-2016", "Suchen", "Art" & CInt(NavSucheBox.Tag), NavSucheBox.Checked)
        Next

        CL_INI = Nothing

    End Sub

    Public Sub NavView_fuellen()

        Dim I, Anzahl, Anzahl_Art As Integer
        Dim Text As String
        Dim CL_INI As Modul_INI

        ' Keeps tree handlers inert until BauteilTree_fuellen sets the flag again at the end of
        ' its run.
        Nav_Fertig = False

        NavView.Clear()
        NavView.Columns.Clear()
        NavView.Columns.Add(MySprache(My.Settings.Beschriftung_Auswahl), 220, HorizontalAlignment.Left)
        NavView.Groups.Clear()
        NavView.Groups.Add("Key1", MySprache(My.Settings.Beschriftung_Auswahl))

        CL_INI = New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\" & "NavDaten.dat")

        ' The number of frames listed in the INI bounds the loop; if the key is missing, one frame
        ' is assumed.
        Anzahl = CL_INI.ReadLong("Allgemein", "Frameanzahl", 1)

        For I = 1 To Anzahl

            Text = CL_INI.ReadSingle("Frame", "Frame-" & I & "-Enabled", "1")

            ' The string flag is converted for comparison with the integer cases; only 1 adds an
            ' item, 0 and 2 hide the frame, and a missing flag defaults to "1", so the frame is
            ' shown.
            Select Case Text

                Case 0

                Case 1

                    ' The tag stores the frame index I; the checked state comes from the registry
                    ' and defaults to False, so on a first run nothing is checked and the tree
                    ' stays empty.
                    NavView.Items.Add(Eintrag_setzen(CL_INI.ReadString("Frame", "Frame-" & I, ""), I, GetSetting("WBK-2016", "Suchen", "Frame" & I, False)))

                Case 2

            End Select

        Next I

        NavViewTyp.Clear()
        NavViewTyp.Columns.Clear()
        NavViewTyp.Columns.Add(MySprache(My.Settings.Beschriftung_Auswahl), 220, HorizontalAlignment.Left)
        NavViewTyp.Groups.Clear()
        NavViewTyp.Groups.Add("Key1", MySprache(My.Settings.Beschriftung_Auswahl))

        Anzahl_Art = CL_INI.ReadLong("Allgemein", "Artanzahl", 1)

        ' Same scheme as the frame list, but with the "Art" section and keys, filling the type
        ' list.
        For I = 1 To Anzahl_Art

            Text = CL_INI.ReadSingle("Art", "Art-" & I & "-Enabled", "1")

            Select Case Text

                Case 0

                Case 1

                    NavViewTyp.Items.Add(Eintrag_Typ_setzen(CL_INI.ReadString("Art", "Art-" & I, ""), I, GetSetting("WBK-2016", "Suchen", "Art" & I, CType(False, Boolean))))

                Case 2

            End Select

        Next I

        ' Rebuilds the tree so it matches the freshly restored checkboxes.
        Call BauteilTree_fuellen()

    End Sub

    ''' <summary>
    ''' Builds a frame-list item whose tag is the frame index as text; BauteilTree_fuellen converts
    ''' it back with CInt to use as an array index.
    ''' </summary>
    Public Function Eintrag_setzen(ByVal Text As String, ByVal Tag As String, ByVal Checked As Boolean) As ListViewItem

        Eintrag_setzen = New ListViewItem

        Eintrag_setzen.Text = Text
        Eintrag_setzen.Tag = Tag
        Eintrag_setzen.Group = NavView.Groups(0)

        Eintrag_setzen.ForeColor = Color.DarkBlue
        Eintrag_setzen.Checked = Checked

    End Function
    ''' <summary>
    ''' Counterpart of Eintrag_setzen for the type list, placing the item in that list's only group.
    ''' </summary>
    Public Function Eintrag_Typ_setzen(ByVal Text As String, ByVal Tag As String, ByVal Checked As Boolean) As ListViewItem


        Eintrag_Typ_setzen = New ListViewItem

        Eintrag_Typ_setzen.Text = Text
        Eintrag_Typ_setzen.Tag = Tag
        Eintrag_Typ_setzen.Group = NavViewTyp.Groups(0)
        Eintrag_Typ_setzen.ForeColor = Color.DarkBlue
        Eintrag_Typ_setzen.Checked = Checked

    End Function

    ''' <summary>
    ''' Only the frame list is toggled. Each Checked change raises ItemChecked and rebuilds the
    ''' tree, and the final selection of index 1 then shows that node's details.
    ''' </summary>
    Private Sub Button_Alle_Einschalten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Alle_Einschalten.Click

        Nav_Fertig = False

        For Each NavItem As ListViewItem In NavView.Items
            NavItem.Checked = True
        Next

        Nav_Fertig = True
        BauteilTree.SelectedIndex = 1

    End Sub

    Private Sub Button_Alle_Ausschalten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Alle_Ausschalten.Click

        Nav_Fertig = False

        For Each NavItem As ListViewItem In NavView.Items
            NavItem.Checked = False
        Next

        Nav_Fertig = True
        BauteilTree.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Both lists share one handler, so a selection or check change in either list refilters the
    ''' tree.
    ''' </summary>
    Private Sub NavView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavView.SelectedIndexChanged, NavViewTyp.SelectedIndexChanged
        Call BauteilTree_fuellen()
    End Sub

    Private Sub NavView_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles NavView.ItemChecked, NavViewTyp.ItemChecked
        Call BauteilTree_fuellen()
    End Sub

    Public Sub BauteilTree_fuellen()

        ' Each array has elements 0 to 50, so a list tag above 50 throws here. Indices with no
        ' matching list item stay False and filter their entries out.
        Dim Bereich(50), Bereichtyp(50) As Boolean
        Nav_Fertig = False
        For Each NavItem As ListViewItem In NavView.Items
            Bereich(CInt(NavItem.Tag)) = NavItem.Checked
        Next

        For Each NavTypItem As ListViewItem In NavViewTyp.Items
            Bereichtyp(CInt(NavTypItem.Tag)) = NavTypItem.Checked
        Next


        BauteilTree.ClearAndDisposeAllNodes()
        BauteilTree.Columns.Clear()

        ' font and style for the root node
        Dim CellStyleWaermebruecken As New DevComponents.DotNetBar.ElementStyle
        CellStyleWaermebruecken.Font = New Font(BauteilTree.Font.FontFamily, 10, FontStyle.Regular)
        CellStyleWaermebruecken.TextColor = Color.Black

        Dim Node_Waermebruecken As New DevComponents.AdvTree.Node(MySprache(My.Settings.Beschriftung_Waermebruecken), CellStyleWaermebruecken)
        Node_Waermebruecken.Expanded = True

        BauteilTree.Nodes.Add(Node_Waermebruecken)

        ' Scans the fixed 1-to-500 range of VB_NavLabel; entries that are not "Position" or not
        ' Aktiv = 1 never appear.
        For I As Integer = 1 To 500

            Select Case VB_NavLabel(I).Art

                Case "Position"

                    Select Case VB_NavLabel(I).Aktiv

                        Case 1

                            ' Both filters must pass; for example, an entry with Bereich 3 and
                            ' Bauteil 2 appears only when frame tag 3 and type tag 2 are both
                            ' checked.
                            If Bereich(CInt(VB_NavLabel(I).Bereich)) And Bereichtyp(CInt(VB_NavLabel(I).Bauteil)) Then
                                ' The entry's Verzeichnis is passed twice: as the visible third
                                ' cell and as the node Name that the click handlers use to load
                                ' details.
                                Node_Waermebruecken.Nodes.Add(CreateChildNode(VB_NavLabel(I).Bezeichnung, VB_NavLabel(I).Anzahl & " " & MySprache(My.Settings.Beschriftung_Waermebruecken), VB_NavLabel(I).Verzeichnis, VB_NavLabel(I).Verzeichnis, Image_Bereich(CInt(VB_NavLabel(I).Bereich))))
                            End If

                    End Select

            End Select

        Next I

        BauteilTree.TileSize = New Size(315, 50)
        ' Re-enables the handlers before the selection change, so setting SelectedIndex = 1
        ' evaluates that node and fills the detail labels.
        Nav_Fertig = True
        BauteilTree.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Builds one catalog node: padded main text, a gray second cell and a dark red third cell,
    ''' using the tree's font family.
    ''' </summary>
    Private Function CreateChildNode(ByVal nodeText As String, ByVal subText1 As String, ByVal subText2 As String, ByVal TextName As String, ByVal Bild As Image) As DevComponents.AdvTree.Node
        '
        ' font and style for text (first cell)
        '
        Dim cellLayout1 As New DevComponents.DotNetBar.ElementStyle
        cellLayout1.Font = New Font(BauteilTree.Font.FontFamily, 10, FontStyle.Regular)
        cellLayout1.TextColor = Color.Black
        '
        ' font and style for columns (second cell)
        '
        Dim cellLayout2 As New DevComponents.DotNetBar.ElementStyle
        cellLayout2.Font = New Font(BauteilTree.Font.FontFamily, 8, FontStyle.Regular)
        cellLayout2.TextColor = Color.SlateGray
        '
        ' font and style for the third cell
        '
        Dim cellLayout3 As New DevComponents.DotNetBar.ElementStyle
        cellLayout3.Font = New Font(BauteilTree.Font.FontFamily, 8, FontStyle.Regular)
        cellLayout3.TextColor = Color.DarkRed

        ' create a new node
        Dim n As New DevComponents.AdvTree.Node(nodeText)
        ' set node name, image, style and cells
        With n
            ' The Name is the lookup key that BauteilTree_Auswerten receives as the catalog
            ' subdirectory.
            .Name = TextName
            .Image = Bild

            cellLayout1.PaddingTop = 5
            cellLayout1.PaddingBottom = 5
            cellLayout1.PaddingLeft = 5
            cellLayout1.PaddingRight = 5

            .Style = cellLayout1

            Dim cell1 As New DevComponents.AdvTree.Cell(subText1, cellLayout2)
            .Cells.Add(cell1)
            Dim cell2 As New DevComponents.AdvTree.Cell(subText2, cellLayout3)
            .Cells.Add(cell2)

        End With
        '
        ' Return our node
        '
        Return n

    End Function

    ''' <summary>
    ''' Maps a region index to its resource image; indices 17 and 18 share one image.
    ''' </summary>
    Private Function Image_Bereich(ByVal Bereich As Integer) As Image

        Select Case Bereich

            Case 1

                Image_Bereich = My.Resources.Keller

            Case 2

                Image_Bereich = My.Resources.Sohle

            Case 3

                Image_Bereich = My.Resources.Kellerdecke

            Case 4

                Image_Bereich = My.Resources.Bruestung

            Case 5

                Image_Bereich = My.Resources.Laibung

            Case 6

                Image_Bereich = My.Resources.Sturz

            Case 7

                Image_Bereich = My.Resources.Rollladenkasten

            Case 8

                Image_Bereich = My.Resources.Terassenfenster

            Case 9

                Image_Bereich = My.Resources.Balkon

            Case 10

                Image_Bereich = My.Resources.Decke

            Case 11

                Image_Bereich = My.Resources.Pfettendach

            Case 12

                Image_Bereich = My.Resources.Sparrendach

            Case 13

                Image_Bereich = My.Resources.Ortgang

            Case 14

                Image_Bereich = My.Resources.Attika

            Case 15

                Image_Bereich = My.Resources.Dachfenster

            Case 16

                Image_Bereich = My.Resources.Gaubenwand

            Case 17

                Image_Bereich = My.Resources.Innenwand

            Case 18

                Image_Bereich = My.Resources.Innenwand

            Case 19

                Image_Bereich = My.Resources.Wandecke

            Case 20

                Image_Bereich = My.Resources.Industriebau

            Case 21

                Image_Bereich = My.Resources.First

            ' Any other value, including 0, gets the generic house image.
            Case Else

                Image_Bereich = My.Resources.Haus

        End Select

    End Function

    ''' <summary>
    ''' Reads NavDaten.XML as a flat stream: element names select a field, text nodes fill it on the
    ''' current entry, and each NavTyp element advances to the next entry.
    ''' </summary>
    Public Sub Nav_XML_Laden()

        Dim XML_Reader As Xml.XmlReader
        XML_Reader = New Xml.XmlTextReader(My.Application.Info.DirectoryPath & "\Katalog\" & "NavDaten.XML")
        ' With no resolver, the reader does not fetch external resources such as DTDs.
        DirectCast(XML_Reader, Xml.XmlTextReader).XmlResolver = Nothing
        Dim Nav_Typ As String
        XML_Nr = 0

        With XML_Reader

            While .Read()
                Select Case .NodeType

                    Case Xml.XmlNodeType.Element
                        If .Name = "NavTyp" Then
                            XML_Nr += 1
                        Else
                            If Not .Name = "" Then
                                XML_Typ = .Name
                            End If

                        End If
                    Case Xml.XmlNodeType.Text
                        ' Empty text is skipped; any other text goes to the field named by the
                        ' most recent element, even if that element has already closed.
                        If Not .Value = "" Then
                            XML_Wert = .Value
                            Call XML_NavDaten_Zuweisen()
                        End If

                    Case Xml.XmlNodeType.CDATA

                End Select

            End While
            .Close()

        End With
        XML_Reader = Nothing

        ' Sums Anzahl over active "Position" entries only; "Frame" and "Ueberschrift" entries add
        ' nothing.
        Anzahl_Waermebruecken = 0

        ' The Single loop counter is converted implicitly when used as the array index.
        For i As Single = 1 To 500

            Select Case VB_NavLabel(i).Aktiv

                Case 0

                Case 1
                    Nav_Typ = VB_NavLabel(i).Art

                    Select Case Nav_Typ
                        Case "Frame"

                        Case "Ueberschrift"

                        Case "Position"

                            Anzahl_Waermebruecken = Anzahl_Waermebruecken + (VB_NavLabel(i).Anzahl)

                    End Select

            End Select

        Next i

    End Sub

    ''' <summary>
    ''' Copies XML_Wert into the field of VB_NavLabel(XML_Nr) chosen by XML_Typ; unknown element
    ''' names are ignored.
    ''' </summary>
    Public Sub XML_NavDaten_Zuweisen()

        With VB_NavLabel(XML_Nr)

            Select Case XML_Typ

                Case "Bezeichnung"

                    .Bezeichnung = XML_Wert

                Case "Verzeichnis"

                    .Verzeichnis = XML_Wert

                Case "Art"

                    .Art = XML_Wert

                Case "Aktiv"

                    .Aktiv = XML_Wert

                Case "Anzahl"

                    .Anzahl = XML_Wert

                Case "Katalog"

                    .Katalog = XML_Wert

                ' The "Bereich" element fills .Bauteil and the "Bauteil" element fills .Bereich;
                ' BauteilTree_fuellen filters and picks images by these fields, so changing either
                ' side changes which list filters which value.
                Case "Bereich"

                    .Bauteil = XML_Wert

                Case "Bauteil"

                    .Bereich = XML_Wert


            End Select

        End With

    End Sub

    Private Sub BauteilTree_NodeClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles BauteilTree.NodeClick

        If Nav_Fertig = True Then
            Call BauteilTree_Auswerten(e.Node.Name)
        End If

    End Sub

    Private Sub BauteilTree_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BauteilTree.SelectedIndexChanged

        If Nav_Fertig = True Then
            ' sender is late-bound, so this relies on it being the tree that has a SelectedNode.
            Call BauteilTree_Auswerten(sender.SelectedNode.Name)
        End If

    End Sub

    ''' <summary>
    ''' Shows the details of one catalog directory, or clears the labels when it gets no name.
    ''' </summary>
    Private Sub BauteilTree_Auswerten(ByVal Verzeichnis As String)

        Dim WB_INI As Modul_INI
        Dim d As String
        Dim W As Single

        ' The root node is created without a Name, so selecting it takes the clearing branch.
        If Not Verzeichnis = "" Then
            VB_Verzeichnis_WB = Verzeichnis

            WB_INI = New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Verzeichnis_WB & "\BauteilDaten.dat")

            Datenbanklabel_0.Text = WB_INI.ReadString("Allgemein", "Bauteilname-1", "").ToString
            Datenbanklabel_1.Text = WB_INI.ReadString("Allgemein", "Bauteilname-2", "").ToString
            Datenbanklabel_2.Text = WB_INI.ReadString("Allgemein", "Bauteilname-3", "").ToString
            Datenbanklabel_3.Text = WB_INI.ReadString("Allgemein", "Bauteilname-4", "").ToString

            d = My.Application.Info.DirectoryPath & "\Katalog\DIN\" & VB_Verzeichnis_WB

            PictureBox.Image = Image.FromFile(d & "\Bild-2.gif")

            ' The variant count is the product of four "Anzahl" values, for example 3 × 2 × 4 × 1
            ' = 24; if any value is missing it defaults to 0, and the product becomes 0.
            W = CSng(WB_INI.ReadSingle("Variable-1", "Anzahl", "0")) * CSng(WB_INI.ReadSingle("Variable-2", "Anzahl", "0")) * CSng(WB_INI.ReadSingle("Variable-3", "Anzahl", "0")) * CSng(WB_INI.ReadSingle("Variable-4", "Anzahl", "0"))

            Label_Anzahl.Text = MySprache(My.Settings.Beschriftung_Vorschau) & " (" & W & " " & MySprache(My.Settings.Beschriftung_Varianten) & ")"
        Else
            Datenbanklabel_0.Text = ""
            Datenbanklabel_1.Text = ""
            Datenbanklabel_2.Text = ""
            Datenbanklabel_3.Text = ""

            Label_Anzahl.Text = ""

        End If

    End Sub

End Class
End Namespace
