' Handles the main MDI window's menu actions and decides the licence state at start-up. Menu
' actions open child forms through their default instances, show modal info and PDF-manual
' dialogs, and switch the language, which also changes and stores the decimal-separator flag.
' Registrierung_Pruefen_2022 tries the hardware lock first, then Key.Lic with a start count chosen
' from the stored Testlizenz value, and otherwise falls back to demo mode. Each outcome sets the
' status-bar text, the demo panel, two toolbar tools, VB_Version.Demo and the INI data file.
' Loading a licence file copies it into the licence folder and runs that check again.
Imports System.IO.Directory
Imports DevComponents.DotNetBar

Namespace Start
Partial Public Class Form_Zentrale
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

    Private Sub Aktion_Menu_Projektdaten()
        ' The form is referenced through its default instance, so repeated menu clicks reuse the
        ' open window. Setting MdiParent each time keeps it inside this container.
        Form_Allgemeines_Projektbeschreibung.MdiParent = Me
        ' The caption is the setting's text passed through MySprache, so it is set again each time
        ' the form opens.
        Form_Allgemeines_Projektbeschreibung.Text = MySprache(My.Settings.Beschriftung_Projektdaten)
        Form_Allgemeines_Projektbeschreibung.Show()
    End Sub

    ''' <summary>
    ''' Works the same way as Aktion_Menu_Projektdaten, for the preliminary-remarks form.
    ''' </summary>
    Private Sub Aktion_Menu_Vorbemerkung()
        Form_Allgemeines_Vorbemerkung.MdiParent = Me
        Form_Allgemeines_Vorbemerkung.Text = MySprache(My.Settings.Beschriftung_Vorbemerkung)
        Form_Allgemeines_Vorbemerkung.Show()
    End Sub

    ''' <summary>
    ''' Unlike the two actions above, no caption is set here.
    ''' </summary>
    Private Sub Aktion_Menu_Bauelemente_Uebersicht()
        '----------------------------------------------------------------------
        'Waermebrücken
        '----------------------------------------------------------------------
        Form_Waermebruecke_Uebersicht.MdiParent = Me
        ' Show on a form that is already visible just keeps it open, so this is also used after an
        ' import to bring the overview up.
        Form_Waermebruecke_Uebersicht.Show()
    End Sub

    Private Sub Aktion_Menu_Bauelemente_einlesen()
        '----------------------------------------------------------------------
        'Waermebrücken
        '----------------------------------------------------------------------
        Dim Frm As Form_Waermebruecke_einlesen = New Form_Waermebruecke_einlesen(0, CStr(0), "")
        'InnenAussen:=0 Für individuelle Bauteil. Wenn InnenAussen 1 bedeutet Innen Aussen bei Auto-angelegten Bauteilen
        Frm.ShowDialog()
        ' ShowDialog does not dispose a modal form when it closes, so the dialog is disposed here.
        Frm.Dispose()
        ' The overview is opened before its list is refilled, so the refill works on the parented,
        ' visible instance and a new element appears at once.
        Aktion_Menu_Bauelemente_Uebersicht()
        Form_Waermebruecke_Uebersicht.ListView_Waermebruecken_fuellen()
    End Sub

    Private Sub Aktion_Menu_Versionsinfo()
        '----------------------------------------------------------------------
        'Versionsinformationen
        '----------------------------------------------------------------------
        Form_Allgemeines_Versionsinfo.ShowDialog()
    End Sub

    Private Sub Aktion_Menu_Info()
        '----------------------------------------------------------------------
        'Informationen
        '----------------------------------------------------------------------
        Form_Allgemeines_Info.ShowDialog()
    End Sub

    ''' <summary>
    ''' The setting is stored before the texts are reloaded. Every MDI child is then closed, so
    ''' reopened forms pick up their captions through MySprache again.
    ''' </summary>
    Private Sub Aktion_Sprache(Sprache As Integer)
        My.Settings.Sprache = Sprache
        Sprache_Laden()
        Alle_MDI_Formulare_Zentrale_Schliessen()

        ' Languages 1 and 3 give flag 0 and language 2 gives flag 1. Any other value keeps the
        ' previous flag, which is still written below.
        Select Case Sprache
            Case 1 'Deutsch
                VB_Version.Decimaltrennzeichen = 0
            Case 2 'Englisch
                VB_Version.Decimaltrennzeichen = 1
            Case 3 'Polnisch
                VB_Version.Decimaltrennzeichen = 0
        End Select

        ' The flag is stored under section Daten, key Decimaltrennzeichen. For example, choosing
        ' language 2 writes "1".
        Dim Datei_INI As Modul_INI = New Modul_INI(VB_Version.Datendatei)
        Datei_INI.Write("Daten", "Decimaltrennzeichen", VB_Version.Decimaltrennzeichen.ToString())
    End Sub

    ''' <summary>
    ''' The loop runs only when children exist. form_clear is called in every case.
    ''' </summary>
    Public Sub Alle_MDI_Formulare_Zentrale_Schliessen()
        If MdiChildren IsNot Nothing AndAlso MdiChildren.Length > 0 Then
            For Each Formular As Form In MdiChildren
                Formular.Close()
            Next
        End If
        Modul_Form_geoeffnet.form_clear()
    End Sub

    ''' <summary>
    ''' The wait cursor is reset after the Try block, so it is restored whether the PDF opens, is
    ''' missing, or an exception is caught.
    ''' </summary>
    Private Sub Aktion_Menu_Handbuch()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Sprach_Ordner As String
            Sprach_Ordner = "Dokumente"
            ' "Dokumente" stays the folder for language 1 and for any value other than 2 or 3.
            Select Case My.Settings.Sprache
                Case 1 'Deutsch
                    Sprach_Ordner = "Dokumente"
                Case 2 'Englisch
                    Sprach_Ordner = "Dokumente\en-GB"
                Case 3 'Polnisch
                    Sprach_Ordner = "Dokumente\pl-pl"
            End Select


            ' For example, language 2 gives <application folder>\Dokumente\en-GB\Handbuch.pdf.
            Dim Datei As String = My.Application.Info.DirectoryPath + "\" + Sprach_Ordner + "\Handbuch.pdf"
            If System.IO.File.Exists(Datei) Then
                Dim Form_Handbuch_Einhuelle As Form_PDF = New Form_PDF(Datei)
                Form_Handbuch_Einhuelle.ShowDialog()
                Form_Handbuch_Einhuelle.Dispose()
            Else
                ' A missing file and any exception while opening it show the same message.
                MsgBox(MySprache(My.Settings.Meldung_Handbuch), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
            End If

        Catch ex As Exception
            MsgBox(MySprache(My.Settings.Meldung_Handbuch), , MySprache(My.Settings.Beschriftung_Dokumentenfehler))
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A parameterless overload that supplies the fixed manufacturer string and programme number
    ''' 131. The licence-file loader calls this overload.
    ''' </summary>
    Sub Registrierung_Pruefen_2022()
        Registrierung_Pruefen_2022("GEG-PRO-13", 131)
    End Sub

    Sub Registrierung_Pruefen_2022(Hersteller As String, Programmnummer As Integer)
        Dim Datei_INI As Modul_INI = New Modul_INI(VB_Version.Datendatei)
        Dim Lockklasse As Class_Lock = New Class_Lock
        ' First stage is the hardware lock. The second stage is only reached if it fails.
        If Lockklasse.Pruefen_Hardlock_Matrix(Programmnummer) = True Then
            ' A Restlaufzeit below 10000 is shown as remaining days. 10000 or more shows only the
            ' lock number.
            If Lockklasse.Restlaufzeit < 10000 Then
                UltraStatusBar.Panels("StatusLabelLizenz").Text = "Hardlocknummer: " & Lockklasse.Lizenznummer & " - Restlaufzeit: " & Lockklasse.Restlaufzeit & " Tage"
            Else
                UltraStatusBar.Panels("StatusLabelLizenz").Text = "Hardlocknummer: " & Lockklasse.Lizenznummer
            End If


            ' Only on this path are the licence-file and test-licence tools hidden. The name and
            ' number go to the INI file.
            VB_Version.Demo = False
            Datei_INI.Write("Daten", "Lizenzname", Lockklasse.Benutzername)
            Datei_INI.Write("Daten", "Lizenznummer", Lockklasse.Lizenznummer)
            With UltraToolbarsManager1
                .Tools.Item("Menue_Lizenzdatei_einlesen").SharedProps.Visible = False
                .Tools.Item("Menue_Testlizenz").SharedProps.Visible = False
            End With
        Else
            ' The second stage reads the licence file from the licence data folder.
            Dim Datei_Lizenzdatei As String = VB_Version.DatenPfadLizenz + "\Key.Lic"
            ' The default is 20 starts. The stored Testlizenz value is compared with fixed
            ' strings, each giving a larger count between 30 and 180; an empty or unknown value
            ' keeps 20.
            Dim Anzahl_starts As Integer = 20
            Dim Testlizenz As String = Datei_INI.ReadString("Daten", "Testlizenz", "")
            Select Case Testlizenz
                Case "473A0637-74EC-4852-9999-7F10EC39C69B"
                    Anzahl_starts = 30
                Case "441FABDF-27BB-4d68-9999-9E1C1106D7B7"
                    Anzahl_starts = 45
                Case "9D717FE9-5704-4d8d-9999-CA74ED7FE201"
                    Anzahl_starts = 60
                Case "FB7BEB63-6378-4f2e-9999-F2BEDAA0DDB2"
                    Anzahl_starts = 75
                Case "AEB6A4BC-A9C0-43ee-9999-F7D68D62926E"
                    Anzahl_starts = 90
                Case "7DF69356-86B8-4ff5-9999-9E4F877080A1"
                    Anzahl_starts = 120
                Case "05387FB0-EA35-45da-9999-4A6BBACB3DCB"
                    Anzahl_starts = 180
                Case Else
                    Anzahl_starts = 20
            End Select

            ' The chosen start count is passed on, and the same count later becomes the progress
            ' bar's maximum.
            If Lockklasse.Pruefen_Lizenz_Datei(Hersteller, Datei_Lizenzdatei, Anzahl_starts, Programmnummer) = True Then
                ' A time-limited file licence still shows the demo panel, with the remaining days.
                ' Otherwise only the user name and number are shown.
                If Lockklasse.Restlaufzeit < 10000 Then

                    UltraStatusBar.Panels("StatusLabelLizenz").Text = "Testlizenz - Restlaufzeit: " & Lockklasse.Restlaufzeit & " Tage"
                    ' The panel is centred horizontally and placed 200 pixels above centre. For
                    ' example, a 1200-wide form and a 400-wide panel give Left = 400.
                    PanelDemoversion.Left = CInt(Width / 2 - PanelDemoversion.Width / 2)
                    PanelDemoversion.Top = CInt(Height / 2 - PanelDemoversion.Height / 2 - 200)
                    PanelDemoversion.Visible = True
                    ProgressBar.Maximum = Anzahl_starts
                    Label_max_Starts.Text = Anzahl_starts
                    Label_Hinweis_Starts.Text = "Sie können diese Version noch an " & Lockklasse.Restlaufzeit & " Tagen testen."
                    TextBox_Hardware_ID.Text = "Hardware ID: X3-" & Lockklasse.Lizenznummer
                    ' The bar compares the remaining days with the start count, for example 12 of
                    ' 30.
                    ProgressBar.Value = Lockklasse.Restlaufzeit

                Else
                    UltraStatusBar.Panels("StatusLabelLizenz").Text = "Benutzername: " & Lockklasse.Benutzername & " - Lizenznummer: " & Lockklasse.Lizenznummer
                End If

                ' Both file-licence branches end as non-demo, and the licence tools stay visible
                ' so another file can be loaded.
                VB_Version.Demo = False
                Datei_INI.Write("Daten", "Lizenzname", Lockklasse.Benutzername)
                Datei_INI.Write("Daten", "Lizenznummer", Lockklasse.Lizenznummer)
                With UltraToolbarsManager1
                    .Tools.Item("Menue_Lizenzdatei_einlesen").SharedProps.Visible = True
                    .Tools.Item("Menue_Testlizenz").SharedProps.Visible = True
                End With
            Else
                ' The fallback path: the same panel setup as the time-limited case, but the status
                ' bar reads "Demoversion".
                UltraStatusBar.Panels("StatusLabelLizenz").Text = "Demoversion"
                PanelDemoversion.Left = CInt(Width / 2 - PanelDemoversion.Width / 2)
                PanelDemoversion.Top = CInt(Height / 2 - PanelDemoversion.Height / 2 - 200)
                PanelDemoversion.Visible = True
                ProgressBar.Maximum = Anzahl_starts
                Label_max_Starts.Text = Anzahl_starts
                Label_Hinweis_Starts.Text = "Sie können diese Version noch an " & Lockklasse.Restlaufzeit & " Tagen testen."
                TextBox_Hardware_ID.Text = "Hardware ID: X3-" & Lockklasse.Lizenznummer
                ProgressBar.Value = Lockklasse.Restlaufzeit

                ' Demo mode is flagged, and "Demoversion" replaces both licence entries in the INI
                ' file.
                VB_Version.Demo = True
                Datei_INI.Write("Daten", "Lizenzname", "Demoversion")
                Datei_INI.Write("Daten", "Lizenznummer", "Demoversion")
                With UltraToolbarsManager1
                    .Tools.Item("Menue_Lizenzdatei_einlesen").SharedProps.Visible = True
                    .Tools.Item("Menue_Testlizenz").SharedProps.Visible = True
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog allows one existing *.lic file.
    ''' </summary>
    Private Sub Aktion_Menu_Lizenzdatei_einlesen()
        Try
            Dim Dlg_OpenFile As New OpenFileDialog

            With Dlg_OpenFile
                .CheckFileExists = True
                .CheckPathExists = True
                .DefaultExt = "lic"
                .DereferenceLinks = True
                .Multiselect = False
                .RestoreDirectory = True
                .ShowHelp = True
                .ShowReadOnly = False
                .ReadOnlyChecked = False
                .ValidateNames = True
                .Filter = "Lizenzdatei|*.lic"
                .Title = "Wählen Sie eine Lizenzdatei aus."
            End With

            If Dlg_OpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Dlg_OpenFile.FileName <> "" Then
                    ' The chosen file overwrites Key.lic in the licence folder, the path the
                    ' second stage of the check reads.
                    My.Computer.FileSystem.CopyFile(Dlg_OpenFile.FileName, VB_Version.DatenPfadLizenz + "\Key.lic", True)
                    ' The check reruns immediately, so the status bar and menu tools reflect the
                    ' new file without a restart.
                    Registrierung_Pruefen_2022()
                    PanelDemoversion.Visible = False
                End If
            End If
        Catch ex As Exception
            ' Err.Number is set from the caught exception. Numbers 5 and 57 get the wrong-key-file
            ' message; anything else shows number, description and stack trace.
            Select Case Err.Number
                Case 5, 57
                    MsgBox("Bei dieser Datei handelt es sich nicht um die richtige Key Datei!" + vbCrLf + vbCrLf + "Bitte laden Sie die richtige Key Datei.", MsgBoxStyle.Critical, "Fehler")
                Case Else
                    MsgBox("Es ist ein Fehler aufgetreten!" & vbCrLf & vbCrLf & "Fehlernummer: " & Err.Number & vbCrLf & Err.Description & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "Fehler")
            End Select
        End Try
    End Sub

    Private Sub Button_Lizenzdatei_laden_Click(sender As Object, e As EventArgs) Handles Button_Lizenzdatei_laden.Click
        Aktion_Menu_Lizenzdatei_einlesen()
    End Sub

    ''' <summary>
    ''' Only hides the panel. The licence state set by the check is left as it is.
    ''' </summary>
    Private Sub Button_Demo_starten_Click(sender As Object, e As EventArgs) Handles Button_Demo_starten.Click
        PanelDemoversion.Visible = False
    End Sub

    ''' <summary>
    ''' A dialog appears only when GetOSVersion returns Vista or 7 and the user is not an
    ''' administrator. Every other result, including the empty string, does nothing, and any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub System_pruefen()
        Try
            Select Case GetOSVersion()
                Case "Windows Vista", "Windows 7"
                    If IsAdmin() = False Then
                        Dim d_Hinweis As TaskDialogInfo = CreateTaskDialogInfo("Achtung", "Administratorrechte fehlen!", "Bei ihrem Betriebssystem ist es erforderlich das Sie nach erfolgter Installation unserer Software noch die Administrationsrechten einstellen. Dazu öffnen Sie vor dem Start der Software mit der rechten Maustaste auf dem Icon das Menü -Eigenschaften-. Auf der Karteikarte -Kompatibilität- müssen Sie die Auswahl -Programm als Administrator ausführen- setzen.", "")
                        Dim drc As eTaskDialogResult = TaskDialog.Show(d_Hinweis)
                    End If
                Case Else 'Windows 8 und Windows 10
                    'Nix tun
            End Select


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' DirectCast throws if the thread principal is not a WindowsPrincipal. In System_pruefen that
    ''' ends in the empty Catch, so no dialog appears.
    ''' </summary>
    Function IsAdmin() As Boolean
        Dim wp As Security.Principal.WindowsPrincipal = DirectCast(Threading.Thread.CurrentPrincipal, Security.Principal.WindowsPrincipal)
        Return wp.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Maps platform and major/minor version to a name. For example, NT 6.1 gives "Windows 7"; any
    ''' pair not listed, such as 6.2 or 10.0, returns "".
    ''' </summary>
    Function GetOSVersion() As String
        Dim myOsInfo As OperatingSystem = Environment.OSVersion
        Dim myVersion As Version = myOsInfo.Version

        Dim OSString As String = ""

        Select Case (myOsInfo.Platform)
            Case PlatformID.Win32Windows
                ' Windows 9x
                Select Case myVersion.Minor
                    Case 0
                        OSString = "Windows 95"
                    Case 10
                        OSString = "Windows 98"
                    Case 90
                        OSString = "Windows ME"
                End Select
            Case PlatformID.Win32NT
                ' Windows NT/XP/Vista etc. 
                Select Case myVersion.Major
                    Case 4
                        Select Case myVersion.Minor
                            Case 0
                                OSString = "Windows NT4"
                        End Select
                    Case 5
                        Select Case myVersion.Minor
                            Case 0
                                OSString = "Windows 2000"
                            Case 1
                                OSString = "Windows XP"
                            Case 2
                                OSString = "Windows Server 2003"
                        End Select
                    Case 6
                        Select Case myVersion.Minor
                            Case 0
                                OSString = "Windows Vista"
                            Case 1
                                OSString = "Windows 7"

                        End Select
                End Select
        End Select

        Return OSString
    End Function

    ''' <summary>
    ''' Builds an exclamation-icon dialog with a single OK button and the default background. The
    ''' helper functions supply the optional radio buttons, commands, check box and footer image.
    ''' </summary>
    Private Function CreateTaskDialogInfo(ByVal Formulartext As String, ByVal Ueberschrift As String, ByVal Textfeld As String, ByVal Fusstext As String) As TaskDialogInfo

        Dim info As TaskDialogInfo = New TaskDialogInfo(Formulartext, eTaskDialogIcon.Exclamation, Ueberschrift, Textfeld, eTaskDialogButton.Ok, eTaskDialogBackgroundColor.Default, GetRadioButtons(), GetCommandButtons(), GetCheckBoxCommand(), Fusstext, GetFooterImage())

        Return info

    End Function

    ''' <summary>
    ''' Returns Nothing, so the dialog has no footer image. The three helpers below likewise return
    ''' Nothing and leave out their parts.
    ''' </summary>
    Private Function GetFooterImage() As Image

        Return Nothing

    End Function

    Private Function GetCheckBoxCommand() As Command

        Return Nothing

    End Function

    Private Function GetCommandButtons() As Command()

        Return Nothing

    End Function

    Private Function GetRadioButtons() As Command()

        Return Nothing

    End Function

    ''' <summary>
    ''' The components container is disposed only when called with disposing True. The base form is
    ''' disposed in every case.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
