' Styles a catalogue search form and loads its starting state. The constructor applies the theme
' colour, the tab style, centring and a localized title. The Load handler loads the navigation
' XML, restores both category switches from saved settings, opens the first sidebar group, and
' fills and evaluates the component tree for section 7.2. OK hands off to Waermebruecke_einfuegen,
' and the exit button closes the form.
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree

Namespace Start
Partial Public Class Form_Katalog_GWN_Suche
    Inherits System.Windows.Forms.Form

    Private WithEvents Check_Kategorie_B As DevComponents.DotNetBar.Controls.SwitchButton
    Private WithEvents Check_Kategorie_A As DevComponents.DotNetBar.Controls.SwitchButton

    Public XML_eingelesen As Boolean = False

    Dim Auswahl_Gliederung_1 As Integer = 7
    Dim Auswahl_Gliederung_2 As Integer = 2
    Dim Auswahl_Gliederung_3 As Integer = 1

    ''' <summary>
    ''' VB sizes arrays by upper bound, so this holds 501 VarNav slots, indexed 0 to 500.
    ''' </summary>
    Dim VB_NavLabel(500) As VarNav

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            Me.BackColor = FormHintergrundFarbe(VB_Version.Optik)
            Call TabStyle(VB_Version.Optik, TabControl)

            Me.CenterToScreen()


            Me.Text = MySprache(My.Settings.Beschriftung_Auswahl_der_Waermebruecken)

        Catch ex As Exception
            ' Styling errors are shown with the message and stack trace, and construction still
            ' completes, so the form can open unstyled or untitled.
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Nav_XML_Laden()

            ' GetSetting returns True when no value has been saved under this key yet.
            Me.Check_Kategorie_A.Value = GetSetting("WBK-2019", "Suchen", "Kategorie-A", True)
            Me.Check_Kategorie_B.Value = GetSetting("WBK-2019", "Suchen", "Kategorie-B", True)

            SideBar1.ExpandedPanel = SideBarGruppeGruendung

            ' Every load resets these to 7, 2, 1 to match the "7.2" label below, discarding any
            ' earlier selection.
            Auswahl_Gliederung_1 = 7
            Auswahl_Gliederung_2 = 2
            Auswahl_Gliederung_3 = 1

            Label_Kategorie.Text = "7.2 Kellerboden"
            Call BauteilTree_fuellen()
            Call BauteilTree_Auswerten("bild-001")

        Catch ex As Exception
            MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
        End Try
    End Sub

    Private Sub Button_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Beenden.Click
        Me.Close()
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Einfuegen.Click
        Call Waermebruecke_einfuegen()
    End Sub
End Class
End Namespace
