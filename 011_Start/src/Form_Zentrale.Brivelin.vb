Namespace Start
Partial Class Form_Zentrale
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Zentrale))
        Dim ButtonTool153 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Firmendaten")
        Dim ButtonTool154 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Beenden")
        Dim ButtonTool155 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Neu")
        Dim ButtonTool156 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Laden")
        Dim ButtonTool157 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern")
        Dim ButtonTool158 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern_unter")
        Dim ButtonTool159 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Drucken")
        Dim ButtonTool160 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_1")
        Dim ButtonTool161 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_2")
        Dim ButtonTool162 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_3")
        Dim ButtonTool163 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_4")
        Dim ButtonTool164 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_5")
        Dim ButtonTool165 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_6")
        Dim ButtonTool166 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_7")
        Dim ButtonTool167 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_8")
        Dim ButtonTool168 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_9")
        Dim ButtonTool169 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_10")
        Dim RibbonTab14 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Tab_Allgemeines")
        Dim RibbonGroup39 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Allgemeines")
        Dim ButtonTool170 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Randbedingungen")
        Dim ButtonTool171 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Projektdaten")
        Dim ButtonTool172 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Vorbemerkung")
        Dim ButtonTool173 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Berechnungen")
        Dim ButtonTool174 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bericht")
        Dim RibbonGroup40 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Bauelemente")
        Dim ButtonTool175 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bauelemente_Uebersicht")
        Dim RibbonTab15 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Tab_Hilfe")
        Dim RibbonGroup41 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Handbuch")
        Dim ButtonTool176 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Handbuch")
        Dim RibbonGroup42 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Software")
        Dim PopupMenuTool12 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Software")
        Dim RibbonGroup43 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Sprache")
        Dim PopupMenuTool13 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Sprache")
        Dim ButtonTool177 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Neu")
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool178 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Laden")
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance76 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool179 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern")
        Dim Appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool180 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Drucken")
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool181 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Beenden")
        Dim Appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance82 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool182 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern_unter")
        Dim Appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool183 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Firmendaten")
        Dim Appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool184 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Projektdaten")
        Dim Appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool185 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Vorbemerkung")
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool186 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Handbuch")
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool187 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_1")
        Dim ButtonTool188 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_2")
        Dim ButtonTool189 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_3")
        Dim ButtonTool190 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_4")
        Dim ButtonTool191 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_5")
        Dim ButtonTool192 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_6")
        Dim ButtonTool193 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_7")
        Dim ButtonTool194 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_8")
        Dim ButtonTool195 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_9")
        Dim ButtonTool196 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_10")
        Dim ButtonTool197 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Randbedingungen")
        Dim Appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool198 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bauelemente_Uebersicht")
        Dim Appearance95 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance96 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool14 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Software")
        Dim Appearance97 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance98 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool199 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Lizenzdatei_einlesen")
        Dim ButtonTool200 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Datensatztool")
        Dim ButtonTool201 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_MDI_schliessen")
        Dim ButtonTool202 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Versionsinfo")
        Dim ButtonTool203 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Info_Software")
        Dim ButtonTool204 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Lizenzdatei_einlesen")
        Dim Appearance99 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool205 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Testlizenz")
        Dim ButtonTool206 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_MDI_schliessen")
        Dim ButtonTool207 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Versionsinfo")
        Dim ButtonTool208 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Info_Software")
        Dim ButtonTool209 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bauelemente_einlesen")
        Dim Appearance100 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool210 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Berechnungen")
        Dim Appearance101 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool211 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bericht")
        Dim Appearance102 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool15 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Sprache")
        Dim Appearance103 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool212 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Deutsch")
        Dim ButtonTool213 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Englisch")
        Dim ButtonTool214 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Polnisch")
        Dim ButtonTool215 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Deutsch")
        Dim ButtonTool216 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Englisch")
        Dim ButtonTool217 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Polnisch")
        Dim ButtonTool218 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Datensatztool")
        Dim Appearance104 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DockAreaPane7 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, New System.Guid("a1d73517-1a38-49e1-a1ca-0e98e450a418"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("664145ec-cdb3-4459-bbce-9d7f74c5abfb"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("a1d73517-1a38-49e1-a1ca-0e98e450a418"), -1)
        Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("e5eeafd9-6cb6-494a-9972-a776e8807ba2"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("a1d73517-1a38-49e1-a1ca-0e98e450a418"), 1)
        Dim DockAreaPane8 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("48ef89cf-ba57-4c1f-9045-dc9e4d56e23d"))
        Dim DockAreaPane9 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("632195c5-2959-4a04-b343-218ab6418aea"))
        Dim DockableControlPane3 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("61d33fe2-0621-4560-b63b-0588dc58db74"), New System.Guid("48ef89cf-ba57-4c1f-9045-dc9e4d56e23d"), 0, New System.Guid("632195c5-2959-4a04-b343-218ab6418aea"), 0)
        Dim UltraStatusPanel3 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel5 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel4 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Firmendaten")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Beenden")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Neu")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Laden")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern_unter")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Drucken")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_1")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_2")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_3")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_4")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_5")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_6")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_7")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_8")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_9")
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_10")
        Dim RibbonTab3 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Tab_Allgemeines")
        Dim RibbonGroup5 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Allgemeines")
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Randbedingungen")
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Projektdaten")
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Vorbemerkung")
        Dim RibbonGroup6 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Bauelemente")
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bauelemente_Uebersicht")
        Dim RibbonTab4 As Infragistics.Win.UltraWinToolbars.RibbonTab = New Infragistics.Win.UltraWinToolbars.RibbonTab("Tab_Hilfe")
        Dim RibbonGroup7 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Handbuch")
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Handbuch")
        Dim RibbonGroup8 As Infragistics.Win.UltraWinToolbars.RibbonGroup = New Infragistics.Win.UltraWinToolbars.RibbonGroup("Group_Software")
        Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Software")
        Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Neu")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Laden")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Drucken")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Beenden")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Daten_Speichern_unter")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Firmendaten")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Projektdaten")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Vorbemerkung")
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Handbuch")
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_1")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_2")
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_3")
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_4")
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_5")
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_6")
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_7")
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_8")
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_9")
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Eintrag_Geladene_Dateien_10")
        Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Randbedingungen")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool44 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Bauelemente_Uebersicht")
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menue_Software")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool45 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Lizenzdatei_einlesen")
        Dim ButtonTool46 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Testlizenz")
        Dim ButtonTool47 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_MDI_schliessen")
        Dim ButtonTool48 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Versionsinfo")
        Dim ButtonTool49 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Info_Software")
        Dim ButtonTool50 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Lizenzdatei_einlesen")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool51 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Testlizenz")
        Dim ButtonTool52 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_MDI_schliessen")
        Dim ButtonTool53 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Versionsinfo")
        Dim ButtonTool54 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Menue_Info_Software")
        Me.Chart_Ergebnisse = New Infragistics.Win.Misc.UltraPanel()
        Me.Panel_Ergebnisse = New System.Windows.Forms.Panel()
        Me.Panel_Reserve = New Infragistics.Win.Misc.UltraPanel()
        Me.Panel_Reservex = New System.Windows.Forms.Panel()
        Me.Panel_Plausibilitaetspruefung = New Infragistics.Win.Misc.UltraPanel()
        Me.TreeView_Plausibilitaetspruefung = New System.Windows.Forms.TreeView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraTabbedMdiManager1 = New Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(Me.components)
        Me._Form_Zentrale_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._Form_Zentrale_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._Form_Zentrale_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._Form_ZentraleUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._Form_ZentraleUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._Form_ZentraleUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._Form_ZentraleUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._Form_ZentraleAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl()
        Me.DockableWindow3 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea3 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea4 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.UltraStatusBar = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.InboxControlStyler1 = New Infragistics.Win.AppStyling.Runtime.InboxControlStyler(Me.components)
        Me.PanelVELVATIXDemoversion = New System.Windows.Forms.Panel()
        Me.Button_Demoversion = New System.Windows.Forms.Button()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.Button_VELVATIX_Lizenz_einlesen = New System.Windows.Forms.Button()
        Me.Button_VELVATIX_pruefen = New System.Windows.Forms.Button()
        Me.PanelDemoversion = New System.Windows.Forms.Panel()
        Me.TextBox_Hardware_ID = New System.Windows.Forms.TextBox()
        Me.Label_Hinweis_Starts = New System.Windows.Forms.Label()
        Me.Label_max_Starts = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_Lizenzdatei_laden = New System.Windows.Forms.Button()
        Me.Button_Demo_starten = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.UltraToolbarsManager2 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.UltraToolbarsDockArea1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsDockArea2 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsDockArea3 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsDockArea4 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.Chart_Ergebnisse.ClientArea.SuspendLayout()
        Me.Chart_Ergebnisse.SuspendLayout()
        Me.Panel_Reserve.ClientArea.SuspendLayout()
        Me.Panel_Reserve.SuspendLayout()
        Me.Panel_Plausibilitaetspruefung.ClientArea.SuspendLayout()
        Me.Panel_Plausibilitaetspruefung.SuspendLayout()
        CType(Me.UltraTabbedMdiManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Form_ZentraleAutoHideControl.SuspendLayout()
        Me.DockableWindow3.SuspendLayout()
        Me.DockableWindow1.SuspendLayout()
        Me.DockableWindow2.SuspendLayout()
        CType(Me.UltraStatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InboxControlStyler1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelVELVATIXDemoversion.SuspendLayout()
        Me.PanelDemoversion.SuspendLayout()
        CType(Me.UltraToolbarsManager2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chart_Ergebnisse
        '
        '
        'Chart_Ergebnisse.ClientArea
        '
        Me.Chart_Ergebnisse.ClientArea.Controls.Add(Me.Panel_Ergebnisse)
        resources.ApplyResources(Me.Chart_Ergebnisse, "Chart_Ergebnisse")
        Me.Chart_Ergebnisse.Name = "Chart_Ergebnisse"
        '
        'Panel_Ergebnisse
        '
        Me.Panel_Ergebnisse.BackColor = System.Drawing.Color.AliceBlue
        resources.ApplyResources(Me.Panel_Ergebnisse, "Panel_Ergebnisse")
        Me.Panel_Ergebnisse.Name = "Panel_Ergebnisse"
        Me.InboxControlStyler1.SetStyleSettings(Me.Panel_Ergebnisse, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Panel_Reserve
        '
        '
        'Panel_Reserve.ClientArea
        '
        Me.Panel_Reserve.ClientArea.Controls.Add(Me.Panel_Reservex)
        resources.ApplyResources(Me.Panel_Reserve, "Panel_Reserve")
        Me.Panel_Reserve.Name = "Panel_Reserve"
        '
        'Panel_Reservex
        '
        Me.Panel_Reservex.BackColor = System.Drawing.Color.AliceBlue
        resources.ApplyResources(Me.Panel_Reservex, "Panel_Reservex")
        Me.Panel_Reservex.Name = "Panel_Reservex"
        Me.InboxControlStyler1.SetStyleSettings(Me.Panel_Reservex, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Panel_Plausibilitaetspruefung
        '
        '
        'Panel_Plausibilitaetspruefung.ClientArea
        '
        Me.Panel_Plausibilitaetspruefung.ClientArea.Controls.Add(Me.TreeView_Plausibilitaetspruefung)
        resources.ApplyResources(Me.Panel_Plausibilitaetspruefung, "Panel_Plausibilitaetspruefung")
        Me.Panel_Plausibilitaetspruefung.Name = "Panel_Plausibilitaetspruefung"
        '
        'TreeView_Plausibilitaetspruefung
        '
        Me.TreeView_Plausibilitaetspruefung.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        resources.ApplyResources(Me.TreeView_Plausibilitaetspruefung, "TreeView_Plausibilitaetspruefung")
        Me.TreeView_Plausibilitaetspruefung.ForeColor = System.Drawing.Color.DarkRed
        Me.TreeView_Plausibilitaetspruefung.FullRowSelect = True
        Me.TreeView_Plausibilitaetspruefung.Name = "TreeView_Plausibilitaetspruefung"
        Me.TreeView_Plausibilitaetspruefung.Nodes.AddRange(New System.Windows.Forms.TreeNode() {If(CType(resources.GetObject("TreeView_Plausibilitaetspruefung.Nodes"), System.Windows.Forms.TreeNode), New System.Windows.Forms.TreeNode())})
        Me.TreeView_Plausibilitaetspruefung.ShowLines = False
        Me.InboxControlStyler1.SetStyleSettings(Me.TreeView_Plausibilitaetspruefung, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        If Me.ImageList.Images.Count = 0 Then Me.ImageList.Images.AddRange(Enumerable.Range(0, 30).Select(Function(i) CType(New System.Drawing.Bitmap(16, 16), System.Drawing.Image)).ToArray())
        Me.ImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList.Images.SetKeyName(0, "New.ico")
        Me.ImageList.Images.SetKeyName(1, "Open.ico")
        Me.ImageList.Images.SetKeyName(2, "Save.ico")
        Me.ImageList.Images.SetKeyName(3, "Save As.ico")
        Me.ImageList.Images.SetKeyName(4, "Save.ico")
        Me.ImageList.Images.SetKeyName(5, "Print.ico")
        Me.ImageList.Images.SetKeyName(6, "Preview.ico")
        Me.ImageList.Images.SetKeyName(7, "Card.ico")
        Me.ImageList.Images.SetKeyName(8, "Delete.ico")
        Me.ImageList.Images.SetKeyName(9, "Files2.gif")
        Me.ImageList.Images.SetKeyName(10, "Files12.gif")
        Me.ImageList.Images.SetKeyName(11, "Filestext.gif")
        Me.ImageList.Images.SetKeyName(12, "Folderblue.gif")
        Me.ImageList.Images.SetKeyName(13, "Foldergrape.gif")
        Me.ImageList.Images.SetKeyName(14, "Foldergray.gif")
        Me.ImageList.Images.SetKeyName(15, "Foldergreen.gif")
        Me.ImageList.Images.SetKeyName(16, "Folderred.gif")
        Me.ImageList.Images.SetKeyName(17, "Folderyellow.gif")
        Me.ImageList.Images.SetKeyName(18, "Cd.gif")
        Me.ImageList.Images.SetKeyName(19, "Cdr.gif")
        Me.ImageList.Images.SetKeyName(20, "Computer.gif")
        Me.ImageList.Images.SetKeyName(21, "Exec.gif")
        Me.ImageList.Images.SetKeyName(22, "Filesedit.gif")
        Me.ImageList.Images.SetKeyName(23, "Folderdownloads.gif")
        Me.ImageList.Images.SetKeyName(24, "Folderedit.gif")
        Me.ImageList.Images.SetKeyName(25, "Folderfind.gif")
        Me.ImageList.Images.SetKeyName(26, "Home1.gif")
        Me.ImageList.Images.SetKeyName(27, "Mail.gif")
        Me.ImageList.Images.SetKeyName(28, "Trash.gif")
        Me.ImageList.Images.SetKeyName(29, "Doc-Acrobat.ico")
        '
        'UltraTabbedMdiManager1
        '
        Me.UltraTabbedMdiManager1.MdiParent = Me
        Me.UltraTabbedMdiManager1.ShowToolTips = False
        Me.UltraTabbedMdiManager1.TabGroupSettings.CloseButtonLocation = Infragistics.Win.UltraWinTabs.TabCloseButtonLocation.HeaderArea
        Me.UltraTabbedMdiManager1.TabSettings.CloseButtonAlignment = Infragistics.Win.UltraWinTabs.TabCloseButtonAlignment.Left
        Me.UltraTabbedMdiManager1.ViewStyle = Infragistics.Win.UltraWinTabbedMdi.ViewStyle.VisualStudio2005
        '
        '_Form_Zentrale_Toolbars_Dock_Area_Left
        '
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.InitialResizeAreaExtent = 8
        resources.ApplyResources(Me._Form_Zentrale_Toolbars_Dock_Area_Left, "_Form_Zentrale_Toolbars_Dock_Area_Left")
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.Name = "_Form_Zentrale_Toolbars_Dock_Area_Left"
        Me._Form_Zentrale_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.UltraToolbarsManager1.ImageListSmall = Me.ImageList
        Me.UltraToolbarsManager1.IsGlassSupported = False
        Me.UltraToolbarsManager1.MenuAnimationStyle = Infragistics.Win.UltraWinToolbars.MenuAnimationStyle.Slide
        Me.UltraToolbarsManager1.Ribbon.ApplicationMenu.FooterToolbar.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool153, ButtonTool154})
        ButtonTool156.InstanceProps.IsFirstInGroup = True
        ButtonTool159.InstanceProps.IsFirstInGroup = True
        Me.UltraToolbarsManager1.Ribbon.ApplicationMenu.ToolAreaLeft.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool155, ButtonTool156, ButtonTool157, ButtonTool158, ButtonTool159})
        Me.UltraToolbarsManager1.Ribbon.ApplicationMenu.ToolAreaRight.MinWidth = 500
        Me.UltraToolbarsManager1.Ribbon.ApplicationMenu.ToolAreaRight.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool160, ButtonTool161, ButtonTool162, ButtonTool163, ButtonTool164, ButtonTool165, ButtonTool166, ButtonTool167, ButtonTool168, ButtonTool169})
        Me.UltraToolbarsManager1.Ribbon.ApplicationMenuButtonImage = CType(resources.GetObject("UltraToolbarsManager1.Ribbon.ApplicationMenuButtonImage"), System.Drawing.Image)
        Me.UltraToolbarsManager1.Ribbon.DisplayMode = Infragistics.Win.UltraWinToolbars.RibbonDisplayMode.ShowCaptionAndDescriptionOnToolsWhereAppropriate
        resources.ApplyResources(RibbonTab14, "RibbonTab3")
        resources.ApplyResources(RibbonGroup39, "RibbonGroup5")
        ButtonTool170.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool171.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool171.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Normal
        ButtonTool172.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool173.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool174.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup39.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool170, ButtonTool171, ButtonTool172, ButtonTool173, ButtonTool174})
        resources.ApplyResources(RibbonGroup40, "RibbonGroup6")
        ButtonTool175.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup40.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool175})
        RibbonTab14.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {RibbonGroup39, RibbonGroup40})
        resources.ApplyResources(RibbonTab15, "RibbonTab4")
        resources.ApplyResources(RibbonGroup41, "RibbonGroup7")
        ButtonTool176.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup41.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool176})
        resources.ApplyResources(RibbonGroup42, "RibbonGroup8")
        PopupMenuTool12.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup42.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool12})
        resources.ApplyResources(RibbonGroup43, "RibbonGroup9")
        PopupMenuTool13.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup43.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool13})
        RibbonTab15.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {RibbonGroup41, RibbonGroup42, RibbonGroup43})
        Me.UltraToolbarsManager1.Ribbon.NonInheritedRibbonTabs.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonTab() {RibbonTab14, RibbonTab15})
        Me.UltraToolbarsManager1.Ribbon.Visible = True
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2003
        Appearance73.Image = Global.My.Resources.Resources.Image_0001
        ButtonTool177.SharedPropsInternal.AppearancesLarge.Appearance = Appearance73
        Appearance74.Image = "New.ico"
        ButtonTool177.SharedPropsInternal.AppearancesSmall.Appearance = Appearance74
        resources.ApplyResources(ButtonTool177.SharedPropsInternal, "ButtonTool79.SharedPropsInternal")
        ButtonTool177.ForceApplyResources = "SharedPropsInternal"
        Appearance75.Image = Global.My.Resources.Resources.Image_0011
        ButtonTool178.SharedPropsInternal.AppearancesLarge.Appearance = Appearance75
        Appearance76.Image = "Open.ico"
        ButtonTool178.SharedPropsInternal.AppearancesSmall.Appearance = Appearance76
        resources.ApplyResources(ButtonTool178.SharedPropsInternal, "ButtonTool80.SharedPropsInternal")
        ButtonTool178.ForceApplyResources = "SharedPropsInternal"
        Appearance77.Image = Global.My.Resources.Resources.Image_0021
        ButtonTool179.SharedPropsInternal.AppearancesLarge.Appearance = Appearance77
        Appearance78.Image = "Save.ico"
        ButtonTool179.SharedPropsInternal.AppearancesSmall.Appearance = Appearance78
        resources.ApplyResources(ButtonTool179.SharedPropsInternal, "ButtonTool81.SharedPropsInternal")
        ButtonTool179.SharedPropsInternal.Enabled = False
        ButtonTool179.ForceApplyResources = "SharedPropsInternal"
        Appearance79.Image = Global.My.Resources.Resources.Image_0031
        ButtonTool180.SharedPropsInternal.AppearancesLarge.Appearance = Appearance79
        Appearance80.Image = "Print.ico"
        ButtonTool180.SharedPropsInternal.AppearancesSmall.Appearance = Appearance80
        resources.ApplyResources(ButtonTool180.SharedPropsInternal, "ButtonTool82.SharedPropsInternal")
        ButtonTool180.ForceApplyResources = "SharedPropsInternal"
        Appearance81.Image = Global.My.Resources.Resources.close_window
        ButtonTool181.SharedPropsInternal.AppearancesLarge.Appearance = Appearance81
        Appearance82.Image = Global.My.Resources.Resources.close_window1
        ButtonTool181.SharedPropsInternal.AppearancesSmall.Appearance = Appearance82
        resources.ApplyResources(ButtonTool181.SharedPropsInternal, "ButtonTool83.SharedPropsInternal")
        ButtonTool181.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnLeft
        ButtonTool181.ForceApplyResources = "SharedPropsInternal"
        Appearance83.Image = Global.My.Resources.Resources.save_as
        ButtonTool182.SharedPropsInternal.AppearancesLarge.Appearance = Appearance83
        Appearance84.Image = "Save As.ico"
        ButtonTool182.SharedPropsInternal.AppearancesSmall.Appearance = Appearance84
        resources.ApplyResources(ButtonTool182.SharedPropsInternal, "ButtonTool84.SharedPropsInternal")
        ButtonTool182.ForceApplyResources = "SharedPropsInternal"
        Appearance85.Image = Global.My.Resources.Resources.gear
        ButtonTool183.SharedPropsInternal.AppearancesLarge.Appearance = Appearance85
        Appearance86.Image = Global.My.Resources.Resources.gear1
        ButtonTool183.SharedPropsInternal.AppearancesSmall.Appearance = Appearance86
        resources.ApplyResources(ButtonTool183.SharedPropsInternal, "ButtonTool85.SharedPropsInternal")
        ButtonTool183.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnLeft
        ButtonTool183.ForceApplyResources = "SharedPropsInternal"
        Appearance87.Image = Global.My.Resources.Resources.document_color_red
        ButtonTool184.SharedPropsInternal.AppearancesLarge.Appearance = Appearance87
        Appearance88.Image = "Files12.gif"
        ButtonTool184.SharedPropsInternal.AppearancesSmall.Appearance = Appearance88
        resources.ApplyResources(ButtonTool184.SharedPropsInternal, "ButtonTool86.SharedPropsInternal")
        ButtonTool184.ForceApplyResources = "SharedPropsInternal"
        Appearance89.Image = Global.My.Resources.Resources.document_color_blue
        ButtonTool185.SharedPropsInternal.AppearancesLarge.Appearance = Appearance89
        Appearance90.Image = "Foldergrape.gif"
        ButtonTool185.SharedPropsInternal.AppearancesSmall.Appearance = Appearance90
        resources.ApplyResources(ButtonTool185.SharedPropsInternal, "ButtonTool87.SharedPropsInternal")
        ButtonTool185.ForceApplyResources = "SharedPropsInternal"
        Appearance91.Image = Global.My.Resources.Resources.document_acrobat
        ButtonTool186.SharedPropsInternal.AppearancesLarge.Appearance = Appearance91
        Appearance92.Image = "Doc-Acrobat.ico"
        ButtonTool186.SharedPropsInternal.AppearancesSmall.Appearance = Appearance92
        resources.ApplyResources(ButtonTool186.SharedPropsInternal, "ButtonTool88.SharedPropsInternal")
        ButtonTool186.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool187.SharedPropsInternal, "ButtonTool89.SharedPropsInternal")
        ButtonTool187.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool188.SharedPropsInternal, "ButtonTool90.SharedPropsInternal")
        ButtonTool188.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool189.SharedPropsInternal, "ButtonTool91.SharedPropsInternal")
        ButtonTool189.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool190.SharedPropsInternal, "ButtonTool92.SharedPropsInternal")
        ButtonTool190.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool191.SharedPropsInternal, "ButtonTool93.SharedPropsInternal")
        ButtonTool191.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool192.SharedPropsInternal, "ButtonTool94.SharedPropsInternal")
        ButtonTool192.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool193.SharedPropsInternal, "ButtonTool95.SharedPropsInternal")
        ButtonTool193.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool194.SharedPropsInternal, "ButtonTool96.SharedPropsInternal")
        ButtonTool194.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool195.SharedPropsInternal, "ButtonTool97.SharedPropsInternal")
        ButtonTool195.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool196.SharedPropsInternal, "ButtonTool98.SharedPropsInternal")
        ButtonTool196.ForceApplyResources = "SharedPropsInternal"
        Appearance93.Image = Global.My.Resources.Resources.document_color_green
        ButtonTool197.SharedPropsInternal.AppearancesLarge.Appearance = Appearance93
        Appearance94.Image = "Foldergreen.gif"
        ButtonTool197.SharedPropsInternal.AppearancesSmall.Appearance = Appearance94
        resources.ApplyResources(ButtonTool197.SharedPropsInternal, "ButtonTool99.SharedPropsInternal")
        ButtonTool197.ForceApplyResources = "SharedPropsInternal"
        Appearance95.Image = Global.My.Resources.Resources.logs
        ButtonTool198.SharedPropsInternal.AppearancesLarge.Appearance = Appearance95
        Appearance96.Image = "Folderred.gif"
        ButtonTool198.SharedPropsInternal.AppearancesSmall.Appearance = Appearance96
        resources.ApplyResources(ButtonTool198.SharedPropsInternal, "ButtonTool100.SharedPropsInternal")
        ButtonTool198.ForceApplyResources = "SharedPropsInternal"
        Appearance97.Image = Global.My.Resources.Resources.certificate
        PopupMenuTool14.SharedPropsInternal.AppearancesLarge.Appearance = Appearance97
        Appearance98.Image = "Folderred.gif"
        PopupMenuTool14.SharedPropsInternal.AppearancesSmall.Appearance = Appearance98
        resources.ApplyResources(PopupMenuTool14.SharedPropsInternal, "PopupMenuTool4.SharedPropsInternal")
        ButtonTool199.InstanceProps.IsFirstInGroup = True
        ButtonTool200.InstanceProps.IsFirstInGroup = True
        ButtonTool202.InstanceProps.IsFirstInGroup = True
        ButtonTool203.InstanceProps.IsFirstInGroup = True
        PopupMenuTool14.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool199, ButtonTool200, ButtonTool201, ButtonTool202, ButtonTool203})
        PopupMenuTool14.ForceApplyResources = "SharedPropsInternal"
        Appearance99.Image = "Open.ico"
        ButtonTool204.SharedPropsInternal.AppearancesSmall.Appearance = Appearance99
        resources.ApplyResources(ButtonTool204.SharedPropsInternal, "ButtonTool105.SharedPropsInternal")
        ButtonTool204.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool205.SharedPropsInternal, "ButtonTool106.SharedPropsInternal")
        ButtonTool205.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool206.SharedPropsInternal, "ButtonTool107.SharedPropsInternal")
        ButtonTool206.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool207.SharedPropsInternal, "ButtonTool108.SharedPropsInternal")
        ButtonTool207.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool208.SharedPropsInternal, "ButtonTool109.SharedPropsInternal")
        ButtonTool208.ForceApplyResources = "SharedPropsInternal"
        Appearance100.Image = "Foldergreen.gif"
        ButtonTool209.SharedPropsInternal.AppearancesSmall.Appearance = Appearance100
        resources.ApplyResources(ButtonTool209.SharedPropsInternal, "ButtonTool13.SharedPropsInternal")
        ButtonTool209.ForceApplyResources = "SharedPropsInternal"
        Appearance101.Image = Global.My.Resources.Resources.document
        ButtonTool210.SharedPropsInternal.AppearancesLarge.Appearance = Appearance101
        resources.ApplyResources(ButtonTool210.SharedPropsInternal, "ButtonTool111.SharedPropsInternal")
        ButtonTool210.ForceApplyResources = "SharedPropsInternal"
        Appearance102.Image = Global.My.Resources.Resources.document_font
        ButtonTool211.SharedPropsInternal.AppearancesLarge.Appearance = Appearance102
        resources.ApplyResources(ButtonTool211.SharedPropsInternal, "ButtonTool113.SharedPropsInternal")
        ButtonTool211.ForceApplyResources = "SharedPropsInternal"
        Appearance103.Image = Global.My.Resources.Resources.computer_user
        PopupMenuTool15.SharedPropsInternal.AppearancesLarge.Appearance = Appearance103
        resources.ApplyResources(PopupMenuTool15.SharedPropsInternal, "PopupMenuTool6.SharedPropsInternal")
        PopupMenuTool15.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool212, ButtonTool213, ButtonTool214})
        PopupMenuTool15.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool215.SharedPropsInternal, "ButtonTool119.SharedPropsInternal")
        ButtonTool215.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool216.SharedPropsInternal, "ButtonTool120.SharedPropsInternal")
        ButtonTool216.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool217.SharedPropsInternal, "ButtonTool121.SharedPropsInternal")
        ButtonTool217.ForceApplyResources = "SharedPropsInternal"
        Appearance104.Image = "Exec.gif"
        ButtonTool218.SharedPropsInternal.AppearancesLarge.Appearance = Appearance104
        resources.ApplyResources(ButtonTool218.SharedPropsInternal, "ButtonTool115.SharedPropsInternal")
        ButtonTool218.ForceApplyResources = "SharedPropsInternal"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool177, ButtonTool178, ButtonTool179, ButtonTool180, ButtonTool181, ButtonTool182, ButtonTool183, ButtonTool184, ButtonTool185, ButtonTool186, ButtonTool187, ButtonTool188, ButtonTool189, ButtonTool190, ButtonTool191, ButtonTool192, ButtonTool193, ButtonTool194, ButtonTool195, ButtonTool196, ButtonTool197, ButtonTool198, PopupMenuTool14, ButtonTool204, ButtonTool205, ButtonTool206, ButtonTool207, ButtonTool208, ButtonTool209, ButtonTool210, ButtonTool211, PopupMenuTool15, ButtonTool215, ButtonTool216, ButtonTool217, ButtonTool218})
        Me.UltraToolbarsManager1.Visible = False
        '
        '_Form_Zentrale_Toolbars_Dock_Area_Right
        '
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.InitialResizeAreaExtent = 8
        resources.ApplyResources(Me._Form_Zentrale_Toolbars_Dock_Area_Right, "_Form_Zentrale_Toolbars_Dock_Area_Right")
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.Name = "_Form_Zentrale_Toolbars_Dock_Area_Right"
        Me._Form_Zentrale_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_Form_Zentrale_Toolbars_Dock_Area_Top
        '
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._Form_Zentrale_Toolbars_Dock_Area_Top, "_Form_Zentrale_Toolbars_Dock_Area_Top")
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.Name = "_Form_Zentrale_Toolbars_Dock_Area_Top"
        Me._Form_Zentrale_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_Form_Zentrale_Toolbars_Dock_Area_Bottom
        '
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._Form_Zentrale_Toolbars_Dock_Area_Bottom, "_Form_Zentrale_Toolbars_Dock_Area_Bottom")
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.Name = "_Form_Zentrale_Toolbars_Dock_Area_Bottom"
        Me._Form_Zentrale_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraDockManager1
        '
        Me.UltraDockManager1.CaptionStyle = Infragistics.Win.UltraWinDock.CaptionStyle.VisualStudio2005
        Me.UltraDockManager1.CompressUnpinnedTabs = False
        DockAreaPane7.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane7.DockedBefore = New System.Guid("48ef89cf-ba57-4c1f-9045-dc9e4d56e23d")
        DockableControlPane1.Control = Me.Chart_Ergebnisse
        DockableControlPane1.FlyoutSize = New System.Drawing.Size(215, -1)
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(836, 149, 232, 329)
        DockableControlPane1.Pinned = False
        DockableControlPane1.Size = New System.Drawing.Size(100, 100)
        DockableControlPane2.Control = Me.Panel_Reserve
        DockableControlPane2.FlyoutSize = New System.Drawing.Size(215, -1)
        DockableControlPane2.OriginalControlBounds = New System.Drawing.Rectangle(422, 75, 185, 241)
        DockableControlPane2.Pinned = False
        DockableControlPane2.Size = New System.Drawing.Size(100, 100)
        DockAreaPane7.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1, DockableControlPane2})
        DockAreaPane7.SelectedTabIndex = 1
        DockAreaPane7.Size = New System.Drawing.Size(215, 443)
        DockAreaPane8.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.HorizontalSplit
        DockAreaPane8.DockedBefore = New System.Guid("632195c5-2959-4a04-b343-218ab6418aea")
        DockAreaPane8.FloatingLocation = New System.Drawing.Point(29, 404)
        DockAreaPane8.Size = New System.Drawing.Size(815, 95)
        DockAreaPane9.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.HorizontalSplit
        DockAreaPane9.FloatingLocation = New System.Drawing.Point(29, 404)
        DockableControlPane3.Control = Me.Panel_Plausibilitaetspruefung
        DockableControlPane3.FlyoutSize = New System.Drawing.Size(-1, 78)
        DockableControlPane3.OriginalControlBounds = New System.Drawing.Rectangle(158, 222, 760, 57)
        DockableControlPane3.Pinned = False
        DockableControlPane3.Size = New System.Drawing.Size(100, 100)
        DockAreaPane9.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane3})
        DockAreaPane9.Size = New System.Drawing.Size(1038, 78)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane7, DockAreaPane8, DockAreaPane9})
        Me.UltraDockManager1.HostControl = Me
        Me.UltraDockManager1.ShowCloseButton = False
        Me.UltraDockManager1.ShowMenuButton = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.WindowStyle = Infragistics.Win.UltraWinDock.WindowStyle.VS2005Document
        '
        '_Form_ZentraleUnpinnedTabAreaLeft
        '
        resources.ApplyResources(Me._Form_ZentraleUnpinnedTabAreaLeft, "_Form_ZentraleUnpinnedTabAreaLeft")
        Me._Form_ZentraleUnpinnedTabAreaLeft.Name = "_Form_ZentraleUnpinnedTabAreaLeft"
        Me._Form_ZentraleUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me._Form_ZentraleUnpinnedTabAreaLeft, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        '_Form_ZentraleUnpinnedTabAreaRight
        '
        resources.ApplyResources(Me._Form_ZentraleUnpinnedTabAreaRight, "_Form_ZentraleUnpinnedTabAreaRight")
        Me._Form_ZentraleUnpinnedTabAreaRight.Name = "_Form_ZentraleUnpinnedTabAreaRight"
        Me._Form_ZentraleUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me._Form_ZentraleUnpinnedTabAreaRight, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        '_Form_ZentraleUnpinnedTabAreaTop
        '
        resources.ApplyResources(Me._Form_ZentraleUnpinnedTabAreaTop, "_Form_ZentraleUnpinnedTabAreaTop")
        Me._Form_ZentraleUnpinnedTabAreaTop.Name = "_Form_ZentraleUnpinnedTabAreaTop"
        Me._Form_ZentraleUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me._Form_ZentraleUnpinnedTabAreaTop, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        '_Form_ZentraleUnpinnedTabAreaBottom
        '
        resources.ApplyResources(Me._Form_ZentraleUnpinnedTabAreaBottom, "_Form_ZentraleUnpinnedTabAreaBottom")
        Me._Form_ZentraleUnpinnedTabAreaBottom.Name = "_Form_ZentraleUnpinnedTabAreaBottom"
        Me._Form_ZentraleUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me._Form_ZentraleUnpinnedTabAreaBottom, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        '_Form_ZentraleAutoHideControl
        '
        Me._Form_ZentraleAutoHideControl.Controls.Add(Me.DockableWindow3)
        Me._Form_ZentraleAutoHideControl.Controls.Add(Me.DockableWindow1)
        Me._Form_ZentraleAutoHideControl.Controls.Add(Me.DockableWindow2)
        resources.ApplyResources(Me._Form_ZentraleAutoHideControl, "_Form_ZentraleAutoHideControl")
        Me._Form_ZentraleAutoHideControl.Name = "_Form_ZentraleAutoHideControl"
        Me._Form_ZentraleAutoHideControl.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me._Form_ZentraleAutoHideControl, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'DockableWindow3
        '
        Me.DockableWindow3.Controls.Add(Me.Chart_Ergebnisse)
        resources.ApplyResources(Me.DockableWindow3, "DockableWindow3")
        Me.DockableWindow3.Name = "DockableWindow3"
        Me.DockableWindow3.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.DockableWindow3, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Controls.Add(Me.Panel_Reserve)
        resources.ApplyResources(Me.DockableWindow1, "DockableWindow1")
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.DockableWindow1, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'DockableWindow2
        '
        Me.DockableWindow2.Controls.Add(Me.Panel_Plausibilitaetspruefung)
        resources.ApplyResources(Me.DockableWindow2, "DockableWindow2")
        Me.DockableWindow2.Name = "DockableWindow2"
        Me.DockableWindow2.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.DockableWindow2, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'WindowDockingArea1
        '
        resources.ApplyResources(Me.WindowDockingArea1, "WindowDockingArea1")
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.WindowDockingArea1, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'WindowDockingArea3
        '
        resources.ApplyResources(Me.WindowDockingArea3, "WindowDockingArea3")
        Me.WindowDockingArea3.Name = "WindowDockingArea3"
        Me.WindowDockingArea3.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.WindowDockingArea3, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'WindowDockingArea4
        '
        resources.ApplyResources(Me.WindowDockingArea4, "WindowDockingArea4")
        Me.WindowDockingArea4.Name = "WindowDockingArea4"
        Me.WindowDockingArea4.Owner = Me.UltraDockManager1
        Me.InboxControlStyler1.SetStyleSettings(Me.WindowDockingArea4, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'UltraStatusBar
        '
        resources.ApplyResources(Me.UltraStatusBar, "UltraStatusBar")
        Me.UltraStatusBar.Name = "UltraStatusBar"
        UltraStatusPanel3.Key = "StatusLabelHerstellername"
        UltraStatusPanel3.Width = 230
        resources.ApplyResources(UltraStatusPanel3, "UltraStatusPanel1")
        resources.ApplyResources(UltraStatusPanel3.KeyStateInfo, "UltraStatusPanel1.KeyStateInfo")
        resources.ApplyResources(UltraStatusPanel3.ProgressBarInfo, "UltraStatusPanel1.ProgressBarInfo")
        UltraStatusPanel3.ForceApplyResources = "|KeyStateInfo|ProgressBarInfo"
        UltraStatusPanel5.Key = "StripStatusLizenz"
        UltraStatusPanel5.Width = 80
        resources.ApplyResources(UltraStatusPanel5, "UltraStatusPanel2")
        resources.ApplyResources(UltraStatusPanel5.KeyStateInfo, "UltraStatusPanel2.KeyStateInfo")
        resources.ApplyResources(UltraStatusPanel5.ProgressBarInfo, "UltraStatusPanel2.ProgressBarInfo")
        UltraStatusPanel5.ForceApplyResources = "|KeyStateInfo|ProgressBarInfo"
        UltraStatusPanel4.Key = "StatusLabelLizenz"
        UltraStatusPanel4.Width = 300
        resources.ApplyResources(UltraStatusPanel4, "UltraStatusPanel3")
        resources.ApplyResources(UltraStatusPanel4.KeyStateInfo, "UltraStatusPanel3.KeyStateInfo")
        resources.ApplyResources(UltraStatusPanel4.ProgressBarInfo, "UltraStatusPanel3.ProgressBarInfo")
        UltraStatusPanel4.ForceApplyResources = "|KeyStateInfo|ProgressBarInfo"
        Me.UltraStatusBar.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel3, UltraStatusPanel5, UltraStatusPanel4})
        Me.UltraStatusBar.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.XP
        '
        'InboxControlStyler1
        '
        '
        'PanelVELVATIXDemoversion
        '
        resources.ApplyResources(Me.PanelVELVATIXDemoversion, "PanelVELVATIXDemoversion")
        Me.PanelVELVATIXDemoversion.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelVELVATIXDemoversion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelVELVATIXDemoversion.Controls.Add(Me.Button_Demoversion)
        Me.PanelVELVATIXDemoversion.Controls.Add(Me.listBox1)
        Me.PanelVELVATIXDemoversion.Controls.Add(Me.Button_VELVATIX_Lizenz_einlesen)
        Me.PanelVELVATIXDemoversion.Controls.Add(Me.Button_VELVATIX_pruefen)
        Me.PanelVELVATIXDemoversion.Name = "PanelVELVATIXDemoversion"
        Me.InboxControlStyler1.SetStyleSettings(Me.PanelVELVATIXDemoversion, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Button_Demoversion
        '
        resources.ApplyResources(Me.Button_Demoversion, "Button_Demoversion")
        Me.Button_Demoversion.Name = "Button_Demoversion"
        Me.InboxControlStyler1.SetStyleSettings(Me.Button_Demoversion, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.Button_Demoversion.UseVisualStyleBackColor = True
        '
        'listBox1
        '
        Me.listBox1.FormattingEnabled = True
        resources.ApplyResources(Me.listBox1, "listBox1")
        Me.listBox1.Name = "listBox1"
        Me.InboxControlStyler1.SetStyleSettings(Me.listBox1, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Button_VELVATIX_Lizenz_einlesen
        '
        resources.ApplyResources(Me.Button_VELVATIX_Lizenz_einlesen, "Button_VELVATIX_Lizenz_einlesen")
        Me.Button_VELVATIX_Lizenz_einlesen.Name = "Button_VELVATIX_Lizenz_einlesen"
        Me.InboxControlStyler1.SetStyleSettings(Me.Button_VELVATIX_Lizenz_einlesen, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.Button_VELVATIX_Lizenz_einlesen.UseVisualStyleBackColor = True
        '
        'Button_VELVATIX_pruefen
        '
        resources.ApplyResources(Me.Button_VELVATIX_pruefen, "Button_VELVATIX_pruefen")
        Me.Button_VELVATIX_pruefen.Name = "Button_VELVATIX_pruefen"
        Me.InboxControlStyler1.SetStyleSettings(Me.Button_VELVATIX_pruefen, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.Button_VELVATIX_pruefen.UseVisualStyleBackColor = True
        '
        'PanelDemoversion
        '
        resources.ApplyResources(Me.PanelDemoversion, "PanelDemoversion")
        Me.PanelDemoversion.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelDemoversion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelDemoversion.Controls.Add(Me.TextBox_Hardware_ID)
        Me.PanelDemoversion.Controls.Add(Me.Label_Hinweis_Starts)
        Me.PanelDemoversion.Controls.Add(Me.Label_max_Starts)
        Me.PanelDemoversion.Controls.Add(Me.Label2)
        Me.PanelDemoversion.Controls.Add(Me.Button_Lizenzdatei_laden)
        Me.PanelDemoversion.Controls.Add(Me.Button_Demo_starten)
        Me.PanelDemoversion.Controls.Add(Me.Label1)
        Me.PanelDemoversion.Controls.Add(Me.ProgressBar)
        Me.PanelDemoversion.Name = "PanelDemoversion"
        Me.InboxControlStyler1.SetStyleSettings(Me.PanelDemoversion, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'TextBox_Hardware_ID
        '
        resources.ApplyResources(Me.TextBox_Hardware_ID, "TextBox_Hardware_ID")
        Me.TextBox_Hardware_ID.ForeColor = System.Drawing.Color.Red
        Me.TextBox_Hardware_ID.Name = "TextBox_Hardware_ID"
        Me.InboxControlStyler1.SetStyleSettings(Me.TextBox_Hardware_ID, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Label_Hinweis_Starts
        '
        Me.Label_Hinweis_Starts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label_Hinweis_Starts, "Label_Hinweis_Starts")
        Me.Label_Hinweis_Starts.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Hinweis_Starts.Name = "Label_Hinweis_Starts"
        Me.InboxControlStyler1.SetStyleSettings(Me.Label_Hinweis_Starts, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Label_max_Starts
        '
        resources.ApplyResources(Me.Label_max_Starts, "Label_max_Starts")
        Me.Label_max_Starts.Name = "Label_max_Starts"
        Me.InboxControlStyler1.SetStyleSettings(Me.Label_max_Starts, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.InboxControlStyler1.SetStyleSettings(Me.Label2, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'Button_Lizenzdatei_laden
        '
        resources.ApplyResources(Me.Button_Lizenzdatei_laden, "Button_Lizenzdatei_laden")
        Me.Button_Lizenzdatei_laden.Name = "Button_Lizenzdatei_laden"
        Me.InboxControlStyler1.SetStyleSettings(Me.Button_Lizenzdatei_laden, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.Button_Lizenzdatei_laden.UseVisualStyleBackColor = True
        '
        'Button_Demo_starten
        '
        resources.ApplyResources(Me.Button_Demo_starten, "Button_Demo_starten")
        Me.Button_Demo_starten.Name = "Button_Demo_starten"
        Me.InboxControlStyler1.SetStyleSettings(Me.Button_Demo_starten, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.Button_Demo_starten.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.InboxControlStyler1.SetStyleSettings(Me.Label1, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        '
        'ProgressBar
        '
        Me.ProgressBar.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        Me.ProgressBar.Maximum = 10
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Value = 5
        '
        'UltraToolbarsManager2
        '
        Me.UltraToolbarsManager2.DesignerFlags = 1
        Me.UltraToolbarsManager2.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.UltraToolbarsManager2.ImageListSmall = Me.ImageList
        Me.UltraToolbarsManager2.MenuAnimationStyle = Infragistics.Win.UltraWinToolbars.MenuAnimationStyle.Slide
        Me.UltraToolbarsManager2.Ribbon.ApplicationMenu.FooterToolbar.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2})
        ButtonTool4.InstanceProps.IsFirstInGroup = True
        ButtonTool7.InstanceProps.IsFirstInGroup = True
        Me.UltraToolbarsManager2.Ribbon.ApplicationMenu.ToolAreaLeft.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7})
        Me.UltraToolbarsManager2.Ribbon.ApplicationMenu.ToolAreaRight.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16, ButtonTool17})
        resources.ApplyResources(RibbonTab3, "RibbonTab1")
        resources.ApplyResources(RibbonGroup5, "RibbonGroup1")
        ButtonTool18.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool19.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        ButtonTool19.InstanceProps.PreferredSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Normal
        ButtonTool20.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup5.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool18, ButtonTool19, ButtonTool20})
        resources.ApplyResources(RibbonGroup6, "RibbonGroup2")
        ButtonTool21.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup6.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool21})
        RibbonTab3.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {RibbonGroup5, RibbonGroup6})
        resources.ApplyResources(RibbonTab4, "RibbonTab2")
        resources.ApplyResources(RibbonGroup7, "RibbonGroup3")
        ButtonTool22.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup7.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool22})
        resources.ApplyResources(RibbonGroup8, "RibbonGroup4")
        PopupMenuTool2.InstanceProps.MinimumSizeOnRibbon = Infragistics.Win.UltraWinToolbars.RibbonToolSize.Large
        RibbonGroup8.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool2})
        RibbonTab4.Groups.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonGroup() {RibbonGroup7, RibbonGroup8})
        Me.UltraToolbarsManager2.Ribbon.NonInheritedRibbonTabs.AddRange(New Infragistics.Win.UltraWinToolbars.RibbonTab() {RibbonTab3, RibbonTab4})
        Me.UltraToolbarsManager2.Ribbon.Visible = True
        Me.UltraToolbarsManager2.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager2.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.VisualStudio2005
        Appearance1.Image = "New.ico"
        ButtonTool23.SharedPropsInternal.AppearancesSmall.Appearance = Appearance1
        resources.ApplyResources(ButtonTool23.SharedPropsInternal, "ButtonTool4.SharedPropsInternal")
        ButtonTool23.ForceApplyResources = "SharedPropsInternal"
        Appearance2.Image = "Open.ico"
        ButtonTool24.SharedPropsInternal.AppearancesSmall.Appearance = Appearance2
        resources.ApplyResources(ButtonTool24.SharedPropsInternal, "ButtonTool5.SharedPropsInternal")
        ButtonTool24.ForceApplyResources = "SharedPropsInternal"
        Appearance3.Image = "Save.ico"
        ButtonTool25.SharedPropsInternal.AppearancesSmall.Appearance = Appearance3
        resources.ApplyResources(ButtonTool25.SharedPropsInternal, "ButtonTool6.SharedPropsInternal")
        ButtonTool25.SharedPropsInternal.Enabled = False
        ButtonTool25.ForceApplyResources = "SharedPropsInternal"
        Appearance4.Image = "Print.ico"
        ButtonTool26.SharedPropsInternal.AppearancesSmall.Appearance = Appearance4
        resources.ApplyResources(ButtonTool26.SharedPropsInternal, "ButtonTool9.SharedPropsInternal")
        ButtonTool26.ForceApplyResources = "SharedPropsInternal"
        Appearance5.Image = "Delete.ico"
        ButtonTool27.SharedPropsInternal.AppearancesSmall.Appearance = Appearance5
        resources.ApplyResources(ButtonTool27.SharedPropsInternal, "ButtonTool10.SharedPropsInternal")
        ButtonTool27.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnLeft
        ButtonTool27.ForceApplyResources = "SharedPropsInternal"
        Appearance6.Image = "Save As.ico"
        ButtonTool28.SharedPropsInternal.AppearancesSmall.Appearance = Appearance6
        resources.ApplyResources(ButtonTool28.SharedPropsInternal, "ButtonTool12.SharedPropsInternal")
        ButtonTool28.ForceApplyResources = "SharedPropsInternal"
        Appearance7.Image = "Exec.gif"
        ButtonTool29.SharedPropsInternal.AppearancesSmall.Appearance = Appearance7
        resources.ApplyResources(ButtonTool29.SharedPropsInternal, "ButtonTool15.SharedPropsInternal")
        ButtonTool29.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnLeft
        ButtonTool29.ForceApplyResources = "SharedPropsInternal"
        Appearance8.Image = "Files12.gif"
        ButtonTool30.SharedPropsInternal.AppearancesSmall.Appearance = Appearance8
        resources.ApplyResources(ButtonTool30.SharedPropsInternal, "ButtonTool19.SharedPropsInternal")
        ButtonTool30.ForceApplyResources = "SharedPropsInternal"
        Appearance9.Image = "Foldergrape.gif"
        ButtonTool31.SharedPropsInternal.AppearancesSmall.Appearance = Appearance9
        resources.ApplyResources(ButtonTool31.SharedPropsInternal, "ButtonTool20.SharedPropsInternal")
        ButtonTool31.ForceApplyResources = "SharedPropsInternal"
        Appearance10.Image = "Doc-Acrobat.ico"
        ButtonTool32.SharedPropsInternal.AppearancesSmall.Appearance = Appearance10
        resources.ApplyResources(ButtonTool32.SharedPropsInternal, "ButtonTool16.SharedPropsInternal")
        ButtonTool32.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool33.SharedPropsInternal, "ButtonTool31.SharedPropsInternal")
        ButtonTool33.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool34.SharedPropsInternal, "ButtonTool32.SharedPropsInternal")
        ButtonTool34.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool35.SharedPropsInternal, "ButtonTool33.SharedPropsInternal")
        ButtonTool35.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool36.SharedPropsInternal, "ButtonTool34.SharedPropsInternal")
        ButtonTool36.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool37.SharedPropsInternal, "ButtonTool35.SharedPropsInternal")
        ButtonTool37.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool38.SharedPropsInternal, "ButtonTool36.SharedPropsInternal")
        ButtonTool38.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool39.SharedPropsInternal, "ButtonTool37.SharedPropsInternal")
        ButtonTool39.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool40.SharedPropsInternal, "ButtonTool38.SharedPropsInternal")
        ButtonTool40.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool41.SharedPropsInternal, "ButtonTool39.SharedPropsInternal")
        ButtonTool41.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool42.SharedPropsInternal, "ButtonTool40.SharedPropsInternal")
        ButtonTool42.ForceApplyResources = "SharedPropsInternal"
        Appearance11.Image = "Foldergreen.gif"
        ButtonTool43.SharedPropsInternal.AppearancesSmall.Appearance = Appearance11
        resources.ApplyResources(ButtonTool43.SharedPropsInternal, "ButtonTool42.SharedPropsInternal")
        ButtonTool43.ForceApplyResources = "SharedPropsInternal"
        Appearance12.Image = "Folderred.gif"
        ButtonTool44.SharedPropsInternal.AppearancesSmall.Appearance = Appearance12
        resources.ApplyResources(ButtonTool44.SharedPropsInternal, "ButtonTool44.SharedPropsInternal")
        ButtonTool44.ForceApplyResources = "SharedPropsInternal"
        Appearance13.Image = "Folderred.gif"
        PopupMenuTool3.SharedPropsInternal.AppearancesSmall.Appearance = Appearance13
        resources.ApplyResources(PopupMenuTool3.SharedPropsInternal, "PopupMenuTool2.SharedPropsInternal")
        ButtonTool47.InstanceProps.IsFirstInGroup = True
        ButtonTool48.InstanceProps.IsFirstInGroup = True
        ButtonTool49.InstanceProps.IsFirstInGroup = True
        PopupMenuTool3.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool45, ButtonTool46, ButtonTool47, ButtonTool48, ButtonTool49})
        PopupMenuTool3.ForceApplyResources = "SharedPropsInternal"
        Appearance14.Image = "Open.ico"
        ButtonTool50.SharedPropsInternal.AppearancesSmall.Appearance = Appearance14
        resources.ApplyResources(ButtonTool50.SharedPropsInternal, "ButtonTool50.SharedPropsInternal")
        ButtonTool50.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool51.SharedPropsInternal, "ButtonTool51.SharedPropsInternal")
        ButtonTool51.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool52.SharedPropsInternal, "ButtonTool52.SharedPropsInternal")
        ButtonTool52.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool53.SharedPropsInternal, "ButtonTool53.SharedPropsInternal")
        ButtonTool53.ForceApplyResources = "SharedPropsInternal"
        resources.ApplyResources(ButtonTool54.SharedPropsInternal, "ButtonTool54.SharedPropsInternal")
        ButtonTool54.ForceApplyResources = "SharedPropsInternal"
        Me.UltraToolbarsManager2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool23, ButtonTool24, ButtonTool25, ButtonTool26, ButtonTool27, ButtonTool28, ButtonTool29, ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33, ButtonTool34, ButtonTool35, ButtonTool36, ButtonTool37, ButtonTool38, ButtonTool39, ButtonTool40, ButtonTool41, ButtonTool42, ButtonTool43, ButtonTool44, PopupMenuTool3, ButtonTool50, ButtonTool51, ButtonTool52, ButtonTool53, ButtonTool54})
        Me.UltraToolbarsManager2.Visible = False
        '
        'UltraToolbarsDockArea1
        '
        Me.UltraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.UltraToolbarsDockArea1.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.UltraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me.UltraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.UltraToolbarsDockArea1, "UltraToolbarsDockArea1")
        Me.UltraToolbarsDockArea1.Name = "UltraToolbarsDockArea1"
        Me.UltraToolbarsDockArea1.ToolbarsManager = Me.UltraToolbarsManager2
        '
        'UltraToolbarsDockArea2
        '
        Me.UltraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.UltraToolbarsDockArea2.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.UltraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me.UltraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.UltraToolbarsDockArea2, "UltraToolbarsDockArea2")
        Me.UltraToolbarsDockArea2.Name = "UltraToolbarsDockArea2"
        Me.UltraToolbarsDockArea2.ToolbarsManager = Me.UltraToolbarsManager2
        '
        'UltraToolbarsDockArea3
        '
        Me.UltraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.UltraToolbarsDockArea3.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.UltraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me.UltraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.UltraToolbarsDockArea3, "UltraToolbarsDockArea3")
        Me.UltraToolbarsDockArea3.Name = "UltraToolbarsDockArea3"
        Me.UltraToolbarsDockArea3.ToolbarsManager = Me.UltraToolbarsManager2
        '
        'UltraToolbarsDockArea4
        '
        Me.UltraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.UltraToolbarsDockArea4.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.UltraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me.UltraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.UltraToolbarsDockArea4, "UltraToolbarsDockArea4")
        Me.UltraToolbarsDockArea4.Name = "UltraToolbarsDockArea4"
        Me.UltraToolbarsDockArea4.ToolbarsManager = Me.UltraToolbarsManager2
        '
        'Form_Zentrale
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me._Form_ZentraleAutoHideControl)
        Me.Controls.Add(Me.PanelVELVATIXDemoversion)
        Me.Controls.Add(Me.PanelDemoversion)
        Me.Controls.Add(Me.WindowDockingArea1)
        Me.Controls.Add(Me.WindowDockingArea4)
        Me.Controls.Add(Me._Form_ZentraleUnpinnedTabAreaTop)
        Me.Controls.Add(Me._Form_ZentraleUnpinnedTabAreaBottom)
        Me.Controls.Add(Me._Form_ZentraleUnpinnedTabAreaLeft)
        Me.Controls.Add(Me._Form_ZentraleUnpinnedTabAreaRight)
        Me.Controls.Add(Me.UltraToolbarsDockArea3)
        Me.Controls.Add(Me.UltraToolbarsDockArea4)
        Me.Controls.Add(Me._Form_Zentrale_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._Form_Zentrale_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me.UltraToolbarsDockArea2)
        Me.Controls.Add(Me._Form_Zentrale_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.UltraStatusBar)
        Me.Controls.Add(Me.UltraToolbarsDockArea1)
        Me.Controls.Add(Me._Form_Zentrale_Toolbars_Dock_Area_Top)
        Me.IsMdiContainer = True
        Me.Name = "Form_Zentrale"
        Me.InboxControlStyler1.SetStyleSettings(Me, New Infragistics.Win.AppStyling.Runtime.InboxControlStyleSettings(Infragistics.Win.DefaultableBoolean.[Default]))
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Chart_Ergebnisse.ClientArea.ResumeLayout(False)
        Me.Chart_Ergebnisse.ResumeLayout(False)
        Me.Panel_Reserve.ClientArea.ResumeLayout(False)
        Me.Panel_Reserve.ResumeLayout(False)
        Me.Panel_Plausibilitaetspruefung.ClientArea.ResumeLayout(False)
        Me.Panel_Plausibilitaetspruefung.ResumeLayout(False)
        CType(Me.UltraTabbedMdiManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Form_ZentraleAutoHideControl.ResumeLayout(False)
        Me.DockableWindow3.ResumeLayout(False)
        Me.DockableWindow1.ResumeLayout(False)
        Me.DockableWindow2.ResumeLayout(False)
        CType(Me.UltraStatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InboxControlStyler1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelVELVATIXDemoversion.ResumeLayout(False)
        Me.PanelDemoversion.ResumeLayout(False)
        Me.PanelDemoversion.PerformLayout()
        CType(Me.UltraToolbarsManager2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
