' Reads a catalogue XML file into a fixed array of records, adds up the Anzahl of every active
' record whose Art is "Position", and shows that total in TextBox_Anzahl. The constructor runs the
' steps in order: Clear fills Combo_Bereich_1, XML_Laden parses the file and computes the count,
' and Steuerelement_Aktualisieren displays it. XML_Laden and XML_NavDaten_Zuweisen share the
' fields XML_Nr, XML_Typ and XML_Wert to pass the current record index, element name and text
' between them. The public properties read and write a separate single record, Steuerelement,
' which the XML import never touches.
Option Explicit On

Imports System.Xml
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Public Class Steuerelement_Katalognummer

    ''' <summary>
    ''' Backing record for all the public properties below; nothing in this class fills it from the
    ''' XML data.
    ''' </summary>
    Dim Steuerelement As VarSE
    ''' <summary>
    ''' Numeric members are Single, so XML text assigned to them goes through Visual Basic's
    ''' implicit string-to-Single conversion.
    ''' </summary>
    Public Structure VarSE

        Dim Aktiv As Boolean
        Dim Bezeichnung As String
        Dim Verzeichnis As String
        Dim Gliederung1 As Single
        Dim Gliederung2 As Single
        Dim Gliederung3 As Single
        Dim BB2Nr As String
        Dim Quelle As String
        Dim Ausfuehrungsart1 As String
        Dim Ausfuehrungsart2 As String
        Dim Ausfuehrungsart3 As String
        Dim Bemerkung As String
        Dim Referenz As Single
        Dim Referenz2 As String
        Dim Kategorie As String
        Dim Randbedingung As Single
        Dim Bauteil As Single
        Dim Bereich As Single
        Dim Anzahl As Single
        Dim Art As String

    End Structure

#Region "Sucheigenschaften"
    ''' <summary>
    ''' Each property reads or writes one member of Steuerelement; Aktiv has no property.
    ''' </summary>
    Public Property Bezeichnung() As String
        Get
            Return Steuerelement.Bezeichnung
        End Get
        Set(ByVal value As String)
            Steuerelement.Bezeichnung = value
        End Set
    End Property
    Public Property Verzeichnis() As String
        Get
            Return Steuerelement.Verzeichnis
        End Get
        Set(ByVal value As String)
            Steuerelement.Verzeichnis = value
        End Set
    End Property
    Public Property BB2Nr() As String
        Get
            Return Steuerelement.BB2Nr
        End Get
        Set(ByVal value As String)
            Steuerelement.BB2Nr = value
        End Set
    End Property
    Public Property Quelle() As String
        Get
            Return Steuerelement.Quelle
        End Get
        Set(ByVal value As String)
            Steuerelement.Quelle = value
        End Set
    End Property
    Public Property Ausfuehrungsart1() As String
        Get
            Return Steuerelement.Ausfuehrungsart1
        End Get
        Set(ByVal value As String)
            Steuerelement.Ausfuehrungsart1 = value
        End Set
    End Property
    Public Property Ausfuehrungsart2() As String
        Get
            Return Steuerelement.Ausfuehrungsart2
        End Get
        Set(ByVal value As String)
            Steuerelement.Ausfuehrungsart2 = value
        End Set
    End Property
    Public Property Ausfuehrungsart3() As String
        Get
            Return Steuerelement.Ausfuehrungsart3
        End Get
        Set(ByVal value As String)
            Steuerelement.Ausfuehrungsart3 = value
        End Set
    End Property
    Public Property Bemerkung() As String
        Get
            Return Steuerelement.Bemerkung
        End Get
        Set(ByVal value As String)
            Steuerelement.Bemerkung = value
        End Set
    End Property
    Public Property Referenz2() As String
        Get
            Return Steuerelement.Referenz2
        End Get
        Set(ByVal value As String)
            Steuerelement.Referenz2 = value
        End Set
    End Property
    Public Property Kategorie() As String
        Get
            Return Steuerelement.Kategorie
        End Get
        Set(ByVal value As String)
            Steuerelement.Kategorie = value
        End Set
    End Property
    Public Property Art() As String
        Get
            Return Steuerelement.Art
        End Get
        Set(ByVal value As String)
            Steuerelement.Art = value
        End Set
    End Property
    Public Property Gliederung1() As Single
        Get
            Return Steuerelement.Gliederung1
        End Get
        Set(ByVal value As Single)
            Steuerelement.Gliederung1 = value
        End Set
    End Property
    Public Property Gliederung2() As Single
        Get
            Return Steuerelement.Gliederung2
        End Get
        Set(ByVal value As Single)
            Steuerelement.Gliederung2 = value
        End Set
    End Property
    Public Property Gliederung3() As Single
        Get
            Return Steuerelement.Gliederung3
        End Get
        Set(ByVal value As Single)
            Steuerelement.Gliederung3 = value
        End Set
    End Property
    Public Property Referenz() As Single
        Get
            Return Steuerelement.Referenz
        End Get
        Set(ByVal value As Single)
            Steuerelement.Referenz = value
        End Set
    End Property
    Public Property Randbedingung() As Single
        Get
            Return Steuerelement.Randbedingung
        End Get
        Set(ByVal value As Single)
            Steuerelement.Randbedingung = value
        End Set
    End Property
    Public Property Bauteil() As Single
        Get
            Return Steuerelement.Bauteil
        End Get
        Set(ByVal value As Single)
            Steuerelement.Bauteil = value
        End Set
    End Property
    Public Property Bereich() As Single
        Get
            Return Steuerelement.Bereich
        End Get
        Set(ByVal value As Single)
            Steuerelement.Bereich = value
        End Set
    End Property
    Public Property Anzahl() As Single
        Get
            Return Steuerelement.Anzahl
        End Get
        Set(ByVal value As Single)
            Steuerelement.Anzahl = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' InitializeComponent must run first because Clear uses Combo_Bereich_1, and XML_Laden must
    ''' run before Steuerelement_Aktualisieren so the count exists before it is shown.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        Clear()

        XML_Laden()

        Steuerelement_Aktualisieren()

    End Sub

    ''' <summary>
    ''' Items are appended rather than replaced, so a second call adds six more entries while item
    ''' data is still set by the absolute indices 0 to 5.
    ''' </summary>
    Public Sub Clear()

        Dim Zahl As Integer
        Dim Text As String

        ' The entry text is the translation of a settings value, and the item data stored for each
        ' entry equals its position, so entry 3 carries the number 3.
        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_0)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 0
        VB6.SetItemData(Combo_Bereich_1, 0, Zahl)

        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_1)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 1
        VB6.SetItemData(Combo_Bereich_1, 1, Zahl)

        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_2)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 2
        VB6.SetItemData(Combo_Bereich_1, 2, Zahl)

        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_3)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 3
        VB6.SetItemData(Combo_Bereich_1, 3, Zahl)

        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_4)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 4
        VB6.SetItemData(Combo_Bereich_1, 4, Zahl)

        Text = Modul_Sprache.MySprache(My.Settings.Gleichwertigkeit_Bereich_5)
        Combo_Bereich_1.Items.Add(Text)
        Zahl = 5
        VB6.SetItemData(Combo_Bereich_1, 5, Zahl)

        ' Starts with the first entry, range 0, selected.
        Combo_Bereich_1.SelectedIndex = 0
    End Sub

    Public Sub Aktualisieren()
        Steuerelement_Aktualisieren()
    End Sub

    ''' <summary>
    ''' Each resize rewrites the count into the text box.
    ''' </summary>
    Private Sub Steuerelement_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Steuerelement_Aktualisieren()
    End Sub

    ''' <summary>
    ''' The Integer count is converted implicitly to text; any exception is shown in a message box
    ''' instead of propagating.
    ''' </summary>
    Public Sub Steuerelement_Aktualisieren()

        Try

            TextBox_Anzahl.Text = Anzahl_Waermebruecken

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Visual Basic array bounds are inclusive, so XML_Datenimport has indices 0 to 500; the
    ''' counting loop uses only 1 to 500.
    ''' </summary>
    Dim Anzahl_Nav As Integer = 500
    Dim XML_Datenimport(Anzahl_Nav) As VarSE
    ''' <summary>
    ''' Used directly as an array index, so it must hold whole numbers; it is zero until the first
    ''' Waermebruecke element, so values read before that land in record 0.
    ''' </summary>
    Dim XML_Nr As Single
    ''' <summary>
    ''' Set by XML_Laden from each element name and kept until the next element starts, so
    ''' XML_NavDaten_Zuweisen sees the name of the most recent element.
    ''' </summary>
    Dim XML_Typ As String
    Dim XML_Wert As String
    ''' <summary>
    ''' Recomputed from scratch on each XML_Laden that reaches the counting step.
    ''' </summary>
    Dim Anzahl_Waermebruecken As Integer


