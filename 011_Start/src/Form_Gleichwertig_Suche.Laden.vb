' Provides a search window for catalog thermal-bridge details. It restores two category switches
' from stored settings, opens on section 7.2, and lets the user pick a section by sidebar group or
' button. Each section handler writes the three Auswahl_Gliederung fields and a caption before
' calling BauteilTree_fuellen. Confirming with OK fills the first free VB_Waermebruecke slot from
' VB_Verzeichnis_WB, closes this form and opens the 2019 detail dialog for the new entry. Closing
' the form writes the switch states back.
Imports System.ComponentModel
Namespace Start
Partial Public Class Form_Gleichwertig_Suche
	Inherits System.Windows.Forms.Form

	Private WithEvents Button_7_13 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_14 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_15 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Check_Kategorie_B As DevComponents.DotNetBar.Controls.SwitchButton
	Private WithEvents Check_Kategorie_A As DevComponents.DotNetBar.Controls.SwitchButton
	Private WithEvents TabControlBauweise As DevComponents.DotNetBar.SuperTabControl
	Private WithEvents SuperTabControlPanel5 As DevComponents.DotNetBar.SuperTabControlPanel
	Private WithEvents BauteilTreeInnenwand As DevComponents.AdvTree.AdvTree
	Private WithEvents Node5 As DevComponents.AdvTree.Node
	Private WithEvents TabInnenwand As DevComponents.DotNetBar.SuperTabItem
	Private WithEvents SuperTabControlPanel4 As DevComponents.DotNetBar.SuperTabControlPanel
	Private WithEvents BauteilTreeHolzbauweise As DevComponents.AdvTree.AdvTree
	Private WithEvents Node4 As DevComponents.AdvTree.Node
	Private WithEvents TabHolzbauweise As DevComponents.DotNetBar.SuperTabItem
	Private WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
	Private WithEvents BauteilTreeZweischalig As DevComponents.AdvTree.AdvTree
	Private WithEvents Node3 As DevComponents.AdvTree.Node
	Private WithEvents TabZweischalig As DevComponents.DotNetBar.SuperTabItem
	Private WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
	Private WithEvents BauteilTreeAussengedaemmt As DevComponents.AdvTree.AdvTree
	Private WithEvents Node2 As DevComponents.AdvTree.Node
	Private WithEvents TabAussengedaemmt As DevComponents.DotNetBar.SuperTabItem
	Private WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
	Private WithEvents BauteilTreeMonolitisch As DevComponents.AdvTree.AdvTree
	Private WithEvents Node1 As DevComponents.AdvTree.Node
	Private WithEvents TabMonolithisch As DevComponents.DotNetBar.SuperTabItem

	Private WithEvents Button_7_16 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_17 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents SideBarGruppeDach As DevComponents.DotNetBar.SideBarPanelItem
	Private WithEvents Button_7_18 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_19 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_20 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_21 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_22 As DevComponents.DotNetBar.ButtonItem
	Private WithEvents Button_7_23 As DevComponents.DotNetBar.ButtonItem

	''' <summary>
	''' The default 7 / 2 / 1 matches the start caption "7.2 Kellerboden". Form_Load writes the same
	''' values again, so the form always opens on that section.
	''' </summary>
	Public Auswahl_Gliederung_1 As Integer = 7
	Public Auswahl_Gliederung_2 As Integer = 2
	Public Auswahl_Gliederung_3 As Integer = 1
	''' <summary>
	''' Declared with upper bound 500, so it has 501 elements, indices 0 through 500.
	''' </summary>
	Dim VB_NavLabel(500) As VarNav


#Region "Formular-Start laden und Schließen "
	''' <summary>
	''' An exception during setup is shown with its stack trace and then swallowed. The form is
	''' still created, keeping designer defaults for any step that failed.
	''' </summary>
	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu. 

		Try
			'-----------------------------------------------------
			' Fenster zentrieren
			'-----------------------------------------------------
			Call CenterToScreen()

			'-----------------------------------------------------
			' Optik des Formular an die Version anpassen
			'-----------------------------------------------------
			BackColor = FormHintergrundFarbe(VB_Version.Optik)

			'-----------------------------------------------------
			' Beschriftung
			'-----------------------------------------------------
			Me.Text = MySprache(My.Settings.Beschriftung_Katalog_Suche) 'Gleichwertigkeitsnachweise nach Katalog plus 2019

		Catch ex As Exception
			MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
		End Try

	End Sub
	''' <summary>
	''' Order matters: navigation is loaded first, then the switches, then the default section. Only
	''' after that do the tree fill and BauteilTree_Auswerten run, so they see Auswahl_Gliederung
	''' set to 7 / 2 / 1.
	''' </summary>
	Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' GetSetting returns a string, "True" when nothing was stored yet, and VB converts it to
		' the switch's Boolean Value. The keys read here are the ones OnClosing writes.
		Try

			'-----------------------------------------------------
			' Navigationsbereich laden
			'-----------------------------------------------------
			Call Nav_XML_Laden()

			'====================================================================================
			' Kategorieauswahl-A einschalten 
			'====================================================================================
			Check_Kategorie_A.Value = GetSetting("WBK-2019", "Suchen", "Kategorie-A", True)


			'====================================================================================
			' Kategorieauswahl-B einschalten 
			'====================================================================================
			Check_Kategorie_B.Value = GetSetting("WBK-2019", "Suchen", "Kategorie-B", True)


			'====================================================================================
			' Einstellungen
			'====================================================================================

			'-----------------------------------------------------
			' Standard-Einstellungen der Suche laden
			'-----------------------------------------------------
			SideBar1.ExpandedPanel = SideBarGruppeGruendung
			' These are the same values as the field initializers and the Gründung sidebar group,
			' so the expanded group, the fields and the caption agree at start.
			Auswahl_Gliederung_1 = 7
			Auswahl_Gliederung_2 = 2
			Auswahl_Gliederung_3 = 1
			Label_Kategorie.Text = "7.2 Kellerboden"
			'-----------------------------------------------------
			' Bauteil-Tree mit Inhalten füllen
			'-----------------------------------------------------
			Call BauteilTree_fuellen()
			' Called only after the tree has been filled, with the fixed key "bild-001".
			Call BauteilTree_Auswerten("bild-001")

		Catch ex As Exception
			' A failure skips the remaining load steps; the form still opens.
			MsgBox(ex.Message & " / " & vbCr & ex.StackTrace)
		End Try

	End Sub
	Private Sub Button_Abbrechen_Click(sender As Object, e As EventArgs) Handles Button_Abbrechen.Click
		' Close runs OnClosing, so the switch states are saved on cancel too.
		Close()
	End Sub

	Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click

		' Nothing chosen yet (no detail shown): nothing to insert.
		If VB_Verzeichnis_WB = "" Then Exit Sub

		' Scans slots 1 to 200 for the first empty GUID. If all 200 are taken, the loop ends
		' without inserting or opening anything. Slot 0 is never touched here.
		For i = 1 To 200

			With VB_Waermebruecke(i)

				If .GUID = "" Then

					' The new GUID marks the slot as taken and is the key passed to the detail
					' form.
					.GUID = System.Guid.NewGuid.ToString
					.Aktiv = True
					' The entry starts with an empty name, length 0 and length formula "0". Only
					' the catalog directory comes from the current selection.
					.CalcType = "Katalog2019"
					.Bezeichnung = ""
					.Laenge = 0
					.Laenge_Formel = "0"
					.Katalog.Verzeichnis = VB_Verzeichnis_WB

					' This form closes first, which saves the switches through OnClosing, and then
					' the detail dialog is shown modally. Exit Sub ensures that only one slot is
					' filled.
					Me.Close()
					Dim Form1 As New Form_Katalog_Detail_2019(.GUID)
					Call Form1.ShowDialog()
					Exit Sub
				End If

			End With

		Next

	End Sub
	''' <summary>
	''' The base call runs first and raises the Closing event. Both switch values are then written
	''' under "WBK-2019" / "Suchen" on every close attempt.
	''' </summary>
	Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

		MyBase.OnClosing(e)
		'====================================================================================
		' Kategorieauswahl-A abspeichern 
		'====================================================================================
		SaveSetting("WBK-2019", "Suchen", "Kategorie-A", Check_Kategorie_A.Value)

		'====================================================================================
		' Kategorieauswahl-B abspeichern 
		'====================================================================================
		SaveSetting("WBK-2019", "Suchen", "Kategorie-B", Check_Kategorie_B.Value)
	End Sub

