' Edits company contact details, working directories, two image-quality slider values and the
' decimal separator, all held in the shared VB_Allgemein.Firmendaten and VB_Version state. The
' constructor styles the form, sets translated captions and fills the separator list with two
' tagged entries; the Load handler then copies the shared values into the controls. OK checks five
' required fields, writes the controls back into the shared state and then saves everything to the
' INI file named by VB_Version.Datendatei. Cancel closes the form and changes nothing.
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace Start
Public Class Form_Allgemeines_Firmendaten

    Public Sub New()
        InitializeComponent()

        ' All styling depends on VB_Version.Optik, so the form's look follows whatever that value
        ' holds when the form is created.
        Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
        Call TabStyle(VB_Version.Optik, Me.TabControl)
        Call GroupBoxStyle(VB_Version.Optik, Me.Group_Firmendaten)
        Call GroupBoxStyle(VB_Version.Optik, Me.Group_Arbeitsverzeichnisse)
        Call GroupBoxStyle(VB_Version.Optik, Me.Group_Bildqualitaet)

        Me.Text = MySprache(My.Settings.Beschriftung_Firmendaten)

        ' These key strings must match the tab keys defined on the TabControl.
        Me.TabControl.Tabs.Item("Firmendaten").Text = MySprache(My.Settings.Beschriftung_Firmendaten)
        Me.TabControl.Tabs.Item("Arbeitsverzeichnisse").Text = MySprache(My.Settings.Beschriftung_Arbeitsverzeichnisse)
        Me.TabControl.Tabs.Item("Bildqualitaet").Text = MySprache(My.Settings.Beschriftung_Bildqualitaet)

        Me.Group_Firmendaten.Text = MySprache(My.Settings.Beschriftung_Firmendaten)
        Me.Group_Arbeitsverzeichnisse.Text = MySprache(My.Settings.Beschriftung_Arbeitsverzeichnisse)
        Me.Group_Bildqualitaet.Text = MySprache(My.Settings.Beschriftung_Bildqualitaet)

        Me.Label_F_Name_1.Text = MySprache(My.Settings.Beschriftung_Firma_Buero)
        Me.Label_F_Name_2.Text = MySprache(My.Settings.Beschriftung_Aussteller)
        Me.Label_F_Strasse.Text = MySprache(My.Settings.Beschriftung_Strasse)
        Me.Label_F_PLZ.Text = MySprache(My.Settings.Beschriftung_PLZ)
        Me.Label_F_Ort.Text = MySprache(My.Settings.Beschriftung_Ort)
        Me.Label_F_Telefon.Text = MySprache(My.Settings.Beschriftung_Telefon)
        Me.Label_F_Fax.Text = MySprache(My.Settings.Beschriftung_Fax)
        Me.Label_F_EMail.Text = MySprache(My.Settings.Beschriftung_EMail)
        Me.Label_dena.Text = MySprache(My.Settings.Beschriftung_dena)
        Me.Label_Bafa.Text = MySprache(My.Settings.Beschriftung_Bafa)
        Me.Label_Buerozeile.Text = MySprache(My.Settings.Beschriftung_Buerozeile)

        Me.Label_Projekt.Text = MySprache(My.Settings.Beschriftung_Projekt)
        Me.Label_Laden_1.Text = MySprache(My.Settings.Beschriftung_Laden)
        Me.Label_Speichern_1.Text = MySprache(My.Settings.Beschriftung_Speichern)
        Me.Label_Temp.Text = MySprache(My.Settings.Beschriftung_Temp_Datei)

        Me.Label_Bildqualitaet_Import.Text = MySprache(My.Settings.Beschriftung_Bildqualitaet_Import)
        Me.Label_Bildqualitaet_Druck.Text = MySprache(My.Settings.Beschriftung_Bildqualitaet_Druck)
        Me.Label_Dezimaltrennzeichen.Text = MySprache(My.Settings.Beschriftung_Decimaltrennzeichen)

        ' Each Add is followed by SetItemData for the index just added, so comma is item 0 with
        ' tag 0 and point is item 1 with tag 1. Load and OK match by tag, not by position, so the
        ' tag is what ends up in Decimaltrennzeichen and in the INI file.
        Me.Auswahl_Dezimaltrennzeichen.Items.Add(MySprache(My.Settings.Beschriftung_Komma) & " ( , )")
        SetItemData(Me.Auswahl_Dezimaltrennzeichen, 0, 0)
        Me.Auswahl_Dezimaltrennzeichen.Items.Add(MySprache(My.Settings.Beschriftung_Punkt) & " ( . )")
        SetItemData(Me.Auswahl_Dezimaltrennzeichen, 1, 1)

        Me.Button_Abbrechen.Text = MySprache(My.Settings.Beschriftung_Abbrechen)
        Me.Button_OK.Text = MySprache(My.Settings.Beschriftung_OK)
    End Sub

    Private Sub Form_Allgemeines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim i As Integer

            Me.Text_Name_1.Text = VB_Allgemein.Firmendaten.Name_1
            Me.Text_Name_2.Text = VB_Allgemein.Firmendaten.Name_2
            Me.Text_Strasse.Text = VB_Allgemein.Firmendaten.Strasse
            Me.Text_PLZ.Text = VB_Allgemein.Firmendaten.PLZ
            Me.Text_Ort.Text = VB_Allgemein.Firmendaten.Ort
            Me.Text_Telefon.Text = VB_Allgemein.Firmendaten.Telefon
            Me.Text_Fax.Text = VB_Allgemein.Firmendaten.Fax
            Me.Text_EMail.Text = VB_Allgemein.Firmendaten.Email
            Me.Text_Buerozeile.Text = VB_Allgemein.Firmendaten.Buerozeile
            Me.Text_dena.Text = VB_Allgemein.Firmendaten.dena
            Me.Text_Bafa.Text = VB_Allgemein.Firmendaten.Bafa

            Me.Text_Projekt_Laden.Text = VB_Version.Verzeichnisse.Projekt_Laden
            Me.Text_Projekt_Speichern.Text = VB_Version.Verzeichnisse.Projekt_Speichern
            Me.Text_Temp_Datei.Text = VB_Version.TempPfad
            ' If any assignment here throws, the Catch shows the message and the controls after it
            ' stay unfilled. For example, a failure on this line leaves the print slider and the
            ' separator unset.
            Me.Track_Scale_Import.Value = CInt(VB_Version.Scale_Import)
            Me.Track_Scale_Print.Value = CInt(VB_Version.Scale_Print)
            ' There is no Exit For, so if several items share a tag the last match wins. If none
            ' matches, nothing is selected. Example: a stored Decimaltrennzeichen of 1 selects
            ' index 1, the point entry.
            For i = 0 To Me.Auswahl_Dezimaltrennzeichen.Items.Count - 1
                If GetItemData(Me.Auswahl_Dezimaltrennzeichen, i) = VB_Version.Decimaltrennzeichen Then
                    Me.Auswahl_Dezimaltrennzeichen.SelectedIndex = i
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
        ' Edits are discarded, because the shared state is only written in the OK handler.
        Me.Close()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Try
            Dim INI As Modul_INI
            ' Only an exactly empty string counts as missing, so a field holding spaces passes.
            ' Telefon, Fax, EMail, Buerozeile, dena and Bafa may be left empty.
            If (Me.Text_Name_1.Text = "" Or Me.Text_Name_2.Text = "" Or Me.Text_Strasse.Text = "" Or Me.Text_PLZ.Text = "" Or Me.Text_Ort.Text = "") Then
                MsgBox(MySprache(My.Settings.Meldung_Eingangen_nicht_vollstaendig), vbInformation, MySprache(My.Settings.Beschriftung_Achtung))
                ' All five required boxes are tinted, not just the empty ones.
                Me.Text_Name_1.BackColor = Color.LightPink
                Me.Text_Name_2.BackColor = Color.LightPink
                Me.Text_Strasse.BackColor = Color.LightPink
                Me.Text_PLZ.BackColor = Color.LightPink
                Me.Text_Ort.BackColor = Color.LightPink
                ' Returning here skips Me.Close, so the dialog stays open for correction.
                Return
            Else
                ' The shared state is updated before any INI write. If a write later throws,
                ' memory already holds the new values, the file may be only partly written, and
                ' the form stays open because Close is skipped.
                VB_Allgemein.Firmendaten.Name_1 = Me.Text_Name_1.Text
                VB_Allgemein.Firmendaten.Name_2 = Me.Text_Name_2.Text
                VB_Allgemein.Firmendaten.Strasse = Me.Text_Strasse.Text
                VB_Allgemein.Firmendaten.PLZ = Me.Text_PLZ.Text
                VB_Allgemein.Firmendaten.Ort = Me.Text_Ort.Text
                VB_Allgemein.Firmendaten.Telefon = Me.Text_Telefon.Text
                VB_Allgemein.Firmendaten.Fax = Me.Text_Fax.Text
                VB_Allgemein.Firmendaten.Email = Me.Text_EMail.Text
                VB_Allgemein.Firmendaten.Buerozeile = Me.Text_Buerozeile.Text
                VB_Allgemein.Firmendaten.dena = Me.Text_dena.Text
                VB_Allgemein.Firmendaten.Bafa = Me.Text_Bafa.Text

                VB_Version.Verzeichnisse.Projekt_Laden = Me.Text_Projekt_Laden.Text
                VB_Version.Verzeichnisse.Projekt_Speichern = Me.Text_Projekt_Speichern.Text
                VB_Version.TempPfad = Me.Text_Temp_Datei.Text
                VB_Version.Scale_Import = Me.Track_Scale_Import.Value
                VB_Version.Scale_Print = Me.Track_Scale_Print.Value

                ' With no selection (-1), the previous Decimaltrennzeichen is kept and written out
                ' unchanged.
                If Me.Auswahl_Dezimaltrennzeichen.SelectedIndex >= 0 Then VB_Version.Decimaltrennzeichen = GetItemData(Me.Auswahl_Dezimaltrennzeichen, Me.Auswahl_Dezimaltrennzeichen.SelectedIndex)

                ' A new Modul_INI is created on every OK for the path in VB_Version.Datendatei.
                INI = New Modul_INI(VB_Version.Datendatei)
                INI.Write("Firmendaten", "Name_1", VB_Allgemein.Firmendaten.Name_1)
                INI.Write("Firmendaten", "Name_2", VB_Allgemein.Firmendaten.Name_2)
                INI.Write("Firmendaten", "Strasse", VB_Allgemein.Firmendaten.Strasse)
                INI.Write("Firmendaten", "PLZ", VB_Allgemein.Firmendaten.PLZ)
                INI.Write("Firmendaten", "Ort", VB_Allgemein.Firmendaten.Ort)
                INI.Write("Firmendaten", "Telefon", VB_Allgemein.Firmendaten.Telefon)
                INI.Write("Firmendaten", "Fax", VB_Allgemein.Firmendaten.Fax)
                INI.Write("Firmendaten", "Email", VB_Allgemein.Firmendaten.Email)
                INI.Write("Firmendaten", "Buerozeile", VB_Allgemein.Firmendaten.Buerozeile)
                INI.Write("Firmendaten", "dena", VB_Allgemein.Firmendaten.dena)
                INI.Write("Firmendaten", "Bafa", VB_Allgemein.Firmendaten.Bafa)

                INI.Write("Verzeichnisse", "Projekt_Laden", VB_Version.Verzeichnisse.Projekt_Laden)
                INI.Write("Verzeichnisse", "Projekt_Speichern", VB_Version.Verzeichnisse.Projekt_Speichern)
                ' TempPfad is stored under the key Projekt_Temp. Any reader of this file must use
                ' these exact section and key strings, including Scale-Import and Scale-Print with
                ' hyphens.
                INI.Write("Verzeichnisse", "Projekt_Temp", VB_Version.TempPfad)
                INI.Write("Daten", "Scale-Import", VB_Version.Scale_Import.ToString())
                INI.Write("Daten", "Scale-Print", VB_Version.Scale_Print.ToString())
                INI.Write("Daten", "Decimaltrennzeichen", VB_Version.Decimaltrennzeichen.ToString())

            End If

            ' Close is reached only after successful validation and writing; an exception leaves
            ' the form open.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only these eight text boxes select their text on entry. Buerozeile, dena, Bafa and the
    ''' directory boxes are not wired to this handler.
    ''' </summary>
    Private Sub Text_Enter(sender As Object, e As EventArgs) Handles Text_Name_1.Enter, Text_Name_2.Enter, Text_Strasse.Enter, Text_PLZ.Enter, Text_Ort.Enter, Text_Telefon.Enter, Text_Fax.Enter, Text_EMail.Enter
        Try
            Text_Markieren(sender)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' sender is untyped, so the calls on it are late bound and resolved at run time. Any object
    ''' with a Select(start, length) method and a Text property works.
    ''' </summary>
    Private Sub Text_Markieren(sender)
        Try
            With sender
                ' Selecting from 0 for the full length marks the whole text, so typing replaces
                ' the old value. If sender lacks these members, the resulting exception is caught
                ' and shown as a message.
                .Select(0, .Text.Length)
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
