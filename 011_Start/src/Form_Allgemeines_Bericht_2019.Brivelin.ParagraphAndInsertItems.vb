Namespace Start
Partial Class Form_Allgemeines_Bericht_2019

    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()

        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))

        '
        'ToggleFontStrikeoutItem1
        '
        Me.ToggleFontStrikeoutItem1.Id = 30
        Me.ToggleFontStrikeoutItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleFontStrikeoutItem1.ImageOptions.ImageIndex"))
        Me.ToggleFontStrikeoutItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleFontStrikeoutItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleFontStrikeoutItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontStrikeoutItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontStrikeoutItem1.Name = "ToggleFontStrikeoutItem1"
        '
        'ToggleFontDoubleStrikeoutItem1
        '
        resources.ApplyResources(Me.ToggleFontDoubleStrikeoutItem1, "ToggleFontDoubleStrikeoutItem1")
        Me.ToggleFontDoubleStrikeoutItem1.Id = 31
        Me.ToggleFontDoubleStrikeoutItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleFontDoubleStrikeoutItem1.ImageOptions.ImageIndex"))
        Me.ToggleFontDoubleStrikeoutItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleFontDoubleStrikeoutItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleFontDoubleStrikeoutItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontDoubleStrikeoutItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontDoubleStrikeoutItem1.Name = "ToggleFontDoubleStrikeoutItem1"
        '
        'ToggleFontSuperscriptItem1
        '
        resources.ApplyResources(Me.ToggleFontSuperscriptItem1, "ToggleFontSuperscriptItem1")
        Me.ToggleFontSuperscriptItem1.Id = 32
        Me.ToggleFontSuperscriptItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleFontSuperscriptItem1.ImageOptions.ImageIndex"))
        Me.ToggleFontSuperscriptItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleFontSuperscriptItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleFontSuperscriptItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontSuperscriptItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontSuperscriptItem1.Name = "ToggleFontSuperscriptItem1"
        '
        'ToggleFontSubscriptItem1
        '
        resources.ApplyResources(Me.ToggleFontSubscriptItem1, "ToggleFontSubscriptItem1")
        Me.ToggleFontSubscriptItem1.Id = 33
        Me.ToggleFontSubscriptItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleFontSubscriptItem1.ImageOptions.ImageIndex"))
        Me.ToggleFontSubscriptItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleFontSubscriptItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleFontSubscriptItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontSubscriptItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontSubscriptItem1.Name = "ToggleFontSubscriptItem1"
        '
        'BarButtonGroup3
        '
        resources.ApplyResources(Me.BarButtonGroup3, "BarButtonGroup3")
        Me.BarButtonGroup3.Id = 3
        Me.BarButtonGroup3.ImageOptions.ImageIndex = CInt(resources.GetObject("BarButtonGroup3.ImageOptions.ImageIndex"))
        Me.BarButtonGroup3.ImageOptions.LargeImageIndex = CInt(resources.GetObject("BarButtonGroup3.ImageOptions.LargeImageIndex"))
        Me.BarButtonGroup3.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup3.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup3.ItemLinks.Add(Me.ChangeFontColorItem1, "FC")
        Me.BarButtonGroup3.ItemLinks.Add(Me.ChangeFontHighlightColorItem1, "I")
        Me.BarButtonGroup3.Name = "BarButtonGroup3"
        Me.BarButtonGroup3.Tag = "{DF8C5334-EDE3-47c9-A42C-FE9A9247E180}"
        '
        'ChangeFontColorItem1
        '
        resources.ApplyResources(Me.ChangeFontColorItem1, "ChangeFontColorItem1")
        Me.ChangeFontColorItem1.Id = 34
        Me.ChangeFontColorItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeFontColorItem1.ImageOptions.ImageIndex"))
        Me.ChangeFontColorItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeFontColorItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeFontColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFontColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFontColorItem1.Name = "ChangeFontColorItem1"
        '
        'ChangeFontHighlightColorItem1
        '
        resources.ApplyResources(Me.ChangeFontHighlightColorItem1, "ChangeFontHighlightColorItem1")
        Me.ChangeFontHighlightColorItem1.Id = 35
        Me.ChangeFontHighlightColorItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeFontHighlightColorItem1.ImageOptions.ImageIndex"))
        Me.ChangeFontHighlightColorItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeFontHighlightColorItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeFontHighlightColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFontHighlightColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFontHighlightColorItem1.Name = "ChangeFontHighlightColorItem1"
        '
        'ChangeTextCaseItem1
        '
        resources.ApplyResources(Me.ChangeTextCaseItem1, "ChangeTextCaseItem1")
        Me.ChangeTextCaseItem1.Id = 36
        Me.ChangeTextCaseItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeTextCaseItem1.ImageOptions.ImageIndex"))
        Me.ChangeTextCaseItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeTextCaseItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeTextCaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTextCaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTextCaseItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.MakeTextUpperCaseItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.MakeTextLowerCaseItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.CapitalizeEachWordCaseItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTextCaseItem1)})
        Me.ChangeTextCaseItem1.Name = "ChangeTextCaseItem1"
        '
        'MakeTextUpperCaseItem1
        '
        resources.ApplyResources(Me.MakeTextUpperCaseItem1, "MakeTextUpperCaseItem1")
        Me.MakeTextUpperCaseItem1.Id = 37
        Me.MakeTextUpperCaseItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("MakeTextUpperCaseItem1.ImageOptions.ImageIndex"))
        Me.MakeTextUpperCaseItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("MakeTextUpperCaseItem1.ImageOptions.LargeImageIndex"))
        Me.MakeTextUpperCaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("MakeTextUpperCaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.MakeTextUpperCaseItem1.Name = "MakeTextUpperCaseItem1"
        '
        'MakeTextLowerCaseItem1
        '
        resources.ApplyResources(Me.MakeTextLowerCaseItem1, "MakeTextLowerCaseItem1")
        Me.MakeTextLowerCaseItem1.Id = 38
        Me.MakeTextLowerCaseItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("MakeTextLowerCaseItem1.ImageOptions.ImageIndex"))
        Me.MakeTextLowerCaseItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("MakeTextLowerCaseItem1.ImageOptions.LargeImageIndex"))
        Me.MakeTextLowerCaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("MakeTextLowerCaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.MakeTextLowerCaseItem1.Name = "MakeTextLowerCaseItem1"
        '
        'CapitalizeEachWordCaseItem1
        '
        resources.ApplyResources(Me.CapitalizeEachWordCaseItem1, "CapitalizeEachWordCaseItem1")
        Me.CapitalizeEachWordCaseItem1.Id = 39
        Me.CapitalizeEachWordCaseItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("CapitalizeEachWordCaseItem1.ImageOptions.ImageIndex"))
        Me.CapitalizeEachWordCaseItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("CapitalizeEachWordCaseItem1.ImageOptions.LargeImageIndex"))
        Me.CapitalizeEachWordCaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("CapitalizeEachWordCaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.CapitalizeEachWordCaseItem1.Name = "CapitalizeEachWordCaseItem1"
        '
        'ToggleTextCaseItem1
        '
        resources.ApplyResources(Me.ToggleTextCaseItem1, "ToggleTextCaseItem1")
        Me.ToggleTextCaseItem1.Id = 40
        Me.ToggleTextCaseItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleTextCaseItem1.ImageOptions.ImageIndex"))
        Me.ToggleTextCaseItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleTextCaseItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleTextCaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTextCaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTextCaseItem1.Name = "ToggleTextCaseItem1"
        '
        'ClearFormattingItem1
        '
        resources.ApplyResources(Me.ClearFormattingItem1, "ClearFormattingItem1")
        Me.ClearFormattingItem1.Id = 41
        Me.ClearFormattingItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ClearFormattingItem1.ImageOptions.ImageIndex"))
        Me.ClearFormattingItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ClearFormattingItem1.ImageOptions.LargeImageIndex"))
        Me.ClearFormattingItem1.ImageOptions.SvgImage = CType(resources.GetObject("ClearFormattingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ClearFormattingItem1.Name = "ClearFormattingItem1"
        '
        'BarButtonGroup4
        '
        resources.ApplyResources(Me.BarButtonGroup4, "BarButtonGroup4")
        Me.BarButtonGroup4.Id = 4
        Me.BarButtonGroup4.ImageOptions.ImageIndex = CInt(resources.GetObject("BarButtonGroup4.ImageOptions.ImageIndex"))
        Me.BarButtonGroup4.ImageOptions.LargeImageIndex = CInt(resources.GetObject("BarButtonGroup4.ImageOptions.LargeImageIndex"))
        Me.BarButtonGroup4.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup4.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup4.ItemLinks.Add(Me.ToggleBulletedListItem1, "U")
        Me.BarButtonGroup4.ItemLinks.Add(Me.ToggleNumberingListItem1, "N")
        Me.BarButtonGroup4.ItemLinks.Add(Me.ToggleMultiLevelListItem1, "M")
        Me.BarButtonGroup4.Name = "BarButtonGroup4"
        Me.BarButtonGroup4.Tag = "{0B3A7A43-3079-4ce0-83A8-3789F5F6DC9F}"
        '
        'ToggleBulletedListItem1
        '
        resources.ApplyResources(Me.ToggleBulletedListItem1, "ToggleBulletedListItem1")
        Me.ToggleBulletedListItem1.Id = 42
        Me.ToggleBulletedListItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleBulletedListItem1.ImageOptions.ImageIndex"))
        Me.ToggleBulletedListItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleBulletedListItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleBulletedListItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleBulletedListItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleBulletedListItem1.Name = "ToggleBulletedListItem1"
        '
        'ToggleNumberingListItem1
        '
        resources.ApplyResources(Me.ToggleNumberingListItem1, "ToggleNumberingListItem1")
        Me.ToggleNumberingListItem1.Id = 43
        Me.ToggleNumberingListItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleNumberingListItem1.ImageOptions.ImageIndex"))
        Me.ToggleNumberingListItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleNumberingListItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleNumberingListItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleNumberingListItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleNumberingListItem1.Name = "ToggleNumberingListItem1"
        '
        'ToggleMultiLevelListItem1
        '
        resources.ApplyResources(Me.ToggleMultiLevelListItem1, "ToggleMultiLevelListItem1")
        Me.ToggleMultiLevelListItem1.Id = 44
        Me.ToggleMultiLevelListItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleMultiLevelListItem1.ImageOptions.ImageIndex"))
        Me.ToggleMultiLevelListItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleMultiLevelListItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleMultiLevelListItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleMultiLevelListItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleMultiLevelListItem1.Name = "ToggleMultiLevelListItem1"
        '
        'BarButtonGroup5
        '
        resources.ApplyResources(Me.BarButtonGroup5, "BarButtonGroup5")
        Me.BarButtonGroup5.Id = 5
        Me.BarButtonGroup5.ImageOptions.ImageIndex = CInt(resources.GetObject("BarButtonGroup5.ImageOptions.ImageIndex"))
        Me.BarButtonGroup5.ImageOptions.LargeImageIndex = CInt(resources.GetObject("BarButtonGroup5.ImageOptions.LargeImageIndex"))
        Me.BarButtonGroup5.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup5.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup5.ItemLinks.Add(Me.DecreaseIndentItem1, "AO")
        Me.BarButtonGroup5.ItemLinks.Add(Me.IncreaseIndentItem1, "AI")
        Me.BarButtonGroup5.ItemLinks.Add(Me.ToggleParagraphLeftToRightItem1)
        Me.BarButtonGroup5.ItemLinks.Add(Me.ToggleParagraphRightToLeftItem1)
        Me.BarButtonGroup5.ItemLinks.Add(Me.ToggleShowWhitespaceItem1)
        Me.BarButtonGroup5.Name = "BarButtonGroup5"
        Me.BarButtonGroup5.Tag = "{4747D5AB-2BEB-4ea6-9A1D-8E4FB36F1B40}"
        '
        'DecreaseIndentItem1
        '
        resources.ApplyResources(Me.DecreaseIndentItem1, "DecreaseIndentItem1")
        Me.DecreaseIndentItem1.Id = 45
        Me.DecreaseIndentItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("DecreaseIndentItem1.ImageOptions.ImageIndex"))
        Me.DecreaseIndentItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("DecreaseIndentItem1.ImageOptions.LargeImageIndex"))
        Me.DecreaseIndentItem1.ImageOptions.SvgImage = CType(resources.GetObject("DecreaseIndentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DecreaseIndentItem1.Name = "DecreaseIndentItem1"
        '
        'IncreaseIndentItem1
        '
        resources.ApplyResources(Me.IncreaseIndentItem1, "IncreaseIndentItem1")
        Me.IncreaseIndentItem1.Id = 46
        Me.IncreaseIndentItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("IncreaseIndentItem1.ImageOptions.ImageIndex"))
        Me.IncreaseIndentItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("IncreaseIndentItem1.ImageOptions.LargeImageIndex"))
        Me.IncreaseIndentItem1.ImageOptions.SvgImage = CType(resources.GetObject("IncreaseIndentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.IncreaseIndentItem1.Name = "IncreaseIndentItem1"
        '
        'ToggleParagraphLeftToRightItem1
        '
        resources.ApplyResources(Me.ToggleParagraphLeftToRightItem1, "ToggleParagraphLeftToRightItem1")
        Me.ToggleParagraphLeftToRightItem1.Id = 47
        Me.ToggleParagraphLeftToRightItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphLeftToRightItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphLeftToRightItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphLeftToRightItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphLeftToRightItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphLeftToRightItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphLeftToRightItem1.Name = "ToggleParagraphLeftToRightItem1"
        '
        'ToggleParagraphRightToLeftItem1
        '
        resources.ApplyResources(Me.ToggleParagraphRightToLeftItem1, "ToggleParagraphRightToLeftItem1")
        Me.ToggleParagraphRightToLeftItem1.Id = 48
        Me.ToggleParagraphRightToLeftItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphRightToLeftItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphRightToLeftItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphRightToLeftItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphRightToLeftItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphRightToLeftItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphRightToLeftItem1.Name = "ToggleParagraphRightToLeftItem1"
        '
        'ToggleShowWhitespaceItem1
        '
        resources.ApplyResources(Me.ToggleShowWhitespaceItem1, "ToggleShowWhitespaceItem1")
        Me.ToggleShowWhitespaceItem1.Id = 53
        Me.ToggleShowWhitespaceItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleShowWhitespaceItem1.ImageOptions.ImageIndex"))
        Me.ToggleShowWhitespaceItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleShowWhitespaceItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleShowWhitespaceItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleShowWhitespaceItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleShowWhitespaceItem1.Name = "ToggleShowWhitespaceItem1"
        '
        'BarButtonGroup6
        '
        resources.ApplyResources(Me.BarButtonGroup6, "BarButtonGroup6")
        Me.BarButtonGroup6.Id = 6
        Me.BarButtonGroup6.ImageOptions.ImageIndex = CInt(resources.GetObject("BarButtonGroup6.ImageOptions.ImageIndex"))
        Me.BarButtonGroup6.ImageOptions.LargeImageIndex = CInt(resources.GetObject("BarButtonGroup6.ImageOptions.LargeImageIndex"))
        Me.BarButtonGroup6.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup6.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup6.ItemLinks.Add(Me.ToggleParagraphAlignmentLeftItem1, "AL")
        Me.BarButtonGroup6.ItemLinks.Add(Me.ToggleParagraphAlignmentCenterItem1, "AC")
        Me.BarButtonGroup6.ItemLinks.Add(Me.ToggleParagraphAlignmentRightItem1, "AR")
        Me.BarButtonGroup6.ItemLinks.Add(Me.ToggleParagraphAlignmentJustifyItem1, "AJ")
        Me.BarButtonGroup6.Name = "BarButtonGroup6"
        Me.BarButtonGroup6.Tag = "{8E89E775-996E-49a0-AADA-DE338E34732E}"
        '
        'ToggleParagraphAlignmentLeftItem1
        '
        resources.ApplyResources(Me.ToggleParagraphAlignmentLeftItem1, "ToggleParagraphAlignmentLeftItem1")
        Me.ToggleParagraphAlignmentLeftItem1.Id = 49
        Me.ToggleParagraphAlignmentLeftItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentLeftItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphAlignmentLeftItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentLeftItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphAlignmentLeftItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphAlignmentLeftItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphAlignmentLeftItem1.Name = "ToggleParagraphAlignmentLeftItem1"
        '
        'ToggleParagraphAlignmentCenterItem1
        '
        resources.ApplyResources(Me.ToggleParagraphAlignmentCenterItem1, "ToggleParagraphAlignmentCenterItem1")
        Me.ToggleParagraphAlignmentCenterItem1.Id = 50
        Me.ToggleParagraphAlignmentCenterItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentCenterItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphAlignmentCenterItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentCenterItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphAlignmentCenterItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphAlignmentCenterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphAlignmentCenterItem1.Name = "ToggleParagraphAlignmentCenterItem1"
        '
        'ToggleParagraphAlignmentRightItem1
        '
        resources.ApplyResources(Me.ToggleParagraphAlignmentRightItem1, "ToggleParagraphAlignmentRightItem1")
        Me.ToggleParagraphAlignmentRightItem1.Id = 51
        Me.ToggleParagraphAlignmentRightItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentRightItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphAlignmentRightItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentRightItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphAlignmentRightItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphAlignmentRightItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphAlignmentRightItem1.Name = "ToggleParagraphAlignmentRightItem1"
        '
        'ToggleParagraphAlignmentJustifyItem1
        '
        resources.ApplyResources(Me.ToggleParagraphAlignmentJustifyItem1, "ToggleParagraphAlignmentJustifyItem1")
        Me.ToggleParagraphAlignmentJustifyItem1.Id = 52
        Me.ToggleParagraphAlignmentJustifyItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentJustifyItem1.ImageOptions.ImageIndex"))
        Me.ToggleParagraphAlignmentJustifyItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ToggleParagraphAlignmentJustifyItem1.ImageOptions.LargeImageIndex"))
        Me.ToggleParagraphAlignmentJustifyItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphAlignmentJustifyItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleParagraphAlignmentJustifyItem1.Name = "ToggleParagraphAlignmentJustifyItem1"
        '
        'BarButtonGroup7
        '
        resources.ApplyResources(Me.BarButtonGroup7, "BarButtonGroup7")
        Me.BarButtonGroup7.Id = 7
        Me.BarButtonGroup7.ImageOptions.ImageIndex = CInt(resources.GetObject("BarButtonGroup7.ImageOptions.ImageIndex"))
        Me.BarButtonGroup7.ImageOptions.LargeImageIndex = CInt(resources.GetObject("BarButtonGroup7.ImageOptions.LargeImageIndex"))
        Me.BarButtonGroup7.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup7.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup7.ItemLinks.Add(Me.ChangeParagraphLineSpacingItem1, "K")
        Me.BarButtonGroup7.ItemLinks.Add(Me.ChangeParagraphBackColorItem1, "H")
        Me.BarButtonGroup7.Name = "BarButtonGroup7"
        Me.BarButtonGroup7.Tag = "{9A8DEAD8-3890-4857-A395-EC625FD02217}"
        '
        'ChangeParagraphLineSpacingItem1
        '
        resources.ApplyResources(Me.ChangeParagraphLineSpacingItem1, "ChangeParagraphLineSpacingItem1")
        Me.ChangeParagraphLineSpacingItem1.Id = 54
        Me.ChangeParagraphLineSpacingItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeParagraphLineSpacingItem1.ImageOptions.ImageIndex"))
        Me.ChangeParagraphLineSpacingItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeParagraphLineSpacingItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeParagraphLineSpacingItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeParagraphLineSpacingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeParagraphLineSpacingItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetSingleParagraphSpacingItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSesquialteralParagraphSpacingItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetDoubleParagraphSpacingItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ShowLineSpacingFormItem1), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.KeyTip, Me.AddSpacingBeforeParagraphItem1, "", False, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.Standard, "B", ""), New DevExpress.XtraBars.LinkPersistInfo(Me.RemoveSpacingBeforeParagraphItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.AddSpacingAfterParagraphItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.RemoveSpacingAfterParagraphItem1)})
        Me.ChangeParagraphLineSpacingItem1.Name = "ChangeParagraphLineSpacingItem1"
        '
        'SetSingleParagraphSpacingItem1
        '
        resources.ApplyResources(Me.SetSingleParagraphSpacingItem1, "SetSingleParagraphSpacingItem1")
        Me.SetSingleParagraphSpacingItem1.Id = 55
        Me.SetSingleParagraphSpacingItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("SetSingleParagraphSpacingItem1.ImageOptions.ImageIndex"))
        Me.SetSingleParagraphSpacingItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("SetSingleParagraphSpacingItem1.ImageOptions.LargeImageIndex"))
        Me.SetSingleParagraphSpacingItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetSingleParagraphSpacingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetSingleParagraphSpacingItem1.Name = "SetSingleParagraphSpacingItem1"
        '
        'SetSesquialteralParagraphSpacingItem1
        '
        resources.ApplyResources(Me.SetSesquialteralParagraphSpacingItem1, "SetSesquialteralParagraphSpacingItem1")
        Me.SetSesquialteralParagraphSpacingItem1.Id = 56
        Me.SetSesquialteralParagraphSpacingItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("SetSesquialteralParagraphSpacingItem1.ImageOptions.ImageIndex"))
        Me.SetSesquialteralParagraphSpacingItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("SetSesquialteralParagraphSpacingItem1.ImageOptions.LargeImageIndex"))
        Me.SetSesquialteralParagraphSpacingItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetSesquialteralParagraphSpacingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetSesquialteralParagraphSpacingItem1.Name = "SetSesquialteralParagraphSpacingItem1"
        '
        'SetDoubleParagraphSpacingItem1
        '
        resources.ApplyResources(Me.SetDoubleParagraphSpacingItem1, "SetDoubleParagraphSpacingItem1")
        Me.SetDoubleParagraphSpacingItem1.Id = 57
        Me.SetDoubleParagraphSpacingItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("SetDoubleParagraphSpacingItem1.ImageOptions.ImageIndex"))
        Me.SetDoubleParagraphSpacingItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("SetDoubleParagraphSpacingItem1.ImageOptions.LargeImageIndex"))
        Me.SetDoubleParagraphSpacingItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetDoubleParagraphSpacingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetDoubleParagraphSpacingItem1.Name = "SetDoubleParagraphSpacingItem1"
        '
        'ShowLineSpacingFormItem1
        '
        resources.ApplyResources(Me.ShowLineSpacingFormItem1, "ShowLineSpacingFormItem1")
        Me.ShowLineSpacingFormItem1.Id = 58
        Me.ShowLineSpacingFormItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ShowLineSpacingFormItem1.ImageOptions.ImageIndex"))
        Me.ShowLineSpacingFormItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ShowLineSpacingFormItem1.ImageOptions.LargeImageIndex"))
        Me.ShowLineSpacingFormItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowLineSpacingFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowLineSpacingFormItem1.Name = "ShowLineSpacingFormItem1"
        '
        'AddSpacingBeforeParagraphItem1
        '
        resources.ApplyResources(Me.AddSpacingBeforeParagraphItem1, "AddSpacingBeforeParagraphItem1")
        Me.AddSpacingBeforeParagraphItem1.Id = 59
        Me.AddSpacingBeforeParagraphItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("AddSpacingBeforeParagraphItem1.ImageOptions.ImageIndex"))
        Me.AddSpacingBeforeParagraphItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("AddSpacingBeforeParagraphItem1.ImageOptions.LargeImageIndex"))
        Me.AddSpacingBeforeParagraphItem1.ImageOptions.SvgImage = CType(resources.GetObject("AddSpacingBeforeParagraphItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.AddSpacingBeforeParagraphItem1.Name = "AddSpacingBeforeParagraphItem1"
        '
        'RemoveSpacingBeforeParagraphItem1
        '
        resources.ApplyResources(Me.RemoveSpacingBeforeParagraphItem1, "RemoveSpacingBeforeParagraphItem1")
        Me.RemoveSpacingBeforeParagraphItem1.Id = 60
        Me.RemoveSpacingBeforeParagraphItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("RemoveSpacingBeforeParagraphItem1.ImageOptions.ImageIndex"))
        Me.RemoveSpacingBeforeParagraphItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("RemoveSpacingBeforeParagraphItem1.ImageOptions.LargeImageIndex"))
        Me.RemoveSpacingBeforeParagraphItem1.ImageOptions.SvgImage = CType(resources.GetObject("RemoveSpacingBeforeParagraphItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RemoveSpacingBeforeParagraphItem1.Name = "RemoveSpacingBeforeParagraphItem1"
        '
        'AddSpacingAfterParagraphItem1
        '
        resources.ApplyResources(Me.AddSpacingAfterParagraphItem1, "AddSpacingAfterParagraphItem1")
        Me.AddSpacingAfterParagraphItem1.Id = 61
        Me.AddSpacingAfterParagraphItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("AddSpacingAfterParagraphItem1.ImageOptions.ImageIndex"))
        Me.AddSpacingAfterParagraphItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("AddSpacingAfterParagraphItem1.ImageOptions.LargeImageIndex"))
        Me.AddSpacingAfterParagraphItem1.ImageOptions.SvgImage = CType(resources.GetObject("AddSpacingAfterParagraphItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.AddSpacingAfterParagraphItem1.Name = "AddSpacingAfterParagraphItem1"
        '
        'RemoveSpacingAfterParagraphItem1
        '
        resources.ApplyResources(Me.RemoveSpacingAfterParagraphItem1, "RemoveSpacingAfterParagraphItem1")
        Me.RemoveSpacingAfterParagraphItem1.Id = 62
        Me.RemoveSpacingAfterParagraphItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("RemoveSpacingAfterParagraphItem1.ImageOptions.ImageIndex"))
        Me.RemoveSpacingAfterParagraphItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("RemoveSpacingAfterParagraphItem1.ImageOptions.LargeImageIndex"))
        Me.RemoveSpacingAfterParagraphItem1.ImageOptions.SvgImage = CType(resources.GetObject("RemoveSpacingAfterParagraphItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RemoveSpacingAfterParagraphItem1.Name = "RemoveSpacingAfterParagraphItem1"
        '
        'ChangeParagraphBackColorItem1
        '
        resources.ApplyResources(Me.ChangeParagraphBackColorItem1, "ChangeParagraphBackColorItem1")
        Me.ChangeParagraphBackColorItem1.Id = 63
        Me.ChangeParagraphBackColorItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeParagraphBackColorItem1.ImageOptions.ImageIndex"))
        Me.ChangeParagraphBackColorItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeParagraphBackColorItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeParagraphBackColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeParagraphBackColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeParagraphBackColorItem1.Name = "ChangeParagraphBackColorItem1"
        '
        'FindItem1
        '
        resources.ApplyResources(Me.FindItem1, "FindItem1")
        Me.FindItem1.Id = 65
        Me.FindItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("FindItem1.ImageOptions.ImageIndex"))
        Me.FindItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("FindItem1.ImageOptions.LargeImageIndex"))
        Me.FindItem1.ImageOptions.SvgImage = CType(resources.GetObject("FindItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FindItem1.Name = "FindItem1"
        '
        'ReplaceItem1
        '
        resources.ApplyResources(Me.ReplaceItem1, "ReplaceItem1")
        Me.ReplaceItem1.Id = 66
        Me.ReplaceItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ReplaceItem1.ImageOptions.ImageIndex"))
        Me.ReplaceItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ReplaceItem1.ImageOptions.LargeImageIndex"))
        Me.ReplaceItem1.ImageOptions.SvgImage = CType(resources.GetObject("ReplaceItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ReplaceItem1.Name = "ReplaceItem1"
        '
        'InsertPageBreakItem21
        '
        resources.ApplyResources(Me.InsertPageBreakItem21, "InsertPageBreakItem21")
        Me.InsertPageBreakItem21.Id = 67
        Me.InsertPageBreakItem21.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertPageBreakItem21.ImageOptions.ImageIndex"))
        Me.InsertPageBreakItem21.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertPageBreakItem21.ImageOptions.LargeImageIndex"))
        Me.InsertPageBreakItem21.ImageOptions.SvgImage = CType(resources.GetObject("InsertPageBreakItem21.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertPageBreakItem21.Name = "InsertPageBreakItem21"
        '
        'InsertTableItem1
        '
        resources.ApplyResources(Me.InsertTableItem1, "InsertTableItem1")
        Me.InsertTableItem1.Id = 68
        Me.InsertTableItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertTableItem1.ImageOptions.ImageIndex"))
        Me.InsertTableItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertTableItem1.ImageOptions.LargeImageIndex"))
        Me.InsertTableItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableItem1.Name = "InsertTableItem1"
        '
        'InsertFloatingPictureItem1
        '
        resources.ApplyResources(Me.InsertFloatingPictureItem1, "InsertFloatingPictureItem1")
        Me.InsertFloatingPictureItem1.Id = 69
        Me.InsertFloatingPictureItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertFloatingPictureItem1.ImageOptions.ImageIndex"))
        Me.InsertFloatingPictureItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertFloatingPictureItem1.ImageOptions.LargeImageIndex"))
        Me.InsertFloatingPictureItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertFloatingPictureItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertFloatingPictureItem1.Name = "InsertFloatingPictureItem1"
        '
        'InsertBookmarkItem1
        '
        resources.ApplyResources(Me.InsertBookmarkItem1, "InsertBookmarkItem1")
        Me.InsertBookmarkItem1.Id = 70
        Me.InsertBookmarkItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertBookmarkItem1.ImageOptions.ImageIndex"))
        Me.InsertBookmarkItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertBookmarkItem1.ImageOptions.LargeImageIndex"))
        Me.InsertBookmarkItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertBookmarkItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertBookmarkItem1.Name = "InsertBookmarkItem1"
        '
        'InsertHyperlinkItem1
        '
        resources.ApplyResources(Me.InsertHyperlinkItem1, "InsertHyperlinkItem1")
        Me.InsertHyperlinkItem1.Id = 71
        Me.InsertHyperlinkItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertHyperlinkItem1.ImageOptions.ImageIndex"))
        Me.InsertHyperlinkItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertHyperlinkItem1.ImageOptions.LargeImageIndex"))
        Me.InsertHyperlinkItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertHyperlinkItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertHyperlinkItem1.Name = "InsertHyperlinkItem1"
        '
        'EditPageHeaderItem1
        '
        resources.ApplyResources(Me.EditPageHeaderItem1, "EditPageHeaderItem1")
        Me.EditPageHeaderItem1.Id = 72
        Me.EditPageHeaderItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("EditPageHeaderItem1.ImageOptions.ImageIndex"))
        Me.EditPageHeaderItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("EditPageHeaderItem1.ImageOptions.LargeImageIndex"))
        Me.EditPageHeaderItem1.ImageOptions.SvgImage = CType(resources.GetObject("EditPageHeaderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.EditPageHeaderItem1.Name = "EditPageHeaderItem1"
        '
        'EditPageFooterItem1
        '
        resources.ApplyResources(Me.EditPageFooterItem1, "EditPageFooterItem1")
        Me.EditPageFooterItem1.Id = 73
        Me.EditPageFooterItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("EditPageFooterItem1.ImageOptions.ImageIndex"))
        Me.EditPageFooterItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("EditPageFooterItem1.ImageOptions.LargeImageIndex"))
        Me.EditPageFooterItem1.ImageOptions.SvgImage = CType(resources.GetObject("EditPageFooterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.EditPageFooterItem1.Name = "EditPageFooterItem1"
        '
        'InsertPageNumberItem1
        '
        resources.ApplyResources(Me.InsertPageNumberItem1, "InsertPageNumberItem1")
        Me.InsertPageNumberItem1.Id = 74
        Me.InsertPageNumberItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertPageNumberItem1.ImageOptions.ImageIndex"))
        Me.InsertPageNumberItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertPageNumberItem1.ImageOptions.LargeImageIndex"))
        Me.InsertPageNumberItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertPageNumberItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertPageNumberItem1.Name = "InsertPageNumberItem1"
        '
        'InsertPageCountItem1
        '
        resources.ApplyResources(Me.InsertPageCountItem1, "InsertPageCountItem1")
        Me.InsertPageCountItem1.Id = 75
        Me.InsertPageCountItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertPageCountItem1.ImageOptions.ImageIndex"))
        Me.InsertPageCountItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertPageCountItem1.ImageOptions.LargeImageIndex"))
        Me.InsertPageCountItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertPageCountItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertPageCountItem1.Name = "InsertPageCountItem1"
        '
        'InsertTextBoxItem1
        '
        resources.ApplyResources(Me.InsertTextBoxItem1, "InsertTextBoxItem1")
        Me.InsertTextBoxItem1.Id = 76
        Me.InsertTextBoxItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertTextBoxItem1.ImageOptions.ImageIndex"))
        Me.InsertTextBoxItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertTextBoxItem1.ImageOptions.LargeImageIndex"))
        Me.InsertTextBoxItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTextBoxItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTextBoxItem1.Name = "InsertTextBoxItem1"
        '
        'InsertSymbolItem1
        '
        resources.ApplyResources(Me.InsertSymbolItem1, "InsertSymbolItem1")
        Me.InsertSymbolItem1.Id = 77
        Me.InsertSymbolItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("InsertSymbolItem1.ImageOptions.ImageIndex"))
        Me.InsertSymbolItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("InsertSymbolItem1.ImageOptions.LargeImageIndex"))
        Me.InsertSymbolItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertSymbolItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertSymbolItem1.Name = "InsertSymbolItem1"
        '
        'ChangeSectionPageMarginsItem1
        '
        resources.ApplyResources(Me.ChangeSectionPageMarginsItem1, "ChangeSectionPageMarginsItem1")
        Me.ChangeSectionPageMarginsItem1.Id = 78
        Me.ChangeSectionPageMarginsItem1.ImageOptions.ImageIndex = CInt(resources.GetObject("ChangeSectionPageMarginsItem1.ImageOptions.ImageIndex"))
        Me.ChangeSectionPageMarginsItem1.ImageOptions.LargeImageIndex = CInt(resources.GetObject("ChangeSectionPageMarginsItem1.ImageOptions.LargeImageIndex"))
        Me.ChangeSectionPageMarginsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeSectionPageMarginsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeSectionPageMarginsItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetNormalSectionPageMarginsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetNarrowSectionPageMarginsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetModerateSectionPageMarginsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetWideSectionPageMarginsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ShowPageMarginsSetupFormItem1)})
        Me.ChangeSectionPageMarginsItem1.Name = "ChangeSectionPageMarginsItem1"
        '
        'SetNormalSectionPageMarginsItem1
        '
        resources.ApplyResources(Me.SetNormalSectionPageMarginsItem1, "SetNormalSectionPageMarginsItem1")
        Me.SetNormalSectionPageMarginsItem1.Id = 79
    End Sub

End Class
End Namespace
