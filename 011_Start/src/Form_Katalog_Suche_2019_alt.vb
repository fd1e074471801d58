' Implements a catalogue search window for thermal bridges. On load, Nav_XML_Laden fills the
' shared VB_NavLabel table from NavDaten.XML, and NavView_fuellen builds two checkable filter
' lists from NavDaten.dat, restoring their ticks from saved settings. Every filter change calls
' BauteilTree_fuellen, which rebuilds a tree of the matching active positions. Selecting a node
' shows its pictures and data through BauteilTree_Auswerten and records its directory in
' VB_Verzeichnis_WB. OK, PDF and JPG export all work on that directory. The Nav_Fertig flag blocks
' preview updates while the tree is being rebuilt.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Namespace Start
Public Class Form_Katalog_Suche_2019_alt

    ''' <summary>
    ''' Index of the VB_NavLabel record currently being filled while reading XML. It is raised by
    ''' one at each Waermebruecke element and converted with CInt when used.
    ''' </summary>
    Private XML_Nr As Single
    ''' <summary>
    ''' Name of the most recent non-record element; it decides which field XML_NavDaten_Zuweisen
    ''' fills.
    ''' </summary>
    Private XML_Typ As String
    ''' <summary>
    ''' Text of the current element, handed to XML_NavDaten_Zuweisen.
    ''' </summary>
    Private XML_Wert As String
    ''' <summary>
    ''' Sum of the Anzahl values of all active positions; it is shown in the window title.
    ''' </summary>
    Private Anzahl_Waermebruecken As Integer
    ''' <summary>
    ''' Guard flag: tree selection events only update the preview while it is True. Rebuilds clear
    ''' it at their start and set it again at their end.
    ''' </summary>
    Private Nav_Fertig As Boolean = False
    ''' <summary>
    ''' Directory of the last previewed entry. It is relative to Katalog2019\DIN and is used by OK,
    ''' the PDF view and the JPG export.
    ''' </summary>
    Private VB_Verzeichnis_WB As String


    Public Sub New()

        '  Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        '  Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Try
            Me.CenterToScreen()

            ' This title is temporary; Form_Load replaces it with a caption that includes the
            ' bridge count.
            Me.Text = MySprache(My.Settings.Beschriftung_Katalog_Suche)
            Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)

        End Try

    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Order matters: the XML must fill VB_NavLabel and Anzahl_Waermebruecken before the
            ' lists and the tree are built from them and before the title uses the count.
            Nav_XML_Laden()
            NavView_fuellen()

            Me.Text = MySprache(My.Settings.Beschriftung_Katalogsuche) & " (" & Anzahl_Waermebruecken & " " & MySprache(My.Settings.Beschriftung_Waermebruecken) & ")"

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)

        End Try

    End Sub

    Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click

        Close()

    End Sub

    ''' <summary>
    ''' Claims the first of slots 1 to 200 in VB_Waermebruecke whose GUID is empty, marks it as an
    ''' active catalogue bridge tied to the previewed directory, then opens the detail dialog for
    ''' that GUID. If no slot is free, nothing happens.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click


        ' Form öffnen mit Auswahl DIN-Wärmebrücken
        Dim Z As Integer = 1

        Do

            With VB_Waermebruecke(Z)
                If .GUID = "" Then

                    .GUID = System.Guid.NewGuid.ToString
                    .Aktiv = True
                    .CalcType = "Katalog2019"
                    .Bezeichnung = ""

                    ' Wärmebrücke vorbelegen
                    .Katalog.Verzeichnis = VB_Verzeichnis_WB

                    ' The search window is closed before the detail dialog opens modally. The loop
                    ' ends after the first free slot, so only one bridge is created per click.
                    Me.Close()
                    Dim FormT As New Form_Katalog_Detail_2019(.GUID)
                    FormT.ShowDialog()


                    Exit Do

                End If
            End With
            Z += 1
        Loop While Z <= 200

    End Sub

    ''' <summary>
    ''' Saves the tick state of every frame and type item under the keys FrameN and ArtN, using the
    ''' number stored in each item's Tag. It also saves both category switches, so NavView_fuellen
    ''' can restore them next time.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        MyBase.OnClosing(e)

        ' INI auf laufwerke

        Dim OX As Modul_INI
        Dim LX As Single

        OX = New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog2019\NavDaten.dat")

        For Each Item1 As ListViewItem In Me.NavView.Items
            SaveSetting("WBK-2019", "Suchen", "Frame" & CInt(Item1.Tag), CStr(Item1.Checked))
        Next

        For Each Item1 As ListViewItem In Me.NavViewTyp.Items
            SaveSetting("WBK-2019", "Suchen", "Art" & CInt(Item1.Tag), CStr(Item1.Checked))
        Next

        SaveSetting("WBK-2019", "Suchen", "Kategorie-A", CStr(Check_Kategorie_A.Value))
        SaveSetting("WBK-2019", "Suchen", "Kategorie-B", CStr(Check_Kategorie_B.Value))

    End Sub

    ''' <summary>
    ''' Rebuilds both filter lists from the INI file NavDaten.dat, restores their ticks and category
    ''' switches from the saved settings, and finally rebuilds the tree. Nav_Fertig stays False
    ''' until BauteilTree_fuellen sets it again.
    ''' </summary>
    Public Sub NavView_fuellen()

        ' Baumansicht aller Wärmbrückenfeldgruppen erzeugen

        Try

            Nav_Fertig = False

            'Liste löschen
            Me.NavView.Clear()
            Me.NavView.Columns.Clear()

            ' Spalte anlegen
            Me.NavView.Columns.Add(MySprache(My.Settings.Beschriftung_Auswahl), 220, HorizontalAlignment.Left)
            Me.NavView.Groups.Clear()

            'Gruppe zufügen
            Me.NavView.Groups.Add("Key1", MySprache(My.Settings.Beschriftung_Auswahl))

            Dim OX As New Modul_INI(My.Application.Info.DirectoryPath & "\Katalog2019\NavDaten.dat")

            ' alle Daten in Nav-Tabellen eintragen
            Dim NavAnzahl As Integer = OX.ReadLong("Allgemein", "Frameanzahl", 1)
            Dim Z As Integer
            For Z = 1 To NavAnzahl

                ' The enabled flag defaults to 1. Only value 1 adds an item; 0 and 2 leave the
                ' frame out of the list.
                Select Case OX.ReadSingle("Frame", "Frame-" & CStr(Z) & "-Enabled", "1")

                    Case CStr(0)
                        ' überspringen

                    Case CStr(1)
                        ' The Tag holds the frame number as text. A frame never saved before
                        ' starts unticked, because the default is False.
                        Me.NavView.Items.Add(Eintrag_setzen(OX.ReadString("Frame", "Frame-" & CStr(Z), ""), CStr(Z), CType(GetSetting("WBK-2019", "Suchen", "Frame" & CStr(Z), CStr(False)), Boolean)))

                    Case CStr(2)
                        ' nicht verfügbar

                End Select

            Next

            'Ansicht aller Wärmbrückenart erzeugen

            'Liste löschen
            Me.NavViewTyp.Clear()
            Me.NavViewTyp.Columns.Clear()

            ' Spalte anlegen
            Me.NavViewTyp.Columns.Add(MySprache(My.Settings.Beschriftung_Auswahl), 220, HorizontalAlignment.Left)
            Me.NavViewTyp.Groups.Clear()

            'Gruppe zufügen
            Me.NavViewTyp.Groups.Add("Key1", MySprache(My.Settings.Beschriftung_Auswahl))

            ' alle Daten in Nav-Tabellen eintragen
            NavAnzahl = OX.ReadLong("Allgemein", "Artanzahl", 1)
            For Z = 1 To NavAnzahl

                Select Case OX.ReadSingle("Art", "Art-" & CStr(Z) & "-Enabled", "1")

                    Case CStr(0)
                    ' überspringen

                    Case CStr(1)
                        Me.NavViewTyp.Items.Add(Eintrag_Typ_setzen(OX.ReadString("Art", "Art-" & CStr(Z), ""), CStr(Z), CType(GetSetting("WBK-2019", "Suchen", "Art" & CStr(Z), CStr(False)), Boolean)))

                    Case CStr(2)
                    ' nicht verfügbar

                End Select

            Next
            ' Both category switches default to on. If an assignment changes a value, its
            ' ValueChanged handler already rebuilds the tree; the explicit call below covers the
            ' case where nothing changed.
            Me.Check_Kategorie_A.Value = CType(GetSetting("WBK-2019", "Suchen", "Kategorie-A", CStr(True)), Boolean)
            Me.Check_Kategorie_B.Value = CType(GetSetting("WBK-2019", "Suchen", "Kategorie-B", CStr(True)), Boolean)

            BauteilTree_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Creates an item for the frame list, placed in its only group. The Tag number later serves as
    ''' an index into Index_A and as part of the saved setting key.
    ''' </summary>
    Function Eintrag_setzen(ByVal Text As String, ByVal Tag As String, ByVal Checked As Boolean) As ListViewItem
        ' BaumastEintrag setzen und Registerkartenseiten erzeugen
        Dim Eintrag As New ListViewItem
        Eintrag.Text = Text
        Eintrag.Tag = Tag
        Eintrag.Group = NavView.Groups(0)
        Eintrag.ForeColor = Color.DarkBlue
        Eintrag.Checked = Checked

        Return Eintrag
    End Function

    ''' <summary>
    ''' Same as Eintrag_setzen, but for the type list; the Tag indexes Index_Typ.
    ''' </summary>
    Function Eintrag_Typ_setzen(ByVal Text As String, ByVal Tag As String, ByVal Checked As Boolean) As ListViewItem
        ' BaumastEintrag setzen und Registerkartenseiten erzeugen
        Dim Eintrag As New ListViewItem
        Eintrag.Text = Text
        Eintrag.Tag = Tag
        Eintrag.Group = NavViewTyp.Groups(0)
        Eintrag.ForeColor = Color.DarkBlue
        Eintrag.Checked = Checked

        Return Eintrag
    End Function

    ''' <summary>
    ''' Ticks every frame item; each change fires ItemChecked, which rebuilds the tree. The type
    ''' list is left as it is.
    ''' </summary>
    Private Sub Button_Alle_Einschalten_Click(sender As Object, e As EventArgs) Handles Button_Alle_Einschalten.Click

        Nav_Fertig = False
        For Each Item As ListViewItem In NavView.Items
            Item.Checked = True

        Next
        Nav_Fertig = True
        ' Selecting index 1 after the rebuild lets SelectedIndexChanged preview whichever node now
        ' sits at that position.
        BauteilTree.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' The reverse of Button_Alle_Einschalten: it unticks every frame item, which empties the tree
    ''' of positions.
    ''' </summary>
    Private Sub Button_Alle_Ausschalten_Click(sender As Object, e As EventArgs) Handles Button_Alle_Ausschalten.Click

        Nav_Fertig = False
        For Each Item1 As ListViewItem In NavView.Items
            Item1.Checked = False

        Next
        Nav_Fertig = True
        BauteilTree.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' One handler serves both lists, so any change in selection or ticks in either list rebuilds
    ''' the tree.
    ''' </summary>
    Private Sub NavView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NavView.SelectedIndexChanged, NavViewTyp.SelectedIndexChanged


        BauteilTree_fuellen()

    End Sub

    Private Sub NavView_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles NavView.ItemChecked, NavViewTyp.ItemChecked

        BauteilTree_fuellen()

    End Sub

    Private Sub Check_Kategorie_A_ValueChanged(sender As Object, e As EventArgs) Handles Check_Kategorie_A.ValueChanged

        BauteilTree_fuellen()

    End Sub

    Private Sub Check_Kategorie_B_ValueChanged(sender As Object, e As EventArgs) Handles Check_Kategorie_B.ValueChanged

        BauteilTree_fuellen()

    End Sub

    ''' <summary>
    ''' Rebuilds the tree under a single root node. A position is shown only if it is a Position
    ''' record with Aktiv = 1, its Bereich frame and its Bauteil type are both ticked, and its
    ''' Kategorie passes the A/B switches.
    ''' </summary>
    Sub BauteilTree_fuellen()

        ' Baum aller WB zusammenstellen

        Nav_Fertig = False

        ' Arrays indexed by the item Tag numbers, so they cover tags 0 to 50. Entries with no item
        ' stay False, which filters their positions out.
        Dim Index_A(50) As Boolean
        Dim Index_Typ(50) As Boolean

        For Each Item1 As ListViewItem In NavView.Items
            Index_A(CInt(Item1.Tag)) = Item1.Checked
        Next

        For Each Item1 As ListViewItem In NavViewTyp.Items
            Index_Typ(CInt(Item1.Tag)) = Item1.Checked
        Next

        'automatisch angezeigten Link zurücksetzen
        BauteilTree.ClearAndDisposeAllNodes()
        BauteilTree.Columns.Clear()

        ' Nodes und Styles definieren
        ' ------------------------------------------
        'SubItemStyle1
        Dim SubItemStyle1 As DevComponents.DotNetBar.ElementStyle
        SubItemStyle1 = New DevComponents.DotNetBar.ElementStyle
        SubItemStyle1.Font = New Font(BauteilTree.Font.FontFamily, 10, FontStyle.Regular)
        SubItemStyle1.TextColor = Color.Black

        'Node_Typ Übersicht Typen
        Dim Node_Kat As New DevComponents.AdvTree.Node(MySprache(My.Settings.Beschriftung_Waermebruecken), SubItemStyle1)
        Node_Kat.Expanded = True
        BauteilTree.Nodes.Add(Node_Kat)


        ' Scans the fixed range 1 to 500 of VB_NavLabel in table order, so the tree follows the
        ' file order.
        For Z = 1 To 500  ',  in der Reihenfolge der Einträge in der NavTabelle

            Select Case VB_NavLabel(Z).Art

                Case "Position"
                    Select Case VB_NavLabel(Z).Aktiv

                        Case 1

                            ' Bereich selects the frame filter and Bauteil the type filter.
                            ' Example: Bereich 3 and Bauteil 5 are shown only if frame tag 3 and
                            ' type tag 5 are both ticked.
                            If Index_A(VB_NavLabel(Z).Bereich) And Index_Typ(VB_NavLabel(Z).Bauteil) Then

                                ' With both switches on, every category passes.
                                If Check_Kategorie_A.Value And Check_Kategorie_B.Value Then
                                    Node_Kat.Nodes.Add(CreateChildNode(VB_NavLabel(Z).Bezeichnung, _
                                                                    MySprache(My.Settings.Beschriftung_Referenzwert) & ": ≤ " & FormatNumber(VB_NavLabel(Z).Referenz, 2) & " W/mK", _
                                                                     MySprache(My.Settings.Beschriftung_Kategorie) & ": " & (VB_NavLabel(Z).Kategorie), VB_NavLabel(Z).Verzeichnis, _
                                                                     Image_Bereich(CInt(VB_NavLabel(Z).Bereich))))

                                End If


                                ' In VB, = binds tighter than And, so this reads as A on and B
                                ' off; then only entries with Kategorie "A" are added. With both
                                ' switches off, none of the three branches matches and the tree
                                ' stays empty.
                                If Check_Kategorie_A.Value And Check_Kategorie_B.Value = False Then

                                    If VB_NavLabel(Z).Kategorie = "A" Then

                                        Node_Kat.Nodes.Add(CreateChildNode(VB_NavLabel(Z).Bezeichnung, _
                                                                        MySprache(My.Settings.Beschriftung_Referenzwert) & ": ≤ " & FormatNumber(VB_NavLabel(Z).Referenz, 2) & " W/mK", _
                                                                         MySprache(My.Settings.Beschriftung_Kategorie) & ": " & (VB_NavLabel(Z).Kategorie), VB_NavLabel(Z).Verzeichnis, _
                                                                         Image_Bereich(CInt(VB_NavLabel(Z).Bereich))))

                                    End If

                                End If

                                ' B on and A off: only entries with Kategorie "B" are added.
                                If Check_Kategorie_A.Value = False And Check_Kategorie_B.Value Then

                                    If VB_NavLabel(Z).Kategorie = "B" Then

                                        Node_Kat.Nodes.Add(CreateChildNode(VB_NavLabel(Z).Bezeichnung, _
                                                                        MySprache(My.Settings.Beschriftung_Referenzwert) & ": ≤ " & FormatNumber(VB_NavLabel(Z).Referenz, 2) & " W/mK", _
                                                                         MySprache(My.Settings.Beschriftung_Kategorie) & ": " & (VB_NavLabel(Z).Kategorie), VB_NavLabel(Z).Verzeichnis, _
                                                                         Image_Bereich(CInt(VB_NavLabel(Z).Bereich))))


                                    End If

                                End If

                            End If


                    End Select
            End Select

        Next

        BauteilTree.TileSize = New System.Drawing.Size(315, 50)

        Nav_Fertig = True
        ' Nav_Fertig is set first, so this selection immediately fills the preview for the node at
        ' index 1.
        BauteilTree.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Builds one tree row. The Name carries the entry's directory, which later acts as the lookup
    ''' key in BauteilTree_Auswerten. The image goes on the left, the bold-free 10pt title has 5px
    ''' padding, and two smaller cells follow: the reference value in slate grey and the category in
    ''' dark red.
    ''' </summary>
    Private Function CreateChildNode(ByVal nodeText As String, ByVal subText1 As String, ByVal subText2 As String, ByVal TextName As String, ByVal Bild As Image) As DevComponents.AdvTree.Node
        '
        ' Set the right styles for the nodes
        '
        Dim SubItemStyle1 As New DevComponents.DotNetBar.ElementStyle()
        Dim SubItemStyle21 As New DevComponents.DotNetBar.ElementStyle()
        Dim SubItemStyle22 As New DevComponents.DotNetBar.ElementStyle()

        SubItemStyle1.Font = New Font(BauteilTree.Font.FontFamily, 10, FontStyle.Regular)
        SubItemStyle1.TextColor = Color.Black
        SubItemStyle21.Font = New Font(BauteilTree.Font.FontFamily, 8, FontStyle.Regular)
        SubItemStyle21.TextColor = Color.SlateGray
        SubItemStyle22.Font = New Font(BauteilTree.Font.FontFamily, 8, FontStyle.Regular)
        SubItemStyle22.TextColor = Color.DarkRed


        Dim retNode As New DevComponents.AdvTree.Node(nodeText)
        With retNode
            .Name = TextName
            .Image = Bild


            SubItemStyle1.PaddingTop = 5
            SubItemStyle1.PaddingBottom = 5
            SubItemStyle1.PaddingLeft = 5
            SubItemStyle1.PaddingRight = 5

            .Style = SubItemStyle1

            .Cells.Add(New DevComponents.AdvTree.Cell(subText1, SubItemStyle21))
            .Cells.Add(New DevComponents.AdvTree.Cell(subText2, SubItemStyle22))
        End With

        Return retNode
    End Function

    ''' <summary>
    ''' Maps a Bereich number to its icon. Several numbers share an icon (8 to 10; 16, 17 and 21; 23
    ''' and 24), and any number outside 1 to 26 gets the default house image.
    ''' </summary>
    Private Function Image_Bereich(Bereich As Integer) As Image
        Select Case Bereich
            Case 1
                Return My.Resources.Keller
            Case 2
                Return My.Resources.Sohle
            Case 3
                Return My.Resources.Kellerinnenwand
            Case 4
                Return My.Resources.Kellerdecke
            Case 5
                Return My.Resources.Tiefgaragendecke
            Case 6
                Return My.Resources.Innenwand
            Case 7
                Return My.Resources.Terassenfenster

            Case 8
                Return My.Resources.Decke
            Case 9
                Return My.Resources.Decke
            Case 10
                Return My.Resources.Decke


            Case 11
                Return My.Resources.Balkon
            Case 12
                Return My.Resources.Bruestung
            Case 13
                Return My.Resources.Laibung
            Case 14
                Return My.Resources.Sturz
            Case 15
                Return My.Resources.Rollladenkasten
            Case 16
                Return My.Resources.Ortgang
            Case 17
                Return My.Resources.Ortgang
            Case 18
                Return My.Resources.Attika
            Case 19
                Return My.Resources.Pfettendach
            Case 20
                Return My.Resources.Sparrendach
            Case 21
                Return My.Resources.Ortgang
            Case 22
                Return My.Resources.Gaubenwand
            Case 23
                Return My.Resources.Dachfenster
            Case 24
                Return My.Resources.Dachfenster
            Case 25
                Return My.Resources.First
            Case 26
                Return My.Resources.Industriebau
            Case Else
                Return My.Resources.Haus
        End Select

    End Function

    ''' <summary>
    ''' Streams NavDaten.XML into VB_NavLabel, then totals the variant counts. Each Waermebruecke
    ''' element starts a new record number, and each non-empty text node is stored into that record
    ''' under the name of the element that last opened.
    ''' </summary>
    Sub Nav_XML_Laden()
        ' XML-Dateien lesen
        Dim reader As XmlReader = Nothing

        Try

            ' Setting XmlResolver to Nothing stops the reader from loading any external resources
            ' that the file refers to.
            reader = New XmlTextReader(My.Application.Info.DirectoryPath & "\Katalog2019\NavDaten.XML") With {.XmlResolver = Nothing}
            XML_Nr = 0

            With reader


                ' Whitespace between elements arrives as a Whitespace node type, not Text, so it
                ' never overwrites fields. Text that appears before the first Waermebruecke lands
                ' in record 0.
                While reader.Read

                    'Node initialisieren
                    Select Case (reader.NodeType)


                        Case XmlNodeType.Element

                            ' Example: <Waermebruecke><Bezeichnung>X</Bezeichnung> sets XML_Nr to
                            ' 1 and XML_Typ to Bezeichnung, and the text node then stores X in
                            ' VB_NavLabel(1).Bezeichnung.
                            If reader.Name = "Waermebruecke" Then
                                XML_Nr += 1

                            ElseIf reader.Name <> "" Then

                                XML_Typ = reader.Name

                            End If

                        Case XmlNodeType.Text

                            If reader.Value <> "" Then

                                XML_Wert = reader.Value

                                XML_NavDaten_Zuweisen()
                            End If

                    End Select

                End While
            End With


            'Settings lesen
            reader.Close()
            reader = Nothing

            ' Only active Position records add their Anzahl; Frame and Ueberschrift records are
            ' header data and do not count.
            Anzahl_Waermebruecken = 0

            ' alle Daten in Nav-Tabellen eintragen
            For Z = 1 To 500  ',  in der Reihenfolge der Einträge in der NavTabelle

                Select Case VB_NavLabel(Z).Aktiv

                    Case 0
                        ' überspringen

                    Case 1

                        Select Case VB_NavLabel(Z).Art

                            Case "Frame"
                                ' Kopfdaten

                            Case "Ueberschrift"
                                ' Kopfdaten

                            Case "Position"
                                Anzahl_Waermebruecken = Anzahl_Waermebruecken + VB_NavLabel(Z).Anzahl
                        End Select

                    Case 2

                End Select
            Next

        Catch ex As Exception
            ' The reader is closed here as well, because a read error skips the normal Close call.
            If reader IsNot Nothing Then reader.Close()
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Copies XML_Wert into the field of record XML_Nr chosen by XML_Typ. Numeric fields rely on
    ''' implicit conversion from text, so a non-numeric value raises an error, which is shown and
    ''' skipped for that field only.
    ''' </summary>
    Sub XML_NavDaten_Zuweisen()


        Try

            With VB_NavLabel(CInt(XML_Nr))
                Select Case XML_Typ

                    Case "Bezeichnung"
                        ' Bezeichnung
                        .Bezeichnung = XML_Wert

                        'Kennzeichnung als Feld
                        If .Bezeichnung <> "" Then
                            ' A non-empty name marks the record as active. A later Aktiv element
                            ' in the same record can still overwrite this.
                            .Aktiv = 1
                        End If

                    Case "Verzeichnis"
                        .Verzeichnis = XML_Wert

                    Case "Gliederung1"
                        .Gliederung1 = XML_Wert

                    Case "Gliederung2"
                        .Gliederung2 = XML_Wert

                    Case "Gliederung3"
                        .Gliederung3 = XML_Wert

                    Case "BB2Nr"
                        ' Bbl2
                        .BB2Nr = XML_Wert

                    Case "Quelle"
                        .Quelle = XML_Wert

                    Case "Ausfuehrungsart1"
                        .Ausfuehrungsart1 = XML_Wert

                    Case "Ausfuehrungsart2"
                        .Ausfuehrungsart2 = XML_Wert

                    Case "Ausfuehrungsart3"
                        .Ausfuehrungsart3 = XML_Wert

                    Case "Bemerkung"
                        .Bemerkung = XML_Wert

                    Case "Referenz"  'alt
                        ' Referenzwert Wärmebrückenverlustkoeffizient 100.000fache Werte in Datenbank 
                        .Referenz = XML_Wert / 100000


                    ' Referenz2 is recognised but not stored.
                    Case "Referenz2"  'neu

                    Case "Kategorie"
                        ' Katetorie
                        .Kategorie = XML_Wert

                    Case "Randbedingung"
                        ' Randinformation
                        .Randbedingung = XML_Wert

                    ' The element named Bereich goes into the Bauteil field, and the element named
                    ' Bauteil goes into the Bereich field. The tree filter and the icon choice
                    ' read these fields, not the element names.
                    Case "Bereich"
                        .Bauteil = XML_Wert

                    Case "Bauteil"
                        .Bereich = XML_Wert

                    Case "Art" 'neu
                        .Art = XML_Wert

                    Case "Aktiv"
                        .Aktiv = XML_Wert

                    Case "Anzahl"
                        .Anzahl = XML_Wert

                    Case "Katalog"
                        .Katalog = XML_Wert

                End Select

            End With

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Clicks only update the preview once a rebuild has finished; the node Name is the directory
    ''' key.
    ''' </summary>
    Private Sub BauteilTree_NodeClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles BauteilTree.NodeClick

        If Nav_Fertig Then BauteilTree_Auswerten(e.Node.Name)

    End Sub

    Private Sub BauteilTree_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BauteilTree.SelectedIndexChanged

        ' sender is used late-bound to reach the tree's selected node.
        If Nav_Fertig Then BauteilTree_Auswerten(sender.SelectedNode.Name)

    End Sub

    ''' <summary>
    ''' For a non-empty directory, it loads the four preview images Bild-0 to Bild-3.gif, then fills
    ''' the text fields from the first active Position whose Verzeichnis matches. For an empty
    ''' directory, it clears all fields and hides the PDF symbol.
    ''' </summary>
    Private Sub BauteilTree_Auswerten(ByVal Verzeichnis As String)
        Dim LX As Single
        Try

            '  Bild anzeigen

            If Verzeichnis <> "" Then
                ' gefundenen Eintrag lesen

                VB_Verzeichnis_WB = Verzeichnis

                'Bild 1
                Dim pfad As String = My.Application.Info.DirectoryPath & "\Katalog2019\DIN\" & VB_Verzeichnis_WB
                ' If one image file cannot be read, the exception jumps to the handler. The
                ' remaining images and the text fields are then not updated for this entry.
                Bild_setzen(PictureBox1, pfad & "\Bild-0.gif")
                Bild_setzen(PictureBox2, pfad & "\Bild-1.gif")
                Bild_setzen(PictureBox3, pfad & "\Bild-2.gif")
                Bild_setzen(PictureBox4, pfad & "\Bild-3.gif")

                ' Daten eintragen suchen
                For Z = 1 To 500  ',  in der Reihenfolge der Einträge in der NavTabelle

                    Select Case VB_NavLabel(Z).Art
                        Case "Position"
                            Select Case VB_NavLabel(Z).Aktiv

                                Case 1
                                    ' aktive Daten verwenden
                                    If Verzeichnis = VB_NavLabel(Z).Verzeichnis Then

                                        Label_Anzahl.Text = MySprache(My.Settings.Beschriftung_Vorschau) & " (" & CStr(VB_NavLabel(Z).Anzahl) & " " & MySprache(My.Settings.Beschriftung_Varianten) & ")"

                                        Textfeld_Bezeichnung.Text = VB_NavLabel(Z).Bezeichnung

                                        Dim Ausfuehrungsart As String

                                        Ausfuehrungsart = VB_NavLabel(Z).Ausfuehrungsart1
                                        ' Up to three execution variants are joined, with a blank
                                        ' line between each; empty second and third values are
                                        ' left out.
                                        If VB_NavLabel(Z).Ausfuehrungsart2 <> "" Then Ausfuehrungsart = Ausfuehrungsart & vbCrLf & vbCrLf & VB_NavLabel(Z).Ausfuehrungsart2
                                        If VB_NavLabel(Z).Ausfuehrungsart3 <> "" Then Ausfuehrungsart = Ausfuehrungsart & vbCrLf & vbCrLf & VB_NavLabel(Z).Ausfuehrungsart3

                                        Textfeld_Ausfuehrungsart.Text = Ausfuehrungsart

                                        Textfeld_Bemerkung.Text = VB_NavLabel(Z).Bemerkung

                                        Textfeld_Referenzwert.Text = "≤ " & FormatNumber(VB_NavLabel(Z).Referenz, 2) & " W/mK"
                                        Textfeld_Kategorie.Text = VB_NavLabel(Z).Kategorie
                                        Dim Text_Quelle As String = "DIN 4108 Bbl.2 Nr. " & VB_NavLabel(Z).BB2Nr
                                        ' Records with this source value get a different prefix in
                                        ' front of the same number field.
                                        If VB_NavLabel(Z).Quelle = "YTONG" Then
                                            Text_Quelle = "YTONG Nr. " & VB_NavLabel(Z).BB2Nr
                                        End If
                                        Textfeld_Quelle.Text = Text_Quelle
                                        PDFSymbol.Visible = True

                                        ' Only the first matching record is used.
                                        Exit For
                                    End If

                            End Select
                    End Select

                Next

            Else
                Textfeld_Bezeichnung.Text = ""
                Textfeld_Ausfuehrungsart.Text = ""
                Textfeld_Bemerkung.Text = ""
                Textfeld_Referenzwert.Text = ""
                Textfeld_Kategorie.Text = ""
                Textfeld_Quelle.Text = ""
                Label_Anzahl.Text = ""
                PDFSymbol.Visible = False

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Loads the image from an in-memory copy of the file, so the file itself is not kept locked.
    ''' The stream stays referenced by the image, as GDI+ needs, and the previous image is disposed
    ''' only after the box shows the new one.
    ''' </summary>
    Private Sub Bild_setzen(ByVal Box As PictureBox, ByVal Datei As String)
        Dim Neu As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(Datei)))
        Dim Alt As Image = Box.Image
        Box.Image = Neu
        If Alt IsNot Nothing Then Alt.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the PDF named after the entry's directory inside that directory; for example,
    ''' directory X gives DIN\X\X.pdf. A missing file or any error shows the same message, and the
    ''' cursor is reset afterwards in both cases.
    ''' </summary>
    Private Sub PDFSymbol_Click(sender As Object, e As EventArgs) Handles PDFSymbol.Click

        Me.Cursor = Cursors.WaitCursor

        Try
            Dim PDF_Name As String = My.Application.Info.DirectoryPath & "\Katalog2019\DIN\" & VB_Verzeichnis_WB & "\" & VB_Verzeichnis_WB & ".pdf"

            If System.IO.File.Exists(PDF_Name) Then
                Using FormT As New Form_PDF(PDF_Name)
                    FormT.ShowDialog()
                End Using
            Else
                MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
            End If

        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Saves every loaded preview image as a JPEG next to its GIF source in the current entry's
    ''' directory, using the same Bild-0 to Bild-3 names.
    ''' </summary>
    Private Sub Button_JPG_speichern_Click(sender As Object, e As EventArgs) Handles Button_JPG_speichern.Click

        Dim pfad As String = My.Application.Info.DirectoryPath & "\Katalog2019\DIN\" & VB_Verzeichnis_WB

        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Save(pfad & "\Bild-0.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        If PictureBox2.Image IsNot Nothing Then PictureBox2.Image.Save(pfad & "\Bild-1.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        If PictureBox3.Image IsNot Nothing Then PictureBox3.Image.Save(pfad & "\Bild-2.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        If PictureBox4.Image IsNot Nothing Then PictureBox4.Image.Save(pfad & "\Bild-3.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)

    End Sub

    ''' <summary>
    ''' This and the following handlers have empty bodies, so the click and paint events they
    ''' subscribe to cause no action.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click

    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub Textfeld_Ausfuehrungsart_Click(sender As Object, e As EventArgs) Handles Textfeld_Ausfuehrungsart.Click

    End Sub

    Private Sub Textfeld_Bemerkung_Click(sender As Object, e As EventArgs) Handles Textfeld_Bemerkung.Click

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub Textfeld_Referenzwert_Click(sender As Object, e As EventArgs) Handles Textfeld_Referenzwert.Click

    End Sub

    Private Sub Textfeld_Kategorie_Click(sender As Object, e As EventArgs) Handles Textfeld_Kategorie.Click

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub


    Private Sub Textfeld_Quelle_Click(sender As Object, e As EventArgs) Handles Textfeld_Quelle.Click

    End Sub

    Private Sub Label_Anzahl_Click(sender As Object, e As EventArgs) Handles Label_Anzahl.Click

    End Sub
End Class
End Namespace
