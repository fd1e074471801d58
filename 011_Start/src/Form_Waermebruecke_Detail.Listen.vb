' Shows the thermal-bridge record VB_Waermebruecke(Form_Guid_Nr) in several list views and lets
' the user edit its U-value and material entries. Each list is a fixed-size array of slots
' numbered from 1, where an empty GUID marks an unused slot and slot 0 serves as scratch space for
' swaps. Each fill routine clears its list view, adds the columns sized to the current form width,
' and adds one striped row per used slot through a matching row builder that stores the slot's
' GUID in the row's Tag. The double-click and menu handlers read that Tag, open a modal detail
' dialog with Form_Guid and the GUID, or add, delete or move slots directly, and then call
' ListView_fuellen.
Imports Start.Modul_Sprache
Imports Start.Modul_Start
Imports Start.Modul_Variablen
Imports Start.Modul_Datenbank
Imports Start.Modul_ListView
Imports Start.Modul_Statistik_Funktionen
Imports Start.Modul_KonvBauteile
Imports Start.Modul_DatenFenster_KonvBauteil
Imports Start.Modul_DatenFenster_KonvBauteile_Dialoge
Imports Start.Modul_Formatierungen
Imports Start.Modul_Dateisystem
Imports Start.Modul_ServiceLayer_GIS
Imports System.Security.Cryptography
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Menu
Imports DevExpress.CodeParser
Imports Start.Modul_Version
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.Office.Utils
Imports Microsoft.VisualBasic.Logging
Imports DevExpress.Drawing.Diagram
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.Diagram.Core.Serialization
Imports DevExpress.Formula.Constants
Imports DevExpress.XtraEditors.Controls
Imports Start.Modul_Formula
Imports Start.Modul_Waermebruecken
Imports DevExpress.Utils

