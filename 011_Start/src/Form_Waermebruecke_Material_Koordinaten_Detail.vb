Namespace Start
Public Class Form_Waermebruecke_Material_Koordinaten_Detail
#Region "Variablen"
    ''' <summary>
    ''' Holds the GUIDs passed in and the array positions they resolve to. The constructor fills the
    ''' positions, and Load and the save button use them to reach the same geometry entry.
    ''' </summary>
    Dim Form_Guid As String
    Dim Form_Guid_Nr As Integer
    Dim Form_Guid_Material As String
    Dim Form_Guid_Material_Nr As Integer
    Dim Form_Guid_Koordinaten As String
    Dim Form_Guid_Koordinaten_Nr As Integer
#End Region

    Public Sub New(ByVal GUID As String, ByVal GUID_Material As String, ByVal GUID_Koordinaten As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try

            ' Aktuellen Dialog an Programm anpassen
            Call Modul_Version.FormHintergrundFarbe(VB_Version.Optik, Me)


            Call Modul_Version.GroupBoxStyle(VB_Version.Optik, Group_Koordinaten)

            Form_Guid = GUID
            Form_Guid_Material = GUID_Material
            Form_Guid_Koordinaten = GUID_Koordinaten

            ' Scans all 201 entries without stopping early, so with duplicate GUIDs the last match
            ' wins. If nothing matches, the index keeps its default of 0.
            For f As Integer = 0 To 200
                With VB_Waermebruecke(f)
                    If .GUID = Form_Guid Then Form_Guid_Nr = f
                End With
            Next

            ' Must run after the outer scan, because it searches inside the entry found there. The
            ' same last-match and default-0 rules apply to these 101 entries.
            For f As Integer = 0 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(f)
                    If .GUID = Form_Guid_Material Then Form_Guid_Material_Nr = f
                End With
            Next

            ' Depends on both earlier indices and finds the coordinate entry within the chosen
            ' material.
            For f As Integer = 0 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(f)
                    If .GUID = Form_Guid_Koordinaten Then Form_Guid_Koordinaten_Nr = f
                End With
            Next


            Me.Text = MySprache(My.Settings.Beschriftung_Koordinaten)

            Group_Koordinaten.Text = MySprache(My.Settings.Beschriftung_Koordinaten)
            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Nummer.Text = MySprache(My.Settings.Beschriftung_Nummer)

            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_OK)




        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Form_Waermebruecke_UWert_Detail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Copies the stored values into the text boxes, using the indices resolved in the
            ' constructor.
            With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(Form_Guid_Koordinaten_Nr)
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

    Private Sub Button_Speichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Speichern.Click
        Try

            'Save data
            With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(Form_Guid_Material_Nr).GeometryList(Form_Guid_Koordinaten_Nr)
                .Name = Text_Name.Text
                .Number = Text_Nummer.Text
                ' The coordinates are written from the raw box text, with no checks made here.
                .xCoord = Text_X.Text
                .yCoord = Text_Y.Text
            End With

            ' Reached only if every assignment succeeded. Otherwise the catch shows the message
            ' and the dialog stays open, and any fields assigned before the error keep their new
            ' values.
            Me.Close()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
