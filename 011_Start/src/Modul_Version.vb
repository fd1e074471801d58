Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinTabbedMdi

Namespace Start
''' <summary>
''' The look of the forms and controls for the chosen style (VB_Version.Optik). Style 1 is the light blue office
''' look of the main window's dock areas; any other value keeps the plain system colours.
''' </summary>
Module Modul_Version

    Public Function FormHintergrundFarbe(ByVal Optik As Integer) As Color
        Select Case Optik
            Case 1
                Return Color.FromArgb(223, 233, 245)
            Case Else
                Return SystemColors.Control
        End Select
    End Function

    Public Sub FormHintergrundFarbe(ByVal Optik As Integer, ByVal Formular As Form)
        Formular.BackColor = FormHintergrundFarbe(Optik)
    End Sub

    ''' <summary>
    ''' The main window has no background picture in any style; its colour follows the style.
    ''' </summary>
    Public Sub FormHintergrundBild(ByVal Optik As Integer, ByVal Formular As Form)
        Formular.BackgroundImage = Nothing
        FormHintergrundFarbe(Optik, Formular)
    End Sub

    ''' <summary>
    ''' Colour of every other row in the lists; the rows between stay white.
    ''' </summary>
    Public Function Zeilenfarbe1(ByVal Optik As Integer) As Color
        Select Case Optik
            Case 1
                Return Color.FromArgb(235, 242, 250)
            Case Else
                Return Color.FromArgb(240, 240, 240)
        End Select
    End Function

    Public Sub TabStyle(ByVal Optik As Integer, ByVal Tab As UltraTabControl)
        Select Case Optik
            Case 1
                Tab.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
            Case Else
                Tab.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Standard
        End Select
    End Sub

    Public Sub GroupBoxStyle(ByVal Optik As Integer, ByVal Gruppe As UltraGroupBox)
        Select Case Optik
            Case 1
                Gruppe.ViewStyle = GroupBoxViewStyle.Office2007
                Gruppe.BackColor = FormHintergrundFarbe(Optik)
            Case Else
                Gruppe.ViewStyle = GroupBoxViewStyle.Default
        End Select
    End Sub

    Public Sub StatusStyle(ByVal Optik As Integer, ByVal Status As UltraStatusBar)
        Select Case Optik
            Case 1
                Status.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
                Status.BackColor = FormHintergrundFarbe(Optik)
            Case Else
                Status.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Default
        End Select
    End Sub

    Public Sub TabbedMdiStyle(ByVal Optik As Integer, ByVal Manager As UltraTabbedMdiManager)
        Select Case Optik
            Case 1
                Manager.ViewStyle = Infragistics.Win.UltraWinTabbedMdi.ViewStyle.Office2007
            Case Else
                Manager.ViewStyle = Infragistics.Win.UltraWinTabbedMdi.ViewStyle.Standard
        End Select
    End Sub

End Module
End Namespace
