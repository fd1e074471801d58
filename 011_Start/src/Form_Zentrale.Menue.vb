' Handles the main window's menu: a toolbar click handler maps each tool key to an action that
' starts a new project, loads or saves one, opens a child window inside this form, or switches the
' language. A project is stored as a data file plus a companion file named by appending ".zip",
' which holds the images. Loading only goes ahead when both files exist, and it runs in this
' order: reset variables, read data, read images, run the check. Dateinamen_setzen and
' Dateinamen_zuruecksetzen keep three things in step: the window title, VB_Version.Dateiname and
' whether the Save tool is enabled. Most methods catch their own exceptions and show a localized
' message with the error number, description and stack trace.
Namespace Start
Partial Public Class Form_Zentrale
    Inherits System.Windows.Forms.Form

#Region "Öffnen von Unterfenstern"
    ''' <summary>
    ''' Runs the action that matches e.Tool.Key, and a key that no case lists does nothing. Several
    ''' actions have no Try of their own (Beenden, Randbedingungen, Berechnungen, Bericht), so their
    ''' exceptions reach this Catch.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(sender As Object, e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            Select Case e.Tool.Key
                Case "Menue_Neu"
                    Aktion_Menu_Neu()
                Case "Menue_Daten_Laden"
                    Aktion_Menu_Daten_Laden()
                Case "Menue_Daten_Speichern"
                    Aktion_Menu_Daten_Speichern()
                Case "Menue_Daten_Speichern_unter"
                    Aktion_Menu_Daten_Speichern_unter()
                Case "Menue_Firmendaten"
                    Aktion_Menu_Firmendaten()
                Case "Menue_Drucken"
                    Aktion_Menu_Drucken()
                Case "Menue_Beenden"
                    Aktion_Menu_Beenden()
                ' The ten recent-file slots carry the file path as their caption, and that caption
                ' is passed on as the file to open.
                Case "Eintrag_Geladene_Dateien_1", "Eintrag_Geladene_Dateien_2", "Eintrag_Geladene_Dateien_3", "Eintrag_Geladene_Dateien_4", "Eintrag_Geladene_Dateien_5", "Eintrag_Geladene_Dateien_6", "Eintrag_Geladene_Dateien_7", "Eintrag_Geladene_Dateien_8", "Eintrag_Geladene_Dateien_9", "Eintrag_Geladene_Dateien_10"
                    Eintrag_Geladene_Dateien(Me.UltraToolbarsManager1.Tools(e.Tool.Key).SharedProps.Caption)
                Case "Menue_Randbedingungen"
                    Aktion_Menu_Randbedingungen()
                Case "Menue_Berechnungen"
                    Aktion_Menu_Berechnungen()
                Case "Menue_Bericht"
                    Aktion_Menu_Bericht()
                Case "Menue_Projektdaten"
                    Aktion_Menu_Projektdaten()
                Case "Menue_Vorbemerkung"
                    Aktion_Menu_Vorbemerkung()
                Case "Menue_Bauelemente_Uebersicht"
                    Aktion_Menu_Bauelemente_Uebersicht()
                Case "Menue_Bauelemente_einlesen"
                    Aktion_Menu_Bauelemente_einlesen()
                Case "Menue_Lizenzdatei_einlesen"
                    ' The license-file action runs only when HerstellerNummer is 17, 18 or 19. For
                    ' any other value the click is silently ignored.
                    Select Case VB_Version.HerstellerNummer
                        Case 17 To 19
                            Aktion_Menu_Lizenzdatei_einlesen()
                        Case Else
                    End Select
                Case "Menue_Testlizenz"
                    ' Unlike the other windows, which are shown as MDI children, this one is modal
                    ' and blocks until it is closed.
                    Form_Allgemeines_Testlizenz.ShowDialog()
                Case "Menue_Handbuch"
                    Aktion_Menu_Handbuch()
                Case "Menue_MDI_schliessen"
                    Alle_MDI_Formulare_Zentrale_Schliessen()
                Case "Menue_Versionsinfo"
                    Aktion_Menu_Versionsinfo()
                Case "Menue_Info_Software"
                    Aktion_Menu_Info()
                Case "Menue_Deutsch"
                    ' The languages are passed as numbers: 1 for German, 2 for English and 3 for
                    ' Polish.
                    Aktion_Sprache(1)
                Case "Menue_Englisch"
                    Aktion_Sprache(2)
                Case "Menue_Polnisch"
                    Aktion_Sprache(3)
            End Select
        Catch ex As Exception
            ' In VB the Err object is filled from the caught exception, so Err.Number and
            ' Err.Description describe ex.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

#End Region

#Region "Datei Neu"
    Private Sub Aktion_Menu_Neu()
        Try
            ' MsgBox returns a MsgBoxResult, which is stored in a Single and compared numerically
            ' with vbYes. Everything is cleared only on Yes, with the child windows closed before
            ' the variables and file name are reset.
            Dim Result As Single = MsgBox(MySprache(My.Settings.Meldung_alle_Eingaben_loeschen), vbYesNo, MySprache(My.Settings.Beschriftung_Achtung))
            If Result = vbYes Then
                Alle_MDI_Formulare_Zentrale_Schliessen()
                Variablen_Zuruecksetzen()
                Dateinamen_zuruecksetzen()
            Else
            End If
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub
#End Region

#Region "Schnittstelle zu Daten"
    ''' <summary>
    ''' Any file with the project extension can be picked, but loading continues only if its ".zip"
    ''' companion exists. After a load the title and file name are set, child windows are closed and
    ''' the overview windows are reopened and refilled.
    ''' </summary>
    Private Sub Aktion_Menu_Daten_Laden()
        Try
            Dim Datei_Oeffnen_Dialog = New OpenFileDialog()

            Datei_Oeffnen_Dialog.CheckFileExists = True
            Datei_Oeffnen_Dialog.CheckPathExists = True
            Datei_Oeffnen_Dialog.DereferenceLinks = True
            Datei_Oeffnen_Dialog.Multiselect = False
            Datei_Oeffnen_Dialog.RestoreDirectory = True
            Datei_Oeffnen_Dialog.ShowHelp = False
            Datei_Oeffnen_Dialog.ShowReadOnly = False
            Datei_Oeffnen_Dialog.ReadOnlyChecked = False
            Datei_Oeffnen_Dialog.ValidateNames = True

            Datei_Oeffnen_Dialog.DefaultExt = VB_Version.Dateiendung
            Datei_Oeffnen_Dialog.Filter = MySprache(My.Settings.Beschriftung_Projektdatei) + "|*." + VB_Version.Dateiendung
            Datei_Oeffnen_Dialog.Title = MySprache(My.Settings.Meldung_Datei_auswaehlen)

            If Datei_Oeffnen_Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' For example, picking "A.ext" requires "A.ext.zip" in the same folder. If it is
                ' missing, the method exits before anything is reset, so the current project stays
                ' as it was.
                If System.IO.File.Exists(Datei_Oeffnen_Dialog.FileName + ".zip") = True Then
                    ' The variables are cleared before reading so that values from the previous
                    ' project cannot remain alongside the loaded ones.
                    Variablen_Zuruecksetzen()
                    Daten_Laden(Datei_Oeffnen_Dialog.FileName)
                    Bilder_Laden(Datei_Oeffnen_Dialog.FileName + ".zip")
                    ' WB_Pruefen(0) runs only after both the data and the images have been read.
                    Class_Fehlerpruefung.WB_Pruefen(0)
                Else
                    MsgBox(MySprache(My.Settings.Meldung_Datensatz_unvollstaendig), vbCritical, MySprache(My.Settings.Beschriftung_Achtung))
                    Exit Sub
                End If

                ' This is reached only after a complete load, and it enables Save so that Save
                ' writes back to this file.
                Dateinamen_setzen(Datei_Oeffnen_Dialog.FileName)

                Alle_MDI_Formulare_Zentrale_Schliessen()

                Dateiliste_ini()
                Aktion_Menu_Bauelemente_Uebersicht()
                Form_Waermebruecke_Uebersicht.ListView_Waermebruecken_fuellen()


            End If
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    ''' <summary>
    ''' Opens a recent-file entry, checking first that the main file exists and then asking for
    ''' confirmation. Child windows are closed before the ".zip" check, so when the companion is
    ''' missing the windows are gone but the data is untouched. Unlike Aktion_Menu_Daten_Laden, this
    ''' path does not call Dateiliste_ini.
    ''' </summary>
    Private Sub Eintrag_Geladene_Dateien(Eintrag As String)
        Try
            If System.IO.File.Exists(Eintrag) = True Then
                Dim Result As Single = MsgBox(MySprache(My.Settings.Meldung_alle_Eingaben_loeschen), vbYesNo, MySprache(My.Settings.Beschriftung_Achtung))
                If Result = vbNo Then
                Else
                    Alle_MDI_Formulare_Zentrale_Schliessen()
                    If System.IO.File.Exists(Eintrag + ".zip") = True Then
                        Variablen_Zuruecksetzen()
                        Daten_Laden(Eintrag)
                        Bilder_Laden(Eintrag + ".zip")
                        Class_Fehlerpruefung.WB_Pruefen(0)
                    Else
                        MsgBox(MySprache(My.Settings.Meldung_Datensatz_unvollstaendig), vbCritical, MySprache(My.Settings.Beschriftung_Achtung))
                        Exit Sub
                    End If

                    Dateinamen_setzen(Eintrag)
                    Aktion_Menu_Bauelemente_Uebersicht()
                    Form_Waermebruecke_Uebersicht.ListView_Waermebruecken_fuellen()
                End If
            Else
                MessageBox.Show(MySprache(My.Settings.Meldung_Datensatz_nicht_gefunden), My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    ''' <summary>
    ''' Saves without a dialog to the current VB_Version.Dateiname, images first and then data. The
    ''' Save tool is enabled only by Dateinamen_setzen, so this runs only after a load or a Save As.
    ''' </summary>
    Private Sub Aktion_Menu_Daten_Speichern()
        Try
            Bilder_Speichern(VB_Version.Dateiname + ".zip")
            Daten_Speichern(VB_Version.Dateiname)
            Dateiliste_ini()
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    Private Sub Aktion_Menu_Daten_Speichern_unter()
        Try
            ' The dialog proposes Projektname plus the project extension as the file name, and it
            ' asks before overwriting an existing file.
            Dim Datei_Speichern_unter_Dialog = New SaveFileDialog()

            Datei_Speichern_unter_Dialog.AddExtension = True
            Datei_Speichern_unter_Dialog.CheckPathExists = True
            Datei_Speichern_unter_Dialog.CreatePrompt = False
            Datei_Speichern_unter_Dialog.OverwritePrompt = True
            Datei_Speichern_unter_Dialog.ValidateNames = True
            Datei_Speichern_unter_Dialog.ShowHelp = False

            Datei_Speichern_unter_Dialog.DefaultExt = VB_Version.Dateiendung
            Datei_Speichern_unter_Dialog.FileName = (VB_Version.Projektname + "." + VB_Version.Dateiendung).ToString
            Datei_Speichern_unter_Dialog.Filter = MySprache(My.Settings.Beschriftung_Projektdatei) + "|*." + VB_Version.Dateiendung
            Datei_Speichern_unter_Dialog.Title = MySprache(My.Settings.Beschriftung_Datei_speichern)
            Datei_Speichern_unter_Dialog.FilterIndex = 1

            If Datei_Speichern_unter_Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The images go to the chosen path with ".zip" appended, which matches the
                ' companion name the load paths expect.
                Bilder_Speichern(Datei_Speichern_unter_Dialog.FileName + ".zip")
                Daten_Speichern(Datei_Speichern_unter_Dialog.FileName)
                ' The new path becomes the current file, so later Save clicks write there.
                Dateinamen_setzen(Datei_Speichern_unter_Dialog.FileName)
                Dateiliste_ini()
            End If
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    ''' <summary>
    ''' Makes a path the current project file. For example, with program name "P" and path
    ''' "C:\x.ext" the title becomes "P [C:\x.ext]".
    ''' </summary>
    Private Sub Dateinamen_setzen(Dateinamen As String)
        Try
            Me.Text = VB_Version.Programmname + " [" + Dateinamen + "]"
            VB_Version.Dateiname = Dateinamen
            Me.UltraToolbarsManager1.Tools("Menue_Daten_Speichern").SharedProps.Enabled = True
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the current file and disables Save, so saving is possible again only through Save As
    ''' or a load.
    ''' </summary>
    Private Sub Dateinamen_zuruecksetzen()
        Try
            Me.Text = VB_Version.Programmname
            VB_Version.Dateiname = ""
            Me.UltraToolbarsManager1.Tools("Menue_Daten_Speichern").SharedProps.Enabled = False
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub
#End Region

#Region "Datei Drucken"
    Private Sub Aktion_Menu_Firmendaten()
        Try
            ' The form's MdiParent is set before every Show so that it opens inside this window.
            Form_Allgemeines_Firmendaten.MdiParent = Me
            Form_Allgemeines_Firmendaten.Show()
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub

    Public Sub Aktion_Menu_Drucken()
        Try
            Form_Drucken.MdiParent = Me
            Form_Drucken.Show()
        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Fehler) + vbNewLine + vbNewLine + MySprache(My.Settings.Beschriftung_Fehlernummer) + ": " + CStr(Err.Number) + vbNewLine + Err.Description + vbNewLine + ex.StackTrace, vbCritical, MySprache(My.Settings.Beschriftung_Fehler))
        End Try
    End Sub
#End Region

#Region "Datei beenden"
    Private Sub Aktion_Menu_Beenden()
        ' Closing the main form goes through its normal closing sequence, and that ends the
        ' application.
        Me.Close()
    End Sub
#End Region

#Region "Randbedingungen"
    Private Sub Aktion_Menu_Randbedingungen()
        ' The boundary-condition window depends on HerstellerNummer: 16 opens the WBK form, 17 to
        ' 19 open the Beiblatt 2 form and any other value opens the project form. Each gets a
        ' matching suffix in its title.
        Select Case VB_Version.HerstellerNummer
            Case 16
                Form_Allgemeines_Randbedingungen_WBK.MdiParent = Me
                Form_Allgemeines_Randbedingungen_WBK.Text = MySprache(My.Settings.Beschriftung_Randbedingungen) + " (WBK)"
                Form_Allgemeines_Randbedingungen_WBK.Show()
            Case 17 To 19
                Form_Allgemeines_Randbedingungen_Beiblatt_2.MdiParent = Me
                Form_Allgemeines_Randbedingungen_Beiblatt_2.Text = MySprache(My.Settings.Beschriftung_Randbedingungen) + " (Beiblatt 2)"
                Form_Allgemeines_Randbedingungen_Beiblatt_2.Show()
            Case Else
                Form_Allgemeines_Randbedingungen_Projekt.MdiParent = Me
                Form_Allgemeines_Randbedingungen_Projekt.Text = MySprache(My.Settings.Beschriftung_Randbedingungen) + " (Projekt)"
                Form_Allgemeines_Randbedingungen_Projekt.Show()
        End Select
    End Sub
#End Region

#Region "Berechnungen - Nachweisverfahren"
    Private Sub Aktion_Menu_Berechnungen()
        ' There is no Try here, so a failure when opening this form is reported by the Catch in
        ' UltraToolbarsManager1_ToolClick.
        Form_Berechnungen_Uebersicht.MdiParent = Me
        Form_Berechnungen_Uebersicht.Show()
    End Sub
#End Region

#Region "Bericht"
    Private Sub Aktion_Menu_Bericht()
        ' The wait cursor is shown while the report form is created and displayed. Nothing here
        ' sets it back.
        Cursor.Current = Cursors.WaitCursor

        Form_Allgemeines_Bericht_2019.MdiParent = Me
        Form_Allgemeines_Bericht_2019.Text = MySprache(My.Settings.Beschriftung_Bericht)
        Form_Allgemeines_Bericht_2019.Show()
    End Sub
#End Region

End Class
End Namespace
