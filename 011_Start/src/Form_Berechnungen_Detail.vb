' Edits one entry of the shared VB_Berechnungen array, chosen by the GUID string given to the
' constructor. The constructor finds that entry's index once, picks the template folder from the
' language setting, loads the help text and sets localized captions. Load copies the entry into
' the controls and shows a preview, which is computed again whenever the formula box loses focus.
' Saving writes the controls back to the array entry with the same GUID and closes the form.
Namespace Start
Public Class Form_Berechnungen_Detail

    Private Form_Guid As String
    ''' <summary>
    ''' Index of the edited entry in VB_Berechnungen. It stays 0 if no GUID matches, so the form
    ''' then shows and computes entry 0.
    ''' </summary>
    Private Form_Guid_Nr As Int32

#Region "Form_Berechnungen_Detail"
    Public Sub New(GUID As String)

        InitializeComponent()

        Try

            '------------------------------------------------------------------------------------------
            'Designfarbe der gesamten Form zuweisen ...
            '------------------------------------------------------------------------------------------
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            Me.Text = "Berechnung"

            '------------------------------------------------------------------------------------------
            'Übergabe der wichtigen GUID...
            '------------------------------------------------------------------------------------------
            Form_Guid = GUID

            '==========================================================================================
            'Suchen des momentan bearbeiteten Datensatzes in der Datenbank...
            '==========================================================================================
            For x = 0 To 500
                With VB_Berechnungen(x)
                    If .GUID = Form_Guid Then Form_Guid_Nr = x
                End With
            Next

            '------------------------------------------------------------------------------------------
            'Vorlagen Pfad feststellen...                                       (Programmeinstellung)
            '------------------------------------------------------------------------------------------
            Select Case My.Settings.Sprache
                ' Any other Sprache value leaves VorlagenPfad as it was, and the help file is then
                ' read from that older path.
                Case 1
                    Start.VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen"
                Case 2
                    Start.VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen\en-GB"
                Case 3
                    Start.VB_Version.VorlagenPfad = My.Application.Info.DirectoryPath & "\Vorlagen\pl-pl"
            End Select

            '------------------------------------------------------------------------------------------
            'Help einlesen...
            '------------------------------------------------------------------------------------------
            TextBox_Hilfe.LoadFile(VB_Version.VorlagenPfad & "\" & "Formeleingabe.rtf", RichTextBoxStreamType.RichText)





            '------------------------------------------------------------------------------------------
            'Einsprachige Beschriftung einsetzen...                    (Multiligual fähig)
            '------------------------------------------------------------------------------------------
            Me.Text = MySprache(My.Settings.Beschriftung_Berechnungen)

            ' The tab is found by its key "Allgemein", so renaming that key in the designer makes
            ' this line throw and skip the captions below.
            Me.TabControl.Tabs("Allgemein").Text = MySprache(My.Settings.Beschriftung_Allgemein)
            Me.Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Allgemein)


            Me.Label_Variable.Text = MySprache(My.Settings.Beschriftung_Variable)
            Me.Label_Aktiv.Text = MySprache(My.Settings.Beschriftung_Aktiv)
            Me.Label_Ergebnis.Text = MySprache(My.Settings.Beschriftung_Ergebnis)
            Me.Label_Formel.Text = MySprache(My.Settings.Beschriftung_Formel)
            Me.Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)

            Me.Check_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Me.Check_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)

            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

    Private Sub Form_Bauelemente_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Uses the index found in the constructor. Saving finds its entry by GUID again
            ' instead.
            With VB_Berechnungen(Form_Guid_Nr)
                Me.Text_Bezeichnung.Text = .Bezeichnung
                Me.Check_Aktiv.Value = .Aktiv

                Me.Text_Variable.Text = .Variable
                Me.Text_Formel.Text = .Formel

                ' Fills the value and result boxes before the user edits anything.
                Call Text_Formel_Berechnen()
                Me.Text_Variable.Select()


            End With

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try


    End Sub

#Region "Button_Click"
    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click

        Try

            '==========================================================================================
            'Sind alle Einträge ausgefüllt?...
            '==========================================================================================
            If Me.Text_Variable.Text = "" Then
                ' An empty variable name stops the save, and the form stays open with the focus on
                ' that box.
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Variable))
                Me.Text_Variable.Select()
                Exit Sub
            End If

            '==========================================================================================
            'Speichern ins Array ...
            '==========================================================================================
            For x = 0 To 500
                ' Every entry whose GUID matches gets the values, not only the one at
                ' Form_Guid_Nr.
                With VB_Berechnungen(x)
                    If .GUID = Form_Guid Then
                        .Bezeichnung = Text_Bezeichnung.Text
                        .Aktiv = Check_Aktiv.Value

                        .Variable = Text_Variable.Text
                        .Formel = Text_Formel.Text

                    End If
                End With
            Next


            ' The form closes only after the write-back has finished without an exception.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region "Berechnung"
    Private Sub Text_Formel_LostFocus(sender As Object, e As EventArgs) Handles Text_Formel.LostFocus

        Call Text_Formel_Berechnen()

    End Sub

    Private Sub Text_Formel_Berechnen()

        Dim Formel As String

        Dim Text As String

        ' A plain number needs no substitution and is only shown with two decimals.
        If Not IsNumeric(Text_Formel.Text) Then

            Formel = Text_Formel.Text

            ' Only entries before this one are substituted, starting at index 1. Entry 0 is never
            ' used, and entries at index 0 or 1 get no substitution at all.
            If Form_Guid_Nr > 1 Then


                For Bauteil_Nummer = 1 To Form_Guid_Nr - 1

                    Text = "[" & VB_Berechnungen(Bauteil_Nummer).Variable & "]"

                    ' Names match case-sensitively. For example, if this entry is at index 3 with
                    ' formula "[a]*2" and entry 1 has Variable "a" and Ergebnis "5", the formula
                    ' becomes "5*2". Any bracket that does not match is passed on unchanged.
                    Formel = Replace(Formel, Text, VB_Berechnungen(Bauteil_Nummer).Ergebnis, , , CompareMethod.Binary)


                Next

            End If

            ' Shows the formula with values filled in, so the user can check it before it is
            ' evaluated.
            Text_Formel_Werte.Text = Formel
            Text_Ergebnis.Text = Formel_Berechnen(Formel)


        Else
            Text_Formel_Werte.Text = Text_Formel.Text
            Text_Ergebnis.Text = FormatNumber(Text_Formel.Text, 2)

        End If


        ' IsNumeric("") is False, so an empty formula has already gone through the substitution
        ' branch. This block then replaces the box contents and result with zero formatted to two
        ' decimals.
        If Text_Formel.Text = "" Then
            Text_Formel.Text = "0"
            Text_Formel_Werte.Text = "0"
            Text_Ergebnis.Text = FormatNumber(Text_Formel.Text, 2)

        End If

    End Sub

#End Region


End Class
End Namespace