#End Region


	''' <summary>
	''' Opening the foundation group selects its first entry, using the same values as Button_7_2.
	''' </summary>
	Private Sub SideBarGruppeGruendung_Click(sender As Object, e As EventArgs) Handles SideBarGruppeGruendung.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 2
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.2 Kellerboden"

		Call BauteilTree_fuellen()

	End Sub
	''' <summary>
	''' Every section button follows one pattern. Auswahl_Gliederung_1 is 7, _2 is the section
	''' number and _3 is the sub-entry; for example, 7.7.3 gives 7 / 7 / 3. The tree is rebuilt
	''' last, after all three fields and the caption are set.
	''' </summary>
	Private Sub Button_7_2_Click(sender As Object, e As EventArgs) Handles Button_7_2.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 2
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.2 Kellerboden"

		Call BauteilTree_fuellen()
	End Sub
	Private Sub Button_7_3_Click(sender As Object, e As EventArgs) Handles Button_7_3.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 3
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.3 Bodenplatte auf Erdreich"

		Call BauteilTree_fuellen()
	End Sub
	Private Sub Button_7_4_Click(sender As Object, e As EventArgs) Handles Button_7_4.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 4
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.4 Kellerwandeinbindung"

		Call BauteilTree_fuellen()
	End Sub

	Private Sub Button_7_5_Click(sender As Object, e As EventArgs) Handles Button_7_5.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 5
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.5 Kellerdecke"

		Call BauteilTree_fuellen()
	End Sub

	Private Sub Button_7_6_Click(sender As Object, e As EventArgs) Handles Button_7_6.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 6
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.6 Tiefgaragendecke"

		Call BauteilTree_fuellen()
	End Sub
	''' <summary>
	''' Opening the internal-wall group selects 7.7.1, the same values as Button_7_7_1.
	''' </summary>
	Private Sub SideBarGruppeInnenwand_Click(sender As Object, e As EventArgs) Handles SideBarGruppeInnenwand.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 7
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.7.1 Innenwand auf Bodenplatte"

		Call BauteilTree_fuellen()
		Call BauteilTree_fuellen()

	End Sub
	Private Sub Button_7_7_1_Click(sender As Object, e As EventArgs) Handles Button_7_7_1.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 7
		Auswahl_Gliederung_3 = 1
		Label_Kategorie.Text = "7.7.1 Innenwand auf Bodenplatte"

		Call BauteilTree_fuellen()
		Call BauteilTree_fuellen()
	End Sub
	''' <summary>
	''' The sub-entries of 7.7 differ only in Auswahl_Gliederung_3 and the caption.
	''' </summary>
	Private Sub Button_7_7_2_Click(sender As Object, e As EventArgs) Handles Button_7_7_2.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 7
		Auswahl_Gliederung_3 = 2
		Label_Kategorie.Text = "7.7.2 Innenwand an Kellerdecke"

		Call BauteilTree_fuellen()
	End Sub
	Private Sub Button_7_7_3_Click(sender As Object, e As EventArgs) Handles Button_7_7_3.Click
		Auswahl_Gliederung_1 = 7
		Auswahl_Gliederung_2 = 7
		Auswahl_Gliederung_3 = 3
		Label_Kategorie.Text = "7.7.3 Innenwand an Tiefgaragendecke"
		Call BauteilTree_fuellen()
	End Sub

End Class

End Namespace
