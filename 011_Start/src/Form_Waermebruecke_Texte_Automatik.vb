' Renames entries of the shared VB_Waermebruecke array in bulk, using a base text, a running
' number and an optional suffix. The constructor styles the form and sets localized captions
' through MySprache, and Load fills in default base texts. The Speichern click checks the inputs
' first and then makes up to two passes over entries 1 to 200. One pass writes Bezeichnung and the
' other writes Generell.PositionName, each switched on by its own toggle. The form closes only
' after both passes finish, and the two toggle handlers keep the input fields enabled to match
' their switch.
Namespace Start
Public Class Form_Waermebruecke_Texte_Automatik
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            ' If any styling or caption call throws, the message box appears and every caption
            ' after that point keeps its designer text.
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            GroupBoxStyle(VB_Version.Optik, Group_Texte_erstellen)

            Me.Text = MySprache(My.Settings.Beschriftung_Texte_erstellen)
            Group_Texte_erstellen.Text = MySprache(My.Settings.Beschriftung_Texte_erstellen)

            Label_Name.Text = MySprache(My.Settings.Beschriftung_Name)
            Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsbezeichnung)

            Check_Name_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Check_Name_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)

            Check_Position_Aktiv.OnText = MySprache(My.Settings.Beschriftung_Ja)
            Check_Position_Aktiv.OffText = MySprache(My.Settings.Beschriftung_Nein)

            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_Texte_erstellen)


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form_Waermebruecke_UWert_Detail_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try


            ' These defaults overwrite the fields on every load, so a generated name looks like
            ' "<caption> Nr. 1 <suffix>".
            Text_Name.Text = MySprache(My.Settings.Beschriftung_Waermebruecke) & " Nr."
            Text_Position.Text = MySprache(My.Settings.Beschriftung_Position) & " Nr."

            Text_Name.Select()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Speichern_Click(sender As System.Object, e As System.EventArgs) Handles Button_Speichern.Click
        Try
            Dim VarInt = 0
            ' Nummer is the running number and is shared by both passes; it is reset before the
            ' position pass.
            Dim Nummer = 0

            ' Namen setzen 
            If Check_Name_Aktiv.Value = True Then
                ' Checks run before any entry is changed, so leaving early never leaves the array
                ' half renamed.
                If Text_Name.Text = "" Then
                    MsgBox(MySprache(My.Settings.Meldung_fehlender_Name))
                    Text_Name.Select()
                    Exit Sub
                End If
                ' The position text is also checked here, so the name pass is never applied when
                ' the position pass would stop afterwards.
                If Check_Position_Aktiv.Value = True AndAlso Text_Position.Text = "" Then
                    MsgBox(MySprache(My.Settings.Meldung_fehlende_Positionsbezeichnung))
                    Text_Position.Select()
                    Exit Sub
                End If

                ' Liste der W-Brücken 
                For VarInt = 1 To 200
                    With VB_Waermebruecke(VarInt)
                        If .GUID <> "" Then
                            Select Case .CalcType
                                ' Only these five CalcType values are numbered, while "Hide" and
                                ' all other types are left alone, so the numbers stay consecutive.
                                ' Example: psiValue, Hide, fValue get 1, nothing, 2.
                                Case "psiValue", "fValue", "ManValue", "Katalog", "Katalog2019"
                                    Nummer = Nummer + 1
                                    ' Example: name "Bridge Nr." with suffix "A" gives "Bridge Nr.
                                    ' 3 A"; an empty suffix leaves a trailing space.
                                    .Bezeichnung = Text_Name.Text & " " & Nummer & " " & Text_Name_Zusatz.Text
                                Case "Hide"
                                Case Else
                            End Select
                        End If
                    End With
                Next VarInt
            End If

            ' Positionnamen setzen 
            Nummer = 0
            If Check_Position_Aktiv.Value = True Then
                ' This check also runs before the first pass, so if it fails no name has changed
                ' and the form stays open.
                If Text_Position.Text = "" Then
                    MsgBox(MySprache(My.Settings.Meldung_fehlende_Positionsbezeichnung))
                    Text_Position.Select()
                    Exit Sub
                End If

                ' Liste der W-Brücken 
                For VarInt = 1 To 200
                    With VB_Waermebruecke(VarInt)
                        If .GUID <> "" Then
                            Select Case .CalcType
                                Case "psiValue", "fValue", "ManValue", "Katalog", "Katalog2019"
                                    Nummer = Nummer + 1
                                    .Generell.PositionName = Text_Position.Text & " " & Nummer & " " & Text_Position_Zusatz.Text
                                Case "Hide"
                                Case Else
                            End Select
                        End If
                    End With
                Next VarInt
            End If

            ' This is reached only when no validation exited early; if an exception occurs, the
            ' form stays open.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Check_Name_Aktiv_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Check_Name_Aktiv.ValueChanged
        Try


            ' The Speichern click reads the switch value, not whether the fields are enabled, so a
            ' disabled field's text is simply ignored.
            If Check_Name_Aktiv.Value = True Then
                Text_Name.Enabled = True
                Text_Name_Zusatz.Enabled = True
            Else
                Text_Name.Enabled = False
                Text_Name_Zusatz.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Check_Position_Aktiv_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Check_Position_Aktiv.ValueChanged
        Try


            ' Works the same way for the position fields, which the position pass reads.
            If Check_Position_Aktiv.Value = True Then
                Text_Position.Enabled = True
                Text_Position_Zusatz.Enabled = True
            Else
                Text_Position.Enabled = False
                Text_Position_Zusatz.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace
