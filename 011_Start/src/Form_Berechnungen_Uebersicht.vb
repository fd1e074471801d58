' Lists the calculations held in the shared VB_Berechnungen slots 1 to 500 and lets the user
' create, edit, delete and reorder them. Loading, resizing or focusing the form starts Timer1, and
' its tick recalculates everything through Alles_Berechnen and rebuilds the list. Every other
' change ends with the same refill. Each row keeps its calculation's GUID in Tag, which the
' handlers use to find the matching slot or to open Form_Berechnungen_Detail. New entries take the
' first free slot and deletion shifts later slots up, so the reselection arithmetic treats list
' index N as slot N + 1; slot 0 only serves as a swap buffer.
Namespace Start
Public Class Form_Berechnungen_Uebersicht

    Dim Font_Bold_Underline As New Font("Arial Black", 10, FontStyle.Underline)
    Dim Font_Underline As New Font("Arial", 10, FontStyle.Underline)

    Public Sub New()

        InitializeComponent()

        ' Captions come from MySprache lookups keyed by settings values, so the same form shows
        ' whichever language MySprache resolves; any failure is only shown in a message box and
        ' the form still opens.
        Try
            ' Übersetzung der Form
            ' Optik
            ' ---------------------------------------------------------------------------
            BackColor = FormHintergrundFarbe(VB_Version.Optik)
            ' Beschriftung
            ' ---------------------------------------------------------------------------
            Text = MySprache(My.Settings.Beschriftung_Uebersicht_Berechnungen)
            TabControl.Tabs("Allgemein").Text = MySprache(My.Settings.Beschriftung_Uebersicht_Berechnungen)
            Group_Allgemein.Text = MySprache(My.Settings.Beschriftung_Uebersicht_Berechnungen)
            Menu_Neu.Text = MySprache(My.Settings.Beschriftung_Neu)
            Menu_Bearbeiten.Text = MySprache(My.Settings.Beschriftung_Bearbeiten)
            Menu_Loeschen.Text = MySprache(My.Settings.Beschriftung_Loeschen)
            Menu_Hochschieben.Text = MySprache(My.Settings.Beschriftung_Hochschieben)
            Menu_Runterschieben.Text = MySprache(My.Settings.Beschriftung_Runterschieben)
            Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Load, Resize and GotFocus only start the timer, so the refill runs on the following tick
    ''' instead of inside the event itself.
    ''' </summary>
    Private Sub Form_Angebot_Auswahl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load, MyBase.Resize, MyBase.GotFocus
        Try
            Timer1.Start()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped before filling so that one start yields exactly one refill.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            Timer1.Stop()
            ListView_Berechnungen_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_OK_Click(sender As System.Object, e As System.EventArgs) Handles Button_OK.Click
        Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from scratch after recalculating, so each row shows current results;
    ''' columns are recreated on every call because Clear also drops them.
    ''' </summary>
    Public Sub ListView_Berechnungen_fuellen()
        Try
            ' Alle Berechnungen berechnen
            ' ----------------------------------------------------------------------------------
            Alles_Berechnen()

            ' Listview füllen
            ' ----------------------------------------------------------------------------------
            ListView1.Clear()

            ' Größe der Spalten errechnen
            Dim S As Integer = CInt((Me.Width - 400 - 80) / 2)

            ' Spaltenüberschriften festlegen
            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Variable), 200, HorizontalAlignment.Center)
            ' Formel and Bemerkung share what remains after the two fixed 200-pixel columns and an
            ' 80-pixel margin, e.g. a 1000-pixel-wide form gives each (1000 - 480) / 2 = 260.
            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Formel), S, HorizontalAlignment.Left)
            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Ergebnis), 200, HorizontalAlignment.Center)
            ListView1.Columns.Add(MySprache(My.Settings.Beschriftung_Bemerkung), S, HorizontalAlignment.Left)

            Dim Zeilenfarbe As Color
            ' Starting at 1 makes the first shown row use Zeilenfarbe1, the second white, and so
            ' on alternately.
            Dim Farbe As Integer = 1

            Dim I As Integer

            For I = 1 To 500

                With VB_Berechnungen(I)

                    ' Slots with an empty GUID are free and produce no row.
                    If .GUID <> "" Then

                        If Farbe = 0 Then
                            Zeilenfarbe = Color.White
                            Farbe = 1
                        Else
                            Zeilenfarbe = Zeilenfarbe1(VB_Version.Optik)
                            Farbe = 0
                        End If

                        ' Listview einfügen
                        ListView1.Items.Add(ListViewItemBerechnung(.GUID, .Variable, .Formel, .Ergebnis, .Bezeichnung, Zeilenfarbe))

                    End If

                End With

            Next I

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row: Variable in the first column, then Formel, the result and Bezeichnung, all
    ''' on the given background, with the GUID kept in Tag for lookups.
    ''' </summary>
    Function ListViewItemBerechnung(ByVal GUID As String, ByVal Variable As String, ByVal Formel As String, ByVal Ergebnis As Single, ByVal Bezeichnung As String, ByVal Farbe As Color) As ListViewItem

        Dim LI As New ListViewItem

        With LI
            With .SubItems
                LI.Text = Variable
                .Add(Formel)
                ' Shows the result with four decimal places in the current culture's format, e.g.
                ' 2.5 becomes 2.5000.
                .Add(FormatNumber(Ergebnis, 4))
                .Add(Bezeichnung)
            End With
            .BackColor = Farbe
            .SubItems(1).BackColor = Farbe
            .SubItems(2).BackColor = Farbe
            .SubItems(3).BackColor = Farbe
            .SubItems(3).ForeColor = Color.Gray
            ' Without this the per-subitem background and the gray remark text would be ignored in
            ' favour of the item's own style.
            .UseItemStyleForSubItems = False
            .Tag = GUID
        End With

        Return LI

    End Function

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Try
            ' Each selected row opens its own detail dialog one after another before the list is
            ' refilled once.
            For I As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(I).Selected Then
                    Dim f As New Form_Berechnungen_Detail(ListView1.Items(I).Tag)
                    f.ShowDialog()
                End If
            Next I
            ListView_Berechnungen_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Claims the first slot whose GUID is empty, marks it active and opens it for editing; when
    ''' all 500 slots are taken nothing happens. Exceptions here are discarded without a message.
    ''' </summary>
    Private Sub Menu_Neu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Neu.Click
        Try

            ' Neue Berechnung anlegen
            ' ----------------------------------------------------------------------------------
            For I As Integer = 1 To 500
                With VB_Berechnungen(I)
                    If .GUID = "" Then
                        .GUID = Guid.NewGuid.ToString
                        .Aktiv = True
                        ' Datensatz bearbeiten
                        ' ------------------------------------------------------------------------------
                        Dim f As New Form_Berechnungen_Detail(.GUID)
                        f.ShowDialog()
                        ' Übersicht aktualisieren
                        ' ------------------------------------------------------------------------------
                        ListView_Berechnungen_fuellen()
                        ' Stops after the first free slot so only one new calculation is created
                        ' per click.
                        Exit For
                    End If
                End With
            Next I

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Menu_Bearbeiten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Bearbeiten.Click
        Try
            For I As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(I).Selected Then

                    ' Datensatz bearbeiten
                    ' ------------------------------------------------------------------------------
                    Dim f As New Form_Berechnungen_Detail(ListView1.Items(I).Tag)
                    f.ShowDialog()

                End If
            Next I
            ' Übersicht aktualisieren
            ' ------------------------------------------------------------------------------
            ListView_Berechnungen_fuellen()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles only the first selected row: it clears that slot, closes the gap and reselects the
    ''' same list position, then leaves.
    ''' </summary>
    Private Sub Menu_Loeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Loeschen.Click
        Try
            Dim I As Integer
            For K As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(K).Selected Then
                    I = 1
                    Do
                        With VB_Berechnungen(I)
                            If .GUID = ListView1.Items(K).Tag Then
                                .GUID = ""
                                .Aktiv = False
                                ' Closing the gap keeps the used slots contiguous from slot 1,
                                ' which the fill order and the move handlers depend on.
                                Positionsnummer_Aufruecken(I, 500)
                                ListView_Berechnungen_fuellen()
                                ' The next row now sits at index K; if the deleted row was last,
                                ' LV_SelectFocus clamps K to the new last row.
                                LV_SelectFocus(ListView1, K)
                                Exit Sub
                            End If
                        End With
                        I += 1
                    Loop Until I > 500
                End If
            Next K
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For each slot from von to bis - 1, the loop assigns the following slot into it and then
    ''' blanks that following slot's GUID and Aktiv, e.g. deleting slot 3 of five used moves slots 4
    ''' and 5 to 3 and 4 and leaves slot 5 empty.
    ''' </summary>
    Private Sub Positionsnummer_Aufruecken(ByVal von As Single, ByVal bis As Single)
        Try
            For I As Integer = von To bis - 1
                VB_Berechnungen(I) = VB_Berechnungen(I + 1)
                VB_Berechnungen(I + 1).GUID = ""
                VB_Berechnungen(I + 1).Aktiv = False
            Next I
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Selects and focuses the row at Index after clamping it into the list's range, optionally
    ''' clearing any previous selection first.
    ''' </summary>
    Sub LV_SelectFocus(ByVal ListView As ListView, ByVal Index As Integer, Optional ByVal RemoveSelection As Boolean = True)
        Try
            With ListView
                If Index < 0 Then
                    Index = 0
                End If

                ' With 3 rows an Index of 3 becomes 2, the last row.
                If Index > .Items.Count - 1 Then
                    Index = .Items.Count - 1
                End If

                If RemoveSelection Then
                    .SelectedItems.Clear()
                End If

                If Index < .Items.Count Then
                    With .Items(Index)
                        .Selected = True
                        .EnsureVisible()
                        .Focused = True
                    End With
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts at K = 1 because the top row cannot move up; only the first selected row is moved.
    ''' </summary>
    Private Sub Menu_Hochschieben_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Hochschieben.Click
        Try
            Dim I As Integer
            For K As Integer = 1 To ListView1.Items.Count - 1
                If ListView1.Items(K).Selected Then
                    I = 1
                    Do
                        With VB_Berechnungen(I)
                            If .GUID = ListView1.Items(K).Tag Then

                                ' Eine Vertauschung der Positionsnummern der ausgewählten
                                ' Berechnung mit der darüberliegenden findet statt.
                                ' ----------------------------------------------------------------------
                                VB_Berechnungen(0) = VB_Berechnungen(I)
                                VB_Berechnungen(I) = VB_Berechnungen(I - 1)
                                VB_Berechnungen(I - 1) = VB_Berechnungen(0)

                                ListView_Berechnungen_fuellen()
                                ' Die Berechnung wird nun markiert, der Focus wird darauf gesetzt.
                                ' -------------------------------------------------------------------------------
                                LV_SelectFocus(ListView1, I - 2)
                                ' The moved entry now sits in slot I - 1, which is list index I -
                                ' 2, e.g. slot 3 moved to slot 2 shows at index 1.
                                Exit Sub
                            End If
                        End With
                        I += 1
                    Loop Until I > 500
                End If
            Next K
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops at the second-to-last row because the bottom row cannot move down; only the first
    ''' selected row is moved.
    ''' </summary>
    Private Sub Menu_Runterschieben_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Runterschieben.Click
        Try
            Dim I As Integer
            For K As Integer = 0 To ListView1.Items.Count - 2
                If ListView1.Items(K).Selected Then
                    I = 1
                    Do
                        With VB_Berechnungen(I)
                            If .GUID = ListView1.Items(K).Tag Then

                                ' Eine Vertauschung der Positionsnummern der ausgewählten
                                ' Berechnung mit der darunterliegenden findet statt.
                                ' ----------------------------------------------------------------------
                                VB_Berechnungen(0) = VB_Berechnungen(I + 1)
                                VB_Berechnungen(I + 1) = VB_Berechnungen(I)
                                VB_Berechnungen(I) = VB_Berechnungen(0)

                                ListView_Berechnungen_fuellen()
                                ' Die Berechnung wird nun markiert, der Focus wird darauf gesetzt.
                                ' -------------------------------------------------------------------------------
                                LV_SelectFocus(ListView1, I)
                                Exit Sub
                            End If
                        End With
                        I += 1
                    Loop Until I > 500
                End If
            Next K
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