#Region "Modul - XML"

    Public Sub XML_Laden()

        Dim XMLReadDatei As XmlReader

        Try

            ' Setting XmlResolver to Nothing stops the reader from resolving external resources
            ' such as referenced DTDs.
            Dim XMLTextLeser As New XmlTextReader(VB_Version.Datendatei_XML)
            XMLTextLeser.XmlResolver = Nothing
            XMLReadDatei = XMLTextLeser

            '---------------------Auslesen der XML - Datei

            XML_Nr = 0

            With XMLReadDatei
                ' Streams the file node by node; only element starts and text nodes are acted on.
                While .Read()
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            'Check for element name and branch

                            If XMLReadDatei.Name = "Waermebruecke" Then 'Main Node
                                ' Each Waermebruecke start moves to the next record, so the first
                                ' one is stored at index 1.
                                XML_Nr = XML_Nr + 1
                            Else
                                If XMLReadDatei.Name = "" Then
                                Else
                                    XML_Typ = XMLReadDatei.Name
                                End If
                            End If

                        ' Non-empty text is handed to XML_NavDaten_Zuweisen together with the
                        ' current XML_Nr and XML_Typ.
                        Case XmlNodeType.Text
                            'Check for text value in node
                            If XMLReadDatei.Value = "" Then
                            Else
                                XML_Wert = XMLReadDatei.Value
                                XML_NavDaten_Zuweisen()
                            End If
                    End Select
                End While

                XMLReadDatei.Close()
            End With

            ' Adding the Single Anzahl to the Integer total rounds at each step: Anzahl values 1.5
            ' and 1.5 give 2, then 3.5 rounded to 4, not 3.
            Anzahl_Waermebruecken = 0

            Dim j As Single
            For j = 1 To Anzahl_Nav

                ' Records count only when Aktiv is set, which happens only when they received a
                ' non-empty Bezeichnung.
                Select Case XML_Datenimport(j).Aktiv
                    Case True
                    Case Else
                        GoTo Weiter_i
                End Select

                ' Only Art "Position" adds to the total; "Frame", "Ueberschrift" and every other
                ' value are skipped.
                Select Case XML_Datenimport(j).Art
                    Case "Frame"
                        GoTo Weiter_i
                    Case "Ueberschrift"
                        GoTo Weiter_i
                    Case "Position"

                        Anzahl_Waermebruecken = Anzahl_Waermebruecken + XML_Datenimport(j).Anzahl

                    Case Else
                        GoTo Weiter_i
                End Select

' Jump target that acts as a continue for the loop.
Weiter_i:

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies XML_Wert into the member of record XML_Nr chosen by the element name in XML_Typ;
    ''' unknown names are ignored.
    ''' </summary>
    Public Sub XML_NavDaten_Zuweisen()

        Try

            ' An XML_Nr above 500 makes this index throw, so every value of the extra records ends
            ' in the message box below.
            With XML_Datenimport(XML_Nr)
                Select Case XML_Typ
                    Case "Bezeichnung"
                        .Bezeichnung = XML_Wert
                        ' XML_Laden never passes empty text, so in practice any Bezeichnung marks
                        ' the record active.
                        If .Bezeichnung = "" Then
                        Else
                            .Aktiv = True
                        End If
                    Case "Verzeichnis"
                        .Verzeichnis = XML_Wert
                    Case "Gliederung1"
                        ' Text that cannot convert to Single throws here, leaving the member at
                        ' its previous value.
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
                        ' The stored value is scaled down, so "250000" becomes 2.5.
                        .Referenz = XML_Wert / 100000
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
                    Case "Anzahl"
                        ' This is the value XML_Laden sums for active "Position" records.
                        .Anzahl = XML_Wert


                End Select
            End With

        Catch ex As Exception
            ' Shows one message box for each value that fails to convert or has no array slot;
            ' reading then continues with the next node.
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try

    End Sub

#End Region

End Class
End Namespace
