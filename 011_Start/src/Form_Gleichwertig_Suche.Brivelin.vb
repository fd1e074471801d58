' Declares the DotNetBar side-bar controls of the form: one SideBar, several SideBarPanelItem
' groups, and the ButtonItem fields listed under each group. Every field is Private WithEvents, so
' this class can handle their events through Handles clauses, and assigning a new control to a
' field moves those handlers to it.
Namespace Start
Partial Class Form_Gleichwertig_Suche
    Inherits System.Windows.Forms.Form

    Private WithEvents SideBar1 As DevComponents.DotNetBar.SideBar
    Private WithEvents SideBarGruppeGruendung As DevComponents.DotNetBar.SideBarPanelItem
    ''' <summary>
    ''' Button names follow the order of the groups: Button_7_2 to Button_7_6 come after
    ''' SideBarGruppeGruendung.
    ''' </summary>
    Private WithEvents Button_7_2 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_3 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_4 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_5 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_6 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SideBarGruppeInnenwand As DevComponents.DotNetBar.SideBarPanelItem
    ''' <summary>
    ''' This group alone uses a third number part, 7_7_1 to 7_7_7.
    ''' </summary>
    Private WithEvents Button_7_7_1 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_2 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_3 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_4 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_5 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_6 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_7_7 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SideBarGruppeDecken As DevComponents.DotNetBar.SideBarPanelItem
    ''' <summary>
    ''' Numbering resumes at 7_8 after the 7_7 series and runs to 7_12.
    ''' </summary>
    Private WithEvents Button_7_8 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_9 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_10 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_11 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Button_7_12 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' No ButtonItem field is declared after this last group.
    ''' </summary>
    Private WithEvents SideBarGruppeFensterTueren As DevComponents.DotNetBar.SideBarPanelItem
End Class
End Namespace
