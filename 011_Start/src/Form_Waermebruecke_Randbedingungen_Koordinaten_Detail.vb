' Edits the name, number and x/y values of one coordinate held in the global VB_Waermebruecke
' array, nested as entry, then InputDataBoundaryList item, then GeometryList item. The constructor
' turns the three passed GUIDs into array indices, Load copies the coordinate into the text boxes,
' and the save button writes them back and closes the form. Load and save both index with the
' stored numbers, so the searches must run first.
Namespace Start
Public Class Form_Waermebruecke_Randbedingungen_Koordinaten_Detail

    Private Form_Guid As String
    ''' <summary>
    ''' Holds the index found by the search; it stays 0 when nothing matches, so the form then works
    ''' on slot 0.
    ''' </summary>
    Private Form_Guid_Nr As Integer

    Private Form_Guid_Randbedingungen As String
    Private Form_Guid_Randbedingungen_Nr As Integer

    Private Form_Guid_Koordinaten As String
    Private Form_Guid_Koordinaten_Nr As Integer

    Public Sub New(ByVal GUID As String, ByVal GUID_Randbedingungen As String, ByVal GUID_Koordinaten As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Try
            FormHintergrundFarbe(VB_Version.Optik, Me)
            GroupBoxStyle(VB_Version.Optik, Group_Koordinaten)


            Form_Guid = GUID
            Form_Guid_Randbedingungen = GUID_Randbedingungen
            Form_Guid_Koordinaten = GUID_Koordinaten

            'Suche nach GUID des Nachweises
            For i = 0 To 200
                'Nachweisdaten
                With VB_Waermebruecke(i)
                    ' The loop does not exit on a match, so if a GUID occurs more than once the
                    ' last matching slot of 0 to 200 wins.
                    If .GUID = Form_Guid Then
                        Form_Guid_Nr = i
                    End If
                End With
            Next

            'Suche nach GUID der Randbedingungen
            For i = 0 To 100
                'Nachweisdaten
                With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(i)
                    ' Searches only inside the entry found above, so this search depends on
                    ' Form_Guid_Nr being set first.
                    If .GUID = Form_Guid_Randbedingungen Then
                        Form_Guid_Randbedingungen_Nr = i
                    End If
                End With
            Next

            'Suche nach GUID der Koordinate
            For i = 0 To 100
                'Nachweisdaten
                With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(Form_Guid_Randbedingungen_Nr).GeometryList(i)
                    ' Likewise uses both earlier indices, so the three searches must keep this
                    ' order.
                    If .GUID = Form_Guid_Koordinaten Then
                        Form_Guid_Koordinaten_Nr = i
                    End If
                End With
            Next

            ' Captions come from MySprache, keyed by values stored in My.Settings.
            Me.Text = MySprache(My.Settings.Beschriftung_Koordinaten)
            Group_Koordinaten.Text = MySprache(My.Settings.Beschriftung_Koordinaten)

            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Nummer.Text = MySprache(My.Settings.Beschriftung_Nummer)

            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#Region "Load"
    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            'Daten der Koordinate anzeigen
            With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(Form_Guid_Randbedingungen_Nr).GeometryList(Form_Guid_Koordinaten_Nr)
                Text_Name.Text = .Name
                Text_Nummer.Text = .Number
                Text_X.Text = .xCoord
                Text_Y.Text = .yCoord
            End With

            Text_Name.Select()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Try

            With VB_Waermebruecke(Form_Guid_Nr).InputDataBoundaryList(Form_Guid_Randbedingungen_Nr).GeometryList(Form_Guid_Koordinaten_Nr)
                .Name = Text_Name.Text
                .Number = Text_Nummer.Text
                ' If these fields are numeric, non-numeric text throws; earlier fields are then
                ' already written and the form stays open.
                .xCoord = Text_X.Text
                .yCoord = Text_Y.Text
            End With

            ' Reached only when all four assignments succeeded.
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace
