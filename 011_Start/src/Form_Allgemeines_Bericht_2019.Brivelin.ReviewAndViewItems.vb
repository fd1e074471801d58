Namespace Start
Partial Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        Dim GalleryItemGroup1 As DevExpress.XtraBars.Ribbon.GalleryItemGroup = New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Me.InsertTableOfEquationsItems1.Id = 128
        Me.InsertTableOfEquationsItems1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableOfEquationsItems1.ImageOptions.ImageIndex"), Integer)
        Me.InsertTableOfEquationsItems1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableOfEquationsItems1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertTableOfEquationsItems1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableOfEquationsItems1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableOfEquationsItems1.Name = "InsertTableOfEquationsItems1"
        '
        'UpdateTableOfFiguresItem1
        '
        resources.ApplyResources(Me.UpdateTableOfFiguresItem1, "UpdateTableOfFiguresItem1")
        Me.UpdateTableOfFiguresItem1.Id = 129
        Me.UpdateTableOfFiguresItem1.ImageOptions.ImageIndex = CType(resources.GetObject("UpdateTableOfFiguresItem1.ImageOptions.ImageIndex"), Integer)
        Me.UpdateTableOfFiguresItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("UpdateTableOfFiguresItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.UpdateTableOfFiguresItem1.ImageOptions.SvgImage = CType(resources.GetObject("UpdateTableOfFiguresItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.UpdateTableOfFiguresItem1.Name = "UpdateTableOfFiguresItem1"
        '
        'InsertMergeFieldItem1
        '
        resources.ApplyResources(Me.InsertMergeFieldItem1, "InsertMergeFieldItem1")
        Me.InsertMergeFieldItem1.Id = 130
        Me.InsertMergeFieldItem1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertMergeFieldItem1.ImageOptions.ImageIndex"), Integer)
        Me.InsertMergeFieldItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertMergeFieldItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertMergeFieldItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertMergeFieldItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertMergeFieldItem1.Name = "InsertMergeFieldItem1"
        '
        'ShowAllFieldCodesItem1
        '
        resources.ApplyResources(Me.ShowAllFieldCodesItem1, "ShowAllFieldCodesItem1")
        Me.ShowAllFieldCodesItem1.Id = 131
        Me.ShowAllFieldCodesItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowAllFieldCodesItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowAllFieldCodesItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowAllFieldCodesItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowAllFieldCodesItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowAllFieldCodesItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowAllFieldCodesItem1.Name = "ShowAllFieldCodesItem1"
        '
        'ShowAllFieldResultsItem1
        '
        resources.ApplyResources(Me.ShowAllFieldResultsItem1, "ShowAllFieldResultsItem1")
        Me.ShowAllFieldResultsItem1.Id = 132
        Me.ShowAllFieldResultsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowAllFieldResultsItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowAllFieldResultsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowAllFieldResultsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowAllFieldResultsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowAllFieldResultsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowAllFieldResultsItem1.Name = "ShowAllFieldResultsItem1"
        '
        'ToggleViewMergedDataItem1
        '
        resources.ApplyResources(Me.ToggleViewMergedDataItem1, "ToggleViewMergedDataItem1")
        Me.ToggleViewMergedDataItem1.Id = 133
        Me.ToggleViewMergedDataItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleViewMergedDataItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleViewMergedDataItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleViewMergedDataItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleViewMergedDataItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleViewMergedDataItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleViewMergedDataItem1.Name = "ToggleViewMergedDataItem1"
        '
        'CheckSpellingItem1
        '
        resources.ApplyResources(Me.CheckSpellingItem1, "CheckSpellingItem1")
        Me.CheckSpellingItem1.Id = 134
        Me.CheckSpellingItem1.ImageOptions.ImageIndex = CType(resources.GetObject("CheckSpellingItem1.ImageOptions.ImageIndex"), Integer)
        Me.CheckSpellingItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("CheckSpellingItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.CheckSpellingItem1.ImageOptions.SvgImage = CType(resources.GetObject("CheckSpellingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.CheckSpellingItem1.Name = "CheckSpellingItem1"
        '
        'ChangeLanguageItem1
        '
        resources.ApplyResources(Me.ChangeLanguageItem1, "ChangeLanguageItem1")
        Me.ChangeLanguageItem1.Id = 135
        Me.ChangeLanguageItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeLanguageItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeLanguageItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeLanguageItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeLanguageItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeLanguageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeLanguageItem1.Name = "ChangeLanguageItem1"
        '
        'ProtectDocumentItem1
        '
        resources.ApplyResources(Me.ProtectDocumentItem1, "ProtectDocumentItem1")
        Me.ProtectDocumentItem1.Id = 136
        Me.ProtectDocumentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ProtectDocumentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ProtectDocumentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ProtectDocumentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ProtectDocumentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ProtectDocumentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ProtectDocumentItem1.Name = "ProtectDocumentItem1"
        '
        'ChangeRangeEditingPermissionsItem1
        '
        resources.ApplyResources(Me.ChangeRangeEditingPermissionsItem1, "ChangeRangeEditingPermissionsItem1")
        Me.ChangeRangeEditingPermissionsItem1.Id = 137
        Me.ChangeRangeEditingPermissionsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeRangeEditingPermissionsItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeRangeEditingPermissionsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeRangeEditingPermissionsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeRangeEditingPermissionsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeRangeEditingPermissionsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeRangeEditingPermissionsItem1.Name = "ChangeRangeEditingPermissionsItem1"
        '
        'UnprotectDocumentItem1
        '
        resources.ApplyResources(Me.UnprotectDocumentItem1, "UnprotectDocumentItem1")
        Me.UnprotectDocumentItem1.Id = 138
        Me.UnprotectDocumentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("UnprotectDocumentItem1.ImageOptions.ImageIndex"), Integer)
        Me.UnprotectDocumentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("UnprotectDocumentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.UnprotectDocumentItem1.ImageOptions.SvgImage = CType(resources.GetObject("UnprotectDocumentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.UnprotectDocumentItem1.Name = "UnprotectDocumentItem1"
        '
        'NewCommentItem1
        '
        resources.ApplyResources(Me.NewCommentItem1, "NewCommentItem1")
        Me.NewCommentItem1.Id = 139
        Me.NewCommentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("NewCommentItem1.ImageOptions.ImageIndex"), Integer)
        Me.NewCommentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("NewCommentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.NewCommentItem1.ImageOptions.SvgImage = CType(resources.GetObject("NewCommentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.NewCommentItem1.Name = "NewCommentItem1"
        '
        'DeleteCommentsItem1
        '
        resources.ApplyResources(Me.DeleteCommentsItem1, "DeleteCommentsItem1")
        Me.DeleteCommentsItem1.Id = 140
        Me.DeleteCommentsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteCommentsItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteCommentsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteCommentsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteCommentsItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteCommentsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteCommentsItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteOneCommentItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteAllCommentsShownItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteAllCommentsItem1)})
        Me.DeleteCommentsItem1.Name = "DeleteCommentsItem1"
        '
        'DeleteOneCommentItem1
        '
        resources.ApplyResources(Me.DeleteOneCommentItem1, "DeleteOneCommentItem1")
        Me.DeleteOneCommentItem1.Id = 141
        Me.DeleteOneCommentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteOneCommentItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteOneCommentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteOneCommentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteOneCommentItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteOneCommentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteOneCommentItem1.Name = "DeleteOneCommentItem1"
        '
        'DeleteAllCommentsShownItem1
        '
        resources.ApplyResources(Me.DeleteAllCommentsShownItem1, "DeleteAllCommentsShownItem1")
        Me.DeleteAllCommentsShownItem1.Id = 142
        Me.DeleteAllCommentsShownItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteAllCommentsShownItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteAllCommentsShownItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteAllCommentsShownItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteAllCommentsShownItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteAllCommentsShownItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteAllCommentsShownItem1.Name = "DeleteAllCommentsShownItem1"
        '
        'DeleteAllCommentsItem1
        '
        resources.ApplyResources(Me.DeleteAllCommentsItem1, "DeleteAllCommentsItem1")
        Me.DeleteAllCommentsItem1.Id = 143
        Me.DeleteAllCommentsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteAllCommentsItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteAllCommentsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteAllCommentsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteAllCommentsItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteAllCommentsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteAllCommentsItem1.Name = "DeleteAllCommentsItem1"
        '
        'PreviousCommentItem1
        '
        resources.ApplyResources(Me.PreviousCommentItem1, "PreviousCommentItem1")
        Me.PreviousCommentItem1.Id = 144
        Me.PreviousCommentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("PreviousCommentItem1.ImageOptions.ImageIndex"), Integer)
        Me.PreviousCommentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("PreviousCommentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.PreviousCommentItem1.ImageOptions.SvgImage = CType(resources.GetObject("PreviousCommentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.PreviousCommentItem1.Name = "PreviousCommentItem1"
        '
        'NextCommentItem1
        '
        resources.ApplyResources(Me.NextCommentItem1, "NextCommentItem1")
        Me.NextCommentItem1.Id = 145
        Me.NextCommentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("NextCommentItem1.ImageOptions.ImageIndex"), Integer)
        Me.NextCommentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("NextCommentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.NextCommentItem1.ImageOptions.SvgImage = CType(resources.GetObject("NextCommentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.NextCommentItem1.Name = "NextCommentItem1"
        '
        'ChangeCommentItem1
        '
        resources.ApplyResources(Me.ChangeCommentItem1, "ChangeCommentItem1")
        Me.ChangeCommentItem1.Id = 146
        Me.ChangeCommentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeCommentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeCommentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeCommentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeCommentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeCommentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeCommentItem1.Name = "ChangeCommentItem1"
        '
        'ReviewersItem1
        '
        resources.ApplyResources(Me.ReviewersItem1, "ReviewersItem1")
        Me.ReviewersItem1.Id = 147
        Me.ReviewersItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ReviewersItem1.ImageOptions.ImageIndex"), Integer)
        Me.ReviewersItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ReviewersItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ReviewersItem1.ImageOptions.SvgImage = CType(resources.GetObject("ReviewersItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ReviewersItem1.Name = "ReviewersItem1"
        '
        'ReviewingPaneItem1
        '
        resources.ApplyResources(Me.ReviewingPaneItem1, "ReviewingPaneItem1")
        Me.ReviewingPaneItem1.Id = 148
        Me.ReviewingPaneItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ReviewingPaneItem1.ImageOptions.ImageIndex"), Integer)
        Me.ReviewingPaneItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ReviewingPaneItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ReviewingPaneItem1.ImageOptions.SvgImage = CType(resources.GetObject("ReviewingPaneItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ReviewingPaneItem1.Name = "ReviewingPaneItem1"
        '
        'SwitchToSimpleViewItem1
        '
        resources.ApplyResources(Me.SwitchToSimpleViewItem1, "SwitchToSimpleViewItem1")
        Me.SwitchToSimpleViewItem1.Id = 149
        Me.SwitchToSimpleViewItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SwitchToSimpleViewItem1.ImageOptions.ImageIndex"), Integer)
        Me.SwitchToSimpleViewItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SwitchToSimpleViewItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SwitchToSimpleViewItem1.ImageOptions.SvgImage = CType(resources.GetObject("SwitchToSimpleViewItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SwitchToSimpleViewItem1.Name = "SwitchToSimpleViewItem1"
        '
        'SwitchToDraftViewItem1
        '
        resources.ApplyResources(Me.SwitchToDraftViewItem1, "SwitchToDraftViewItem1")
        Me.SwitchToDraftViewItem1.Id = 150
        Me.SwitchToDraftViewItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SwitchToDraftViewItem1.ImageOptions.ImageIndex"), Integer)
        Me.SwitchToDraftViewItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SwitchToDraftViewItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SwitchToDraftViewItem1.ImageOptions.SvgImage = CType(resources.GetObject("SwitchToDraftViewItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SwitchToDraftViewItem1.Name = "SwitchToDraftViewItem1"
        '
        'SwitchToPrintLayoutViewItem1
        '
        resources.ApplyResources(Me.SwitchToPrintLayoutViewItem1, "SwitchToPrintLayoutViewItem1")
        Me.SwitchToPrintLayoutViewItem1.Id = 151
        Me.SwitchToPrintLayoutViewItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SwitchToPrintLayoutViewItem1.ImageOptions.ImageIndex"), Integer)
        Me.SwitchToPrintLayoutViewItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SwitchToPrintLayoutViewItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SwitchToPrintLayoutViewItem1.ImageOptions.SvgImage = CType(resources.GetObject("SwitchToPrintLayoutViewItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SwitchToPrintLayoutViewItem1.Name = "SwitchToPrintLayoutViewItem1"
        '
        'ToggleShowHorizontalRulerItem1
        '
        resources.ApplyResources(Me.ToggleShowHorizontalRulerItem1, "ToggleShowHorizontalRulerItem1")
        Me.ToggleShowHorizontalRulerItem1.Id = 152
        Me.ToggleShowHorizontalRulerItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleShowHorizontalRulerItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleShowHorizontalRulerItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleShowHorizontalRulerItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleShowHorizontalRulerItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleShowHorizontalRulerItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleShowHorizontalRulerItem1.Name = "ToggleShowHorizontalRulerItem1"
        '
        'ToggleShowVerticalRulerItem1
        '
        resources.ApplyResources(Me.ToggleShowVerticalRulerItem1, "ToggleShowVerticalRulerItem1")
        Me.ToggleShowVerticalRulerItem1.Id = 153
        Me.ToggleShowVerticalRulerItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleShowVerticalRulerItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleShowVerticalRulerItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleShowVerticalRulerItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleShowVerticalRulerItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleShowVerticalRulerItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleShowVerticalRulerItem1.Name = "ToggleShowVerticalRulerItem1"
        '
        'ZoomOutItem1
        '
        resources.ApplyResources(Me.ZoomOutItem1, "ZoomOutItem1")
        Me.ZoomOutItem1.Id = 154
        Me.ZoomOutItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ZoomOutItem1.ImageOptions.ImageIndex"), Integer)
        Me.ZoomOutItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ZoomOutItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ZoomOutItem1.ImageOptions.SvgImage = CType(resources.GetObject("ZoomOutItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ZoomOutItem1.Name = "ZoomOutItem1"
        '
        'ZoomInItem1
        '
        resources.ApplyResources(Me.ZoomInItem1, "ZoomInItem1")
        Me.ZoomInItem1.Id = 155
        Me.ZoomInItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ZoomInItem1.ImageOptions.ImageIndex"), Integer)
        Me.ZoomInItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ZoomInItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ZoomInItem1.ImageOptions.SvgImage = CType(resources.GetObject("ZoomInItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ZoomInItem1.Name = "ZoomInItem1"
        '
        'GoToPageHeaderItem1
        '
        resources.ApplyResources(Me.GoToPageHeaderItem1, "GoToPageHeaderItem1")
        Me.GoToPageHeaderItem1.Id = 156
        Me.GoToPageHeaderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("GoToPageHeaderItem1.ImageOptions.ImageIndex"), Integer)
        Me.GoToPageHeaderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("GoToPageHeaderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.GoToPageHeaderItem1.ImageOptions.SvgImage = CType(resources.GetObject("GoToPageHeaderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.GoToPageHeaderItem1.Name = "GoToPageHeaderItem1"
        '
        'GoToPageFooterItem1
        '
        resources.ApplyResources(Me.GoToPageFooterItem1, "GoToPageFooterItem1")
        Me.GoToPageFooterItem1.Id = 157
        Me.GoToPageFooterItem1.ImageOptions.ImageIndex = CType(resources.GetObject("GoToPageFooterItem1.ImageOptions.ImageIndex"), Integer)
        Me.GoToPageFooterItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("GoToPageFooterItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.GoToPageFooterItem1.ImageOptions.SvgImage = CType(resources.GetObject("GoToPageFooterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.GoToPageFooterItem1.Name = "GoToPageFooterItem1"
        '
        'GoToNextHeaderFooterItem1
        '
        resources.ApplyResources(Me.GoToNextHeaderFooterItem1, "GoToNextHeaderFooterItem1")
        Me.GoToNextHeaderFooterItem1.Id = 158
        Me.GoToNextHeaderFooterItem1.ImageOptions.ImageIndex = CType(resources.GetObject("GoToNextHeaderFooterItem1.ImageOptions.ImageIndex"), Integer)
        Me.GoToNextHeaderFooterItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("GoToNextHeaderFooterItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.GoToNextHeaderFooterItem1.ImageOptions.SvgImage = CType(resources.GetObject("GoToNextHeaderFooterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.GoToNextHeaderFooterItem1.Name = "GoToNextHeaderFooterItem1"
        '
        'GoToPreviousHeaderFooterItem1
        '
        resources.ApplyResources(Me.GoToPreviousHeaderFooterItem1, "GoToPreviousHeaderFooterItem1")
        Me.GoToPreviousHeaderFooterItem1.Id = 159
        Me.GoToPreviousHeaderFooterItem1.ImageOptions.ImageIndex = CType(resources.GetObject("GoToPreviousHeaderFooterItem1.ImageOptions.ImageIndex"), Integer)
        Me.GoToPreviousHeaderFooterItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("GoToPreviousHeaderFooterItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.GoToPreviousHeaderFooterItem1.ImageOptions.SvgImage = CType(resources.GetObject("GoToPreviousHeaderFooterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.GoToPreviousHeaderFooterItem1.Name = "GoToPreviousHeaderFooterItem1"
        '
        'ToggleLinkToPreviousItem1
        '
        resources.ApplyResources(Me.ToggleLinkToPreviousItem1, "ToggleLinkToPreviousItem1")
        Me.ToggleLinkToPreviousItem1.Id = 160
        Me.ToggleLinkToPreviousItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleLinkToPreviousItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleLinkToPreviousItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleLinkToPreviousItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleLinkToPreviousItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleLinkToPreviousItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleLinkToPreviousItem1.Name = "ToggleLinkToPreviousItem1"
        '
        'ToggleDifferentFirstPageItem1
        '
        resources.ApplyResources(Me.ToggleDifferentFirstPageItem1, "ToggleDifferentFirstPageItem1")
        Me.ToggleDifferentFirstPageItem1.Id = 161
        Me.ToggleDifferentFirstPageItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleDifferentFirstPageItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleDifferentFirstPageItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleDifferentFirstPageItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleDifferentFirstPageItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleDifferentFirstPageItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleDifferentFirstPageItem1.Name = "ToggleDifferentFirstPageItem1"
        '
        'ToggleDifferentOddAndEvenPagesItem1
        '
        resources.ApplyResources(Me.ToggleDifferentOddAndEvenPagesItem1, "ToggleDifferentOddAndEvenPagesItem1")
        Me.ToggleDifferentOddAndEvenPagesItem1.Id = 162
        Me.ToggleDifferentOddAndEvenPagesItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleDifferentOddAndEvenPagesItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleDifferentOddAndEvenPagesItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleDifferentOddAndEvenPagesItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleDifferentOddAndEvenPagesItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleDifferentOddAndEvenPagesItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleDifferentOddAndEvenPagesItem1.Name = "ToggleDifferentOddAndEvenPagesItem1"
        '
        'ClosePageHeaderFooterItem1
        '
        resources.ApplyResources(Me.ClosePageHeaderFooterItem1, "ClosePageHeaderFooterItem1")
        Me.ClosePageHeaderFooterItem1.Id = 163
        Me.ClosePageHeaderFooterItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ClosePageHeaderFooterItem1.ImageOptions.ImageIndex"), Integer)
        Me.ClosePageHeaderFooterItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ClosePageHeaderFooterItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ClosePageHeaderFooterItem1.ImageOptions.SvgImage = CType(resources.GetObject("ClosePageHeaderFooterItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ClosePageHeaderFooterItem1.Name = "ClosePageHeaderFooterItem1"
        '
        'ToggleFirstRowItem1
        '
        resources.ApplyResources(Me.ToggleFirstRowItem1, "ToggleFirstRowItem1")
        Me.ToggleFirstRowItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleFirstRowItem1.Id = 164
        Me.ToggleFirstRowItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFirstRowItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFirstRowItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFirstRowItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFirstRowItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFirstRowItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFirstRowItem1.Name = "ToggleFirstRowItem1"
        '
        'ToggleLastRowItem1
        '
        resources.ApplyResources(Me.ToggleLastRowItem1, "ToggleLastRowItem1")
        Me.ToggleLastRowItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleLastRowItem1.Id = 165
        Me.ToggleLastRowItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleLastRowItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleLastRowItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleLastRowItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleLastRowItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleLastRowItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleLastRowItem1.Name = "ToggleLastRowItem1"
        '
        'ToggleBandedRowsItem1
        '
        resources.ApplyResources(Me.ToggleBandedRowsItem1, "ToggleBandedRowsItem1")
        Me.ToggleBandedRowsItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleBandedRowsItem1.Id = 166
        Me.ToggleBandedRowsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleBandedRowsItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleBandedRowsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleBandedRowsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleBandedRowsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleBandedRowsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleBandedRowsItem1.Name = "ToggleBandedRowsItem1"
        '
        'ToggleFirstColumnItem1
        '
        resources.ApplyResources(Me.ToggleFirstColumnItem1, "ToggleFirstColumnItem1")
        Me.ToggleFirstColumnItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleFirstColumnItem1.Id = 167
        Me.ToggleFirstColumnItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFirstColumnItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFirstColumnItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFirstColumnItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFirstColumnItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFirstColumnItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFirstColumnItem1.Name = "ToggleFirstColumnItem1"
        '
        'ToggleLastColumnItem1
        '
        resources.ApplyResources(Me.ToggleLastColumnItem1, "ToggleLastColumnItem1")
        Me.ToggleLastColumnItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleLastColumnItem1.Id = 168
        Me.ToggleLastColumnItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleLastColumnItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleLastColumnItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleLastColumnItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleLastColumnItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleLastColumnItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleLastColumnItem1.Name = "ToggleLastColumnItem1"
        '
        'ToggleBandedColumnsItem1
        '
        resources.ApplyResources(Me.ToggleBandedColumnsItem1, "ToggleBandedColumnsItem1")
        Me.ToggleBandedColumnsItem1.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ToggleBandedColumnsItem1.Id = 169
        Me.ToggleBandedColumnsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleBandedColumnsItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleBandedColumnsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleBandedColumnsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleBandedColumnsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleBandedColumnsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleBandedColumnsItem1.Name = "ToggleBandedColumnsItem1"
        '
        'GalleryChangeTableStyleItem1
        '
        resources.ApplyResources(Me.GalleryChangeTableStyleItem1, "GalleryChangeTableStyleItem1")
        Me.GalleryChangeTableStyleItem1.CurrentItem = Nothing
        Me.GalleryChangeTableStyleItem1.DeleteItemLink = Nothing
        '
        '
        '
        Me.GalleryChangeTableStyleItem1.Gallery.ColumnCount = 3
        Me.GalleryChangeTableStyleItem1.Gallery.Groups.AddRange(New DevExpress.XtraBars.Ribbon.GalleryItemGroup() {GalleryItemGroup1})
        Me.GalleryChangeTableStyleItem1.Gallery.ImageSize = New System.Drawing.Size(65, 46)
        Me.GalleryChangeTableStyleItem1.Id = 170
        Me.GalleryChangeTableStyleItem1.ImageOptions.Image = CType(resources.GetObject("GalleryChangeTableStyleItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.GalleryChangeTableStyleItem1.ImageOptions.ImageIndex = CType(resources.GetObject("GalleryChangeTableStyleItem1.ImageOptions.ImageIndex"), Integer)
        Me.GalleryChangeTableStyleItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("GalleryChangeTableStyleItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.GalleryChangeTableStyleItem1.ImageOptions.SvgImage = CType(resources.GetObject("GalleryChangeTableStyleItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.GalleryChangeTableStyleItem1.ModifyItemLink = Nothing
        Me.GalleryChangeTableStyleItem1.Name = "GalleryChangeTableStyleItem1"
        Me.GalleryChangeTableStyleItem1.NewItemLink = Nothing
        Me.GalleryChangeTableStyleItem1.PopupGallery = Nothing
        '
        'ChangeTableBorderLineStyleItem1
        '
        resources.ApplyResources(Me.ChangeTableBorderLineStyleItem1, "ChangeTableBorderLineStyleItem1")
        Me.ChangeTableBorderLineStyleItem1.Edit = Me.RepositoryItemBorderLineStyle1
        Me.ChangeTableBorderLineStyleItem1.Id = 171
        Me.ChangeTableBorderLineStyleItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeTableBorderLineStyleItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeTableBorderLineStyleItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeTableBorderLineStyleItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeTableBorderLineStyleItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTableBorderLineStyleItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTableBorderLineStyleItem1.Name = "ChangeTableBorderLineStyleItem1"
        '
        'RepositoryItemBorderLineStyle1
        '
        resources.ApplyResources(Me.RepositoryItemBorderLineStyle1, "RepositoryItemBorderLineStyle1")
        Me.RepositoryItemBorderLineStyle1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(CType(resources.GetObject("RepositoryItemBorderLineStyle1.Buttons"), Integer), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemBorderLineStyle1.Control = Me.RichEditControl1
        Me.RepositoryItemBorderLineStyle1.Name = "RepositoryItemBorderLineStyle1"
        '
        'ChangeTableBorderLineWeightItem1
        '
        resources.ApplyResources(Me.ChangeTableBorderLineWeightItem1, "ChangeTableBorderLineWeightItem1")
        Me.ChangeTableBorderLineWeightItem1.Edit = Me.RepositoryItemBorderLineWeight1
        Me.ChangeTableBorderLineWeightItem1.EditValue = 20
        Me.ChangeTableBorderLineWeightItem1.Id = 172
        Me.ChangeTableBorderLineWeightItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeTableBorderLineWeightItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeTableBorderLineWeightItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeTableBorderLineWeightItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeTableBorderLineWeightItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTableBorderLineWeightItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTableBorderLineWeightItem1.Name = "ChangeTableBorderLineWeightItem1"
        '
        'RepositoryItemBorderLineWeight1
        '
        resources.ApplyResources(Me.RepositoryItemBorderLineWeight1, "RepositoryItemBorderLineWeight1")
        Me.RepositoryItemBorderLineWeight1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(CType(resources.GetObject("RepositoryItemBorderLineWeight1.Buttons"), Integer), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemBorderLineWeight1.Control = Me.RichEditControl1
        Me.RepositoryItemBorderLineWeight1.Name = "RepositoryItemBorderLineWeight1"
        '
        'ChangeTableBorderColorItem1
        '
        resources.ApplyResources(Me.ChangeTableBorderColorItem1, "ChangeTableBorderColorItem1")
        Me.ChangeTableBorderColorItem1.Id = 173
        Me.ChangeTableBorderColorItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeTableBorderColorItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeTableBorderColorItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeTableBorderColorItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeTableBorderColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTableBorderColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTableBorderColorItem1.Name = "ChangeTableBorderColorItem1"
        '
        'ChangeTableBordersItem1
        '
        resources.ApplyResources(Me.ChangeTableBordersItem1, "ChangeTableBordersItem1")
        Me.ChangeTableBordersItem1.Id = 174
        Me.ChangeTableBordersItem1.ImageOptions.Image = CType(resources.GetObject("ChangeTableBordersItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.ChangeTableBordersItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeTableBordersItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeTableBordersItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeTableBordersItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeTableBordersItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTableBordersItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTableBordersItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsBottomBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsTopBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsLeftBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsRightBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ResetTableCellsAllBordersItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsAllBordersItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsOutsideBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsInsideBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsInsideHorizontalBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableCellsInsideVerticalBorderItem1), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.KeyTip, Me.ToggleShowTableGridLinesItem1, "", False, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.Standard, "TG", "")})
        Me.ChangeTableBordersItem1.Name = "ChangeTableBordersItem1"
        '
        'ToggleTableCellsBottomBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsBottomBorderItem1, "ToggleTableCellsBottomBorderItem1")
        Me.ToggleTableCellsBottomBorderItem1.Id = 175
        Me.ToggleTableCellsBottomBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsBottomBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsBottomBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsBottomBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsBottomBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsBottomBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsBottomBorderItem1.Name = "ToggleTableCellsBottomBorderItem1"
        '
        'ToggleTableCellsTopBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsTopBorderItem1, "ToggleTableCellsTopBorderItem1")
        Me.ToggleTableCellsTopBorderItem1.Id = 176
        Me.ToggleTableCellsTopBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsTopBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsTopBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsTopBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsTopBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsTopBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsTopBorderItem1.Name = "ToggleTableCellsTopBorderItem1"
        '
        'ToggleTableCellsLeftBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsLeftBorderItem1, "ToggleTableCellsLeftBorderItem1")
        Me.ToggleTableCellsLeftBorderItem1.Id = 177
        Me.ToggleTableCellsLeftBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsLeftBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsLeftBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsLeftBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsLeftBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsLeftBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsLeftBorderItem1.Name = "ToggleTableCellsLeftBorderItem1"
        '
        'ToggleTableCellsRightBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsRightBorderItem1, "ToggleTableCellsRightBorderItem1")
        Me.ToggleTableCellsRightBorderItem1.Id = 178
        Me.ToggleTableCellsRightBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsRightBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsRightBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsRightBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsRightBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsRightBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsRightBorderItem1.Name = "ToggleTableCellsRightBorderItem1"
        '
        'ResetTableCellsAllBordersItem1
        '
        resources.ApplyResources(Me.ResetTableCellsAllBordersItem1, "ResetTableCellsAllBordersItem1")
        Me.ResetTableCellsAllBordersItem1.Id = 179
    End Sub

End Class
End Namespace
