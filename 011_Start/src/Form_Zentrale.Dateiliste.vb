' Handles the main form's close prompt, clears the temp folder, keeps a ten-slot recent-files list
' and shows it in the toolbar, and sets the ribbon's captions in the active language. The recent
' list lives in the keys File_1 to File_10 of section "Datei" in the INI file at
' VB_Version.Datendatei. Dateiliste_ini rewrites those keys with the current file first and then
' calls Dateiliste_eintragen. Dateiliste_eintragen reads the same keys back and shows, captions or
' hides the matching Eintrag_Geladene_Dateien tools. All visible text comes from MySprache applied
' to keys stored in My.Settings, and captions only change when Sprache_Laden runs.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTabbedMdi

Namespace Start
Partial Public Class Form_Zentrale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The base OnClosing runs first, so Closing event handlers see e before the prompt. The prompt
    ''' appears only while Sofortbeenden is 0. With any other value the form closes without asking
    ''' and without clearing the temp folder.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        MyBase.OnClosing(e)
        If Me.Sofortbeenden = 0 Then
            ' MsgBox returns a MsgBoxResult, kept here as a Single and compared with its numeric
            ' values: Cancel = 2, Yes = 6, No = 7. Any other value matches no case and lets the
            ' close go ahead.
            Dim iAntwort As Single = MsgBox(MySprache(My.Settings.Meldung_Daten_Speichern), MsgBoxStyle.YesNoCancel, MySprache(My.Settings.Beschriftung_Achtung))
            Select Case iAntwort
                Case 2 'Abbrechen
                    e.Cancel = True
                    Exit Sub
                Case 6 'Ja
                    ' Yes also cancels the close, so the form is still open when
                    ' Aktion_Menu_Daten_Speichern_unter returns. The temp folder is not cleared on
                    ' this path.
                    e.Cancel = True
                    Aktion_Menu_Daten_Speichern_unter()
                ' No is the only answer that deletes the temp files. Because e.Cancel is left
                ' untouched, the form then closes without saving.
                Case 7 'Nein
                    Alle_Dateien_Temp_Loeschen()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Deletes every file directly inside VB_Version.TempPfad except one named exactly "Thumbs.db".
    ''' GetFiles is called without a search option, so subfolders and their files are left alone.
    ''' </summary>
    Sub Alle_Dateien_Temp_Loeschen()

        'Löschen aller *.*-Einträge
        On Error Resume Next
        ' Under On Error Resume Next, a file that cannot be deleted is skipped and the loop goes
        ' on with the next one. No error reaches the caller.
        Dim sDateiPfad As String
        Dim datenOrdner As New System.IO.DirectoryInfo(VB_Version.TempPfad)
        Dim dateiListe As System.IO.FileInfo() = datenOrdner.GetFiles
        For i As Integer = 0 To dateiListe.Length - 1
            sDateiPfad = dateiListe(i).Name
            ' The check uses Name, the bare file name, while Kill gets FullName so that the delete
            ' hits the file inside TempPfad.
            If sDateiPfad <> "Thumbs.db" Then Kill(dateiListe(i).FullName)
        Next

    End Sub

    ''' <summary>
    ''' Moves VB_Version.Dateiname to the top of the recent list without repeating it, then
    ''' refreshes the toolbar entries. Because errors are swallowed, a failed read or write can
    ''' leave the list half rewritten, and the refresh still runs.
    ''' </summary>
    Private Sub Dateiliste_ini()

        On Error Resume Next

        Dim sBuffer As Single
        Dim ini As New Modul_INI(VB_Version.Datendatei)
        ' Index 0 is unused, so slots 1 to 10 line up with keys File_1 to File_10. "File_" &
        ' sBuffer gives "File_1" and so on, because a whole-number Single converts to text without
        ' decimals.
        Dim dateiliste(10) As String

        For sBuffer = 1 To 10
            dateiliste(sBuffer) = ini.ReadString("Datei", "File_" & sBuffer, "")
        Next

        ' The new name takes slot 1 before the old entries are shifted down. The old values were
        ' already read into dateiliste, so overwriting File_1 loses nothing.
        ini.Write("Datei", "File_" & 1, VB_Version.Dateiname)

        Dim iZaehl2 As Single = 2
        ' Only old entries 1 to 9 are carried over, and any equal to the current name are skipped.
        ' Example: old list A, B, C with current B gives File_1 = B, File_2 = A, File_3 = C. The
        ' empty old entries 4 to 9 are then written as empty to File_4 to File_9. If the current
        ' name was not among the first nine, the counter reaches 10 and old entry 9 lands in
        ' File_10. If it was found, the last write is File_9 and File_10 keeps its earlier
        ' content.
        For iZaehl1 As Single = 1 To 9
            If dateiliste(iZaehl1) <> VB_Version.Dateiname Then
                ini.Write("Datei", "File_" & iZaehl2, dateiliste(iZaehl1))
                iZaehl2 += 1
            End If
        Next

        Dateiliste_eintragen()

    End Sub

    ''' <summary>
    ''' Each of the ten blocks reads one key and either shows the matching tool with the stored path
    ''' as its caption or hides it. A missing tool key throws, which jumps to Catch and leaves the
    ''' remaining entries in their previous state.
    ''' </summary>
    Private Sub Dateiliste_eintragen()

        Try

            Dim ini As New Modul_INI(VB_Version.Datendatei)
            Dim dateiliste(10) As String

            ' ReadString falls back to "" for a missing key, so an absent entry hides its tool
            ' just as an empty one does.
            dateiliste(1) = ini.ReadString("Datei", "File_1", "")

            If dateiliste(1) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_1").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_1").SharedProps.Caption = dateiliste(1)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_1").SharedProps.Visible = False
            End If

            dateiliste(2) = ini.ReadString("Datei", "File_2", "")

            If dateiliste(2) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_2").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_2").SharedProps.Caption = dateiliste(2)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_2").SharedProps.Visible = False
            End If

            dateiliste(3) = ini.ReadString("Datei", "File_3", "")

            If dateiliste(3) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_3").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_3").SharedProps.Caption = dateiliste(3)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_3").SharedProps.Visible = False
            End If

            dateiliste(4) = ini.ReadString("Datei", "File_4", "")

            If dateiliste(4) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_4").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_4").SharedProps.Caption = dateiliste(4)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_4").SharedProps.Visible = False
            End If

            dateiliste(5) = ini.ReadString("Datei", "File_5", "")

            If dateiliste(5) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_5").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_5").SharedProps.Caption = dateiliste(5)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_5").SharedProps.Visible = False
            End If

            dateiliste(6) = ini.ReadString("Datei", "File_6", "")

            If dateiliste(6) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_6").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_6").SharedProps.Caption = dateiliste(6)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_6").SharedProps.Visible = False
            End If

            dateiliste(7) = ini.ReadString("Datei", "File_7", "")

            If dateiliste(7) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_7").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_7").SharedProps.Caption = dateiliste(7)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_7").SharedProps.Visible = False
            End If

            dateiliste(8) = ini.ReadString("Datei", "File_8", "")

            If dateiliste(8) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_8").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_8").SharedProps.Caption = dateiliste(8)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_8").SharedProps.Visible = False
            End If

            dateiliste(9) = ini.ReadString("Datei", "File_9", "")

            If dateiliste(9) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_9").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_9").SharedProps.Caption = dateiliste(9)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_9").SharedProps.Visible = False
            End If

            dateiliste(10) = ini.ReadString("Datei", "File_10", "")

            If dateiliste(10) <> "" Then
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_10").SharedProps.Visible = True
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_10").SharedProps.Caption = dateiliste(10)
            Else
                UltraToolbarsManager1.Tools("Eintrag_Geladene_Dateien_10").SharedProps.Visible = False
            End If

        Catch ex As Exception
            ' In a VB Catch block, Err is filled from the caught exception. That is why Err.Number
            ' and Err.Description describe ex here, shown together with its stack trace.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine &
                   MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine & Err.Description & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try

    End Sub

    ''' <summary>
    ''' Sets every ribbon tab, group and tool caption from MySprache. It also sets tool visibility
    ''' from VB_Version.HerstellerNummer and disables the menu entry of the active language.
    ''' </summary>
    Private Sub Sprache_Laden()

        With UltraToolbarsManager1

            .Ribbon.Tabs("Tab_Allgemeines").Caption = MySprache(My.Settings.Beschriftung_Allgemeines)
            .Ribbon.Tabs("Tab_Hilfe").Caption = MySprache(My.Settings.Beschriftung_Hilfe)

            .Ribbon.Tabs("Tab_Allgemeines").Groups("Group_Allgemeines").Caption = MySprache(My.Settings.Beschriftung_Allgemeines)
            .Ribbon.Tabs("Tab_Allgemeines").Groups("Group_Bauelemente").Caption = MySprache(My.Settings.Beschriftung_Bauelemente)

            .Ribbon.Tabs("Tab_Hilfe").Groups("Group_Handbuch").Caption = MySprache(My.Settings.Beschriftung_Handbuch)
            .Ribbon.Tabs("Tab_Hilfe").Groups("Group_Software").Caption = MySprache(My.Settings.Beschriftung_Software)

            ' For HerstellerNummer 16 the whole language group is hidden. The Menue_Sprache tool
            ' still gets its caption further down.
            Select Case VB_Version.HerstellerNummer

                Case 16

                    .Ribbon.Tabs("Tab_Hilfe").Groups("Group_Sprache").Visible = False

                Case Else

                    .Ribbon.Tabs("Tab_Hilfe").Groups("Group_Sprache").Caption = MySprache(My.Settings.Beschriftung_Sprache)

            End Select

            .Tools("Menue_Neu").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Neu)
            .Tools("Menue_Daten_Laden").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Daten_Laden)
            .Tools("Menue_Daten_Speichern").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Daten_Speichern)
            .Tools("Menue_Daten_Speichern_unter").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Daten_Speichern_unter)
            .Tools("Menue_Drucken").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Drucken)
            .Tools("Menue_Beenden").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Beenden)

            .Tools("Menue_Firmendaten").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Firmendaten)
            .Tools("Menue_Randbedingungen").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Randbedingungen)
            .Tools("Menue_Projektdaten").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Projektdaten)
            .Tools("Menue_Vorbemerkung").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Vorbemerkung)
            .Tools("Menue_Berechnungen").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Berechnungen)
            .Tools("Menue_Bericht").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Bericht)
            .Tools("Menue_Bauelemente_Uebersicht").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Uebersicht_WB)

            .Tools("Menue_Handbuch").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Handbuch)
            .Tools("Menue_Software").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Software)
            .Tools("Menue_Lizenzdatei_einlesen").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Lizenzdatei_einlesen)
            .Tools("Menue_MDI_schliessen").SharedProps.Caption = MySprache(My.Settings.Beschriftung_MDI_schliessen)
            .Tools("Menue_Versionsinfo").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Versionsinfo)
            .Tools("Menue_Info_Software").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Info)
            .Tools("Menue_Sprache").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Sprache)
            .Tools("Menue_Deutsch").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Deutsch)
            .Tools("Menue_Englisch").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Englisch)
            .Tools("Menue_Polnisch").SharedProps.Caption = MySprache(My.Settings.Beschriftung_Polnisch)

            ' Menue_Polnisch and Menue_Datensatztool are hidden in every case. Menue_Polnisch
            ' still gets a caption and an Enabled state below.
            .Tools("Menue_Polnisch").SharedProps.Visible = False
            .Tools("Menue_Datensatztool").SharedProps.Visible = False

            ' The licence-file tool is visible only for HerstellerNummer 17, 18 or 19.
            Select Case VB_Version.HerstellerNummer

                Case 17, 18, 19

                    .Tools("Menue_Lizenzdatei_einlesen").SharedProps.Visible = True

                Case Else

                    .Tools("Menue_Lizenzdatei_einlesen").SharedProps.Visible = False

            End Select

            ' Disables the tool for the active language so it cannot be picked again, and enables
            ' the others. A Sprache value matching none of the three cases leaves all Enabled
            ' flags as they were.
            Select Case My.Settings.Sprache

                Case Form_Zentrale.Sprachen.Sprache_Deutsch
                    .Tools("Menue_Deutsch").SharedProps.Enabled = False
                    .Tools("Menue_Englisch").SharedProps.Enabled = True
                    .Tools("Menue_Polnisch").SharedProps.Enabled = True

                Case Form_Zentrale.Sprachen.Sprache_Englisch
                    .Tools("Menue_Deutsch").SharedProps.Enabled = True
                    .Tools("Menue_Englisch").SharedProps.Enabled = False
                    .Tools("Menue_Polnisch").SharedProps.Enabled = True

                Case Form_Zentrale.Sprachen.Sprache_Polnisch
                    .Tools("Menue_Deutsch").SharedProps.Enabled = True
                    .Tools("Menue_Englisch").SharedProps.Enabled = True
                    .Tools("Menue_Polnisch").SharedProps.Enabled = False

            End Select

        End With

    End Sub

End Class
End Namespace
