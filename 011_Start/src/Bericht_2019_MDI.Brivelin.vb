Namespace Start
Partial Public Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        CType(Me.SetNormalSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetNormalSectionPageMarginsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetNormalSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetNormalSectionPageMarginsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetNormalSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetNormalSectionPageMarginsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetNormalSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Name = "SetNormalSectionPageMarginsItem1"
        resources.ApplyResources(Me.SetNarrowSectionPageMarginsItem1, "SetNarrowSectionPageMarginsItem1")
        CType(Me.SetNarrowSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Id = 80
        CType(Me.SetNarrowSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetNarrowSectionPageMarginsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetNarrowSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetNarrowSectionPageMarginsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetNarrowSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetNarrowSectionPageMarginsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetNarrowSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Name = "SetNarrowSectionPageMarginsItem1"
        resources.ApplyResources(Me.SetModerateSectionPageMarginsItem1, "SetModerateSectionPageMarginsItem1")
        CType(Me.SetModerateSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Id = 81
        CType(Me.SetModerateSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetModerateSectionPageMarginsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetModerateSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetModerateSectionPageMarginsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetModerateSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetModerateSectionPageMarginsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetModerateSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Name = "SetModerateSectionPageMarginsItem1"
        resources.ApplyResources(Me.SetWideSectionPageMarginsItem1, "SetWideSectionPageMarginsItem1")
        CType(Me.SetWideSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Id = 82
        CType(Me.SetWideSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetWideSectionPageMarginsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetWideSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetWideSectionPageMarginsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetWideSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetWideSectionPageMarginsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetWideSectionPageMarginsItem1, DevExpress.XtraBars.BarItem).Name = "SetWideSectionPageMarginsItem1"
        resources.ApplyResources(Me.ShowPageMarginsSetupFormItem1, "ShowPageMarginsSetupFormItem1")
        CType(Me.ShowPageMarginsSetupFormItem1, DevExpress.XtraBars.BarItem).Id = 83
        CType(Me.ShowPageMarginsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("ShowPageMarginsSetupFormItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ShowPageMarginsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowPageMarginsSetupFormItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ShowPageMarginsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("ShowPageMarginsSetupFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ShowPageMarginsSetupFormItem1, DevExpress.XtraBars.BarItem).Name = "ShowPageMarginsSetupFormItem1"
        resources.ApplyResources(Me.ChangeSectionPageOrientationItem1, "ChangeSectionPageOrientationItem1")
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarItem).Id = 84
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangeSectionPageOrientationItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeSectionPageOrientationItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangeSectionPageOrientationItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetPortraitPageOrientationItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetLandscapePageOrientationItem1)})
        CType(Me.ChangeSectionPageOrientationItem1, DevExpress.XtraBars.BarItem).Name = "ChangeSectionPageOrientationItem1"
        resources.ApplyResources(Me.SetPortraitPageOrientationItem1, "SetPortraitPageOrientationItem1")
        CType(Me.SetPortraitPageOrientationItem1, DevExpress.XtraBars.BarItem).Id = 85
        CType(Me.SetPortraitPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetPortraitPageOrientationItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetPortraitPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetPortraitPageOrientationItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetPortraitPageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetPortraitPageOrientationItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetPortraitPageOrientationItem1, DevExpress.XtraBars.BarItem).Name = "SetPortraitPageOrientationItem1"
        resources.ApplyResources(Me.SetLandscapePageOrientationItem1, "SetLandscapePageOrientationItem1")
        CType(Me.SetLandscapePageOrientationItem1, DevExpress.XtraBars.BarItem).Id = 86
        CType(Me.SetLandscapePageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetLandscapePageOrientationItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetLandscapePageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetLandscapePageOrientationItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetLandscapePageOrientationItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetLandscapePageOrientationItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetLandscapePageOrientationItem1, DevExpress.XtraBars.BarItem).Name = "SetLandscapePageOrientationItem1"
        resources.ApplyResources(Me.ChangeSectionPaperKindItem1, "ChangeSectionPaperKindItem1")
        CType(Me.ChangeSectionPaperKindItem1, DevExpress.XtraBars.BarItem).Id = 87
        CType(Me.ChangeSectionPaperKindItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangeSectionPaperKindItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ChangeSectionPaperKindItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeSectionPaperKindItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ChangeSectionPaperKindItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangeSectionPaperKindItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ChangeSectionPaperKindItem1, DevExpress.XtraBars.BarItem).Name = "ChangeSectionPaperKindItem1"
        resources.ApplyResources(Me.ChangeSectionColumnsItem1, "ChangeSectionColumnsItem1")
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarItem).Id = 88
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangeSectionColumnsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeSectionColumnsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangeSectionColumnsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionOneColumnItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionTwoColumnsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionThreeColumnsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ShowColumnsSetupFormItem1)})
        CType(Me.ChangeSectionColumnsItem1, DevExpress.XtraBars.BarItem).Name = "ChangeSectionColumnsItem1"
        resources.ApplyResources(Me.SetSectionOneColumnItem1, "SetSectionOneColumnItem1")
        CType(Me.SetSectionOneColumnItem1, DevExpress.XtraBars.BarItem).Id = 89
        CType(Me.SetSectionOneColumnItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionOneColumnItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionOneColumnItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionOneColumnItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionOneColumnItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionOneColumnItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionOneColumnItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionOneColumnItem1"
        resources.ApplyResources(Me.SetSectionTwoColumnsItem1, "SetSectionTwoColumnsItem1")
        CType(Me.SetSectionTwoColumnsItem1, DevExpress.XtraBars.BarItem).Id = 90
        CType(Me.SetSectionTwoColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionTwoColumnsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionTwoColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionTwoColumnsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionTwoColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionTwoColumnsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionTwoColumnsItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionTwoColumnsItem1"
        resources.ApplyResources(Me.SetSectionThreeColumnsItem1, "SetSectionThreeColumnsItem1")
        CType(Me.SetSectionThreeColumnsItem1, DevExpress.XtraBars.BarItem).Id = 91
        CType(Me.SetSectionThreeColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionThreeColumnsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionThreeColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionThreeColumnsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionThreeColumnsItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionThreeColumnsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionThreeColumnsItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionThreeColumnsItem1"
        resources.ApplyResources(Me.ShowColumnsSetupFormItem1, "ShowColumnsSetupFormItem1")
        CType(Me.ShowColumnsSetupFormItem1, DevExpress.XtraBars.BarItem).Id = 92
        CType(Me.ShowColumnsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("ShowColumnsSetupFormItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ShowColumnsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowColumnsSetupFormItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ShowColumnsSetupFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("ShowColumnsSetupFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ShowColumnsSetupFormItem1, DevExpress.XtraBars.BarItem).Name = "ShowColumnsSetupFormItem1"
        resources.ApplyResources(Me.InsertBreakItem1, "InsertBreakItem1")
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarItem).Id = 93
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertBreakItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertBreakItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertBreakItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(CType((16), DevExpress.XtraBars.BarLinkUserDefines), Me.InsertPageBreakItem1, "", False, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.Standard, "B", ""), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertColumnBreakItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertSectionBreakNextPageItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertSectionBreakContinuousItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertSectionBreakEvenPageItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertSectionBreakOddPageItem1)})
        CType(Me.InsertBreakItem1, DevExpress.XtraBars.BarItem).Name = "InsertBreakItem1"
        resources.ApplyResources(Me.InsertPageBreakItem1, "InsertPageBreakItem1")
        CType(Me.InsertPageBreakItem1, DevExpress.XtraBars.BarItem).Id = 94
        CType(Me.InsertPageBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertPageBreakItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertPageBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertPageBreakItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertPageBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertPageBreakItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertPageBreakItem1, DevExpress.XtraBars.BarItem).Name = "InsertPageBreakItem1"
        resources.ApplyResources(Me.InsertColumnBreakItem1, "InsertColumnBreakItem1")
        CType(Me.InsertColumnBreakItem1, DevExpress.XtraBars.BarItem).Id = 95
        CType(Me.InsertColumnBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertColumnBreakItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertColumnBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertColumnBreakItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertColumnBreakItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertColumnBreakItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertColumnBreakItem1, DevExpress.XtraBars.BarItem).Name = "InsertColumnBreakItem1"
        resources.ApplyResources(Me.InsertSectionBreakNextPageItem1, "InsertSectionBreakNextPageItem1")
        CType(Me.InsertSectionBreakNextPageItem1, DevExpress.XtraBars.BarItem).Id = 96
        CType(Me.InsertSectionBreakNextPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertSectionBreakNextPageItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertSectionBreakNextPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertSectionBreakNextPageItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertSectionBreakNextPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertSectionBreakNextPageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertSectionBreakNextPageItem1, DevExpress.XtraBars.BarItem).Name = "InsertSectionBreakNextPageItem1"
        resources.ApplyResources(Me.InsertSectionBreakContinuousItem1, "InsertSectionBreakContinuousItem1")
        CType(Me.InsertSectionBreakContinuousItem1, DevExpress.XtraBars.BarItem).Id = 97
        CType(Me.InsertSectionBreakContinuousItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertSectionBreakContinuousItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertSectionBreakContinuousItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertSectionBreakContinuousItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertSectionBreakContinuousItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertSectionBreakContinuousItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertSectionBreakContinuousItem1, DevExpress.XtraBars.BarItem).Name = "InsertSectionBreakContinuousItem1"
        resources.ApplyResources(Me.InsertSectionBreakEvenPageItem1, "InsertSectionBreakEvenPageItem1")
        CType(Me.InsertSectionBreakEvenPageItem1, DevExpress.XtraBars.BarItem).Id = 98
        CType(Me.InsertSectionBreakEvenPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertSectionBreakEvenPageItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertSectionBreakEvenPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertSectionBreakEvenPageItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertSectionBreakEvenPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertSectionBreakEvenPageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertSectionBreakEvenPageItem1, DevExpress.XtraBars.BarItem).Name = "InsertSectionBreakEvenPageItem1"
        resources.ApplyResources(Me.InsertSectionBreakOddPageItem1, "InsertSectionBreakOddPageItem1")
        CType(Me.InsertSectionBreakOddPageItem1, DevExpress.XtraBars.BarItem).Id = 99
        CType(Me.InsertSectionBreakOddPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertSectionBreakOddPageItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertSectionBreakOddPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertSectionBreakOddPageItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertSectionBreakOddPageItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertSectionBreakOddPageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertSectionBreakOddPageItem1, DevExpress.XtraBars.BarItem).Name = "InsertSectionBreakOddPageItem1"
        resources.ApplyResources(Me.ChangeSectionLineNumberingItem1, "ChangeSectionLineNumberingItem1")
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarItem).Id = 100
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangeSectionLineNumberingItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeSectionLineNumberingItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangeSectionLineNumberingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionLineNumberingNoneItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionLineNumberingContinuousItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionLineNumberingRestartNewPageItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetSectionLineNumberingRestartNewSectionItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleParagraphSuppressLineNumbersItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ShowLineNumberingFormItem1)})
        CType(Me.ChangeSectionLineNumberingItem1, DevExpress.XtraBars.BarItem).Name = "ChangeSectionLineNumberingItem1"
        resources.ApplyResources(Me.SetSectionLineNumberingNoneItem1, "SetSectionLineNumberingNoneItem1")
        CType(Me.SetSectionLineNumberingNoneItem1, DevExpress.XtraBars.BarItem).Id = 101
        CType(Me.SetSectionLineNumberingNoneItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionLineNumberingNoneItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingNoneItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionLineNumberingNoneItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingNoneItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionLineNumberingNoneItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionLineNumberingNoneItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionLineNumberingNoneItem1"
        resources.ApplyResources(Me.SetSectionLineNumberingContinuousItem1, "SetSectionLineNumberingContinuousItem1")
        CType(Me.SetSectionLineNumberingContinuousItem1, DevExpress.XtraBars.BarItem).Id = 102
        CType(Me.SetSectionLineNumberingContinuousItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionLineNumberingContinuousItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingContinuousItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionLineNumberingContinuousItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingContinuousItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionLineNumberingContinuousItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionLineNumberingContinuousItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionLineNumberingContinuousItem1"
        resources.ApplyResources(Me.SetSectionLineNumberingRestartNewPageItem1, "SetSectionLineNumberingRestartNewPageItem1")
        CType(Me.SetSectionLineNumberingRestartNewPageItem1, DevExpress.XtraBars.BarItem).Id = 103
        CType(Me.SetSectionLineNumberingRestartNewPageItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionLineNumberingRestartNewPageItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingRestartNewPageItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionLineNumberingRestartNewPageItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingRestartNewPageItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionLineNumberingRestartNewPageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionLineNumberingRestartNewPageItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionLineNumberingRestartNewPageItem1"
        resources.ApplyResources(Me.SetSectionLineNumberingRestartNewSectionItem1, "SetSectionLineNumberingRestartNewSectionItem1")
        CType(Me.SetSectionLineNumberingRestartNewSectionItem1, DevExpress.XtraBars.BarItem).Id = 104
        CType(Me.SetSectionLineNumberingRestartNewSectionItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetSectionLineNumberingRestartNewSectionItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingRestartNewSectionItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetSectionLineNumberingRestartNewSectionItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetSectionLineNumberingRestartNewSectionItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetSectionLineNumberingRestartNewSectionItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetSectionLineNumberingRestartNewSectionItem1, DevExpress.XtraBars.BarItem).Name = "SetSectionLineNumberingRestartNewSectionItem1"
        resources.ApplyResources(Me.ToggleParagraphSuppressLineNumbersItem1, "ToggleParagraphSuppressLineNumbersItem1")
        CType(Me.ToggleParagraphSuppressLineNumbersItem1, DevExpress.XtraBars.BarItem).Id = 105
        CType(Me.ToggleParagraphSuppressLineNumbersItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("ToggleParagraphSuppressLineNumbersItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ToggleParagraphSuppressLineNumbersItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleParagraphSuppressLineNumbersItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ToggleParagraphSuppressLineNumbersItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("ToggleParagraphSuppressLineNumbersItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ToggleParagraphSuppressLineNumbersItem1, DevExpress.XtraBars.BarItem).Name = "ToggleParagraphSuppressLineNumbersItem1"
        resources.ApplyResources(Me.ShowLineNumberingFormItem1, "ShowLineNumberingFormItem1")
        CType(Me.ShowLineNumberingFormItem1, DevExpress.XtraBars.BarItem).Id = 106
        CType(Me.ShowLineNumberingFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("ShowLineNumberingFormItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ShowLineNumberingFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowLineNumberingFormItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ShowLineNumberingFormItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("ShowLineNumberingFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ShowLineNumberingFormItem1, DevExpress.XtraBars.BarItem).Name = "ShowLineNumberingFormItem1"
        resources.ApplyResources(Me.ChangePageColorItem1, "ChangePageColorItem1")
        CType(Me.ChangePageColorItem1, DevExpress.XtraBars.BarItem).Id = 107
        CType(Me.ChangePageColorItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangePageColorItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.ChangePageColorItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangePageColorItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.ChangePageColorItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangePageColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.ChangePageColorItem1, DevExpress.XtraBars.BarItem).Name = "ChangePageColorItem1"
        resources.ApplyResources(Me.InsertTableOfContentsItem1, "InsertTableOfContentsItem1")
        CType(Me.InsertTableOfContentsItem1, DevExpress.XtraBars.BarItem).Id = 108
        CType(Me.InsertTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableOfContentsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableOfContentsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertTableOfContentsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertTableOfContentsItem1, DevExpress.XtraBars.BarItem).Name = "InsertTableOfContentsItem1"
        resources.ApplyResources(Me.UpdateTableOfContentsItem1, "UpdateTableOfContentsItem1")
        CType(Me.UpdateTableOfContentsItem1, DevExpress.XtraBars.BarItem).Id = 109
        CType(Me.UpdateTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("UpdateTableOfContentsItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.UpdateTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("UpdateTableOfContentsItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.UpdateTableOfContentsItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("UpdateTableOfContentsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.UpdateTableOfContentsItem1, DevExpress.XtraBars.BarItem).Name = "UpdateTableOfContentsItem1"
        resources.ApplyResources(Me.AddParagraphsToTableOfContentItem1, "AddParagraphsToTableOfContentItem1")
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarItem).Id = 110
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("AddParagraphsToTableOfContentItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("AddParagraphsToTableOfContentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("AddParagraphsToTableOfContentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem2), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem3), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem4), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem5), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem6), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem7), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem8), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem9), New DevExpress.XtraBars.LinkPersistInfo(Me.SetParagraphHeadingLevelItem10)})
        CType(Me.AddParagraphsToTableOfContentItem1, DevExpress.XtraBars.BarItem).Name = "AddParagraphsToTableOfContentItem1"
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem1, "SetParagraphHeadingLevelItem1")
        CType(Me.SetParagraphHeadingLevelItem1, DevExpress.XtraBars.BarItem).Id = 111
        CType(Me.SetParagraphHeadingLevelItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem1, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem1"
        Me.SetParagraphHeadingLevelItem1.OutlineLevel = 0
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem2, "SetParagraphHeadingLevelItem2")
        CType(Me.SetParagraphHeadingLevelItem2, DevExpress.XtraBars.BarItem).Id = 112
        CType(Me.SetParagraphHeadingLevelItem2, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem2.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem2, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem2.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem2, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem2.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem2, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem2"
        Me.SetParagraphHeadingLevelItem2.OutlineLevel = 1
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem3, "SetParagraphHeadingLevelItem3")
        CType(Me.SetParagraphHeadingLevelItem3, DevExpress.XtraBars.BarItem).Id = 113
        CType(Me.SetParagraphHeadingLevelItem3, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem3.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem3, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem3.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem3, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem3.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem3, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem3"
        Me.SetParagraphHeadingLevelItem3.OutlineLevel = 2
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem4, "SetParagraphHeadingLevelItem4")
        CType(Me.SetParagraphHeadingLevelItem4, DevExpress.XtraBars.BarItem).Id = 114
        CType(Me.SetParagraphHeadingLevelItem4, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem4.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem4, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem4.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem4, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem4.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem4, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem4"
        Me.SetParagraphHeadingLevelItem4.OutlineLevel = 3
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem5, "SetParagraphHeadingLevelItem5")
        CType(Me.SetParagraphHeadingLevelItem5, DevExpress.XtraBars.BarItem).Id = 115
        CType(Me.SetParagraphHeadingLevelItem5, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem5.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem5, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem5.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem5, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem5.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem5, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem5"
        Me.SetParagraphHeadingLevelItem5.OutlineLevel = 4
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem6, "SetParagraphHeadingLevelItem6")
        CType(Me.SetParagraphHeadingLevelItem6, DevExpress.XtraBars.BarItem).Id = 116
        CType(Me.SetParagraphHeadingLevelItem6, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem6.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem6, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem6.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem6, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem6.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem6, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem6"
        Me.SetParagraphHeadingLevelItem6.OutlineLevel = 5
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem7, "SetParagraphHeadingLevelItem7")
        CType(Me.SetParagraphHeadingLevelItem7, DevExpress.XtraBars.BarItem).Id = 117
        CType(Me.SetParagraphHeadingLevelItem7, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem7.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem7, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem7.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem7, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem7.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem7, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem7"
        Me.SetParagraphHeadingLevelItem7.OutlineLevel = 6
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem8, "SetParagraphHeadingLevelItem8")
        CType(Me.SetParagraphHeadingLevelItem8, DevExpress.XtraBars.BarItem).Id = 118
        CType(Me.SetParagraphHeadingLevelItem8, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem8.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem8, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem8.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem8, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem8.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem8, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem8"
        Me.SetParagraphHeadingLevelItem8.OutlineLevel = 7
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem9, "SetParagraphHeadingLevelItem9")
        CType(Me.SetParagraphHeadingLevelItem9, DevExpress.XtraBars.BarItem).Id = 119
        CType(Me.SetParagraphHeadingLevelItem9, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem9.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem9, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem9.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem9, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem9.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem9, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem9"
        Me.SetParagraphHeadingLevelItem9.OutlineLevel = 8
        resources.ApplyResources(Me.SetParagraphHeadingLevelItem10, "SetParagraphHeadingLevelItem10")
        CType(Me.SetParagraphHeadingLevelItem10, DevExpress.XtraBars.BarItem).Id = 120
        CType(Me.SetParagraphHeadingLevelItem10, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem10.ImageOptions.ImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem10, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetParagraphHeadingLevelItem10.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.SetParagraphHeadingLevelItem10, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetParagraphHeadingLevelItem10.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.SetParagraphHeadingLevelItem10, DevExpress.XtraBars.BarItem).Name = "SetParagraphHeadingLevelItem10"
        Me.SetParagraphHeadingLevelItem10.OutlineLevel = 9
        resources.ApplyResources(Me.InsertCaptionPlaceholderItem1, "InsertCaptionPlaceholderItem1")
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarItem).Id = 121
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertCaptionPlaceholderItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertCaptionPlaceholderItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertCaptionPlaceholderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.InsertFiguresCaptionItems1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertTablesCaptionItems1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertEquationsCaptionItems1)})
        CType(Me.InsertCaptionPlaceholderItem1, DevExpress.XtraBars.BarItem).Name = "InsertCaptionPlaceholderItem1"
        resources.ApplyResources(Me.InsertFiguresCaptionItems1, "InsertFiguresCaptionItems1")
        CType(Me.InsertFiguresCaptionItems1, DevExpress.XtraBars.BarItem).Id = 122
        CType(Me.InsertFiguresCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertFiguresCaptionItems1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertFiguresCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertFiguresCaptionItems1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertFiguresCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertFiguresCaptionItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertFiguresCaptionItems1, DevExpress.XtraBars.BarItem).Name = "InsertFiguresCaptionItems1"
        resources.ApplyResources(Me.InsertTablesCaptionItems1, "InsertTablesCaptionItems1")
        CType(Me.InsertTablesCaptionItems1, DevExpress.XtraBars.BarItem).Id = 123
        CType(Me.InsertTablesCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertTablesCaptionItems1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertTablesCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTablesCaptionItems1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertTablesCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertTablesCaptionItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertTablesCaptionItems1, DevExpress.XtraBars.BarItem).Name = "InsertTablesCaptionItems1"
        resources.ApplyResources(Me.InsertEquationsCaptionItems1, "InsertEquationsCaptionItems1")
        CType(Me.InsertEquationsCaptionItems1, DevExpress.XtraBars.BarItem).Id = 124
        CType(Me.InsertEquationsCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertEquationsCaptionItems1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertEquationsCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertEquationsCaptionItems1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertEquationsCaptionItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertEquationsCaptionItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertEquationsCaptionItems1, DevExpress.XtraBars.BarItem).Name = "InsertEquationsCaptionItems1"
        resources.ApplyResources(Me.InsertTableOfFiguresPlaceholderItem1, "InsertTableOfFiguresPlaceholderItem1")
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarItem).Id = 125
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableOfFiguresPlaceholderItem1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableOfFiguresPlaceholderItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertTableOfFiguresPlaceholderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.InsertTableOfFiguresItems1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertTableOfTablesItems1), New DevExpress.XtraBars.LinkPersistInfo(Me.InsertTableOfEquationsItems1)})
        CType(Me.InsertTableOfFiguresPlaceholderItem1, DevExpress.XtraBars.BarItem).Name = "InsertTableOfFiguresPlaceholderItem1"
        resources.ApplyResources(Me.InsertTableOfFiguresItems1, "InsertTableOfFiguresItems1")
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarItem).Id = 126
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.Image = CType(resources.GetObject("InsertTableOfFiguresItems1.ImageOptions.Image"), System.Drawing.Image)
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableOfFiguresItems1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableOfFiguresItems1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertTableOfFiguresItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertTableOfFiguresItems1, DevExpress.XtraBars.BarItem).Name = "InsertTableOfFiguresItems1"
        resources.ApplyResources(Me.InsertTableOfTablesItems1, "InsertTableOfTablesItems1")
        CType(Me.InsertTableOfTablesItems1, DevExpress.XtraBars.BarItem).Id = 127
        CType(Me.InsertTableOfTablesItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableOfTablesItems1.ImageOptions.ImageIndex"), Integer)
        CType(Me.InsertTableOfTablesItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableOfTablesItems1.ImageOptions.LargeImageIndex"), Integer)
        CType(Me.InsertTableOfTablesItems1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("InsertTableOfTablesItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Me.InsertTableOfTablesItems1, DevExpress.XtraBars.BarItem).Name = "InsertTableOfTablesItems1"
        resources.ApplyResources(Me.InsertTableOfEquationsItems1, "InsertTableOfEquationsItems1")
    End Sub
End Class
End Namespace
