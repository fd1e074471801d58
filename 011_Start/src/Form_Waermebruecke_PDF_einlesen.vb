' Registers one chosen PDF file as an entry in the shared VB_Waermebruecke array. The constructor
' localises the captions and adds one calculation type. Load clears the inputs, selects that type
' and starts Timer1, whose first tick opens the file dialog and puts the chosen path into
' Text_PDF. PDFSymbol previews that path in Form_PDF. Button_Speichern copies the PDF into
' VB_Version.TempPfad under a new GUID, fills the first free slot with the GUID and text fields,
' and closes the form.
Namespace Start
Public Class Form_Waermebruecke_PDF_einlesen
    Dim p As Process

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            BackColor = FormHintergrundFarbe(VB_Version.Optik)
            GroupBoxStyle(VB_Version.Optik, Group_Details)

            ' The only entry carries item data 5, which Load searches for instead of assuming a
            ' fixed index.
            Combo_Berechnungsart.Items.Add("Anhang PDF")
            SetItemData(Combo_Berechnungsart, 0, 5)

            Text = MySprache(My.Settings.Beschriftung_PDF_importieren)
            Group_Details.Text = MySprache(My.Settings.Beschriftung_Details)
            Label_Bezeichnung.Text = MySprache(My.Settings.Beschriftung_Bezeichnung)
            Label_Berechnungsart.Text = MySprache(My.Settings.Beschriftung_Berechnungsart)
            Label_Position.Text = MySprache(My.Settings.Beschriftung_Position)
            Label_Positionsbezeichnung.Text = MySprache(My.Settings.Beschriftung_Positionsbezeichnung)
            Label_Bemerkung.Text = MySprache(My.Settings.Beschriftung_Bemerkung)
            Button_Speichern.Text = MySprache(My.Settings.Beschriftung_PDF_importieren)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form_Waermebruecken_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try
            Text_Bezeichnung.Text = ""
            Text_Position.Text = ""
            Text_Positionsbezeichnung.Text = ""
            Text_Bemerkung_1.Text = ""
            Text_Bemerkung_2.Text = ""
            Text_Bemerkung_3.Text = ""
            Text_Bemerkung_4.Text = ""

            'Standartauswahl
            For i = 0 To Combo_Berechnungsart.Items.Count - 1
                ' With the single entry added in the constructor this selects index 0; if several
                ' entries carried 5, the last match would win.
                If GetItemData(Combo_Berechnungsart, i) = 5 Then Combo_Berechnungsart.SelectedIndex = i
            Next

            Text_Bezeichnung.Select()

            ' Starting the timer here defers the file dialog to the message loop, after Load has
            ' returned.
            Timer1.Start()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Stopping first makes the dialog open only once, even though the modal dialog keeps
            ' pumping messages while it is shown.
            Timer1.Stop()
            Datei_einlesen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Speichern_Click(sender As Object, e As EventArgs) Handles Button_Speichern.Click
        Dim i As Integer
        Try
            'keine Bezeichnung eingegeben
            If Text_Bezeichnung.Text = "" Then
                MsgBox(MySprache(My.Settings.Meldung_fehlende_Bezeichnung))
                Text_Bezeichnung.Select()
                Exit Sub
            End If


            ' A slot is free when its GUID is empty. If all 200 slots are taken, a message is shown
            ' and the form stays open.
            For i = 1 To 200
                With VB_Waermebruecke(i)
                    If .GUID = "" Then
                        ' The PDF is copied before the slot is filled, so an exception during the
                        ' copy leaves the slot free and skips Close.
                        Dim NeueGUID As String = Guid.NewGuid.ToString

                        'PDF Kopie ablegen
                        System.IO.File.Copy(CType(Text_PDF.Text, String), VB_Version.TempPfad & "\" & NeueGUID & "_PDF.PDF", True)

                        ' A non-empty GUID is what marks this slot as occupied for later searches.
                        .GUID = NeueGUID
                        .Aktiv = True
                        .Bezeichnung = Text_Bezeichnung.Text
                        .CalcType = "PDF"

                        With .Generell
                            .PositionNum = Text_Position.Text
                            .PositionName = Text_Positionsbezeichnung.Text
                            .Remark1 = Text_Bemerkung_1.Text
                            .Remark2 = Text_Bemerkung_2.Text
                            .Remark3 = Text_Bemerkung_3.Text
                            .Remark4 = Text_Bemerkung_4.Text
                        End With

                        Exit For
                    End If
                End With
            Next

            ' Exit For leaves i at the filled slot (1 to 200); only a loop that finds no free slot
            ' ends with i = 201.
            If i > 200 Then
                MsgBox("Kein freier Speicherplatz für Wärmebrücken vorhanden.")
                Exit Sub
            End If

            ' Verlassen
            Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Datei_einlesen()
        Try
            ' The dialog allows one existing .PDF file; on Cancel, Text_PDF keeps its previous
            ' value.
            Dim openFileDialog1 As New OpenFileDialog()
            openFileDialog1.CheckFileExists = True
            openFileDialog1.CheckPathExists = True
            openFileDialog1.DereferenceLinks = True
            openFileDialog1.Multiselect = False
            openFileDialog1.RestoreDirectory = True
            openFileDialog1.ShowHelp = False
            openFileDialog1.ShowReadOnly = False
            openFileDialog1.ReadOnlyChecked = False
            openFileDialog1.ValidateNames = True
            openFileDialog1.DefaultExt = "PDF"
            openFileDialog1.Filter = "PDF Datei|*.PDF"
            openFileDialog1.Title = MySprache(My.Settings.Meldung_eine_Laden)
            ' Any exception from the dialog is swallowed without a message, leaving Text_PDF
            ' unchanged.
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                Text_PDF.Text = openFileDialog1.FileName
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PDFSymbol_Click(sender As Object, e As EventArgs) Handles PDFSymbol.Click, PDFSymbol.DoubleClick
        Dim Pfad As String

        Cursor = Cursors.WaitCursor
        Try
            Pfad = Text_PDF.Text
            ' The path is checked before opening the preview; a failure inside Form_PDF shows the
            ' same not-found message from the Catch.
            If System.IO.File.Exists(Pfad) Then
                Using frm As New Form_PDF(Pfad)
                    frm.ShowDialog()
                End Using
            Else
                MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), MsgBoxStyle.OkOnly, MySprache(My.Settings.Beschriftung_Dokumentenfehler))
            End If
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_PDF_nicht_gefunden), MsgBoxStyle.OkOnly, MySprache(My.Settings.Beschriftung_Dokumentenfehler))
        End Try
        ' This reset sits after the Try block, so the wait cursor is cleared on both the success
        ' and error paths.
        Cursor = Cursors.Default
    End Sub
End Class
End Namespace
