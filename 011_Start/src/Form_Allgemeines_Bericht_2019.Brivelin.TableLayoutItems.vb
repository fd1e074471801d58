Namespace Start
Partial Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        '
        'ResetTableCellsAllBordersItem1
        '
        Me.ResetTableCellsAllBordersItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ResetTableCellsAllBordersItem1.ImageOptions.ImageIndex"), Integer)
        Me.ResetTableCellsAllBordersItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ResetTableCellsAllBordersItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ResetTableCellsAllBordersItem1.ImageOptions.SvgImage = CType(resources.GetObject("ResetTableCellsAllBordersItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ResetTableCellsAllBordersItem1.Name = "ResetTableCellsAllBordersItem1"
        '
        'ToggleTableCellsAllBordersItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsAllBordersItem1, "ToggleTableCellsAllBordersItem1")
        Me.ToggleTableCellsAllBordersItem1.Id = 180
        Me.ToggleTableCellsAllBordersItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsAllBordersItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsAllBordersItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsAllBordersItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsAllBordersItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsAllBordersItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsAllBordersItem1.Name = "ToggleTableCellsAllBordersItem1"
        '
        'ToggleTableCellsOutsideBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsOutsideBorderItem1, "ToggleTableCellsOutsideBorderItem1")
        Me.ToggleTableCellsOutsideBorderItem1.Id = 181
        Me.ToggleTableCellsOutsideBorderItem1.ImageOptions.Image = CType(resources.GetObject("ToggleTableCellsOutsideBorderItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.ToggleTableCellsOutsideBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsOutsideBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsOutsideBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsOutsideBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsOutsideBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsOutsideBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsOutsideBorderItem1.Name = "ToggleTableCellsOutsideBorderItem1"
        '
        'ToggleTableCellsInsideBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsInsideBorderItem1, "ToggleTableCellsInsideBorderItem1")
        Me.ToggleTableCellsInsideBorderItem1.Id = 182
        Me.ToggleTableCellsInsideBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsInsideBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsInsideBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsInsideBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsInsideBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsInsideBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsInsideBorderItem1.Name = "ToggleTableCellsInsideBorderItem1"
        '
        'ToggleTableCellsInsideHorizontalBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsInsideHorizontalBorderItem1, "ToggleTableCellsInsideHorizontalBorderItem1")
        Me.ToggleTableCellsInsideHorizontalBorderItem1.Id = 183
        Me.ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsInsideHorizontalBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsInsideHorizontalBorderItem1.Name = "ToggleTableCellsInsideHorizontalBorderItem1"
        '
        'ToggleTableCellsInsideVerticalBorderItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsInsideVerticalBorderItem1, "ToggleTableCellsInsideVerticalBorderItem1")
        Me.ToggleTableCellsInsideVerticalBorderItem1.Id = 184
        Me.ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsInsideVerticalBorderItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsInsideVerticalBorderItem1.Name = "ToggleTableCellsInsideVerticalBorderItem1"
        '
        'ToggleShowTableGridLinesItem1
        '
        resources.ApplyResources(Me.ToggleShowTableGridLinesItem1, "ToggleShowTableGridLinesItem1")
        Me.ToggleShowTableGridLinesItem1.Id = 185
        Me.ToggleShowTableGridLinesItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleShowTableGridLinesItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleShowTableGridLinesItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleShowTableGridLinesItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleShowTableGridLinesItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleShowTableGridLinesItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleShowTableGridLinesItem1.Name = "ToggleShowTableGridLinesItem1"
        '
        'ChangeTableCellsShadingItem1
        '
        resources.ApplyResources(Me.ChangeTableCellsShadingItem1, "ChangeTableCellsShadingItem1")
        Me.ChangeTableCellsShadingItem1.Id = 186
        Me.ChangeTableCellsShadingItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeTableCellsShadingItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeTableCellsShadingItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeTableCellsShadingItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeTableCellsShadingItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeTableCellsShadingItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeTableCellsShadingItem1.Name = "ChangeTableCellsShadingItem1"
        '
        'SelectTableElementsItem1
        '
        resources.ApplyResources(Me.SelectTableElementsItem1, "SelectTableElementsItem1")
        Me.SelectTableElementsItem1.Id = 187
        Me.SelectTableElementsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SelectTableElementsItem1.ImageOptions.ImageIndex"), Integer)
        Me.SelectTableElementsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SelectTableElementsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SelectTableElementsItem1.ImageOptions.SvgImage = CType(resources.GetObject("SelectTableElementsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SelectTableElementsItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SelectTableCellItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SelectTableColumnItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SelectTableRowItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SelectTableItem1)})
        Me.SelectTableElementsItem1.Name = "SelectTableElementsItem1"
        '
        'SelectTableCellItem1
        '
        resources.ApplyResources(Me.SelectTableCellItem1, "SelectTableCellItem1")
        Me.SelectTableCellItem1.Id = 188
        Me.SelectTableCellItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SelectTableCellItem1.ImageOptions.ImageIndex"), Integer)
        Me.SelectTableCellItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SelectTableCellItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SelectTableCellItem1.ImageOptions.SvgImage = CType(resources.GetObject("SelectTableCellItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SelectTableCellItem1.Name = "SelectTableCellItem1"
        '
        'SelectTableColumnItem1
        '
        resources.ApplyResources(Me.SelectTableColumnItem1, "SelectTableColumnItem1")
        Me.SelectTableColumnItem1.Id = 189
        Me.SelectTableColumnItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SelectTableColumnItem1.ImageOptions.ImageIndex"), Integer)
        Me.SelectTableColumnItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SelectTableColumnItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SelectTableColumnItem1.ImageOptions.SvgImage = CType(resources.GetObject("SelectTableColumnItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SelectTableColumnItem1.Name = "SelectTableColumnItem1"
        '
        'SelectTableRowItem1
        '
        resources.ApplyResources(Me.SelectTableRowItem1, "SelectTableRowItem1")
        Me.SelectTableRowItem1.Id = 190
        Me.SelectTableRowItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SelectTableRowItem1.ImageOptions.ImageIndex"), Integer)
        Me.SelectTableRowItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SelectTableRowItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SelectTableRowItem1.ImageOptions.SvgImage = CType(resources.GetObject("SelectTableRowItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SelectTableRowItem1.Name = "SelectTableRowItem1"
        '
        'SelectTableItem1
        '
        resources.ApplyResources(Me.SelectTableItem1, "SelectTableItem1")
        Me.SelectTableItem1.Id = 191
        Me.SelectTableItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SelectTableItem1.ImageOptions.ImageIndex"), Integer)
        Me.SelectTableItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SelectTableItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SelectTableItem1.ImageOptions.SvgImage = CType(resources.GetObject("SelectTableItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SelectTableItem1.Name = "SelectTableItem1"
        '
        'ShowTablePropertiesFormItem1
        '
        resources.ApplyResources(Me.ShowTablePropertiesFormItem1, "ShowTablePropertiesFormItem1")
        Me.ShowTablePropertiesFormItem1.Id = 192
        Me.ShowTablePropertiesFormItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowTablePropertiesFormItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowTablePropertiesFormItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowTablePropertiesFormItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowTablePropertiesFormItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowTablePropertiesFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowTablePropertiesFormItem1.Name = "ShowTablePropertiesFormItem1"
        '
        'DeleteTableElementsItem1
        '
        resources.ApplyResources(Me.DeleteTableElementsItem1, "DeleteTableElementsItem1")
        Me.DeleteTableElementsItem1.Id = 193
        Me.DeleteTableElementsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteTableElementsItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteTableElementsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteTableElementsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteTableElementsItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteTableElementsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteTableElementsItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ShowDeleteTableCellsFormItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteTableColumnsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteTableRowsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.DeleteTableItem1)})
        Me.DeleteTableElementsItem1.Name = "DeleteTableElementsItem1"
        '
        'ShowDeleteTableCellsFormItem1
        '
        resources.ApplyResources(Me.ShowDeleteTableCellsFormItem1, "ShowDeleteTableCellsFormItem1")
        Me.ShowDeleteTableCellsFormItem1.Id = 194
        Me.ShowDeleteTableCellsFormItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowDeleteTableCellsFormItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowDeleteTableCellsFormItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowDeleteTableCellsFormItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowDeleteTableCellsFormItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowDeleteTableCellsFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowDeleteTableCellsFormItem1.Name = "ShowDeleteTableCellsFormItem1"
        '
        'DeleteTableColumnsItem1
        '
        resources.ApplyResources(Me.DeleteTableColumnsItem1, "DeleteTableColumnsItem1")
        Me.DeleteTableColumnsItem1.Id = 195
        Me.DeleteTableColumnsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteTableColumnsItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteTableColumnsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteTableColumnsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteTableColumnsItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteTableColumnsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteTableColumnsItem1.Name = "DeleteTableColumnsItem1"
        '
        'DeleteTableRowsItem1
        '
        resources.ApplyResources(Me.DeleteTableRowsItem1, "DeleteTableRowsItem1")
        Me.DeleteTableRowsItem1.Id = 196
        Me.DeleteTableRowsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteTableRowsItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteTableRowsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteTableRowsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteTableRowsItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteTableRowsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteTableRowsItem1.Name = "DeleteTableRowsItem1"
        '
        'DeleteTableItem1
        '
        resources.ApplyResources(Me.DeleteTableItem1, "DeleteTableItem1")
        Me.DeleteTableItem1.Id = 197
        Me.DeleteTableItem1.ImageOptions.ImageIndex = CType(resources.GetObject("DeleteTableItem1.ImageOptions.ImageIndex"), Integer)
        Me.DeleteTableItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("DeleteTableItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.DeleteTableItem1.ImageOptions.SvgImage = CType(resources.GetObject("DeleteTableItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.DeleteTableItem1.Name = "DeleteTableItem1"
        '
        'InsertTableRowAboveItem1
        '
        resources.ApplyResources(Me.InsertTableRowAboveItem1, "InsertTableRowAboveItem1")
        Me.InsertTableRowAboveItem1.Id = 198
        Me.InsertTableRowAboveItem1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableRowAboveItem1.ImageOptions.ImageIndex"), Integer)
        Me.InsertTableRowAboveItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableRowAboveItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertTableRowAboveItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableRowAboveItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableRowAboveItem1.Name = "InsertTableRowAboveItem1"
        '
        'InsertTableRowBelowItem1
        '
        resources.ApplyResources(Me.InsertTableRowBelowItem1, "InsertTableRowBelowItem1")
        Me.InsertTableRowBelowItem1.Id = 199
        Me.InsertTableRowBelowItem1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableRowBelowItem1.ImageOptions.ImageIndex"), Integer)
        Me.InsertTableRowBelowItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableRowBelowItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertTableRowBelowItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableRowBelowItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableRowBelowItem1.Name = "InsertTableRowBelowItem1"
        '
        'InsertTableColumnToLeftItem1
        '
        resources.ApplyResources(Me.InsertTableColumnToLeftItem1, "InsertTableColumnToLeftItem1")
        Me.InsertTableColumnToLeftItem1.Id = 200
        Me.InsertTableColumnToLeftItem1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableColumnToLeftItem1.ImageOptions.ImageIndex"), Integer)
        Me.InsertTableColumnToLeftItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableColumnToLeftItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertTableColumnToLeftItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableColumnToLeftItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableColumnToLeftItem1.Name = "InsertTableColumnToLeftItem1"
        '
        'InsertTableColumnToRightItem1
        '
        resources.ApplyResources(Me.InsertTableColumnToRightItem1, "InsertTableColumnToRightItem1")
        Me.InsertTableColumnToRightItem1.Id = 201
        Me.InsertTableColumnToRightItem1.ImageOptions.ImageIndex = CType(resources.GetObject("InsertTableColumnToRightItem1.ImageOptions.ImageIndex"), Integer)
        Me.InsertTableColumnToRightItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("InsertTableColumnToRightItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.InsertTableColumnToRightItem1.ImageOptions.SvgImage = CType(resources.GetObject("InsertTableColumnToRightItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.InsertTableColumnToRightItem1.Name = "InsertTableColumnToRightItem1"
        '
        'MergeTableCellsItem1
        '
        resources.ApplyResources(Me.MergeTableCellsItem1, "MergeTableCellsItem1")
        Me.MergeTableCellsItem1.Id = 202
        Me.MergeTableCellsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("MergeTableCellsItem1.ImageOptions.ImageIndex"), Integer)
        Me.MergeTableCellsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("MergeTableCellsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.MergeTableCellsItem1.ImageOptions.SvgImage = CType(resources.GetObject("MergeTableCellsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.MergeTableCellsItem1.Name = "MergeTableCellsItem1"
        '
        'ShowSplitTableCellsForm1
        '
        resources.ApplyResources(Me.ShowSplitTableCellsForm1, "ShowSplitTableCellsForm1")
        Me.ShowSplitTableCellsForm1.Id = 203
        Me.ShowSplitTableCellsForm1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowSplitTableCellsForm1.ImageOptions.ImageIndex"), Integer)
        Me.ShowSplitTableCellsForm1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowSplitTableCellsForm1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowSplitTableCellsForm1.ImageOptions.SvgImage = CType(resources.GetObject("ShowSplitTableCellsForm1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowSplitTableCellsForm1.Name = "ShowSplitTableCellsForm1"
        '
        'SplitTableItem1
        '
        resources.ApplyResources(Me.SplitTableItem1, "SplitTableItem1")
        Me.SplitTableItem1.Id = 204
        Me.SplitTableItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SplitTableItem1.ImageOptions.ImageIndex"), Integer)
        Me.SplitTableItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SplitTableItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SplitTableItem1.ImageOptions.SvgImage = CType(resources.GetObject("SplitTableItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SplitTableItem1.Name = "SplitTableItem1"
        '
        'ToggleTableAutoFitItem1
        '
        resources.ApplyResources(Me.ToggleTableAutoFitItem1, "ToggleTableAutoFitItem1")
        Me.ToggleTableAutoFitItem1.Id = 205
        Me.ToggleTableAutoFitItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableAutoFitItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableAutoFitItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableAutoFitItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableAutoFitItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableAutoFitItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableAutoFitItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableAutoFitContentsItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableAutoFitWindowItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.ToggleTableFixedColumnWidthItem1)})
        Me.ToggleTableAutoFitItem1.Name = "ToggleTableAutoFitItem1"
        '
        'ToggleTableAutoFitContentsItem1
        '
        resources.ApplyResources(Me.ToggleTableAutoFitContentsItem1, "ToggleTableAutoFitContentsItem1")
        Me.ToggleTableAutoFitContentsItem1.Id = 206
        Me.ToggleTableAutoFitContentsItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableAutoFitContentsItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableAutoFitContentsItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableAutoFitContentsItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableAutoFitContentsItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableAutoFitContentsItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableAutoFitContentsItem1.Name = "ToggleTableAutoFitContentsItem1"
        '
        'ToggleTableAutoFitWindowItem1
        '
        resources.ApplyResources(Me.ToggleTableAutoFitWindowItem1, "ToggleTableAutoFitWindowItem1")
        Me.ToggleTableAutoFitWindowItem1.Id = 207
        Me.ToggleTableAutoFitWindowItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableAutoFitWindowItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableAutoFitWindowItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableAutoFitWindowItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableAutoFitWindowItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableAutoFitWindowItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableAutoFitWindowItem1.Name = "ToggleTableAutoFitWindowItem1"
        '
        'ToggleTableFixedColumnWidthItem1
        '
        resources.ApplyResources(Me.ToggleTableFixedColumnWidthItem1, "ToggleTableFixedColumnWidthItem1")
        Me.ToggleTableFixedColumnWidthItem1.Id = 208
        Me.ToggleTableFixedColumnWidthItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableFixedColumnWidthItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableFixedColumnWidthItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableFixedColumnWidthItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableFixedColumnWidthItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableFixedColumnWidthItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableFixedColumnWidthItem1.Name = "ToggleTableFixedColumnWidthItem1"
        '
        'ToggleTableCellsTopLeftAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsTopLeftAlignmentItem1, "ToggleTableCellsTopLeftAlignmentItem1")
        Me.ToggleTableCellsTopLeftAlignmentItem1.Id = 209
        Me.ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsTopLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsTopLeftAlignmentItem1.Name = "ToggleTableCellsTopLeftAlignmentItem1"
        '
        'ToggleTableCellsMiddleLeftAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsMiddleLeftAlignmentItem1, "ToggleTableCellsMiddleLeftAlignmentItem1")
        Me.ToggleTableCellsMiddleLeftAlignmentItem1.Id = 210
        Me.ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsMiddleLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsMiddleLeftAlignmentItem1.Name = "ToggleTableCellsMiddleLeftAlignmentItem1"
        '
        'ToggleTableCellsBottomLeftAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsBottomLeftAlignmentItem1, "ToggleTableCellsBottomLeftAlignmentItem1")
        Me.ToggleTableCellsBottomLeftAlignmentItem1.Id = 211
        Me.ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsBottomLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsBottomLeftAlignmentItem1.Name = "ToggleTableCellsBottomLeftAlignmentItem1"
        '
        'ToggleTableCellsTopCenterAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsTopCenterAlignmentItem1, "ToggleTableCellsTopCenterAlignmentItem1")
        Me.ToggleTableCellsTopCenterAlignmentItem1.Id = 212
        Me.ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsTopCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsTopCenterAlignmentItem1.Name = "ToggleTableCellsTopCenterAlignmentItem1"
        '
        'ToggleTableCellsMiddleCenterAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsMiddleCenterAlignmentItem1, "ToggleTableCellsMiddleCenterAlignmentItem1")
        Me.ToggleTableCellsMiddleCenterAlignmentItem1.Id = 213
        Me.ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsMiddleCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsMiddleCenterAlignmentItem1.Name = "ToggleTableCellsMiddleCenterAlignmentItem1"
        '
        'ToggleTableCellsBottomCenterAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsBottomCenterAlignmentItem1, "ToggleTableCellsBottomCenterAlignmentItem1")
        Me.ToggleTableCellsBottomCenterAlignmentItem1.Id = 214
        Me.ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsBottomCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsBottomCenterAlignmentItem1.Name = "ToggleTableCellsBottomCenterAlignmentItem1"
        '
        'ToggleTableCellsTopRightAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsTopRightAlignmentItem1, "ToggleTableCellsTopRightAlignmentItem1")
        Me.ToggleTableCellsTopRightAlignmentItem1.Id = 215
        Me.ToggleTableCellsTopRightAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsTopRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsTopRightAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsTopRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsTopRightAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsTopRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsTopRightAlignmentItem1.Name = "ToggleTableCellsTopRightAlignmentItem1"
        '
        'ToggleTableCellsMiddleRightAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsMiddleRightAlignmentItem1, "ToggleTableCellsMiddleRightAlignmentItem1")
        Me.ToggleTableCellsMiddleRightAlignmentItem1.Id = 216
        Me.ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsMiddleRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsMiddleRightAlignmentItem1.Name = "ToggleTableCellsMiddleRightAlignmentItem1"
        '
        'ToggleTableCellsBottomRightAlignmentItem1
        '
        resources.ApplyResources(Me.ToggleTableCellsBottomRightAlignmentItem1, "ToggleTableCellsBottomRightAlignmentItem1")
        Me.ToggleTableCellsBottomRightAlignmentItem1.Id = 217
        Me.ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        Me.ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.SvgImage = CType(resources.GetObject("ToggleTableCellsBottomRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ToggleTableCellsBottomRightAlignmentItem1.Name = "ToggleTableCellsBottomRightAlignmentItem1"
        '
        'ShowTableOptionsFormItem1
        '
        resources.ApplyResources(Me.ShowTableOptionsFormItem1, "ShowTableOptionsFormItem1")
        Me.ShowTableOptionsFormItem1.Id = 218
        Me.ShowTableOptionsFormItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ShowTableOptionsFormItem1.ImageOptions.ImageIndex"), Integer)
        Me.ShowTableOptionsFormItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ShowTableOptionsFormItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ShowTableOptionsFormItem1.ImageOptions.SvgImage = CType(resources.GetObject("ShowTableOptionsFormItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ShowTableOptionsFormItem1.Name = "ShowTableOptionsFormItem1"
        '
        'ChangeFloatingObjectFillColorItem1
        '
        resources.ApplyResources(Me.ChangeFloatingObjectFillColorItem1, "ChangeFloatingObjectFillColorItem1")
        Me.ChangeFloatingObjectFillColorItem1.Id = 219
        Me.ChangeFloatingObjectFillColorItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFloatingObjectFillColorItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFloatingObjectFillColorItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFloatingObjectFillColorItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFloatingObjectFillColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFloatingObjectFillColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFloatingObjectFillColorItem1.Name = "ChangeFloatingObjectFillColorItem1"
        '
        'ChangeFloatingObjectOutlineColorItem1
        '
        resources.ApplyResources(Me.ChangeFloatingObjectOutlineColorItem1, "ChangeFloatingObjectOutlineColorItem1")
        Me.ChangeFloatingObjectOutlineColorItem1.Id = 220
        Me.ChangeFloatingObjectOutlineColorItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFloatingObjectOutlineColorItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFloatingObjectOutlineColorItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFloatingObjectOutlineColorItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFloatingObjectOutlineColorItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFloatingObjectOutlineColorItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFloatingObjectOutlineColorItem1.Name = "ChangeFloatingObjectOutlineColorItem1"
        '
        'ChangeFloatingObjectOutlineWeightItem1
        '
        resources.ApplyResources(Me.ChangeFloatingObjectOutlineWeightItem1, "ChangeFloatingObjectOutlineWeightItem1")
        Me.ChangeFloatingObjectOutlineWeightItem1.Edit = Me.RepositoryItemFloatingObjectOutlineWeight1
        Me.ChangeFloatingObjectOutlineWeightItem1.EditValue = 20
        Me.ChangeFloatingObjectOutlineWeightItem1.Id = 221
        Me.ChangeFloatingObjectOutlineWeightItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFloatingObjectOutlineWeightItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFloatingObjectOutlineWeightItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFloatingObjectOutlineWeightItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFloatingObjectOutlineWeightItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFloatingObjectOutlineWeightItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFloatingObjectOutlineWeightItem1.Name = "ChangeFloatingObjectOutlineWeightItem1"
        '
        'RepositoryItemFloatingObjectOutlineWeight1
        '
        resources.ApplyResources(Me.RepositoryItemFloatingObjectOutlineWeight1, "RepositoryItemFloatingObjectOutlineWeight1")
        Me.RepositoryItemFloatingObjectOutlineWeight1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemFloatingObjectOutlineWeight1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemFloatingObjectOutlineWeight1.Control = Me.RichEditControl1
        Me.RepositoryItemFloatingObjectOutlineWeight1.Name = "RepositoryItemFloatingObjectOutlineWeight1"
        '
        'ChangeFloatingObjectTextWrapTypeItem1
        '
        resources.ApplyResources(Me.ChangeFloatingObjectTextWrapTypeItem1, "ChangeFloatingObjectTextWrapTypeItem1")
        Me.ChangeFloatingObjectTextWrapTypeItem1.Id = 222
        Me.ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("ChangeFloatingObjectTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.ChangeFloatingObjectTextWrapTypeItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectInlineTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectSquareTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectTightTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectThroughTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectBehindTextWrapTypeItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.SetFloatingObjectInFrontOfTextWrapTypeItem1)})
        Me.ChangeFloatingObjectTextWrapTypeItem1.Name = "ChangeFloatingObjectTextWrapTypeItem1"
        '
        'SetFloatingObjectInlineTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectInlineTextWrapTypeItem1, "SetFloatingObjectInlineTextWrapTypeItem1")
        Me.SetFloatingObjectInlineTextWrapTypeItem1.Id = 223
        Me.SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectInlineTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetFloatingObjectInlineTextWrapTypeItem1.Name = "SetFloatingObjectInlineTextWrapTypeItem1"
        '
        'SetFloatingObjectSquareTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectSquareTextWrapTypeItem1, "SetFloatingObjectSquareTextWrapTypeItem1")
        Me.SetFloatingObjectSquareTextWrapTypeItem1.Id = 224
        Me.SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectSquareTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetFloatingObjectSquareTextWrapTypeItem1.Name = "SetFloatingObjectSquareTextWrapTypeItem1"
        '
        'SetFloatingObjectTightTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectTightTextWrapTypeItem1, "SetFloatingObjectTightTextWrapTypeItem1")
        Me.SetFloatingObjectTightTextWrapTypeItem1.Id = 225
        Me.SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectTightTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetFloatingObjectTightTextWrapTypeItem1.Name = "SetFloatingObjectTightTextWrapTypeItem1"
        '
        'SetFloatingObjectThroughTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectThroughTextWrapTypeItem1, "SetFloatingObjectThroughTextWrapTypeItem1")
        Me.SetFloatingObjectThroughTextWrapTypeItem1.Id = 226
        Me.SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectThroughTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetFloatingObjectThroughTextWrapTypeItem1.Name = "SetFloatingObjectThroughTextWrapTypeItem1"
        '
        'SetFloatingObjectTopAndBottomTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1, "SetFloatingObjectTopAndBottomTextWrapTypeItem1")
        Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1.Id = 227
        Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectTopAndBottomTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SetFloatingObjectTopAndBottomTextWrapTypeItem1.Name = "SetFloatingObjectTopAndBottomTextWrapTypeItem1"
        '
        'SetFloatingObjectBehindTextWrapTypeItem1
        '
        resources.ApplyResources(Me.SetFloatingObjectBehindTextWrapTypeItem1, "SetFloatingObjectBehindTextWrapTypeItem1")
        Me.SetFloatingObjectBehindTextWrapTypeItem1.Id = 228
        Me.SetFloatingObjectBehindTextWrapTypeItem1.ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectBehindTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        Me.SetFloatingObjectBehindTextWrapTypeItem1.ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectBehindTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
    End Sub

End Class
End Namespace