Namespace Start
Partial Public Class Form_Waermebruecke_Detail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking the module list only calls ListView_fuellen again; any exception is shown in
    ''' a message box instead of leaving the event handler.
    ''' </summary>
    Private Sub ListView_Module_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Module.DoubleClick
        Try
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the calculation table from PsiValueCalcTable slots 1 to 20 of the current record;
    ''' slot 0 is not shown and slots with an empty GUID are skipped.
    ''' </summary>
    Private Sub ListView_Berechnungen_fuellen()

        Try
            Dim breiteName As Integer
            Dim breiteFormel As Integer

            ' The two flexible columns share the width left after the fixed columns (40 + 100 =
            ' 140) and a 90-pixel margin, one third to Name and two thirds to Formel. With a form
            ' width of 830 this gives 600 / 3 = 200 and 400, so the four columns add up to 740,
            ' which is the width minus 90. The division yields a Double that is rounded when it is
            ' stored in the Integer.
            breiteName = (Me.Width - 140 - 90) / 3
            breiteFormel = (Me.Width - 140 - 90) / 3 * 2

            ' Clear removes the columns as well as the items, so the columns are added again on
            ' every call and follow the current form width.
            ListView_Berechnungen.Clear()
            ListView_Berechnungen.Columns.Add("Nr.", 40, HorizontalAlignment.Center)
            ListView_Berechnungen.Columns.Add("Name", breiteName, HorizontalAlignment.Left)
            ListView_Berechnungen.Columns.Add("Formel", breiteFormel, HorizontalAlignment.Left)
            ListView_Berechnungen.Columns.Add("Wert", 100, HorizontalAlignment.Center)

            Dim Farbe As Color
            ' Starting at 1 gives the first shown row Zeilenfarbe1 and the second row white. The
            ' flag only toggles for used slots, so the stripes follow the shown rows, not the slot
            ' numbers.
            Dim EinFarbig As Integer = 1

            With VB_Waermebruecke(Form_Guid_Nr)

                For i As Integer = 1 To 20
                    If .PsiValueCalcTable(i).GUID <> "" Then
                        With .PsiValueCalcTable(i)
                            If EinFarbig = 0 Then
                                Farbe = Color.White
                                EinFarbig = 1
                            Else
                                Farbe = Zeilenfarbe1(VB_Version.Optik)
                                EinFarbig = 0
                            End If
                            ListView_Berechnungen.Items.Add(ListViewItem_Berechnungen(.GUID, .Nr, .ShortName, .Formula, .Value, Farbe))
                        End With
                    End If
                Next

            End With

        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one calculation row with Nr as the item text, followed by ShortName, Formel and Wert
    ''' rounded to three decimals as sub-items 1 to 3; sub-item 0 is the item text itself.
    ''' </summary>
    Public Function ListViewItem_Berechnungen(Guid As String, Nr As String, ShortName As String, Formel As String, Wert As Double, Farbe As Color) As ListViewItem

        Dim _ListViewItem As New ListViewItem

        With _ListViewItem

            Dim _ListViewSubItemCollection As ListViewItem.ListViewSubItemCollection = .SubItems

            .Text = Nr

            _ListViewSubItemCollection.Add(ShortName)
            _ListViewSubItemCollection.Add(Formel)
            _ListViewSubItemCollection.Add(FormatNumber(Wert, 3))

            ' The colour is set on the item and on every added sub-item so that the whole row is
            ' striped once item style is switched off below.
            .BackColor = Farbe
            .SubItems(1).BackColor = Farbe
            .SubItems(2).BackColor = Farbe
            .SubItems(3).BackColor = Farbe

            _ListViewSubItemCollection = Nothing

            ' With this False, the list view draws each sub-item with its own BackColor set above
            ' instead of the item's style.
            .UseItemStyleForSubItems = False

            ' The handlers use the GUID in Tag to find the slot again, because row positions and
            ' slot numbers can differ.
            .Tag = Guid

        End With

        Return _ListViewItem

    End Function

    ''' <summary>
    ''' Same handling as for the module list: the lists are only rebuilt, and errors are reported in
    ''' a message box.
    ''' </summary>
    Private Sub ListView_Berechnungen_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Berechnungen.DoubleClick
        Try
            ListView_fuellen()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills two lists. The first shows the boundary conditions from InputDataBoundaryList and the
    ''' second shows the per-boundary values from BoundaryListPsiValues. Both read slots 1 to 100
    ''' and skip slots with an empty GUID.
    ''' </summary>
    Private Sub ListView_Randbedingungen_fuellen()

        Try

            ListView_Randbedingungen.Clear()
            ' The description column takes the width minus the fixed columns (50 + 3 × 100 = 350)
            ' and the 90-pixel margin, so a width of 940 gives 500.
            ListView_Randbedingungen.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Me.Width - 350 - 90, HorizontalAlignment.Center)
            ListView_Randbedingungen.Columns.Add(MySprache(My.Settings.Beschriftung_Nr), 50, HorizontalAlignment.Center)
            ListView_Randbedingungen.Columns.Add(MySprache(My.Settings.Beschriftung_Temperatur), 100, HorizontalAlignment.Center)
            ListView_Randbedingungen.Columns.Add(MySprache(My.Settings.Beschriftung_RS), 100, HorizontalAlignment.Center)
            ListView_Randbedingungen.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 100, HorizontalAlignment.Center)

            Dim Farbe As Color
            Dim EinFarbig As Integer = 1

            With VB_Waermebruecke(Form_Guid_Nr)

                For i As Integer = 1 To 100
                    If .InputDataBoundaryList(i).GUID <> "" Then
                        With .InputDataBoundaryList(i)
                            If EinFarbig = 0 Then
                                Farbe = Color.White
                                EinFarbig = 1
                            Else
                                Farbe = Zeilenfarbe1(VB_Version.Optik)
                                EinFarbig = 0
                            End If
                            ' ShortName lands in the second column, the one captioned with
                            ' Beschriftung_Nr, because the builder puts Name first.
                            ListView_Randbedingungen.Items.Add(ListViewItem_Randbedingungen(.GUID, .Name, .ShortName, .Temp, .Rs, .Length, Farbe))
                        End With
                    End If
                Next


                'Nummer, Länge, Temp, RS, Wert

                Dim BreiteBezeichnung As Integer

                ' The four value columns share equally what remains after the 50-pixel Nr column
                ' and the 90-pixel margin; a width of 940 gives (940 − 140) / 4 = 200 each.
                BreiteBezeichnung = (Me.Width - 50 - 90) / 4

                ListView_Randbedingungen2.Clear()
                ListView_Randbedingungen2.Columns.Add("Nr", 50, HorizontalAlignment.Center)
                ListView_Randbedingungen2.Columns.Add("Länge", BreiteBezeichnung, HorizontalAlignment.Center)
                ListView_Randbedingungen2.Columns.Add("Temp", BreiteBezeichnung, HorizontalAlignment.Center)
                ListView_Randbedingungen2.Columns.Add("RS", BreiteBezeichnung, HorizontalAlignment.Center)
                ListView_Randbedingungen2.Columns.Add("Wert", BreiteBezeichnung, HorizontalAlignment.Center)

                ' A separate stripe flag makes the second list start with Zeilenfarbe1 on its own
                ' first row, whatever the first list's row count was.
                Dim EinFarbig2 As Integer = 1
                Dim Farbe2 As Color


                With VB_Waermebruecke(Form_Guid_Nr)

                    For i As Integer = 1 To 100
                        If .BoundaryListPsiValues(i).GUID <> "" Then
                            With .BoundaryListPsiValues(i)
                                If EinFarbig2 = 0 Then
                                    Farbe2 = Color.White
                                    EinFarbig2 = 1
                                Else
                                    Farbe2 = Zeilenfarbe1(VB_Version.Optik)
                                    EinFarbig2 = 0
                                End If
                                ' HeatFlow_q is shown in the column captioned Wert.
                                ListView_Randbedingungen2.Items.Add(ListViewItem_Randbedingungen2(.GUID, .Number, .Length, .Temperature, .RS, .HeatFlow_q, Farbe2))
                            End With
                        End If
                    Next

                End With

            End With


        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a row for the first boundary list. The item text is Name, followed by ShortName, Temp
    ''' with one decimal, Rs with two and Length with three, and all five cells get the row colour.
    ''' </summary>
    Public Function ListViewItem_Randbedingungen(Guid As String, Name As String, ShortName As String, Temp As Double, Rs As Double, Length As Double, Farbe As Color) As ListViewItem

        Dim _ListViewItem As New ListViewItem

        With _ListViewItem

            Dim _ListViewSubItemCollection As ListViewItem.ListViewSubItemCollection = .SubItems

            .Text = Name

            _ListViewSubItemCollection.Add(ShortName)
            _ListViewSubItemCollection.Add(FormatNumber(Temp, 1))
            _ListViewSubItemCollection.Add(FormatNumber(Rs, 2))
            _ListViewSubItemCollection.Add(FormatNumber(Length, 3))

            .BackColor = Farbe
            .SubItems(1).BackColor = Farbe
            .SubItems(2).BackColor = Farbe
            .SubItems(3).BackColor = Farbe
            .SubItems(4).BackColor = Farbe

            _ListViewSubItemCollection = Nothing

            .UseItemStyleForSubItems = False

            .Tag = Guid

        End With

        Return _ListViewItem

    End Function

    ''' <summary>
    ''' Builds a row for the second boundary list. The item text is Nummer, followed by Laenge with
    ''' three decimals, Temp with one, Rs with two and Wert with three.
    ''' </summary>
    Public Function ListViewItem_Randbedingungen2(Guid As String, Nummer As String, Laenge As Double, Temp As Double, Rs As Double, Wert As Double, Farbe As Color) As ListViewItem

        Dim _ListViewItem As New ListViewItem

        With _ListViewItem

            Dim _ListViewSubItemCollection As ListViewItem.ListViewSubItemCollection = .SubItems

            .Text = Nummer

            _ListViewSubItemCollection.Add(FormatNumber(Laenge, 3))
            _ListViewSubItemCollection.Add(FormatNumber(Temp, 1))
            _ListViewSubItemCollection.Add(FormatNumber(Rs, 2))
            _ListViewSubItemCollection.Add(FormatNumber(Wert, 3))

            .BackColor = Farbe
            .SubItems(1).BackColor = Farbe
            .SubItems(2).BackColor = Farbe
            .SubItems(3).BackColor = Farbe
            .SubItems(4).BackColor = Farbe

            _ListViewSubItemCollection = Nothing

            .UseItemStyleForSubItems = False

            .Tag = Guid

        End With

        Return _ListViewItem

    End Function


    ''' <summary>
    ''' Opens Form_Waermebruecke_Randbedingungen_Detail modally for each selected row in turn,
    ''' passing Form_Guid and the row's GUID from Tag, and disposes each dialog after it closes.
    ''' </summary>
    Private Sub ListView_Randbedingungen_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Randbedingungen.DoubleClick

        Try

            For i = 0 To ListView_Randbedingungen.Items.Count - 1
                If ListView_Randbedingungen.Items(i).Selected = True Then

                    Dim FENSTER As New Form_Waermebruecke_Randbedingungen_Detail(Form_Guid, ListView_Randbedingungen.Items(i).Tag)

                    FENSTER.ShowDialog()
                    FENSTER.Dispose()

                End If
            Next

            ' The lists are rebuilt once after all dialogs have closed, and also when no row was
            ' selected.
            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the L2D list from L2dCalculation.l2dPsiCalcList slots 1 to 10. The name column takes
    ''' the width minus two 100-pixel columns and the 90-pixel margin, so a width of 790 gives 500.
    ''' </summary>
    Private Sub ListView_L2D_fuellen()

        Try

            ListView_L2D.Clear()
            ListView_L2D.Columns.Add(MySprache(My.Settings.Beschriftung_Bezeichnung), Me.Width - 200 - 90, HorizontalAlignment.Left)
            ListView_L2D.Columns.Add(MySprache(My.Settings.Beschriftung_Laenge), 100, HorizontalAlignment.Center)
            ListView_L2D.Columns.Add(MySprache(My.Settings.Beschriftung_Psi_Wert), 100, HorizontalAlignment.Center)

            Dim Farbe As Color
            Dim EinFarbig As Integer = 1

            With VB_Waermebruecke(Form_Guid_Nr)

                For i As Integer = 1 To 10
                    If .L2dCalculation.l2dPsiCalcList(i).GUID <> "" Then
                        With .L2dCalculation.l2dPsiCalcList(i)
                            If EinFarbig = 0 Then
                                Farbe = Color.White
                                EinFarbig = 1
                            Else
                                Farbe = Zeilenfarbe1(VB_Version.Optik)
                                EinFarbig = 0
                            End If
                            ListView_L2D.Items.Add(ListViewItem_L2D(.GUID, .Name, .Laenge, .PsiValue, Farbe))
                        End With
                    End If
                Next

            End With

        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one L2D row with the name as item text, the length with two decimals and the psi
    ''' value with three.
    ''' </summary>
    Public Function ListViewItem_L2D(Guid As String, Bezeichnung As String, Laenge As Double, Psi As Double, Farbe As Color) As ListViewItem

        Dim _ListViewItem As New ListViewItem

        With _ListViewItem

            Dim _ListViewSubItemCollection As ListViewItem.ListViewSubItemCollection = .SubItems

            .Text = Bezeichnung

            _ListViewSubItemCollection.Add(FormatNumber(Laenge, 2))
            _ListViewSubItemCollection.Add(FormatNumber(Psi, 3))

            .BackColor = Farbe
            .SubItems(1).BackColor = Farbe
            .SubItems(2).BackColor = Farbe

            _ListViewSubItemCollection = Nothing

            .UseItemStyleForSubItems = False

            .Tag = Guid

        End With

        Return _ListViewItem

    End Function

    ''' <summary>
    ''' Opens Form_Waermebruecke_L2D_Detail modally for each selected row with Form_Guid and the
    ''' row's GUID, then rebuilds the lists.
    ''' </summary>
    Private Sub ListView_L2D_DoubleClick(sender As Object, e As EventArgs) Handles ListView_L2D.DoubleClick

        Try

            For i = 0 To ListView_L2D.Items.Count - 1
                If ListView_L2D.Items(i).Selected = True Then

                    Dim FENSTER As New Form_Waermebruecke_L2D_Detail(Form_Guid, ListView_L2D.Items(i).Tag)

                    FENSTER.ShowDialog()

                End If
            Next

            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Adds a U-value entry by claiming the first slot from 1 to 20 whose GUID is empty. If all 20
    ''' slots are in use, the loop ends without opening a dialog.
    ''' </summary>
    Private Sub Menu_UWert_Neu_Click(sender As Object, e As EventArgs) Handles Menu_UWert_Neu.Click

        Try

            For i = 1 To 20
                With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i)
                    If .GUID = "" Then

                        ' The slot is marked as used by its new GUID before the dialog opens,
                        ' because the dialog gets only Form_Guid and this GUID to locate the
                        ' entry.
                        .GUID = Guid.NewGuid.ToString

                        Dim FENSTER As New Form_Waermebruecke_UWert_Detail(Form_Guid, .GUID)

                        FENSTER.ShowDialog()
                        FENSTER.Dispose()

                        ListView_fuellen()

                        ' Leaving the loop here means a single click claims only one slot.
                        Exit For

                    End If
                End With
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the U-value dialog for every selected row, one after another, and rebuilds the lists
    ''' after the last one closes.
    ''' </summary>
    Private Sub Menu_UWert_Bearbeiten_Click(sender As Object, e As EventArgs) Handles Menu_UWert_Bearbeiten.Click

        Try

            For i = 0 To ListView_UWert.Items.Count - 1
                If ListView_UWert.Items(i).Selected = True Then

                    Dim FENSTER As New Form_Waermebruecke_UWert_Detail(Form_Guid, ListView_UWert.Items(i).Tag)

                    FENSTER.ShowDialog()
                    FENSTER.Dispose()

                End If
            Next

            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes only the first selected row. It finds the slot holding the row's GUID, blanks it,
    ''' shifts the later slots up, rebuilds the lists and passes the deleted row's list index i1 to
    ''' LV_SelectFocus.
    ''' </summary>
    Private Sub Menu_UWert_Loeschen_Click(sender As Object, e As EventArgs) Handles Menu_UWert_Loeschen.Click

        Try

            For i1 As Integer = 0 To ListView_UWert.Items.Count - 1
                If ListView_UWert.Items(i1).Selected = True Then
                    For i2 As Integer = 1 To 20
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2)
                            If .GUID = ListView_UWert.Items(i1).Tag Then
                                ' Blanking the GUID marks the slot as free before the following
                                ' slots are moved onto it.
                                .GUID = ""

                                Positionsnummer_UWert_Aufruecken(i2, 20)

                                ListView_fuellen()
                                LV_SelectFocus(ListView_UWert, i1, True)
                                ' This Exit For only ends the slot search; the outer Exit For
                                ' after it ends the row loop, so any further selected rows are
                                ' ignored.
                                Exit For
                            End If
                        End With
                    Next

                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the gap left by a deletion. For each i from von to bis − 1, slot i + 1 is assigned to
    ''' slot i and then the GUID of slot i + 1 is blanked. When slot 3 of 20 is deleted, slots 4 to
    ''' 20 move to 3 to 19 and slot 20 ends blank. When von equals bis, as for the last slot, the
    ''' loop does not run.
    ''' </summary>
    Private Sub Positionsnummer_UWert_Aufruecken(von As Single, bis As Single)

        Try

            For i As Integer = von To bis - 1
                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i + 1)
                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i + 1).GUID = ""
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the first selected row up by one by swapping its slot with the preceding one. The row
    ''' loop starts at index 1 because the top row cannot move up.
    ''' </summary>
    Private Sub Menu_UWert_Hochschieben_Click(sender As Object, e As EventArgs) Handles Menu_UWert_Hochschieben.Click

        Try

            For i As Integer = 1 To ListView_UWert.Items.Count - 1
                If ListView_UWert.Items(i).Selected = True Then

                    For i2 As Integer = 1 To 20

                        With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2)
                            If .GUID = ListView_UWert.Items(i).Tag Then

                                ' Slot 0 holds the entry during the three-step swap, which is why
                                ' the fill routines start reading at slot 1.
                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2 - 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2 - 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(0)

                                ListView_fuellen()
                                ' The entry now sits in slot i2 − 1, which is list index i2 − 2
                                ' when used slots are packed from slot 1. For example, the row at
                                ' index 2 in slot 3 moves to slot 2 and is selected at index 1.
                                LV_SelectFocus(ListView_UWert, i2 - 2, True)
                                Exit For

                            End If
                        End With
                    Next
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the first selected row down by one. The row loop stops at Count − 2 because the last
    ''' row cannot move down, and the swap with slot i2 + 1 again goes through slot 0.
    ''' </summary>
    Private Sub Menu_UWert_Runterschieben_Click(sender As Object, e As EventArgs) Handles Menu_UWert_Runterschieben.Click

        Try

            For i As Integer = 0 To ListView_UWert.Items.Count - 2
                If ListView_UWert.Items(i).Selected = True Then

                    For i2 As Integer = 1 To 20

                        With VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2)
                            If .GUID = ListView_UWert.Items(i).Tag Then

                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2 + 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2 + 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(i2) = VB_Waermebruecke(Form_Guid_Nr).InputDataUValueList(0)

                                ListView_fuellen()
                                ' The moved entry is now in slot i2 + 1, which is list index i2
                                ' when slots are packed from slot 1. For example, the row at index
                                ' 0 in slot 1 moves to slot 2 and is selected at index 1.
                                LV_SelectFocus(ListView_UWert, i2, True)
                                Exit For

                            End If
                        End With
                    Next
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a material entry in the same way as a U-value, claiming the first empty slot among
    ''' InputDataAreaList slots 1 to 100 and giving it a GUID before the dialog opens.
    ''' </summary>
    Private Sub Menu_Material_Neu_Click(sender As Object, e As EventArgs) Handles Menu_Material_Neu.Click

        Try

            For i = 1 To 100
                With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i)
                    If .GUID = "" Then

                        .GUID = Guid.NewGuid.ToString

                        Dim FENSTER As New Form_Waermebruecke_Material_Detail(Form_Guid, .GUID)

                        FENSTER.ShowDialog()
                        FENSTER.Dispose()

                        ListView_fuellen()

                        Exit For

                    End If
                End With
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the material dialog for every selected row, one after another, and rebuilds the lists
    ''' afterwards.
    ''' </summary>
    Private Sub Menu_Material_Bearbeiten_Click(sender As Object, e As EventArgs) Handles Menu_Material_Bearbeiten.Click

        Try

            For i = 0 To ListView_Material.Items.Count - 1
                If ListView_Material.Items(i).Selected = True Then

                    Dim FENSTER As New Form_Waermebruecke_Material_Detail(Form_Guid, ListView_Material.Items(i).Tag)

                    FENSTER.ShowDialog()
                    FENSTER.Dispose()

                End If
            Next

            ListView_fuellen()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the first selected material row the same way as for U-values. The later slots are
    ''' shifted up to slot 100, and list index i1 is passed to LV_SelectFocus.
    ''' </summary>
    Private Sub Menu_Material_Loeschen_Click(sender As Object, e As EventArgs) Handles Menu_Material_Loeschen.Click

        Try

            For i1 As Integer = 0 To ListView_Material.Items.Count - 1
                If ListView_Material.Items(i1).Selected = True Then
                    For i2 As Integer = 1 To 100
                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2)
                            If .GUID = ListView_Material.Items(i1).Tag Then
                                .GUID = ""

                                Positionsnummer_Material_Aufruecken(i2, 100)

                                ListView_fuellen()
                                LV_SelectFocus(ListView_Material, i1, True)
                                Exit For
                            End If
                        End With
                    Next

                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same slot shift to InputDataAreaList. Any exception here is discarded without a
    ''' message, whereas the U-value version shows one.
    ''' </summary>
    Private Sub Positionsnummer_Material_Aufruecken(von As Single, bis As Single)

        Try

            For i As Integer = von To bis - 1
                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i + 1)
                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i + 1).GUID = ""
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Moves the first selected material row up by swapping slots i2 and i2 − 1 through slot 0,
    ''' then passes list index i2 − 2 to LV_SelectFocus.
    ''' </summary>
    Private Sub Menu_Material_Hochschieben_Click(sender As Object, e As EventArgs) Handles Menu_Material_Hochschieben.Click

        Try

            For i As Integer = 1 To ListView_Material.Items.Count - 1
                If ListView_Material.Items(i).Selected = True Then

                    For i2 As Integer = 1 To 100

                        With VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2)
                            If .GUID = ListView_Material.Items(i).Tag Then

                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(0) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2 - 1)
                                VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(i2 - 1) = VB_Waermebruecke(Form_Guid_Nr).InputDataAreaList(0)

                                ListView_fuellen()
                                LV_SelectFocus(ListView_Material, i2 - 2, True)
                                Exit For

                            End If
                        End With
                    Next
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


End Class
End Namespace
