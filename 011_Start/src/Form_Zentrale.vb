' The main window of the start program runs startup in three stages. Load sizes the window to the
' primary screen's working area, applies styles and captions, prepares temp files and state, and
' starts Timer1. Timer1_Tick runs once and does the rest: language, dock and toolbars, a dialog
' chosen by HerstellerNummer, registration or demo handling, and opening a project named as the
' first command-line argument. It then starts Timer2 and sets Laden_Fertig, which keeps Activated
' and Resize from recalculating until startup is done. Each handler catches its own errors, shows
' them in a message box and returns.
Imports System.IO
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabbedMdi
Imports Infragistics.Win.UltraWinStatusBar
Imports sev.Lock
Imports System.Resources

Namespace Start
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Zentrale
    Inherits System.Windows.Forms.Form

    Private p As Process
    Private Sofortbeenden As Single = 0
    ''' <summary>
    ''' Stays False until Timer1_Tick has finished without an exception. Activated, Resize and
    ''' Timer2_Tick call Alles_Berechnen only once it is True.
    ''' </summary>
    Private Laden_Fertig As Boolean = False

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents UltraTabbedMdiManager1 As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager
    Friend WithEvents _Form_Zentrale_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _Form_Zentrale_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _Form_Zentrale_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _Form_Zentrale_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents Chart_Ergebnisse As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents Panel_Ergebnisse As System.Windows.Forms.Panel
    Friend WithEvents _Form_ZentraleAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents _Form_ZentraleUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _Form_ZentraleUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _Form_ZentraleUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _Form_ZentraleUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents Panel_Plausibilitaetspruefung As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents TreeView_Plausibilitaetspruefung As System.Windows.Forms.TreeView
    Friend WithEvents WindowDockingArea4 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents WindowDockingArea3 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents Panel_Reserve As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents DockableWindow3 As Infragistics.Win.UltraWinDock.DockableWindow
    ''' <summary>
    ''' Starts at the end of Load and stops on its first tick, so the deferred startup runs once
    ''' after Load has returned.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel_Reservex As System.Windows.Forms.Panel
    ''' <summary>
    ''' Started by Timer1_Tick as its last step, so its first tick comes after all of that startup,
    ''' dialogs included, has completed.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents UltraStatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents InboxControlStyler1 As Infragistics.Win.AppStyling.Runtime.InboxControlStyler
    Friend WithEvents UltraToolbarsDockArea3 As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager2 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents UltraToolbarsDockArea4 As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsDockArea1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsDockArea2 As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents PanelVELVATIXDemoversion As System.Windows.Forms.Panel
    Friend WithEvents Button_VELVATIX_Lizenz_einlesen As System.Windows.Forms.Button
    Friend WithEvents Button_VELVATIX_pruefen As System.Windows.Forms.Button
    Friend WithEvents Button_Demoversion As System.Windows.Forms.Button
    Friend WithEvents PanelDemoversion As System.Windows.Forms.Panel
    Friend WithEvents TextBox_Hardware_ID As System.Windows.Forms.TextBox
    Friend WithEvents Label_Hinweis_Starts As System.Windows.Forms.Label
    Friend WithEvents Label_max_Starts As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_Lizenzdatei_laden As System.Windows.Forms.Button
    Friend WithEvents Button_Demo_starten As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Die erforderlichen Komponenten sind initialisiert.
        Try

            ' Closes the first three dock panes so the window opens without them. If fewer than
            ' three panes exist, the index throws and the message below is shown instead.
            Me.UltraDockManager1.ControlPanes(0).Closed = True
            Me.UltraDockManager1.ControlPanes(1).Closed = True
            Me.UltraDockManager1.ControlPanes(2).Closed = True


        Catch ex As Exception

            ' Every handler here uses the same error report: the localized error text, Err.Number,
            ' Err.Description and the stack trace, titled with the localized error caption.
            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub

    Private Sub Form_Zentrale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' The skin is set for DevExpress controls; the Infragistics style is loaded separately
            ' further down.
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(DevExpress.LookAndFeel.SkinStyle.Office2010Silver)

            ' My.Computer.Screen is the primary screen, so the window covers its working area (the
            ' taskbar stays visible). Setting Width and Height here raises Resize, which does not
            ' recalculate yet because Laden_Fertig is still False.
            Me.Left = 0
            Me.Top = 0

            Me.Width = My.Computer.Screen.WorkingArea.Width
            Me.Height = My.Computer.Screen.WorkingArea.Height

            ' Runs before Load_Allgemeines and the later steps that read VB_Version.
            Version_setzen()

            Load_Allgemeines()

            'Projektverzeichnis leeren
            Alle_Dateien_Temp_Loeschen()

            Variablen_Zuruecksetzen()

            ' The extension given here is the same VB_Version.Dateiendung that Timer1_Tick checks
            ' before opening a file from the command line.
            Verknuepfung_Setzen(VB_Version.Projektname, VB_Version.Dateiendung, My.Application.Info.DirectoryPath & "\Start.exe")

            'Look and Feel festlegen
            Infragistics.Win.AppStyling.StyleManager.Load(VB_Version.Style)

            ' Timer1 must start last. If any earlier step throws, it is never started, so the
            ' deferred startup does not run and Laden_Fertig stays False.
            Timer1.Start()

        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))

            Exit Sub
        End Try

    End Sub

    Private Sub Load_Allgemeines()

        Try

            ' The caption reads as the program name followed by the version number in square
            ' brackets.
            Me.Text = VB_Version.Programmname & " [" & VB_Version.Versionsnummer & "]"

            Me.UltraStatusBar.Panels("StatusLabelHerstellername").Text = VB_Version.Hersteller
            Me.UltraStatusBar.Panels("StatusLabelLizenz").Text = ""

            ' All three calls use the same VB_Version.Optik value, so the background, the tabbed
            ' MDI area and the status bar get a matching look.
            FormHintergrundBild(VB_Version.Optik, Me)
            TabbedMdiStyle(VB_Version.Optik, Me.UltraTabbedMdiManager1)
            StatusStyle(VB_Version.Optik, Me.UltraStatusBar)

        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The timer stops before anything else. Otherwise the ShowDialog calls below would run a
        ' nested message loop in which the timer could fire again and repeat the startup.
        Timer1.Stop()

        Try

            Container_anpassen()

            Sprache_Laden()

            Dateiliste_eintragen()

            Me.UltraToolbarsManager1.Visible = True
            Me.UltraDockManager1.Visible = True

            ' Only HerstellerNummer 16 to 19 shows a start dialog, and it is modal. Closing it
            ' reactivates this form, but Activated does nothing yet.
            Select Case VB_Version.HerstellerNummer
                Case 16
                    My.Forms.Form_Allgemeines_Start.ShowDialog()
                Case 17
                    My.Forms.Form_Allgemeines_Start_Beiblatt2.ShowDialog()
                Case 18
                    My.Forms.Form_Allgemeines_Start_PT_Beiblatt2.ShowDialog()
                Case 19
                    My.Forms.Form_Allgemeines_Start_EVA_Beiblatt2.ShowDialog()
            End Select

            Dim Argument As String
            Dim Zaehler As Integer
            Dim Endung As String

            ' 11 to 16 clear the demo flag, and 17 to 19 call Registrierung_Pruefen_2022. Any
            ' other number leaves VB_Version.Demo as it is. Number 16 falls into both Select
            ' blocks, so it gets the dialog above and also loses the demo flag.
            Select Case VB_Version.HerstellerNummer
                Case 11 To 16
                    VB_Version.Demo = False
                Case 17 To 19
                    Registrierung_Pruefen_2022()
            End Select

            ' If the first company name line is empty, Aktion_Menu_Firmendaten runs before any
            ' project is opened.
            If VB_Allgemein.Firmendaten.Name_1 = "" Then
                Aktion_Menu_Firmendaten()
            End If

            Zaehler = 0

            ' Element 0 of GetCommandLineArgs is the program path, so only the element at Zaehler
            ' = 1 is examined and any further arguments are ignored. For example, with "Start.exe
            ' C:\p\a.abc", only "C:\p\a.abc" is checked.
            For Each Argument In Environment.GetCommandLineArgs()

                If Zaehler = 1 Then

                    ' An argument that is not a valid path makes FileInfo throw. The catch then
                    ' skips the rest, so Timer2 never starts and Laden_Fertig stays False.
                    Dim Datei As New FileInfo(Argument)
                    Endung = Datei.Extension

                    Select Case Endung
                        ' FileInfo.Extension includes the dot, e.g. ".abc". The two cases match
                        ' whether Dateiendung is stored as "abc" or as ".abc".
                        Case "." & VB_Version.Dateiendung, VB_Version.Dateiendung

                            ' A project needs a companion file named after the project path plus
                            ' ".zip", which holds the images. Data and images are loaded only when
                            ' both exist, and only then do file name and file list take the
                            ' project, so a later save cannot write over it with nothing loaded.
                            If File.Exists(Argument & ".zip") Then
                                Daten_Laden(Argument)
                                Bilder_Laden(Argument & ".zip")
                                Dateinamen_setzen(Argument)
                                Dateiliste_ini()
                            Else
                                MsgBox(MySprache(My.Settings.Meldung_Datensatz_unvollstaendig), MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Dokumentenfehler))
                            End If

                    End Select

                End If

                Zaehler += 1

            Next

            ' Timer2 is started before Laden_Fertig is set. Both happen in this same handler, and
            ' the tick is delivered through the message loop afterwards, so the flag is already
            ' True by Timer2's first tick.
            Timer2.Start()

            Laden_Fertig = True

        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub

    Private Sub Container_anpassen()

        Try

            If Me.Height < 768 Then
            Else
            End If

            If Me.Width < 1024 Then
            Else
            End If

        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try

            ' Timer2 also runs only once. The overview action runs even if Laden_Fertig is False,
            ' but the recalculation does not.
            Timer2.Stop()

            If Laden_Fertig Then

                'Seite neu Berechnen
                Alles_Berechnen()

            End If

            Aktion_Menu_Bauelemente_Uebersicht()

        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub

    Private Sub Form_Zentrale_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated also fires when the modal start dialogs and message boxes from Timer1_Tick
        ' close. The flag is still False then, so no recalculation happens during startup.
        If Laden_Fertig Then 'Verhindern des Neuberechnens beim Start

            'Seite neu Berechnen
            Alles_Berechnen()

        End If

    End Sub

    ''' <summary>
    ''' Resize is raised during Load when the size is set to the working area. Each resize after
    ''' startup triggers a full recalculation.
    ''' </summary>
    Private Sub Form_Zentrale_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try


            Container_anpassen()

            If Laden_Fertig Then 'Verhindern des Neuberechnens beim Start

                'Seite neu Berechnen
                Alles_Berechnen()

            End If


        Catch ex As Exception

            MsgBox(MySprache(My.Settings.Meldung_Fehler) & vbNewLine & vbNewLine _
                   & MySprache(My.Settings.Beschriftung_Fehlernummer) & ": " & Err.Number & vbNewLine _
                   & Err.Description & vbNewLine _
                   & ex.StackTrace, MsgBoxStyle.Critical, MySprache(My.Settings.Beschriftung_Fehler))
            Exit Sub
        End Try

    End Sub


    Private Sub BeendenSchalter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Close raises the form's closing events instead of ending the process directly.
        Me.Close()

    End Sub
End Class

End Namespace
