' Shows one catalog entry on the search form, chosen by its directory name. BauteilTree_Auswerten
' builds a folder path below the application directory and loads that entry's header picture. It
' then scans the form-level VB_NavLabel array of VarNav records for the first active "Position"
' record whose Verzeichnis matches, and copies its sections, execution variants, remark, reference
' values, category and source into the text boxes. The directory and number are kept in
' VB_Verzeichnis_WB, VB_WB_Nr and VB_Nr. An empty directory clears the text boxes instead, and any
' exception ends up in a message box.
Namespace Start
Partial Public Class Form_Katalog_GWN_Suche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One navigation record. BauteilTree_Auswerten reads Art, Aktiv and Verzeichnis to select a
    ''' record, so numeric flags stored as Single, such as Aktiv = 1 or Referenz2 = 10000, are
    ''' compared by exact floating-point equality.
    ''' </summary>
    Public Structure VarNav
        Dim Bezeichnung As String
        Dim Verzeichnis As String
        Dim Gliederung1 As Single
        Dim Gliederung2 As Single
        Dim Gliederung3 As Single
        Dim Abschnitt1 As String
        Dim Abschnitt2 As String
        Dim Abschnitt3 As String
        Dim Abschnitt4 As String
        Dim BB2Nr As String
        Dim Quelle As String
        Dim Ausfuehrungsart1 As String
        Dim Ausfuehrungsart2 As String
        Dim Ausfuehrungsart3 As String
        Dim Bemerkung As String
        Dim Referenz As Single
        Dim Referenz2 As Single
        Dim KatB As String
        Dim KatBRefErs As String
        Dim KatBRefDet As String
        Dim Kategorie As String
        Dim Randbedingung As Single
        Dim Bereich As Single
        Dim Bauteil As Single
        Dim Art As String
        Dim Aktiv As Single
        Dim Anzahl As Single
        Dim Katalog As Single
    End Structure
    '*********************************************************************
    '*********************************************************************
    '*********************************************************************

    Private Sub BauteilTree_Auswerten(ByVal Verzeichnis As String)
        Try

            ' An empty directory name takes the Else branch and clears the fields, but it leaves
            ' the picture and the form-level variables unchanged.
            If Verzeichnis <> "" Then

                ' This is stored before the image is loaded, so it keeps the new value even when
                ' loading the image throws.
                VB_Verzeichnis_WB = Verzeichnis

                ' Image.FromFile keeps the file open while the image lives, and a missing
                ' Bild-0.gif throws into the Catch before any text field is filled.
                Dim VBPfad As String = My.Application.Info.DirectoryPath & "/Gleichwertigkeitsnachweis/" & VB_Verzeichnis_WB

                '************************************************************************************************
                '* Kopfdaten eintragen                                                                           *
                '************************************************************************************************

                PictureBox1.Image = Image.FromFile(VBPfad & "/Bild-0.gif")


                ' Only indices 1 to 500 are inspected, and index 0 is skipped. A shorter array
                ' raises an index exception that the Catch reports. If no record matches, the text
                ' fields keep their previous contents even though the picture has changed.
                For b = 1 To 500
                    ' Records whose Art is anything other than "Position" fall through the Select
                    ' Case untouched.
                    Select Case VB_NavLabel(b).Art
                        Case "Position" 'Position
                            If VB_NavLabel(b).Aktiv = 1 Then
                                If Verzeichnis = VB_NavLabel(b).Verzeichnis Then

                                    '************************************************************************************************
                                    '* Blatt Beschreibung                                                                           *
                                    '************************************************************************************************

                                    '--------------------------------------------------------------------------------------
                                    '* Abschnitt
                                    '--------------------------------------------------------------------------------------

                                    Textfeld_Abschnitt.Text = VB_NavLabel(b).Abschnitt1

                                    '--------------------------------------------------------------------------------------
                                    '* Bezeichnung
                                    '--------------------------------------------------------------------------------------

                                    Dim VBBezeichnung As String

                                    ' Abschnitt2 and Abschnitt3 are always joined on two lines. An
                                    ' Abschnitt4 of "-" marks a missing third line and is left
                                    ' out.
                                    VBBezeichnung = VB_NavLabel(b).Abschnitt2 & vbCrLf &
                                        VB_NavLabel(b).Abschnitt3
                                    If VB_NavLabel(b).Abschnitt4 <> "-" Then
                                        VBBezeichnung = VBBezeichnung & vbCrLf & VB_NavLabel(b).Abschnitt4
                                    End If

                                    Textfeld_Bezeichnung.Text = VBBezeichnung

                                    '--------------------------------------------------------------------------------------
                                    '* Ausführungsart
                                    '--------------------------------------------------------------------------------------

                                    Dim VBAusfuehrungsart As String

                                    VBAusfuehrungsart = VB_NavLabel(b).Ausfuehrungsart1

                                    ' Empty variants are skipped, and each one present is
                                    ' separated by a blank line. For example, "A", "", "C" gives
                                    ' "A", a blank line, then "C".
                                    If VB_NavLabel(b).Ausfuehrungsart2 <> "" Then
                                        VBAusfuehrungsart = VBAusfuehrungsart & vbCrLf & vbCrLf & VB_NavLabel(b).Ausfuehrungsart2
                                    End If
                                    If VB_NavLabel(b).Ausfuehrungsart3 <> "" Then
                                        VBAusfuehrungsart = VBAusfuehrungsart & vbCrLf & vbCrLf & VB_NavLabel(b).Ausfuehrungsart3
                                    End If

                                    Textfeld_Ausfuehrungsart.Text = VBAusfuehrungsart

                                    '--------------------------------------------------------------------------------------
                                    '* Erläuterung
                                    '--------------------------------------------------------------------------------------

                                    Textfeld_Bemerkung.Text = VB_NavLabel(b).Bemerkung

                                    '************************************************************************************************
                                    '* Blatt Kennwerte                                                                              *
                                    '************************************************************************************************

                                    '--------------------------------------------------------------------------------------
                                    '* Referenzwert
                                    '--------------------------------------------------------------------------------------

                                    If VB_NavLabel(b).Referenz2 <> 10000 Then
                                        ' A Referenz2 of 10000 means there is no second value.
                                        ' With Referenz 0.1 and Referenz2 0.2, the text reads "≤
                                        ' 0.10/ ≤ 0.20 W/mK", using two decimals and the current
                                        ' culture's separator.
                                        Textfeld_Referenzwert.Text = "≤ " & FormatNumber(VB_NavLabel(b).Referenz, 2) & "/ ≤ " & FormatNumber(VB_NavLabel(b).Referenz2, 2) & " W/mK"
                                    Else
                                        Textfeld_Referenzwert.Text = "≤ " & FormatNumber(VB_NavLabel(b).Referenz, 2) & " W/mK"
                                    End If

                                    '--------------------------------------------------------------------------------------
                                    '* Kategorie
                                    '--------------------------------------------------------------------------------------

                                    Textfeld_Kategorie.Text = VB_NavLabel(b).Kategorie

                                    '--------------------------------------------------------------------------------------
                                    '* Quelle
                                    '--------------------------------------------------------------------------------------

                                    Dim VBQuelle As String

                                    ' The displayed source uses the DIN prefix unless Quelle is
                                    ' exactly "YTONG", which replaces the whole prefix.
                                    VBQuelle = "DIN 4108 Bbl.2 Nr. " & VB_NavLabel(b).BB2Nr

                                    If VB_NavLabel(b).Quelle = "YTONG" Then
                                        VBQuelle = "YTONG Nr. " & VB_NavLabel(b).BB2Nr
                                    End If

                                    Textfeld_Quelle.Text = VBQuelle

                                    '*******************************************************************************

                                    VB_WB_Nr = "DIN 4108 Bbl.2 Nr. " & VB_NavLabel(b).BB2Nr
                                    ' VB_WB_Nr, set just above, keeps the DIN prefix even when the
                                    ' displayed source uses the YTONG prefix.
                                    VB_Nr = VB_NavLabel(b).BB2Nr
                                    ' Leaving the loop here makes the first matching record win,
                                    ' so later duplicates with the same directory are ignored.
                                    Exit For


                                End If
                            End If
                    End Select
                Next
            Else
                Textfeld_Bezeichnung.Text = ""
                Textfeld_Ausfuehrungsart.Text = ""
                Textfeld_Bemerkung.Text = ""
                Textfeld_Referenzwert.Text = ""
                Textfeld_Kategorie.Text = ""
                Textfeld_Quelle.Text = ""
                Textfeld_Abschnitt.Text = ""
            End If

        Catch ex As System.Exception
            ' The exception is not rethrown, so any fields filled before the failure stay on the
            ' form.
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

End Class
End Namespace
