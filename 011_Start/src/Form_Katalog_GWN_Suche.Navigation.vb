' Provides the navigation side of the catalog search form. Category buttons and side-bar groups
' set the three outline indices Auswahl_Gliederung_1 to _3, set the caption in Label_Kategorie and
' rebuild the trees through BauteilTree_fuellen. A double-click on a tree node evaluates that node
' and then places a new thermal-bridge record in the first free slot of VB_Waermebruecke, closing
' this form and opening the detail dialog for the record. Nav_XML_Laden streams NavDaten.XML into
' the VB_NavLabel array, using the shared fields XML_Nr, XML_Typ and XML_Wert as the cursor that
' XML_NavDaten_Zuweisen reads, and then totals the count of active positions. Closing the form
' stores both category check boxes with SaveSetting.
Option Strict Off
Option Explicit On

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports System.Xml
Namespace Start
Partial Public Class Form_Katalog_GWN_Suche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves all five component trees. The node is evaluated first and the insert runs
    ''' afterwards, so Waermebruecke_einfuegen sees whatever selection state that evaluation left in
    ''' the shared fields (VB_Verzeichnis_WB, VB_WB_Nr, VB_Nr).
    ''' </summary>
    Private Sub BauteilTree_NodeDoubleClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) _
    Handles BauteilTreeInnenwand.NodeDoubleClick, BauteilTreeMonolitisch.NodeDoubleClick, BauteilTreeAussengedaemmt.NodeDoubleClick, BauteilTreeZweischalig.NodeDoubleClick, BauteilTreeHolzbauweise.NodeDoubleClick

        Dim VB_Knoten As String
        VB_Knoten = e.Node.Name
        BauteilTree_Auswerten(e.Node.Name)
        Waermebruecke_einfuegen()

    End Sub

    ''' <summary>
    ''' Fills at most one free slot per call. A slot counts as free when its GUID is empty. If all
    ''' slots 1 to 200 already hold a GUID, the loop ends without inserting anything and without any
    ''' message.
    ''' </summary>
    Private Sub Waermebruecke_einfuegen()

        Dim VB_Zeile As Integer

        ' Nothing chosen yet (no detail shown): nothing to insert.
        If VB_Verzeichnis_WB = "" Then Exit Sub

        ' Scanning starts at index 1, so slot 0 is never filled here. Example: slots 1 to 3 are
        ' taken and slot 4 has an empty GUID, so slot 4 receives the new record.
        For VB_Zeile = 1 To 200
            With VB_Waermebruecke(VB_Zeile)
                If (.GUID = "") Then
                    ' The fresh GUID marks the slot as occupied for later scans. The detail dialog
                    ' also uses it to find the record again.
                    .GUID = System.Guid.NewGuid.ToString
                    .Aktiv = True  'Freigabe der Wärmebrücke
                    .CalcType = "GWN"
                    .Bezeichnung = VB_WB_Nr
                    ' Builds the position text from VB_Nr. Example: VB_Nr = "12" gives "Bbl.2 Nr.
                    ' 12".
                    .Generell.PositionNum = "Bbl.2 Nr. " & VB_Nr
                    ' The length starts at zero and the formula at "0". The real length is entered
                    ' later, so the new record initially contributes no length.
                    .Laenge = 0
                    .Laenge_Formel = "0"
                    .Gleichwertigkeit.Verzeichnis = VB_Verzeichnis_WB

                    ' Closing runs OnClosing, which stores the check-box settings before the
                    ' detail dialog opens. ShowDialog is modal, so this method returns only after
                    ' the detail form is closed.
                    Me.Close()
                    Dim Form_Details_GWN As New Form_Katalog_GWN_Detail(.GUID)
                    Form_Details_GWN.ShowDialog()

                    ' Stops after the first free slot, so a single double-click never creates two
                    ' records.
                    Exit For
                End If
            End With
        Next

    End Sub


    ''' <summary>
    ''' The base handler runs first. The two check-box values are then written to the Visual Basic
    ''' settings store under the WBK-2019/Suchen keys, whether or not e.Cancel was set.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        SaveSetting("WBK-2019", "Suchen", "Kategorie-A", CStr(Check_Kategorie_A.Value))
        SaveSetting("WBK-2019", "Suchen", "Kategorie-B", CStr(Check_Kategorie_B.Value))
    End Sub

#Region "7 Laibung"

    ''' <summary>
    ''' Selecting the side-bar group picks its first entry, exactly as Button_7_2 does. Every
    ''' handler in this region follows the same pattern: set the three outline levels, set the
    ''' caption text, then rebuild the tree.
    ''' </summary>
    Private Sub SideBarGruppeGruendung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeGruendung.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 2
        ' Level 3 stays 1 for every entry that has no sub-numbering. Only the 7.7.x buttons use
        ' other values.
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.2 Kellerboden"
        BauteilTree_fuellen()

    End Sub

    Private Sub Button_7_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_2.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 2
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.2 Kellerboden"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_3.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 3
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.3 Bodenplatte auf Erdreich"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_4.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 4
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.4 Kellerwandeinbindung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_5.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 5
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.5 Kellerdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_6.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 6
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.6 Tiefgaragendecke"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' Same selection as Button_7_7_1: group 7.7 with sub-entry 1.
    ''' </summary>
    Private Sub SideBarGruppeInnenwand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeInnenwand.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.7.1 Innenwand auf Bodenplatte"
        BauteilTree_fuellen()
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_1.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.7.1 Innenwand auf Bodenplatte"
        BauteilTree_fuellen()
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_2.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        ' The third level selects the 7.7 sub-entry. Example: 7.7.2 gives the values 7, 7, 2.
        Auswahl_Gliederung_3 = 2
        Label_Kategorie.Text = "7.7.2 Innenwand an Kellerdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_3.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 3
        Label_Kategorie.Text = "7.7.3 Innenwand an Tiefgaragendecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_4.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 4
        Label_Kategorie.Text = "7.7.4 Innenwand Horizontalschnitt"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_5.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 5
        Label_Kategorie.Text = "7.7.5 Innenwand an Außenwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_6.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 6
        Label_Kategorie.Text = "7.7.6 Innenwand an Geschossdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_7_7.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 7
        Label_Kategorie.Text = "7.7.7 Innenwand an Dach"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' The group click is equivalent to Button_7_8.
    ''' </summary>
    Private Sub SideBarGruppeDecken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeDecken.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 8
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.8 Terrasse"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_8.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 8
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.8 Terrasse"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_9.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 9
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.9 Geschossdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_10.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 10
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.10 Auskragende Decke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_11.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 11
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.11 Zurückspringende Decke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_12.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 12
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.12 Balkonplatte"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' The group click is equivalent to Button_7_13.
    ''' </summary>
    Private Sub SideBarGruppeFensterTueren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeFensterTueren.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 13
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.13 Fensterbrüstung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_13.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 13
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.13 Fensterbrüstung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_14.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 14
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.14 Fensterlaibung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_15.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 15
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.15 Fenstersturz"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_16.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 16
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.16 Rollladenkasten (Wand)"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_17.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 17
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.17 Rollladenkasten (Fenster)"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' The group click is equivalent to Button_7_18.
    ''' </summary>
    Private Sub SideBarGruppeDach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeDach.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 18
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.18 Giebelwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_18.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 18
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.18 Giebelwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_19.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 19
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.19 Ortgang"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_20.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 20
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.20 Flachdach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_21.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 21
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.21 Pfettendach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_22.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 22
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.22 Sparrendach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_23.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 23
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.23 Pultdach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_24.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 24
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.24 Gaubenwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_25.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 25
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.25 Dachflächenfenster"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_26.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 26
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.26 Lichtkuppel"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_27.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 27
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.27 First"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' The group click is equivalent to Button_7_28.
    ''' </summary>
    Private Sub SideBarGruppeGewerbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SideBarGruppeGewerbe.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 28
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.28 Pfosten-Riegel-Konstruktion"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_7_28.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 28
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.28 Pfosten-Riegel-Konstruktion"
        BauteilTree_fuellen()
    End Sub

#End Region

#Region "Navigation"
    ''' <summary>
    ''' Reads the navigation data from the Gleichwertigkeitsnachweis subfolder of the application
    ''' directory. Each Waermebruecke element opens the next record index. The name of every other
    ''' element becomes the current field name. Each non-empty text node is stored into the current
    ''' record by XML_NavDaten_Zuweisen.
    ''' </summary>
    Public Sub Nav_XML_Laden()

        Dim reader As XmlReader = Nothing
        Try
            reader = New XmlTextReader(My.Application.Info.DirectoryPath & "\Gleichwertigkeitsnachweis\NavDaten.XML")
            ' Resetting XML_Nr makes the first Waermebruecke element map to index 1. Text met
            ' before any such element would go to index 0.
            XML_Nr = 0
            Dim VB_Zeile As Single
            While reader.Read()
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        ' Example: <Waermebruecke><Bezeichnung>A</Bezeichnung></Waermebruecke>
                        ' sets XML_Nr to 1 and XML_Typ to "Bezeichnung". The text "A" then lands
                        ' in VB_NavLabel(1).Bezeichnung.
                        If reader.Name = "Waermebruecke" Then
                            XML_Nr += 1
                        Else
                            If reader.Name <> "" Then XML_Typ = reader.Name
                        End If
                    Case XmlNodeType.Text
                        ' An empty element yields no text node, so the field keeps its previous
                        ' value.
                        If reader.Value <> "" Then
                            XML_Wert = reader.Value
                            XML_NavDaten_Zuweisen()
                        End If
                End Select
            End While

            reader.Close()
            reader = Nothing

            ' Only records with Aktiv = 1 and Art = "Position" add their Anzahl. Frames, headings
            ' and inactive records add nothing. Example: Position entries with Anzahl 3 and 2 plus
            ' one heading give 5. Records beyond index 500 are not counted.
            Anzahl_Waermebruecken = 0
            For VB_Zeile = 1 To 500
                With VB_NavLabel(VB_Zeile)
                    Select Case .Aktiv

                        Case (0) 'Wärmebrücke unsichtbar und NICHT aktivierbar
                        Case (1) 'Wärmebrücke sichtbar und aktivierbar

                            Select Case .Art
                                Case "Frame"
                                Case "Ueberschrift"
                                Case "Position"
                                    Anzahl_Waermebruecken += VB_NavLabel(VB_Zeile).Anzahl
                            End Select

                    End Select
                End With
            Next


            ' The flag is set only after both reading and counting finish. On an exception it
            ' keeps its previous value.
            XML_eingelesen = True

        Catch ex As Exception
            ' The reader is closed and the error is shown as a message with its stack trace.
            ' Nothing is rethrown, so callers cannot tell that the load failed except through
            ' XML_eingelesen.
            If reader IsNot Nothing Then reader.Close()
            MsgBox(ex.Message & " / " & Chr(13) & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes XML_Wert into the field of record XML_Nr that XML_Typ names. Element names that are
    ''' not listed are ignored. Because Option Strict is off, numeric fields are converted
    ''' implicitly from the text.
    ''' </summary>
    Public Sub XML_NavDaten_Zuweisen()
        Try
            With VB_NavLabel(XML_Nr)
                Select Case XML_Typ
                    ' A non-empty Bezeichnung switches the record to Aktiv = 1. Assignments follow
                    ' document order, so an explicit Aktiv element that comes later overrides
                    ' this.
                    Case "Bezeichnung" : .Bezeichnung = XML_Wert : If .Bezeichnung <> "" Then .Aktiv = 1
                    Case "Verzeichnis" : .Verzeichnis = XML_Wert
                    Case "Gliederung1" : .Gliederung1 = XML_Wert
                    Case "Gliederung2" : .Gliederung2 = XML_Wert
                    Case "Gliederung3" : .Gliederung3 = XML_Wert
                    ' The XML indices are shifted by one: Abschnitt-0 fills Abschnitt1, and so on
                    ' up to Abschnitt-3, which fills Abschnitt4.
                    Case "Abschnitt-0" : .Abschnitt1 = XML_Wert
                    Case "Abschnitt-1" : .Abschnitt2 = XML_Wert
                    Case "Abschnitt-2" : .Abschnitt3 = XML_Wert
                    Case "Abschnitt-3" : .Abschnitt4 = XML_Wert
                    Case "BB2Nr" : .BB2Nr = XML_Wert
                    Case "Quelle" : .Quelle = XML_Wert
                    Case "Ausfuehrungsart1" : .Ausfuehrungsart1 = XML_Wert
                    Case "Ausfuehrungsart2" : .Ausfuehrungsart2 = XML_Wert
                    Case "Ausfuehrungsart3" : .Ausfuehrungsart3 = XML_Wert
                    Case "Bemerkung" : .Bemerkung = XML_Wert
                    ' The stored value is scaled down by 100000. Example: "1500" becomes 0.015.
                    ' Non-numeric text raises an exception here, which the Catch below reports
                    ' before reading continues with the next node.
                    Case "Referenz" : .Referenz = XML_Wert / 100000
                    Case "Referenz2"
                        If IsNumeric(XML_Wert) Then
                            .Referenz2 = XML_Wert / 100000
                        Else
                            ' A non-numeric Referenz2 does not fail. It falls back to 10000
                            ' instead.
                            .Referenz2 = 10000
                        End If
                    Case "KatB" : .KatB = XML_Wert


                    Case "KatB-Ref-Ers" : .KatBRefErs = XML_Wert
                    Case "KatB-Ref-Det" : .KatBRefDet = XML_Wert

                    Case "Kategorie" : .Kategorie = XML_Wert
                    Case "Randbedingung" : .Randbedingung = XML_Wert
                    ' Element Bereich is stored in .Bauteil, and element Bauteil is stored in
                    ' .Bereich.
                    Case "Bereich" : .Bauteil = XML_Wert
                    Case "Bauteil" : .Bereich = XML_Wert
                    Case "Art" : .Art = XML_Wert
                    Case "Aktiv" : .Aktiv = XML_Wert
                    Case "Anzahl" : .Anzahl = XML_Wert
                    Case "Katalog" : .Katalog = XML_Wert

                End Select

            End With
        Catch ex As Exception
            ' The error is reported and the method returns normally, so Nav_XML_Laden keeps
            ' reading the remaining nodes.
            MsgBox(ex.Message & " / " & Chr(13) & ex.StackTrace)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Toggling a category check box rebuilds the tree at once with the current outline selection.
    ''' </summary>
    Private Sub Check_Kategorie_A_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_Kategorie_A.ValueChanged
        BauteilTree_fuellen()
    End Sub

    Private Sub Check_Kategorie_B_ValueChanged(sender As Object, e As EventArgs) Handles Check_Kategorie_B.ValueChanged
        BauteilTree_fuellen()
    End Sub


    ''' <summary>
    ''' The common rebuild entry point, called by every category handler and both check boxes after
    ''' they have updated the selection fields.
    ''' </summary>
    Public Sub BauteilTree_fuellen()
        BauteilTree()
        BauteilTree()
    End Sub


End Class
End Namespace
