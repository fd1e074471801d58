' An edit dialog for one U-value entry that belongs to one thermal bridge in the shared
' VB_Waermebruecke array. The constructor finds the bridge by GUID among slots 0 to 200. It then
' finds the entry by GUID among slots 0 to 20 of that bridge's InputDataUValueList and sets
' localized captions through MySprache. Load copies the entry's fields into the text boxes. The
' save button checks the name, writes every box back into the same entry and closes the form.
Namespace Start
Public Class Form_Waermebruecke_UWert_Detail

    ' Formularvariablen
    Private Form_Guid As String
    Private Form_Guid_Nr As Integer                 ' Guid Nummer Wärmebrücke
    Private Form_Guid_UWert As String               ' String ID_UWert
    ''' <summary>
    ''' Both indices start at 0 and are set only by the constructor's searches; Load and the save
    ''' handler use them to address the same entry.
    ''' </summary>
    Private Form_Guid_UWert_Nr As Integer           ' ID_UWert

    Public Sub New(GUID As String, GUID_UWert As String)

        InitializeComponent()

        Try

            FormHintergrundFarbe(VB_Version.Optik, Me)

            GroupBoxStyle(VB_Version.Optik, Group_ungestorter_U_Wert)

            Form_Guid = GUID
            Form_Guid_UWert = GUID_UWert

            ' Formular Guid Wärmebrückenliste suchen
            For i = 0 To 200
                With VB_Waermebruecke(i)
                    ' The loop does not stop at a match, so the last matching slot wins; if no
                    ' slot matches, Form_Guid_Nr stays 0.
                    If .GUID = Form_Guid Then
                        Form_Guid_Nr = i
                    End If
                End With
            Next

            ' Formular Guid U-Werte suchen
            For i = 0 To 20
                ' This search must follow the bridge search because it indexes the list of the
                ' bridge just found; an unmatched entry GUID leaves the index at 0.
                With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i)
                    If .GUID = Form_Guid_UWert Then
                        Form_Guid_UWert_Nr = i
                    End If
                End With
            Next

            ' Feldbezeichnungen setzen
            Me.Text = MySprache(My.Settings.Beschriftung_ungestoerter_UWert)
            ' The window title and the group box show the same localized caption.
            Group_ungestorter_U_Wert.Text = MySprache(My.Settings.Beschriftung_ungestoerter_UWert)
            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_ShortName.Text = MySprache(My.Settings.Beschriftung_Kurzbezeichnung)
            Label_UWert.Text = MySprache(My.Settings.Beschriftung_U_Wert)
            Label_Wirkungslaenge.Text = MySprache(My.Settings.Beschriftung_Wirkungslaenge)
            Label_Temperaturkorrekturfaktor.Text = MySprache(My.Settings.Beschriftung_Temperaturkorrekturfaktor)
            Label_Fx.Text = MySprache(My.Settings.Beschriftung_Fx)
            Label_Fx_Langbezeichnung.Text = MySprache(My.Settings.Beschriftung_Langbezeichnung)
            Label_Fx_Kurzbezeichnung.Text = MySprache(My.Settings.Beschriftung_Kurzbezeichnung)
            Label_Ausrichtung.Text = MySprache(My.Settings.Beschriftung_Ausrichtung)
            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(Form_Guid_UWert_Nr)

                ' Feldwerte setzen
                Text_Name.Text = .Name
                Text_ShortName.Text = .ShortName
                Text_UWert.Text = .ValueU
                Text_Wirkungslaenge.Text = .ValueLength
                Text_Fx.Text = .Fx
                Text_Fx_Langbezeichnung.Text = .FxLongName
                Text_Fx_Kurzbezeichnung.Text = .FxName
                ' Direction and the X and Y coordinates come from the entry's UValuePositionList,
                ' not from the entry itself.
                Text_Ausrichtung.Text = .UValuePositionList.Direction
                Text_X.Text = .UValuePositionList.xPos
                Text_Y.Text = .UValuePositionList.yPos

                ' Focus starts on the name field, the only field the save button checks.
                Text_Name.Select()

            End With

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Speichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Speichern.Click
        Try

            ' An empty name stops the save before anything is written, so the stored entry stays
            ' unchanged.
            If Text_Name.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Bezeichnung))
                Text_Name.Select()
                Exit Sub
            End If


            ' Every field is overwritten with the text box contents, mirroring the assignments
            ' made in Load.
            With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(Form_Guid_UWert_Nr)

                .Name = Text_Name.Text
                .ShortName = Text_ShortName.Text
                .ValueU = Text_UWert.Text
                .ValueLength = Text_Wirkungslaenge.Text
                .Fx = Text_Fx.Text
                .FxLongName = Text_Fx_Langbezeichnung.Text
                .FxName = Text_Fx_Kurzbezeichnung.Text
                .UValuePositionList.Direction = Text_Ausrichtung.Text
                .UValuePositionList.xPos = Text_X.Text
                .UValuePositionList.yPos = Text_Y.Text

            End With

            ' The form closes only after all fields were written; an exception while writing shows
            ' its message and leaves the form open, with earlier fields possibly already changed.
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
