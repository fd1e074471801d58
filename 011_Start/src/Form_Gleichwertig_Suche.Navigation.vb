' Lets the user pick a catalogue section, and loads the navigation records from an XML file. Each
' section button or sidebar group writes a three-level outline number into Auswahl_Gliederung_1,
' _2 and _3, shows the section title in Label_Kategorie, then rebuilds the component tree through
' BauteilTree_fuellen. Toggling either category checkbox also rebuilds the tree. Nav_XML_Laden
' streams NavDaten.XML and passes each text value to XML_NavDaten_Zuweisen, which stores it in a
' record. The two methods share the record index XML_Nr, the element name XML_Typ and the value
' XML_Wert through form fields, so the assignment must run right after all three are set. After
' reading, Nav_XML_Laden totals the counts of active position entries into Anzahl_Waermebruecken.
Namespace Start
Partial Public Class Form_Gleichwertig_Suche
    Inherits System.Windows.Forms.Form

    'Globale Variablen für die XML Daten

    Private Sub Button_7_7_4_Click(sender As Object, e As EventArgs) Handles Button_7_7_4.Click
        ' The three levels mirror the section number shown in the label, here 7.7.4 giving 7, 7
        ' and 4.
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 4
        Label_Kategorie.Text = "7.7.4 Innenwand Horizontalschnitt"
        ' The tree is rebuilt only after all three levels and the label are set, so it filters by
        ' the new selection; calling it earlier would show the previous section.
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_5_Click(sender As Object, e As EventArgs) Handles Button_7_7_5.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 5
        Label_Kategorie.Text = "7.7.5 Innenwand an Außenwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_6_Click(sender As Object, e As EventArgs) Handles Button_7_7_6.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 6
        Label_Kategorie.Text = "7.7.6 Innenwand an Geschossdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_7_7_Click(sender As Object, e As EventArgs) Handles Button_7_7_7.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 7
        Auswahl_Gliederung_3 = 7
        Label_Kategorie.Text = "7.7.7 Innenwand an Dach"
        BauteilTree_fuellen()
    End Sub


    ''' <summary>
    ''' Selects exactly the same section as Button_7_8, so clicking the ceilings group opens its
    ''' first section, 7.8.
    ''' </summary>
    Private Sub SideBarGruppeDecken_Click(sender As Object, e As EventArgs) Handles SideBarGruppeDecken.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 8
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.8 Terrasse"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' Sections without a third outline level use 1 for Auswahl_Gliederung_3, as do all the 7.8 to
    ''' 7.23 handlers below.
    ''' </summary>
    Private Sub Button_7_8_Click(sender As Object, e As EventArgs) Handles Button_7_8.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 8
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.8 Terrasse"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_9_Click(sender As Object, e As EventArgs) Handles Button_7_9.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 9
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.9 Geschossdecke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_10_Click(sender As Object, e As EventArgs) Handles Button_7_10.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 10
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.10 Auskragende Decke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_11_Click(sender As Object, e As EventArgs) Handles Button_7_11.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 11
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.11 Zurückspringende Decke"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_12_Click(sender As Object, e As EventArgs) Handles Button_7_12.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 12
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.12 Balkonplatte"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' Same selection as Button_7_13, the first section of the windows and doors group.
    ''' </summary>
    Private Sub SideBarGruppeFensterTueren_Click(sender As Object, e As EventArgs) Handles SideBarGruppeFensterTueren.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 13
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.13 Fensterbrüstung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_13_Click(sender As Object, e As EventArgs) Handles Button_7_13.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 13
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.13 Fensterbrüstung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_14_Click(sender As Object, e As EventArgs) Handles Button_7_14.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 14
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.14 Fensterlaibung"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_15_Click(sender As Object, e As EventArgs) Handles Button_7_15.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 15
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.15 Fenstersturz"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_16_Click(sender As Object, e As EventArgs) Handles Button_7_16.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 16
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.16 Rollladenkasten (Wand)"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_17_Click(sender As Object, e As EventArgs) Handles Button_7_17.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 17
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.17 Rollladenkasten (Fenster)"
        BauteilTree_fuellen()
    End Sub

    ''' <summary>
    ''' Same selection as Button_7_18, the first section of the roof group.
    ''' </summary>
    Private Sub SideBarGruppeDach_Click(sender As Object, e As EventArgs) Handles SideBarGruppeDach.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 18
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.18 Giebelwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_18_Click(sender As Object, e As EventArgs) Handles Button_7_18.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 18
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.18 Giebelwand"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_19_Click(sender As Object, e As EventArgs) Handles Button_7_19.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 19
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.19 Ortgang"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_20_Click(sender As Object, e As EventArgs) Handles Button_7_20.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 20
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.20 Flachdach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_21_Click(sender As Object, e As EventArgs) Handles Button_7_21.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 21
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.21 Pfettendach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_22_Click(sender As Object, e As EventArgs) Handles Button_7_22.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 22
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.22 Sparrendach"
        BauteilTree_fuellen()
    End Sub

    Private Sub Button_7_23_Click(sender As Object, e As EventArgs) Handles Button_7_23.Click
        Auswahl_Gliederung_1 = 7
        Auswahl_Gliederung_2 = 23
        Auswahl_Gliederung_3 = 1
        Label_Kategorie.Text = "7.23 Pultdach"
        BauteilTree_fuellen()
    End Sub


    ''' <summary>
    ''' Einlesen der Navigation aus einer XML Datei
    ''' </summary>
    Public Sub Nav_XML_Laden()
        ' The file is Katalog2019\NavDaten.XML under the application directory, and the reader's
        ' XmlResolver is cleared so external resources referenced by the file are not fetched. Any
        ' failure while opening or reading, including a missing file, lands in the handler below
        ' and skips the recount, so Anzahl_Waermebruecken keeps its earlier value.
        Try
            'Moegliche Typen: Element, Text, Whitespace, NodeListLength, NamedNodeMapLength
            Using VB_XML_Reader As System.Xml.XmlReader = New System.Xml.XmlTextReader(My.Application.Info.DirectoryPath + "\Katalog2019\NavDaten.XML") With {.XmlResolver = Nothing}
            ' The record index starts at 0 and each Waermebruecke element advances it before its
            ' children are read, so the first record lands in VB_NavLabel(1). Text appearing
            ' before the first Waermebruecke element goes to index 0, which the count below never
            ' reads.
            XML_Nr = 0
            With VB_XML_Reader
                While (.Read())
                    Select Case .NodeType
                        Case System.Xml.XmlNodeType.Element
                            ' Only start tags are handled and end tags are ignored, so XML_Typ
                            ' keeps the name of the most recently opened element and any later
                            ' text is attributed to it.
                            If .Name = "Waermebruecke" Then 'wenn neue Struktur, dann Nummer um eins erhöhen
                                XML_Nr = XML_Nr + 1
                            Else
                                If Not .Name = "" Then 'nicht bei leeren Namen
                                    XML_Typ = .Name 'Typ setzen
                                End If
                            End If
                        ' Whitespace between tags arrives as a different node type and is not
                        ' handled here, so only text content reaches the record.
                        Case System.Xml.XmlNodeType.Text
                            ' Empty text is skipped, so an element without a value leaves the
                            ' record field unchanged.
                            If Not .Value = "" Then 'nicht bei leeren Namen
                                XML_Wert = .Value
                                'Wert nun mit bisherigen Daten zuweisen
                                XML_NavDaten_Zuweisen()
                            End If
                    End Select

                End While
                .Close()
            End With
            End Using
            'Anzahl der Wärmebrücken ermitteln
            Dim VB_Var As Single
            ' Reset only once reading has succeeded; the total is rebuilt from scratch on each
            ' load rather than added onto.
            Anzahl_Waermebruecken = 0
            ' Scans the fixed indices 1 to 500, so VB_NavLabel must have at least 501 elements and
            ' records past 500 are not counted; the Single loop variable is converted to an index
            ' on each access.
            For VB_Var = 1 To 500
                ' Entries whose Aktiv is neither 0 nor 1 fall through both cases and are not
                ' counted.
                Select Case VB_NavLabel(VB_Var).Aktiv
                    Case 0 'inaktiv: keine Tätigkeit
                    Case 1
                        Select Case VB_NavLabel(VB_Var).Art
                            Case "Frame" 'Rahmen (Container für Optionsbuttons) steht doppelt bei Ueberschrift
                            Case "Ueberschrift"
                            ' Only Position entries add to the total, while Frame and Ueberschrift
                            ' contribute nothing; for example, two active positions with Anzahl 3
                            ' and 4 give 7.
                            Case "Position"
                                'Anzahl erhöhen
                                Anzahl_Waermebruecken = Anzahl_Waermebruecken + VB_NavLabel(VB_Var).Anzahl
                        End Select

                End Select

            Next
        Catch ex As Exception
            ' Shows the message and stack trace instead of rethrowing, so the caller continues
            ' with whatever records were read before the error.
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Writes XML_Wert into the field of VB_NavLabel(XML_Nr) named by XML_Typ. It relies on
    ''' Nav_XML_Laden having set all three fields just before the call, and ignores element names it
    ''' does not know.
    ''' </summary>
    Public Sub XML_NavDaten_Zuweisen()
        'Ermittelt XML_Wert seine Zugehörigkeit und weist ihm in der XML-IOK dem richtigen Bestandteil zu
        Try
            ' An XML_Nr outside the array bounds throws here; the handler below reports it and the
            ' reader moves on to the next value.
            With VB_NavLabel(XML_Nr)
                Select Case XML_Typ
                    Case "Bezeichnung"
                        .Bezeichnung = XML_Wert
                        ' A non-empty Bezeichnung activates the record, but an Aktiv element later
                        ' in the same record overrides this, since the value read last wins.
                        If Not .Bezeichnung = "" Then .Aktiv = 1 'Als Aktiv markieren
                    Case "Verzeichnis"
                        .Verzeichnis = XML_Wert
                    Case "Gliederung1"
                        .Gliederung1 = XML_Wert
                    Case "Gliederung2"
                        .Gliederung2 = XML_Wert
                    Case "Gliederung3"
                        .Gliederung3 = XML_Wert
                    Case "BB2Nr"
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
                    Case "Referenz"
                        ' The text is divided as a number, so 250000 becomes 2.5; non-numeric text
                        ' throws a conversion error that is reported and leaves Referenz
                        ' unchanged.
                        .Referenz = XML_Wert / 100000
                    ' Referenz2 values are read but not stored.
                    Case "Referenz2"

                    Case "Kategorie"
                        .Kategorie = XML_Wert
                    Case "Randbedingung"
                        .Randbedingung = XML_Wert
                    Case "Bereich"
                        .Bauteil = XML_Wert
                    Case "Bauteil"
                        .Bereich = XML_Wert
                    Case "Art"
                        .Art = XML_Wert
                    Case "Aktiv"
                        ' Values other than 0 and 1 are stored, but the count in Nav_XML_Laden
                        ' then skips the record.
                        .Aktiv = XML_Wert
                    Case "Anzahl"
                        ' The count in Nav_XML_Laden adds up this value for each active Position
                        ' record.
                        .Anzahl = XML_Wert
                    Case "Katalog"
                        .Katalog = XML_Wert
                    Case Else
                        'Wert ungültig
                End Select
            End With
        Catch ex As Exception
            ' Errors are reported per value, so one bad value does not stop the rest of the file
            ' from loading.
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Toggling either category checkbox rebuilds the tree and leaves the current section selection
    ''' unchanged.
    ''' </summary>
    Private Sub Check_Kategorie_A_ValueChanged(sender As Object, e As EventArgs) Handles Check_Kategorie_A.ValueChanged
        BauteilTree_fuellen()
    End Sub

    Private Sub Check_Kategorie_B_ValueChanged(sender As Object, e As EventArgs) Handles Check_Kategorie_B.ValueChanged
        BauteilTree_fuellen()
    End Sub


End Class

End Namespace
