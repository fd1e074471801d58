' Shows and recalculates one catalog detail of the form: each change in the four Auswahl_Bauteil
' selections runs Alles_Aktualisieren, which works through four steps in a fixed order. First it
' copies the chosen variable materials into the fixed layer arrays 1 to 10 and rebuilds the
' construction list. Then it loads the three detail images and computes up to three U-values from
' those layer arrays. Last it looks up the Psi value for the selection and writes an RTF verdict
' against the reference value. Results also go into the shared VB_UWert and VB_Bauteil_Psi, and
' three buttons toggle bold, italic or underline in the result text.
Namespace Start
Partial Public Class Form_Katalog_Detail_2019
    Inherits System.Windows.Forms.Form

    '************************************************************************************************************************
    '*** Alles aktualisieren
    '************************************************************************************************************************

    Private Sub Alles_Aktualisieren()

        ' Every selection event ends up here; nothing is recalculated unless VB_Jetzt_Fertig is
        ' exactly 1, so any other value suppresses all four steps.
        If VB_Jetzt_Fertig <> 1 Then Exit Sub

        ' Must run before U_Wert_Fuellen, because it overwrites the XML_Bauteil_Dicke and
        ' XML_Bauteil_Lambda slots that the U-value sums read.
        Call Baustoffe_Fuellen()            ' Material

        Call Bilder_Laden()                 ' Bilder laden

        Call U_Wert_Fuellen()               ' U-Wert berechnen

        ' Runs after U_Wert_Fuellen has already resized RichTextBox_Ergebnis; this step only
        ' replaces its content.
        Call Psi_Fuellen()                  ' Psi-Wert berechnen

    End Sub

    '****************************************************************************************************
    '*** Bauteile füllen
    '****************************************************************************************************

    Private Sub Baustoffe_Fuellen()

        ' One Try covers the whole method, so an exception in any step shows a message box and
        ' skips the rest, which can leave the list cleared or only partly filled.
        Try

            ' Nummer is a Single that receives a string from CStr and is converted back
            ' implicitly, then used as an index, e.g. SelectedIndex 2 gives "3", which gives entry
            ' 3.
            Dim Nummer As Single                    ' Nummer, für Konstruktion allgemein
            ' Ziel holds the target layer number as a string; CSng turns it into the index of the
            ' fixed layer arrays.
            Dim Ziel As String                      ' Durchnummerierung

            '*****************************************
            '*** Variables Bauteil / Baustoff
            '*****************************************

            If XML_Anzahl_Variablen >= 1 Then
                ' The selected entry of the _Variable_1 arrays overwrites name, density, lambda
                ' and thickness in layer slot Ziel. Blocks 2 to 4 follow the same pattern and run
                ' only when XML_Anzahl_Variablen reaches their number, so a count of 0 leaves the
                ' fixed layers untouched.
                Ziel = XML_Bauteil_Nummer_Variable_1                ' Ziel ermitteln
                ' SelectedIndex counts from 0, while the variable entries are read from index 1
                ' up, hence the +1: the second list item (index 1) selects entry 2.
                Nummer = CStr(Auswahl_Bauteil_1.SelectedIndex + 1)

                XML_Bauteil_Name(CSng(Ziel)) = XML_Bauteil_Name_Variable_1(Nummer)
                XML_Bauteil_Dichte(CSng(Ziel)) = XML_Bauteil_Dichte_Variable_1(Nummer)
                XML_Bauteil_Lambda(CSng(Ziel)) = XML_Bauteil_Lambda_Variable_1(Nummer)
                XML_Bauteil_Dicke(CSng(Ziel)) = XML_Bauteil_Dicke_Variable_1(Nummer)
            End If

            If XML_Anzahl_Variablen >= 2 Then
                Ziel = XML_Bauteil_Nummer_Variable_2                ' Ziel ermitteln
                Nummer = CStr(Auswahl_Bauteil_2.SelectedIndex + 1)

                XML_Bauteil_Name(CSng(Ziel)) = XML_Bauteil_Name_Variable_2(Nummer)
                XML_Bauteil_Dichte(CSng(Ziel)) = XML_Bauteil_Dichte_Variable_2(Nummer)
                XML_Bauteil_Lambda(CSng(Ziel)) = XML_Bauteil_Lambda_Variable_2(Nummer)
                XML_Bauteil_Dicke(CSng(Ziel)) = XML_Bauteil_Dicke_Variable_2(Nummer)
            End If

            If XML_Anzahl_Variablen >= 3 Then
                Ziel = XML_Bauteil_Nummer_Variable_3                ' Ziel ermitteln
                Nummer = CStr(Auswahl_Bauteil_3.SelectedIndex + 1)

                XML_Bauteil_Name(CSng(Ziel)) = XML_Bauteil_Name_Variable_3(Nummer)
                XML_Bauteil_Dichte(CSng(Ziel)) = XML_Bauteil_Dichte_Variable_3(Nummer)
                XML_Bauteil_Lambda(CSng(Ziel)) = XML_Bauteil_Lambda_Variable_3(Nummer)
                XML_Bauteil_Dicke(CSng(Ziel)) = XML_Bauteil_Dicke_Variable_3(Nummer)
            End If

            ' Four variable layers is the most handled here; a count above 4 still copies only
            ' these four.
            If XML_Anzahl_Variablen >= 4 Then
                Ziel = XML_Bauteil_Nummer_Variable_4                ' Ziel ermitteln
                Nummer = CStr(Auswahl_Bauteil_4.SelectedIndex + 1)

                XML_Bauteil_Name(CSng(Ziel)) = XML_Bauteil_Name_Variable_4(Nummer)
                XML_Bauteil_Dichte(CSng(Ziel)) = XML_Bauteil_Dichte_Variable_4(Nummer)
                XML_Bauteil_Lambda(CSng(Ziel)) = XML_Bauteil_Lambda_Variable_4(Nummer)
                XML_Bauteil_Dicke(CSng(Ziel)) = XML_Bauteil_Dicke_Variable_4(Nummer)
            End If

            '*****************************************
            '*** Konstruktion
            '*****************************************

            ListView_Konstruktion.Clear()   ' Löschen

            ' Spalten festlegen
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Nr), 25, HorizontalAlignment.Center)
            ' ListView.Clear removed the columns as well as the rows, so all five columns are
            ' added again on every refresh; their order matches the subitem order built by
            ' ListViewItemEinheit and ListViewItemKonstruktion.
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), 280, HorizontalAlignment.Left)
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Dicke), 70, HorizontalAlignment.Center)
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Rohdichte), 70, HorizontalAlignment.Center)
            ListView_Konstruktion.Columns.Add(MySprache(My.Settings.Beschriftung_Lambda), 70, HorizontalAlignment.Center)

            ' The unit row always comes first, always white, with empty number and name cells.
            ListView_Konstruktion.Items.Add(ListViewItemEinheit("", "", "[m]", "[kg/m³]", "[W/(mK)]", Color.White))

            Dim Farbe As System.Drawing.Color       ' Farbe
            ' N flips on every pass and starts at 1, so slot 1 gets Zeilenfarbe1 and slot 2 white.
            ' The colour follows the slot number, not the visible row, so skipped empty slots can
            ' leave two neighbouring rows with the same colour.
            Dim N As Integer = 1                    ' Nummer für Farbwechsel

            ' Layer slots are fixed at 1 to 10, the same range the U-value loop reads.
            For I As Integer = 1 To 10

                If N = 0 Then
                    Farbe = Color.White
                    N = 1
                Else
                    Farbe = Zeilenfarbe1(VB_Version.Optik)
                    N = 0
                End If

                ' Slots with an empty name are not listed, but their values stay in the arrays;
                ' the U-value loop does not check the name.
                If XML_Bauteil_Name(I) <> "" Then
                    ListView_Konstruktion.Items.Add(ListViewItemKonstruktion(I, XML_Bauteil_Name(I), XML_Bauteil_Dicke(I), XML_Bauteil_Dichte(I), XML_Bauteil_Lambda(I), Farbe))
                End If
            Next

        Catch ex As Exception
            ' The error is only shown; the method then returns normally and Alles_Aktualisieren
            ' goes on with the images and values.
            MsgBox(ex.Message)
        End Try

    End Sub

    '****************************************************************************************************
    '*** ListView Spalten füllen - Einheiten
    '****************************************************************************************************

    Public Function ListViewItemEinheit(ByVal Nr As String, ByVal Bezeichnung As String, ByVal Dicke As String, ByVal Rohdichte As String, ByVal Lambda As String, ByVal Farbe As System.Drawing.Color) As ListViewItem

        ' Builds a text-only row; all five cells get the same back colour and an Arial 8 font.
        Dim Einheit As New ListViewItem
        ' L is the item's own subitem collection, and the item's Text is subitem 0, so after four
        ' Add calls indexes 1 to 4 exist for the colour and font lines below.
        Dim L As System.Windows.Forms.ListViewItem.ListViewSubItemCollection = Einheit.SubItems

        Einheit.Text = Nr
        L.Add(Bezeichnung)                                                          ' Bezeichnung
        L.Add(Dicke)                                                                ' Dicke
        L.Add(Rohdichte)                                                            ' Rohdichte
        L.Add(Lambda)                                                               ' Lambda

        ' Einstellungen Einheiten
        Einheit.BackColor = Farbe
        Einheit.SubItems.Item(1).BackColor = Farbe
        Einheit.SubItems.Item(2).BackColor = Farbe
        Einheit.SubItems.Item(3).BackColor = Farbe
        Einheit.SubItems.Item(4).BackColor = Farbe

        ' Each call creates its own Font object, which all five cells of this row share.
        Dim Schriftart As New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Einheit.Font = Schriftart
        Einheit.SubItems.Item(1).Font = Schriftart
        Einheit.SubItems.Item(2).Font = Schriftart
        Einheit.SubItems.Item(3).Font = Schriftart
        Einheit.SubItems.Item(4).Font = Schriftart

        Return Einheit

    End Function

    '****************************************************************************************************
    '*** ListView Spalten füllen - Konstruktion
    '****************************************************************************************************

    Public Function ListViewItemKonstruktion(ByVal Nr As String, ByVal Bezeichnung As String, ByVal Dicke As Single, ByVal Rohdichte As Single, ByVal Lambda As Single, ByVal Farbe As System.Drawing.Color) As ListViewItem

        ' Unlike the unit row, no font is set here, so these rows keep the ListView's font.
        Dim Konstruktion As New ListViewItem
        Dim L As System.Windows.Forms.ListViewItem.ListViewSubItemCollection = Konstruktion.SubItems

        Konstruktion.Text = Nr
        L.Add(Bezeichnung)                                      ' Bezeichnung

        ' A value of exactly 0 shows as a blank cell rather than "0". A blank is still added so
        ' that every row has subitems 1 to 4 for the colour lines below. Example: Dicke 0.175
        ' shows with 3 decimals, Rohdichte 1800.4 with 0 decimals as 1800; separators follow the
        ' current culture.
        If Dicke <> 0.0 Then
            L.Add(FormatNumber(Dicke, 3))
        Else
            L.Add("")
        End If

        If Rohdichte <> 0.0 Then
            L.Add(FormatNumber(Rohdichte, 0))
        Else
            L.Add("")
        End If

        If Lambda <> 0 Then
            L.Add(FormatNumber(Lambda, 3))
        Else
            L.Add("")
        End If

        Konstruktion.BackColor = Farbe
        Konstruktion.SubItems.Item(1).BackColor = Farbe
        Konstruktion.SubItems.Item(2).BackColor = Farbe
        Konstruktion.SubItems.Item(3).BackColor = Farbe
        Konstruktion.SubItems.Item(4).BackColor = Farbe

        Return Konstruktion

    End Function

    '****************************************************************************************************
    '*** Bilder laden
    '****************************************************************************************************

    Private Sub Bilder_Laden()
        ' The old images are taken first and disposed only after the new ones are assigned, so no
        ' box shows a disposed image. If a file is missing, FromFile throws before any Dispose
        ' runs, and the exception leaves Alles_Aktualisieren, skipping the U-value and Psi steps.
        Dim Alt_Bild_1 As Drawing.Image = UltraPictureBox1.Image
        Dim Alt_Bild_2 As Drawing.Image = UltraPictureBox2.Image
        Dim Alt_Bild_3 As Drawing.Image = UltraPictureBox3.Image

        ' The path is the application directory, then /Katalog2019/DIN/, the catalog folder of
        ' entry VB_Waermebruecke(Form_Guid_Nr), and then Bild-1.gif to Bild-3.gif. Image.FromFile
        ' keeps each file locked until the image is disposed.
        UltraPictureBox1.Image = System.Drawing.Bitmap.FromFile(My.Application.Info.DirectoryPath & "/Katalog2019/DIN/" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "/Bild-1.gif")
        UltraPictureBox2.Image = System.Drawing.Bitmap.FromFile(My.Application.Info.DirectoryPath & "/Katalog2019/DIN/" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "/Bild-2.gif")
        UltraPictureBox3.Image = System.Drawing.Bitmap.FromFile(My.Application.Info.DirectoryPath & "/Katalog2019/DIN/" & VB_Waermebruecke(Form_Guid_Nr).Katalog.Verzeichnis & "/Bild-3.gif")
        If Alt_Bild_1 IsNot Nothing Then Alt_Bild_1.Dispose()
        If Alt_Bild_2 IsNot Nothing Then Alt_Bild_2.Dispose()
        If Alt_Bild_3 IsNot Nothing Then Alt_Bild_3.Dispose()

    End Sub

    '****************************************************************************************************
    '*** U-Wert Berechnung
    '****************************************************************************************************

    Private Sub U_Wert_Fuellen()

        ' Schicht     Nummer der Schicht aus gesamten Bauteil
        ' Bauteil     Material aus Bauteil
        ' Rsi         Wärmeübergangswiderstand innen
        ' Rse         Wärmeübergangswiderstand außen
        ' Dicke       Dicke des Bauteil
        ' Lambda      Wärmeleitfähigkeit

        ' Ux = 1 / (Rsix + Rsex + d1 / Labdda1 + di / Lambdai + dn / Lambdan + Rschichten)

        Dim UWert(3) As Single                  ' U-Wert
        Dim I, K As Integer

        For K = 1 To 3

            ' Starts at 0 and stays 0 when Rsi + Rse is not positive; 0 later hides that element's
            ' fields.
            UWert(K) = 0

            '*****************************************************************
            '*** Wärmeübergangswiderstände
            '***		- 0.X   Bauteil Oben / Unten
            '***		- 4.I   Bauteil Innen
            '*****************************************************************

            If XML_UWert_Rsi(K) + XML_UWert_Rse(K) > 0 Then

                UWert(K) += XML_UWert_Rsi(K) + XML_UWert_Rse(K)

                For I = 1 To 10
                    If XML_UWert_Schicht(K, I) > 0 And XML_Bauteil_Lambda(I) > 0 Then
                        UWert(K) += XML_UWert_Schicht(K, I) * (XML_Bauteil_Dicke(I) / XML_Bauteil_Lambda(I))
                    End If
                Next
                ' Example: Rsi 0.13 and Rse 0.04, plus one layer with factor 1, d 0.24 and λ 0.8,
                ' give 0.17 + 0.3 = 0.47, so U = 1 / 0.47 ≈ 2.128.
                UWert(K) = 1 / UWert(K)
            End If

        Next

        ' Counts the U-values shown: element 1 always, plus one for each nonzero element 2 and 3,
        ' so 1 to 3.
        Dim Zeile As Integer = 1

        ' The Single goes into the text box unrounded, in the current culture's format. VB_UWert
        ' counts from 0, so element K is stored in VB_UWert(K - 1).
        Text_Uwert_1.Text = UWert(1)
        VB_UWert(0) = UWert(1)

        '****************************************************************
        '*** Element 1
        '****************************************************************

        If UWert(2) = 0 Then
            ' A hidden element is still written as 0 into VB_UWert, so readers of that array see 0
            ' rather than an old value.
            Text_Uwert_2.Text = 0
            VB_UWert(1) = 0
            Label_Uwert_2.Visible = False
            Text_Uwert_2.Visible = False
            Einheit_Uwert_2.Visible = False
        Else
            Zeile += 1
            Text_Uwert_2.Text = UWert(2)
            VB_UWert(1) = UWert(2)
            Label_Uwert_2.Visible = True
            Text_Uwert_2.Visible = True
            Einheit_Uwert_2.Visible = True
        End If

        '****************************************************************
        '*** Element 2
        '****************************************************************

        If UWert(3) = 0 Then
            Text_Uwert_3.Text = 0
            VB_UWert(2) = 0
            Label_Uwert_3.Visible = False
            Text_Uwert_3.Visible = False
            Einheit_Uwert_3.Visible = False
        Else
            Zeile += 1
            Text_Uwert_3.Text = UWert(3)
            VB_UWert(2) = UWert(3)
            Label_Uwert_3.Visible = True
            Text_Uwert_3.Visible = True
            Einheit_Uwert_3.Visible = True
        End If

        '****************************************************************
        '*** RichTextBox Ergebnis verkleinern
        '****************************************************************

        Select Case Zeile
            ' Each extra row shrinks the result box by 29 and moves the rows up by 29, while the
            ' last row always sits at label Top 450 and text Top 448. Example: Zeile 3 gives
            ' height 271 - 2 × 29 = 213 and rows at 392, 421 and 450.
            Case 1
                RichTextBox_Ergebnis.Height = 271

                Label_Uwert_1.Top = 450
                Text_Uwert_1.Top = 448
                Einheit_Uwert_1.Top = 450

            Case 2
                RichTextBox_Ergebnis.Height = 242

                Label_Uwert_1.Top = 421
                Text_Uwert_1.Top = 419
                Einheit_Uwert_1.Top = 421

                Label_Uwert_2.Top = 450
                Text_Uwert_2.Top = 448
                Einheit_Uwert_2.Top = 450

            Case 3
                RichTextBox_Ergebnis.Height = 213

                Label_Uwert_1.Top = 392
                Text_Uwert_1.Top = 390
                Einheit_Uwert_1.Top = 392

                Label_Uwert_2.Top = 421
                Text_Uwert_2.Top = 419
                Einheit_Uwert_2.Top = 421

                Label_Uwert_3.Top = 450
                Text_Uwert_3.Top = 448
                Einheit_Uwert_3.Top = 450
        End Select

    End Sub

    '****************************************************************
    '*** Psi-Wert berechnen
    '****************************************************************

    Private Sub Psi_Fuellen()

        '*** RichTextBox zurücksetzen
        RichTextBox_Ergebnis.ZoomFactor = 1

        ' A to D are the selections of the four lists, counted from 1, and index the
        ' four-dimensional Psi table. No selection (SelectedIndex -1) gives 0, which is mapped to
        ' 1.
        Dim A, B, C, D As Single                ' Bauteil
        Dim Tauwasser As Boolean = False

        A = Auswahl_Bauteil_1.SelectedIndex + 1
        If A = 0 Then A = 1

        B = Auswahl_Bauteil_2.SelectedIndex + 1
        If B = 0 Then B = 1

        C = Auswahl_Bauteil_3.SelectedIndex + 1
        If C = 0 Then C = 1

        D = Auswahl_Bauteil_4.SelectedIndex + 1
        If D = 0 Then D = 1

        '*** Korrketur
        If Korrektur_Aktiv = False Then
            ' Without an active correction, the shared correction value is set to 0 and stays 0
            ' afterwards, and for element type 1 the Tauwasser variant of the text is used.
            XML_Allgemein_Bauelement_Korrekturwert = 0
            If XML_Allgemein_Bauelement_Typ = 1 Then Tauwasser = True
        End If

        ' Values are rounded to two decimals and kept as whole hundredths, so the comparison below
        ' is exact. Example: Psi 0.0649 plus correction 0.01 gives 0.0749, rounded to 0.07, then
        ' 7; with a reference of 0.08, that is 8, and 7 ≤ 8. Math.Round rounds midpoints to even.
        Dim Wert_Ref As Integer = Math.Round(XML_Allgemein_Referenzwert, 2) * 100.0
        Dim Wert_Psi As Integer = Math.Round(XML_Bauteil_Psi_Wert(A, B, C, D) + XML_Allgemein_Bauelement_Korrekturwert, 2) * 100.0

        ' Stored even when the value is above 5 and the form reports an error.
        VB_Bauteil_Psi = Wert_Psi / 100.0

        ' Values above 5 W/(mK) are treated as invalid: OK is disabled and 0 is shown. ZoomFactor
        ' was reset to 1 before and is set to 0.85 after whichever text is written.
        If Wert_Psi / 100.0 <= 5 Then

            Text_Psi.Text = Wert_Psi / 100.0                                ' Wert anzeige
            Text_Psi_Referenz.Text = Wert_Ref / 100.0                       ' Referenzwert

            Button_OK.Enabled = True

            ' Equal to the reference counts as not higher. Four texts are possible: not higher or
            ' higher, each with or without the Tauwasser note. The Tauwasser variant replaces the
            ' whole Rtf instead of appending to it.
            If Wert_Psi <= Wert_Ref Then
                ' FormatNumber with every optional argument left out uses the culture's default
                ' number of decimals, unlike the title below, which uses 2.
                RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1\pard\ltrpar\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28 Nachweis der Gleichwertigkeit:\par  \b0 L\'e4ngenbezogenen W\'e4rmedurchgangskoeffizienten \line nach DIN 4108 Bbl. 2\par  Psi \dn6\fs20 Ref.\up0\fs28  = \b " & FormatNumber(Wert_Ref / 100.0, , , , ) & "\b0  W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(Wert_Psi / 100.0, , , , ) & "\b0  W/(mK)\par " & "\b\par }"
                If Tauwasser = True Then
                    RichTextBox_Ergebnis.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1 \pard\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\f0\fs24   \b\fs28 Nachweis der Gleichwertigkeit:\par \b0 L\'e4ngenbezogenen W\'e4rmedurchgangskoeffizienten \line nach DIN 4108 Bbl. 2\par  Psi \dn6\fs20 Ref.\up0\fs28  = \b " & FormatNumber(Wert_Ref / 100.0, , , , ) & "\b0  W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(Wert_Psi / 100.0, , , , ) & "\b0  W/(mK)\par" & "\fs20 Die hier aufgef\'fchrten Werte gelten ausschlie\'dflich f\'fcr die Zuordnung der Details in eine Kategorie. F\'fcr die Verwendung in einem detailliertem Nachweis (Psi-Werte) sind die Korrekturen nach Beiblatt 2 Pkt. 6.2.1 zu ber\'fccksichtigen.\b\fs28\par}"
                End If
            Else
                RichTextBox_Ergebnis.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1 \pard\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\f0\fs24   \b\fs28 Nachweis der Gleichwertigkeit:\par \b0 L\'e4ngenbezogenen W\'e4rmedurchgangskoeffizienten \line nach DIN 4108 Bbl. 2\par  Psi \dn6\fs20 Ref.\up0\fs28  = \b " & FormatNumber(Wert_Ref / 100.0, , , , ) & "\b0  W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(Wert_Psi / 100.0, , , , ) & "\b0  W/(mK)\par" & "\fs20 Dieser Wert ist h\'f6her als der Referenzwert. Eine Gleichwertigkeit ist aufgrund der \'fcbereinstimmenden Konstruktion gegeben.\b\fs28\par\par}"
                If Tauwasser = True Then
                    RichTextBox_Ergebnis.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}  \viewkind4\uc1 \pard\nowidctlpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\f0\fs24   \b\fs28 Nachweis der Gleichwertigkeit:\par \b0 L\'e4ngenbezogenen W\'e4rmedurchgangskoeffizienten \line nach DIN 4108 Bbl. 2\par  Psi \dn6\fs20 Ref.\up0\fs28  = \b " & FormatNumber(Wert_Ref / 100.0, , , , ) & "\b0  W/(mK)\par  Psi \dn6\fs20 vorh\up0\fs28  = \b " & FormatNumber(Wert_Psi / 100.0, , , , ) & "\b0  W/(mK)\par" & "\fs20 Dieser Wert ist h\'f6her als der Referenzwert. Eine Gleichwertigkeit ist aufgrund der \'fcbereinstimmenden Konstruktion gegeben.\par Die hier aufgef\'fchrten Werte gelten ausschlie\'dflich f\'fcr die Zuordnung der Details in eine Kategorie. F\'fcr die Verwendung in einem detailliertem Nachweis (Psi-Werte) sind die Korrekturen nach Beiblatt 2 Pkt. 6.2.1 zu ber\'fccksichtigen.\b\fs28\par}"
                End If
            End If

            ' Überschrift
            Me.Text = MySprache(My.Settings.Beschriftung_Katalogdetail) & " (" & MySprache(My.Settings.Beschriftung_Psi_Wert) & " = " & FormatNumber(Wert_Psi / 100.0, 2) & " W/mK)"

        Else ' Fehler mit Psi-Wert

            ' Error case: the reference is still shown, but Psi shows 0 and the title drops its
            ' Psi part.
            Text_Psi.Text = 0
            Text_Psi_Referenz.Text = Wert_Ref / 100.0                       ' Referenzwert

            Button_OK.Enabled = False                                       ' OK Button deaktivieren

            RichTextBox_Ergebnis.Rtf = "{\rtf1\fbidis\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}{\f1\fnil\fcharset0 Microsoft Sans Serif;}}  \viewkind4\uc1\pard\ltrpar\sa160\sl252\slmult1\qc\tx708\tx1416\tx2124\tx2832\tx3540\tx4248\tx4956\tx5664\tx6372\tx7080\tx7788\tx8496\tx9204\tx9912\b\f0\fs28 Nachweis der Gleichwertigkeit:\par  \b0 Keine Nachweisf\'fchrung m\'f6glich.\f1\fs20\par  }"
            Me.Text = MySprache(My.Settings.Beschriftung_Katalogdetail)

        End If

        ' RichTextBox zoom setzen
        RichTextBox_Ergebnis.ZoomFactor = 0.85

    End Sub

    '*** Textbox speichern unter...
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Writes the current RTF to the fixed path c:/File.rtf without a dialog, replacing any
        ' file there; an exception from SaveFile is not caught here.
        RichTextBox_Ergebnis.SaveFile("c:/File.rtf")
    End Sub

    '*** Textbox in Fettschrift
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Find searches from the start of the text, so SelectionStart moves to the first match of
        ' the selected text, which can be an earlier occurrence; the selection length stays the
        ' same.
        If RichTextBox_Ergebnis.SelectedText <> "" Then
            RichTextBox_Ergebnis.SelectionStart = RichTextBox_Ergebnis.Find(RichTextBox_Ergebnis.SelectedText)
            Dim Schrift As Font = RichTextBox_Ergebnis.SelectionFont
            Dim Stil As FontStyle = Nothing
            With Schrift
                ' FontStyle flags are Bold 1, Italic 2 and Underline 4, and a VB True converts to
                ' -1. So -(1 × (Not .Bold)) gives 1 when the text is not bold and 0 when it is
                ' bold, which toggles bold and keeps italic and underline. Example: bold and
                ' italic gives 0 + 2 + 0, which is Italic.
                Stil = -(1 * (Not (.Bold)))
                Stil += -(2 * (.Italic))                ' Kursiva
                Stil += -(4 * (.Underline))             ' underline bold type
                RichTextBox_Ergebnis.SelectionFont = New Font(Schrift, Stil)
            End With
            RichTextBox_Ergebnis.Focus()
        End If

    End Sub

    '*** Textbox Italic
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If RichTextBox_Ergebnis.SelectedText <> "" Then
            RichTextBox_Ergebnis.SelectionStart = RichTextBox_Ergebnis.Find(RichTextBox_Ergebnis.SelectedText)
            Dim Schrift As Font = RichTextBox_Ergebnis.SelectionFont
            Dim Stil As FontStyle = Nothing
            With Schrift
                ' Same pattern with the italic bit negated, so only italic toggles.
                Stil = -(2 * (Not (.Italic)))           ' Kursiva
                Stil += -(1 * (.Bold))
                Stil += -(4 * (.Underline))             ' underline bold type
                RichTextBox_Ergebnis.SelectionFont = New Font(Schrift, Stil)
            End With
            RichTextBox_Ergebnis.Focus()
        End If

    End Sub

    '*** Textbox Unterstrichen
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Unlike bold and italic, this runs whenever the box has any text, even with nothing
        ' selected, and the Focus call sits outside the check.
        If RichTextBox_Ergebnis.Text <> "" Then
            RichTextBox_Ergebnis.SelectionStart = RichTextBox_Ergebnis.Find(RichTextBox_Ergebnis.SelectedText)
            Dim Schrift As Font = RichTextBox_Ergebnis.SelectionFont
            Dim Stil As FontStyle = Nothing
            ' Negating Underline toggles bit 4 while bold and italic keep their state.
            Stil = -(4 * (Not (Schrift.Underline)))     ' underline bold type
            Stil += -(1 * (Schrift.Bold))
            Stil += -(2 * (Schrift.Italic))             ' Kursiva
            RichTextBox_Ergebnis.SelectionFont = New Font(Schrift, Stil)
        End If

        RichTextBox_Ergebnis.Focus()

    End Sub

    '****************************************************************
    '*** Daten radio Button aktualisieren
    '****************************************************************

    Private Sub Auswahl_Bauteil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auswahl_Bauteil_4.Click, Auswahl_Bauteil_4.SelectedIndexChanged, Auswahl_Bauteil_3.Click, Auswahl_Bauteil_3.SelectedIndexChanged, Auswahl_Bauteil_2.Click, Auswahl_Bauteil_2.SelectedIndexChanged, Auswahl_Bauteil_1.Click, Auswahl_Bauteil_1.SelectedIndexChanged

        ' Handles both Click and SelectedIndexChanged of all four lists, so a click that also
        ' changes the selection runs the full refresh twice.
        Call Alles_Aktualisieren()

    End Sub

    Private Sub Text_Laenge_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Laenge.LostFocus
        ' Only validates: non-numeric text becomes 0 and focus returns to the field, and numeric
        ' input is kept unchanged with no recalculation. sender is used late-bound.
        Try
            ' Text prüfen
            If Not IsNumeric(sender.Text) Then
                sender.text = 0
                sender.select()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Text_Formel_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Formel.LostFocus

        ' The formula is recalculated only when the field loses focus, not on every keystroke.
        Call Text_Formel_Berechnen()

    End Sub

End Class
End Namespace
