Namespace Start
Partial Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableOfFiguresPlaceholderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableOfFiguresItems1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableOfTablesItems1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableOfEquationsItems1)
        Me.RichEditBarController1.BarItems.Add(Me.UpdateTableOfFiguresItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertMergeFieldItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowAllFieldCodesItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowAllFieldResultsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleViewMergedDataItem1)
        Me.RichEditBarController1.BarItems.Add(Me.CheckSpellingItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeLanguageItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ProtectDocumentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeRangeEditingPermissionsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.UnprotectDocumentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.NewCommentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteCommentsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteOneCommentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteAllCommentsShownItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteAllCommentsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.PreviousCommentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.NextCommentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeCommentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ReviewersItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ReviewingPaneItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SwitchToSimpleViewItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SwitchToDraftViewItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SwitchToPrintLayoutViewItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleShowHorizontalRulerItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleShowVerticalRulerItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ZoomOutItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ZoomInItem1)
        Me.RichEditBarController1.BarItems.Add(Me.GoToPageHeaderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.GoToPageFooterItem1)
        Me.RichEditBarController1.BarItems.Add(Me.GoToNextHeaderFooterItem1)
        Me.RichEditBarController1.BarItems.Add(Me.GoToPreviousHeaderFooterItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleLinkToPreviousItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleDifferentFirstPageItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleDifferentOddAndEvenPagesItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ClosePageHeaderFooterItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleFirstRowItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleLastRowItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleBandedRowsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleFirstColumnItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleLastColumnItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleBandedColumnsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.GalleryChangeTableStyleItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeTableBorderLineStyleItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeTableBorderLineWeightItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeTableBorderColorItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeTableBordersItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsBottomBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsTopBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsLeftBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsRightBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ResetTableCellsAllBordersItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsAllBordersItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsOutsideBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsInsideBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsInsideHorizontalBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsInsideVerticalBorderItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleShowTableGridLinesItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeTableCellsShadingItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SelectTableElementsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SelectTableCellItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SelectTableColumnItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SelectTableRowItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SelectTableItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowTablePropertiesFormItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteTableElementsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowDeleteTableCellsFormItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteTableColumnsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteTableRowsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.DeleteTableItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableRowAboveItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableRowBelowItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableColumnToLeftItem1)
        Me.RichEditBarController1.BarItems.Add(Me.InsertTableColumnToRightItem1)
        Me.RichEditBarController1.BarItems.Add(Me.MergeTableCellsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowSplitTableCellsForm1)
        Me.RichEditBarController1.BarItems.Add(Me.SplitTableItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableAutoFitItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableAutoFitContentsItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableAutoFitWindowItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableFixedColumnWidthItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsTopLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsMiddleLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsBottomLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsTopCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsMiddleCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsBottomCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsTopRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsMiddleRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ToggleTableCellsBottomRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ShowTableOptionsFormItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeFloatingObjectFillColorItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeFloatingObjectOutlineColorItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeFloatingObjectOutlineWeightItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeFloatingObjectTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectInlineTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectSquareTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectTightTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectThroughTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectBehindTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectInFrontOfTextWrapTypeItem1)
        Me.RichEditBarController1.BarItems.Add(Me.ChangeFloatingObjectAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectTopLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectTopCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectTopRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectMiddleLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectMiddleCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectMiddleRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectBottomLeftAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectBottomCenterAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.SetFloatingObjectBottomRightAlignmentItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectBringForwardSubItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectBringForwardItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectBringToFrontItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectBringInFrontOfTextItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectSendBackwardSubItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectSendBackwardItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectSendToBackItem1)
        Me.RichEditBarController1.BarItems.Add(Me.FloatingObjectSendBehindTextItem1)
        Me.RichEditBarController1.Control = Me.RichEditControl1
        '
        'UndoItem1
        '
        resources.ApplyResources(Me.UndoItem1, "UndoItem1")
        Me.UndoItem1.Id = 8
        Me.UndoItem1.ImageOptions.ImageIndex = CType(resources.GetObject("UndoItem1.ImageOptions.ImageIndex"), Integer)
        Me.UndoItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("UndoItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.UndoItem1.ImageOptions.SvgImage = CType(resources.GetObject("UndoItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.UndoItem1.Name = "UndoItem1"
        '
        'RedoItem1
        '
        resources.ApplyResources(Me.RedoItem1, "RedoItem1")
        Me.RedoItem1.Id = 9
        Me.RedoItem1.ImageOptions.ImageIndex = CType(resources.GetObject("RedoItem1.ImageOptions.ImageIndex"), Integer)
        Me.RedoItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("RedoItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.RedoItem1.ImageOptions.SvgImage = CType(resources.GetObject("RedoItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RedoItem1.Name = "RedoItem1"
        '
        'FileNewItem1
        '
        resources.ApplyResources(Me.FileNewItem1, "FileNewItem1")
        Me.FileNewItem1.Id = 10
        Me.FileNewItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FileNewItem1.ImageOptions.ImageIndex"), Integer)
        Me.FileNewItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FileNewItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FileNewItem1.ImageOptions.SvgImage = CType(resources.GetObject("FileNewItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FileNewItem1.Name = "FileNewItem1"
        '
        'FileOpenItem1
        '
        resources.ApplyResources(Me.FileOpenItem1, "FileOpenItem1")
        Me.FileOpenItem1.Id = 11
        Me.FileOpenItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FileOpenItem1.ImageOptions.ImageIndex"), Integer)
        Me.FileOpenItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FileOpenItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FileOpenItem1.ImageOptions.SvgImage = CType(resources.GetObject("FileOpenItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FileOpenItem1.Name = "FileOpenItem1"
        '
        'FileSaveItem1
        '
        resources.ApplyResources(Me.FileSaveItem1, "FileSaveItem1")
        Me.FileSaveItem1.Id = 12
        Me.FileSaveItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FileSaveItem1.ImageOptions.ImageIndex"), Integer)
        Me.FileSaveItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FileSaveItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FileSaveItem1.ImageOptions.SvgImage = CType(resources.GetObject("FileSaveItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FileSaveItem1.Name = "FileSaveItem1"
        '
        'FileSaveAsItem1
        '
        resources.ApplyResources(Me.FileSaveAsItem1, "FileSaveAsItem1")
        Me.FileSaveAsItem1.Id = 13
        Me.FileSaveAsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FileSaveAsItem1.ImageOptions.ImageIndex"), Integer)
        Me.FileSaveAsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FileSaveAsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FileSaveAsItem1.ImageOptions.SvgImage = CType(resources.GetObject("FileSaveAsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FileSaveAsItem1.Name = "FileSaveAsItem1"
        '
        'QuickPrintItem1
        '
        resources.ApplyResources(Me.QuickPrintItem1, "QuickPrintItem1")
        Me.QuickPrintItem1.Id = 14
        Me.QuickPrintItem1.ImageOptions.ImageIndex = CType(resources.GetObject("QuickPrintItem1.ImageOptions.ImageIndex"), Integer)
        Me.QuickPrintItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("QuickPrintItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.QuickPrintItem1.ImageOptions.SvgImage = CType(resources.GetObject("QuickPrintItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.QuickPrintItem1.Name = "QuickPrintItem1"
        '
        'PrintItem1
        '
        resources.ApplyResources(Me.PrintItem1, "PrintItem1")
        Me.PrintItem1.Id = 15
        Me.PrintItem1.ImageOptions.ImageIndex = CType(resources.GetObject("PrintItem1.ImageOptions.ImageIndex"), Integer)
        Me.PrintItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("PrintItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.PrintItem1.ImageOptions.SvgImage = CType(resources.GetObject("PrintItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.PrintItem1.Name = "PrintItem1"
        '
        'PrintPreviewItem1
        '
        resources.ApplyResources(Me.PrintPreviewItem1, "PrintPreviewItem1")
        Me.PrintPreviewItem1.Id = 16
        Me.PrintPreviewItem1.ImageOptions.ImageIndex = CType(resources.GetObject("PrintPreviewItem1.ImageOptions.ImageIndex"), Integer)
        Me.PrintPreviewItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("PrintPreviewItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.PrintPreviewItem1.ImageOptions.SvgImage = CType(resources.GetObject("PrintPreviewItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.PrintPreviewItem1.Name = "PrintPreviewItem1"
        '
        'ShowDocumentPropertiesFormItem1
        '
        resources.ApplyResources(Me.ShowDocumentPropertiesFormItem1, "ShowDocumentPropertiesFormItem1")
        Me.ShowDocumentPropertiesFormItem1.Id = 17
        Me.ShowDocumentPropertiesFormItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowDocumentPropertiesFormItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowDocumentPropertiesFormItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowDocumentPropertiesFormItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowDocumentPropertiesFormItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowDocumentPropertiesFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowDocumentPropertiesFormItem1.Name = "ShowDocumentPropertiesFormItem1"
        '
        'PasteItem1
        '
        resources.ApplyResources(Me.PasteItem1, "PasteItem1")
        Me.PasteItem1.Id = 18
        Me.PasteItem1.ImageOptions.ImageIndex = CType(resources.GetObject("PasteItem1.ImageOptions.ImageIndex"), Integer)
        Me.PasteItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("PasteItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.PasteItem1.ImageOptions.SvgImage = CType(resources.GetObject("PasteItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.PasteItem1.Name = "PasteItem1"
        '
        'CutItem1
        '
        resources.ApplyResources(Me.CutItem1, "CutItem1")
        Me.CutItem1.Id = 19
        Me.CutItem1.ImageOptions.ImageIndex = CType(resources.GetObject("CutItem1.ImageOptions.ImageIndex"), Integer)
        Me.CutItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("CutItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.CutItem1.ImageOptions.SvgImage = CType(resources.GetObject("CutItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.CutItem1.Name = "CutItem1"
        '
        'CopyItem1
        '
        resources.ApplyResources(Me.CopyItem1, "CopyItem1")
        Me.CopyItem1.Id = 20
        Me.CopyItem1.ImageOptions.ImageIndex = CType(resources.GetObject("CopyItem1.ImageOptions.ImageIndex"), Integer)
        Me.CopyItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("CopyItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.CopyItem1.ImageOptions.SvgImage = CType(resources.GetObject("CopyItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.CopyItem1.Name = "CopyItem1"
        '
        'PasteSpecialItem1
        '
        resources.ApplyResources(Me.PasteSpecialItem1, "PasteSpecialItem1")
        Me.PasteSpecialItem1.Id = 21
        Me.PasteSpecialItem1.ImageOptions.ImageIndex = CType(resources.GetObject("PasteSpecialItem1.ImageOptions.ImageIndex"), Integer)
        Me.PasteSpecialItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("PasteSpecialItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.PasteSpecialItem1.ImageOptions.SvgImage = CType(resources.GetObject("PasteSpecialItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.PasteSpecialItem1.Name = "PasteSpecialItem1"
        '
        'ChangeFontNameItem1
        '
        resources.ApplyResources(Me.ChangeFontNameItem1, "ChangeFontNameItem1")
        Me.ChangeFontNameItem1.Edit = Me.RepositoryItemFontEdit1
        Me.ChangeFontNameItem1.Id = 22
        Me.ChangeFontNameItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFontNameItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFontNameItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFontNameItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFontNameItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFontNameItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFontNameItem1.Name = "ChangeFontNameItem1"
        '
        'RepositoryItemFontEdit1
        '
        resources.ApplyResources(Me.RepositoryItemFontEdit1, "RepositoryItemFontEdit1")
        Me.RepositoryItemFontEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemFontEdit1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemFontEdit1.Name = "RepositoryItemFontEdit1"
        '
        'ChangeFontSizeItem1
        '
        resources.ApplyResources(Me.ChangeFontSizeItem1, "ChangeFontSizeItem1")
        Me.ChangeFontSizeItem1.Edit = Me.RepositoryItemRichEditFontSizeEdit1
        Me.ChangeFontSizeItem1.Id = 23
        Me.ChangeFontSizeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFontSizeItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFontSizeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFontSizeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFontSizeItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFontSizeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFontSizeItem1.Name = "ChangeFontSizeItem1"
        '
        'RepositoryItemRichEditFontSizeEdit1
        '
        resources.ApplyResources(Me.RepositoryItemRichEditFontSizeEdit1, "RepositoryItemRichEditFontSizeEdit1")
        Me.RepositoryItemRichEditFontSizeEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemRichEditFontSizeEdit1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemRichEditFontSizeEdit1.Control = Me.RichEditControl1
        Me.RepositoryItemRichEditFontSizeEdit1.Name = "RepositoryItemRichEditFontSizeEdit1"
        '
        'RichEditControl1
        '
        resources.ApplyResources(Me.RichEditControl1, "RichEditControl1")
        Me.RichEditControl1.LookAndFeel.SkinName = "Office 2016 Colorful"
        Me.RichEditControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Style3D
        Me.RichEditControl1.MenuManager = Me.RibbonControl1
        Me.RichEditControl1.Name = "RichEditControl1"
        Me.RichEditControl1.Unit = DevExpress.Office.DocumentUnit.Millimeter
        '
        'RibbonControl1
        '
        resources.ApplyResources(Me.RibbonControl1, "RibbonControl1")
        Me.RibbonControl1.BackColor = System.Drawing.Color.AliceBlue
        Me.RibbonControl1.ColorScheme = DevExpress.XtraBars.Ribbon.RibbonControlColorScheme.Yellow
        Me.RibbonControl1.ExpandCollapseItem.Id = 0
        Me.RibbonControl1.ExpandCollapseItem.ImageOptions.ImageIndex = CType(resources.GetObject("RibbonControl1.ExpandCollapseItem.ImageOptions.ImageIndex"), Integer)
        Me.RibbonControl1.ExpandCollapseItem.ImageOptions.LargeImageIndex = CType(resources.GetObject("RibbonControl1.ExpandCollapseItem.ImageOptions.LargeImageIndex"), Integer)
        Me.RibbonControl1.ExpandCollapseItem.ImageOptions.SvgImage = CType(resources.GetObject("RibbonControl1.ExpandCollapseItem.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RibbonControl1.ExpandCollapseItem.SearchTags = resources.GetString("RibbonControl1.ExpandCollapseItem.SearchTags")
        Me.RibbonControl1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl1.ExpandCollapseItem, Me.RibbonControl1.SearchEditItem, Me.UndoItem1, Me.RedoItem1, Me.FileNewItem1, Me.FileOpenItem1, Me.FileSaveItem1, Me.FileSaveAsItem1, Me.QuickPrintItem1, Me.PrintItem1, Me.PrintPreviewItem1, Me.ShowDocumentPropertiesFormItem1, Me.PasteItem1, Me.CutItem1, Me.CopyItem1, Me.PasteSpecialItem1, Me.BarButtonGroup1, Me.ChangeFontNameItem1, Me.ChangeFontSizeItem1, Me.FontSizeIncreaseItem1, Me.FontSizeDecreaseItem1, Me.BarButtonGroup2, Me.ToggleFontBoldItem1, Me.ToggleFontItalicItem1, Me.ToggleFontUnderlineItem1, Me.ToggleFontDoubleUnderlineItem1, Me.ToggleFontStrikeoutItem1, Me.ToggleFontDoubleStrikeoutItem1, Me.ToggleFontSuperscriptItem1, Me.ToggleFontSubscriptItem1, Me.BarButtonGroup3, Me.ChangeFontColorItem1, Me.ChangeFontHighlightColorItem1, Me.ChangeTextCaseItem1, Me.MakeTextUpperCaseItem1, Me.MakeTextLowerCaseItem1, Me.CapitalizeEachWordCaseItem1, Me.ToggleTextCaseItem1, Me.ClearFormattingItem1, Me.BarButtonGroup4, Me.ToggleBulletedListItem1, Me.ToggleNumberingListItem1, Me.ToggleMultiLevelListItem1, Me.BarButtonGroup5, Me.DecreaseIndentItem1, Me.IncreaseIndentItem1, Me.ToggleParagraphLeftToRightItem1, Me.ToggleParagraphRightToLeftItem1, Me.BarButtonGroup6, Me.ToggleParagraphAlignmentLeftItem1, Me.ToggleParagraphAlignmentCenterItem1, Me.ToggleParagraphAlignmentRightItem1, Me.ToggleParagraphAlignmentJustifyItem1, Me.ToggleShowWhitespaceItem1, Me.BarButtonGroup7, Me.ChangeParagraphLineSpacingItem1, Me.SetSingleParagraphSpacingItem1, Me.SetSesquialteralParagraphSpacingItem1, Me.SetDoubleParagraphSpacingItem1, Me.ShowLineSpacingFormItem1, Me.AddSpacingBeforeParagraphItem1, Me.RemoveSpacingBeforeParagraphItem1, Me.AddSpacingAfterParagraphItem1, Me.RemoveSpacingAfterParagraphItem1, Me.ChangeParagraphBackColorItem1, Me.GalleryChangeStyleItem1, Me.FindItem1, Me.ReplaceItem1, Me.InsertPageBreakItem21, Me.InsertTableItem1, Me.InsertFloatingPictureItem1, Me.InsertBookmarkItem1, Me.InsertHyperlinkItem1, Me.EditPageHeaderItem1, Me.EditPageFooterItem1, Me.InsertPageNumberItem1, Me.InsertPageCountItem1, Me.InsertTextBoxItem1, Me.InsertSymbolItem1, Me.ChangeSectionPageMarginsItem1, Me.SetNormalSectionPageMarginsItem1, Me.SetNarrowSectionPageMarginsItem1, Me.SetModerateSectionPageMarginsItem1, Me.SetWideSectionPageMarginsItem1, Me.ShowPageMarginsSetupFormItem1, Me.ChangeSectionPageOrientationItem1, Me.SetPortraitPageOrientationItem1, Me.SetLandscapePageOrientationItem1, Me.ChangeSectionPaperKindItem1, Me.ChangeSectionColumnsItem1, Me.SetSectionOneColumnItem1, Me.SetSectionTwoColumnsItem1, Me.SetSectionThreeColumnsItem1, Me.ShowColumnsSetupFormItem1, Me.InsertBreakItem1, Me.InsertPageBreakItem1, Me.InsertColumnBreakItem1, Me.InsertSectionBreakNextPageItem1, Me.InsertSectionBreakContinuousItem1, Me.InsertSectionBreakEvenPageItem1, Me.InsertSectionBreakOddPageItem1, Me.ChangeSectionLineNumberingItem1, Me.SetSectionLineNumberingNoneItem1, Me.SetSectionLineNumberingContinuousItem1, Me.SetSectionLineNumberingRestartNewPageItem1, Me.SetSectionLineNumberingRestartNewSectionItem1, Me.ToggleParagraphSuppressLineNumbersItem1, Me.ShowLineNumberingFormItem1, Me.ChangePageColorItem1, Me.InsertTableOfContentsItem1, Me.UpdateTableOfContentsItem1, Me.AddParagraphsToTableOfContentItem1, Me.SetParagraphHeadingLevelItem1, Me.SetParagraphHeadingLevelItem2, Me.SetParagraphHeadingLevelItem3, Me.SetParagraphHeadingLevelItem4, Me.SetParagraphHeadingLevelItem5, Me.SetParagraphHeadingLevelItem6, Me.SetParagraphHeadingLevelItem7, Me.SetParagraphHeadingLevelItem8, Me.SetParagraphHeadingLevelItem9, Me.SetParagraphHeadingLevelItem10, Me.InsertCaptionPlaceholderItem1, Me.InsertFiguresCaptionItems1, Me.InsertTablesCaptionItems1, Me.InsertEquationsCaptionItems1, Me.InsertTableOfFiguresPlaceholderItem1, Me.InsertTableOfFiguresItems1, Me.InsertTableOfTablesItems1, Me.InsertTableOfEquationsItems1, Me.UpdateTableOfFiguresItem1, Me.InsertMergeFieldItem1, Me.ShowAllFieldCodesItem1, Me.ShowAllFieldResultsItem1, Me.ToggleViewMergedDataItem1, Me.CheckSpellingItem1, Me.ChangeLanguageItem1, Me.ProtectDocumentItem1, Me.ChangeRangeEditingPermissionsItem1, Me.UnprotectDocumentItem1, Me.NewCommentItem1, Me.DeleteCommentsItem1, Me.DeleteOneCommentItem1, Me.DeleteAllCommentsShownItem1, Me.DeleteAllCommentsItem1, Me.PreviousCommentItem1, Me.NextCommentItem1, Me.ChangeCommentItem1, Me.ReviewersItem1, Me.ReviewingPaneItem1, Me.SwitchToSimpleViewItem1, Me.SwitchToDraftViewItem1, Me.SwitchToPrintLayoutViewItem1, Me.ToggleShowHorizontalRulerItem1, Me.ToggleShowVerticalRulerItem1, Me.ZoomOutItem1, Me.ZoomInItem1, Me.GoToPageHeaderItem1, Me.GoToPageFooterItem1, Me.GoToNextHeaderFooterItem1, Me.GoToPreviousHeaderFooterItem1, Me.ToggleLinkToPreviousItem1, Me.ToggleDifferentFirstPageItem1, Me.ToggleDifferentOddAndEvenPagesItem1, Me.ClosePageHeaderFooterItem1, Me.ToggleFirstRowItem1, Me.ToggleLastRowItem1, Me.ToggleBandedRowsItem1, Me.ToggleFirstColumnItem1, Me.ToggleLastColumnItem1, Me.ToggleBandedColumnsItem1, Me.GalleryChangeTableStyleItem1, Me.ChangeTableBorderLineStyleItem1, Me.ChangeTableBorderLineWeightItem1, Me.ChangeTableBorderColorItem1, Me.ChangeTableBordersItem1, Me.ToggleTableCellsBottomBorderItem1, Me.ToggleTableCellsTopBorderItem1, Me.ToggleTableCellsLeftBorderItem1, Me.ToggleTableCellsRightBorderItem1, Me.ResetTableCellsAllBordersItem1, Me.ToggleTableCellsAllBordersItem1, Me.ToggleTableCellsOutsideBorderItem1, Me.ToggleTableCellsInsideBorderItem1, Me.ToggleTableCellsInsideHorizontalBorderItem1, Me.ToggleTableCellsInsideVerticalBorderItem1, Me.ToggleShowTableGridLinesItem1, Me.ChangeTableCellsShadingItem1, Me.SelectTableElementsItem1, Me.SelectTableCellItem1, Me.SelectTableColumnItem1, Me.SelectTableRowItem1, Me.SelectTableItem1, Me.ShowTablePropertiesFormItem1, Me.DeleteTableElementsItem1, Me.ShowDeleteTableCellsFormItem1, Me.DeleteTableColumnsItem1, Me.DeleteTableRowsItem1, Me.DeleteTableItem1, Me.InsertTableRowAboveItem1, Me.InsertTableRowBelowItem1, Me.InsertTableColumnToLeftItem1, Me.InsertTableColumnToRightItem1, Me.MergeTableCellsItem1, Me.ShowSplitTableCellsForm1, Me.SplitTableItem1, Me.ToggleTableAutoFitItem1, Me.ToggleTableAutoFitContentsItem1, Me.ToggleTableAutoFitWindowItem1, Me.ToggleTableFixedColumnWidthItem1, Me.ToggleTableCellsTopLeftAlignmentItem1, Me.ToggleTableCellsMiddleLeftAlignmentItem1, Me.ToggleTableCellsBottomLeftAlignmentItem1, Me.ToggleTableCellsTopCenterAlignmentItem1, Me.ToggleTableCellsMiddleCenterAlignmentItem1, Me.ToggleTableCellsBottomCenterAlignmentItem1, Me.ToggleTableCellsTopRightAlignmentItem1, Me.ToggleTableCellsMiddleRightAlignmentItem1, Me.ToggleTableCellsBottomRightAlignmentItem1, Me.ShowTableOptionsFormItem1, Me.ChangeFloatingObjectFillColorItem1, Me.ChangeFloatingObjectOutlineColorItem1, Me.ChangeFloatingObjectOutlineWeightItem1, Me.ChangeFloatingObjectTextWrapTypeItem1, Me.SetFloatingObjectInlineTextWrapTypeItem1, Me.SetFloatingObjectSquareTextWrapTypeItem1, Me.SetFloatingObjectTightTextWrapTypeItem1, Me.SetFloatingObjectThroughTextWrapTypeItem1, Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1, Me.SetFloatingObjectBehindTextWrapTypeItem1, Me.SetFloatingObjectInFrontOfTextWrapTypeItem1, Me.ChangeFloatingObjectAlignmentItem1, Me.SetFloatingObjectTopLeftAlignmentItem1, Me.SetFloatingObjectTopCenterAlignmentItem1, Me.SetFloatingObjectTopRightAlignmentItem1, Me.SetFloatingObjectMiddleLeftAlignmentItem1, Me.SetFloatingObjectMiddleCenterAlignmentItem1, Me.SetFloatingObjectMiddleRightAlignmentItem1, Me.SetFloatingObjectBottomLeftAlignmentItem1, Me.SetFloatingObjectBottomCenterAlignmentItem1, Me.SetFloatingObjectBottomRightAlignmentItem1, Me.FloatingObjectBringForwardSubItem1, Me.FloatingObjectBringForwardItem1, Me.FloatingObjectBringToFrontItem1, Me.FloatingObjectBringInFrontOfTextItem1, Me.FloatingObjectSendBackwardSubItem1, Me.FloatingObjectSendBackwardItem1, Me.FloatingObjectSendToBackItem1, Me.FloatingObjectSendBehindTextItem1, Me.SkinDropDownButtonItem1, Me.Button_Beenden})
        Me.RibbonControl1.MaxItemId = 259
        Me.RibbonControl1.Name = "RibbonControl1"
        Me.RibbonControl1.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.HeaderFooterToolsRibbonPageCategory1, Me.TableToolsRibbonPageCategory1, Me.FloatingPictureToolsRibbonPageCategory1})
        Me.RibbonControl1.PageHeaderItemLinks.Add(Me.SkinDropDownButtonItem1)
        Me.RibbonControl1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.FileRibbonPage1, Me.HomeRibbonPage1, Me.InsertRibbonPage1, Me.PageLayoutRibbonPage1, Me.ViewRibbonPage1})
        Me.RibbonControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemFontEdit1, Me.RepositoryItemRichEditFontSizeEdit1, Me.RepositoryItemBorderLineStyle1, Me.RepositoryItemBorderLineWeight1, Me.RepositoryItemFloatingObjectOutlineWeight1})
        Me.RibbonControl1.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[False]
        '
        'BarButtonGroup1
        '
        resources.ApplyResources(Me.BarButtonGroup1, "BarButtonGroup1")
        Me.BarButtonGroup1.Id = 1
        Me.BarButtonGroup1.ImageOptions.ImageIndex = CType(resources.GetObject("BarButtonGroup1.ImageOptions.ImageIndex"), Integer)
        Me.BarButtonGroup1.ImageOptions.LargeImageIndex = CType(resources.GetObject("BarButtonGroup1.ImageOptions.LargeImageIndex"), Integer)
        Me.BarButtonGroup1.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup1.ItemLinks.Add(Me.ChangeFontNameItem1, "FF")
        Me.BarButtonGroup1.ItemLinks.Add(Me.ChangeFontSizeItem1)
        Me.BarButtonGroup1.ItemLinks.Add(Me.FontSizeIncreaseItem1, "FG")
        Me.BarButtonGroup1.ItemLinks.Add(Me.FontSizeDecreaseItem1, "FK")
        Me.BarButtonGroup1.Name = "BarButtonGroup1"
        Me.BarButtonGroup1.Tag = "{97BBE334-159B-44d9-A168-0411957565E8}"
        '
        'FontSizeIncreaseItem1
        '
        resources.ApplyResources(Me.FontSizeIncreaseItem1, "FontSizeIncreaseItem1")
        Me.FontSizeIncreaseItem1.Id = 24
        Me.FontSizeIncreaseItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FontSizeIncreaseItem1.ImageOptions.ImageIndex"), Integer)
        Me.FontSizeIncreaseItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FontSizeIncreaseItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FontSizeIncreaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("FontSizeIncreaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FontSizeIncreaseItem1.Name = "FontSizeIncreaseItem1"
        '
        'FontSizeDecreaseItem1
        '
        resources.ApplyResources(Me.FontSizeDecreaseItem1, "FontSizeDecreaseItem1")
        Me.FontSizeDecreaseItem1.Id = 25
        Me.FontSizeDecreaseItem1.ImageOptions.ImageIndex = CType(resources.GetObject("FontSizeDecreaseItem1.ImageOptions.ImageIndex"), Integer)
        Me.FontSizeDecreaseItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("FontSizeDecreaseItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.FontSizeDecreaseItem1.ImageOptions.SvgImage = CType(resources.GetObject("FontSizeDecreaseItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.FontSizeDecreaseItem1.Name = "FontSizeDecreaseItem1"
        '
        'BarButtonGroup2
        '
        resources.ApplyResources(Me.BarButtonGroup2, "BarButtonGroup2")
        Me.BarButtonGroup2.Id = 2
        Me.BarButtonGroup2.ImageOptions.ImageIndex = CType(resources.GetObject("BarButtonGroup2.ImageOptions.ImageIndex"), Integer)
        Me.BarButtonGroup2.ImageOptions.LargeImageIndex = CType(resources.GetObject("BarButtonGroup2.ImageOptions.LargeImageIndex"), Integer)
        Me.BarButtonGroup2.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonGroup2.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontBoldItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontItalicItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontUnderlineItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontDoubleUnderlineItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontStrikeoutItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontDoubleStrikeoutItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontSuperscriptItem1)
        Me.BarButtonGroup2.ItemLinks.Add(Me.ToggleFontSubscriptItem1)
        Me.BarButtonGroup2.Name = "BarButtonGroup2"
        Me.BarButtonGroup2.Tag = "{433DA7F0-03E2-4650-9DB5-66DD92D16E39}"
        '
        'ToggleFontBoldItem1
        '
        resources.ApplyResources(Me.ToggleFontBoldItem1, "ToggleFontBoldItem1")
        Me.ToggleFontBoldItem1.Id = 26
        Me.ToggleFontBoldItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFontBoldItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFontBoldItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFontBoldItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFontBoldItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontBoldItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontBoldItem1.Name = "ToggleFontBoldItem1"
        '
        'ToggleFontItalicItem1
        '
        resources.ApplyResources(Me.ToggleFontItalicItem1, "ToggleFontItalicItem1")
        Me.ToggleFontItalicItem1.Id = 27
        Me.ToggleFontItalicItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFontItalicItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFontItalicItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFontItalicItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFontItalicItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontItalicItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontItalicItem1.Name = "ToggleFontItalicItem1"
        '
        'ToggleFontUnderlineItem1
        '
        resources.ApplyResources(Me.ToggleFontUnderlineItem1, "ToggleFontUnderlineItem1")
        Me.ToggleFontUnderlineItem1.Id = 28
        Me.ToggleFontUnderlineItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFontUnderlineItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFontUnderlineItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFontUnderlineItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFontUnderlineItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontUnderlineItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontUnderlineItem1.Name = "ToggleFontUnderlineItem1"
        '
        'ToggleFontDoubleUnderlineItem1
        '
        resources.ApplyResources(Me.ToggleFontDoubleUnderlineItem1, "ToggleFontDoubleUnderlineItem1")
        Me.ToggleFontDoubleUnderlineItem1.Id = 29
        Me.ToggleFontDoubleUnderlineItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleFontDoubleUnderlineItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleFontDoubleUnderlineItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleFontDoubleUnderlineItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleFontDoubleUnderlineItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleFontDoubleUnderlineItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleFontDoubleUnderlineItem1.Name = "ToggleFontDoubleUnderlineItem1"
        '
        'ToggleFontStrikeoutItem1
        '
        resources.ApplyResources(Me.ToggleFontStrikeoutItem1, "ToggleFontStrikeoutItem1")
    End Sub

End Class
End Namespace
