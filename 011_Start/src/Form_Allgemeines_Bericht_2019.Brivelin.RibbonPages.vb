Namespace Start
Partial Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        '
        'ParagraphRibbonPageGroup1
        '
        CType(Me.ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.BarButtonGroup6)
        CType(Me.ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.BarButtonGroup7)
        CType(Me.ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "ParagraphRibbonPageGroup1"
        '
        'EditingRibbonPageGroup1
        '
        CType(Me.EditingRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.EditingRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.FindItem1, "FD")
        CType(Me.EditingRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ReplaceItem1, "R")
        CType(Me.EditingRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "EditingRibbonPageGroup1"
        '
        'InsertRibbonPage1
        '
        CType(Me.InsertRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PagesRibbonPageGroup1, Me.TablesRibbonPageGroup1, Me.IllustrationsRibbonPageGroup1, Me.LinksRibbonPageGroup1, Me.HeaderFooterRibbonPageGroup1, Me.TextRibbonPageGroup1, Me.SymbolsRibbonPageGroup1})
        CType(Me.InsertRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "InsertRibbonPage1"
        '
        'PagesRibbonPageGroup1
        '
        CType(Me.PagesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).AllowTextClipping = False
        CType(Me.PagesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.PagesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertPageBreakItem21, "B")
        CType(Me.PagesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "PagesRibbonPageGroup1"
        '
        'TablesRibbonPageGroup1
        '
        CType(Me.TablesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).AllowTextClipping = False
        CType(Me.TablesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.TablesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertTableItem1, "T")
        CType(Me.TablesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TablesRibbonPageGroup1"
        '
        'IllustrationsRibbonPageGroup1
        '
        CType(Me.IllustrationsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.IllustrationsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertFloatingPictureItem1)
        CType(Me.IllustrationsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "IllustrationsRibbonPageGroup1"
        '
        'LinksRibbonPageGroup1
        '
        CType(Me.LinksRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.LinksRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertBookmarkItem1, "K")
        CType(Me.LinksRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertHyperlinkItem1, "I")
        CType(Me.LinksRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "LinksRibbonPageGroup1"
        '
        'HeaderFooterRibbonPageGroup1
        '
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.EditPageHeaderItem1, "H")
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.EditPageFooterItem1, "O")
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertPageNumberItem1, "NU")
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertPageCountItem1)
        CType(Me.HeaderFooterRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "HeaderFooterRibbonPageGroup1"
        '
        'TextRibbonPageGroup1
        '
        CType(Me.TextRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.TextRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ImageOptions.Image = CType(resources.GetObject("TextRibbonPageGroup1.ImageOptions.Image"), System.Drawing.Image)
        CType(Me.TextRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertTextBoxItem1, "X")
        CType(Me.TextRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TextRibbonPageGroup1"
        '
        'SymbolsRibbonPageGroup1
        '
        CType(Me.SymbolsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).AllowTextClipping = False
        CType(Me.SymbolsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.SymbolsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertSymbolItem1, "U")
        CType(Me.SymbolsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "SymbolsRibbonPageGroup1"
        '
        'PageLayoutRibbonPage1
        '
        CType(Me.PageLayoutRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PageSetupRibbonPageGroup1, Me.PageBackgroundRibbonPageGroup1})
        CType(Me.PageLayoutRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "PageLayoutRibbonPage1"
        '
        'PageSetupRibbonPageGroup1
        '
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangeSectionPageMarginsItem1, "M")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangeSectionPageOrientationItem1, "O")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangeSectionPaperKindItem1, "SZ")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangeSectionColumnsItem1, "J")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.InsertBreakItem1, "B")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangeSectionLineNumberingItem1, "LN")
        CType(Me.PageSetupRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "PageSetupRibbonPageGroup1"
        '
        'PageBackgroundRibbonPageGroup1
        '
        CType(Me.PageBackgroundRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).AllowTextClipping = False
        CType(Me.PageBackgroundRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.PageBackgroundRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ChangePageColorItem1, "PC")
        CType(Me.PageBackgroundRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "PageBackgroundRibbonPageGroup1"
        '
        'ViewRibbonPage1
        '
        CType(Me.ViewRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.DocumentViewsRibbonPageGroup1, Me.ShowRibbonPageGroup1, Me.ZoomRibbonPageGroup1})
        CType(Me.ViewRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "ViewRibbonPage1"
        '
        'DocumentViewsRibbonPageGroup1
        '
        CType(Me.DocumentViewsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.DocumentViewsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.SwitchToSimpleViewItem1, "L")
        CType(Me.DocumentViewsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.SwitchToDraftViewItem1, "E")
        CType(Me.DocumentViewsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.SwitchToPrintLayoutViewItem1, "P")
        CType(Me.DocumentViewsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "DocumentViewsRibbonPageGroup1"
        '
        'ShowRibbonPageGroup1
        '
        CType(Me.ShowRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.ShowRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ToggleShowHorizontalRulerItem1)
        CType(Me.ShowRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ToggleShowVerticalRulerItem1)
        CType(Me.ShowRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "ShowRibbonPageGroup1"
        '
        'ZoomRibbonPageGroup1
        '
        CType(Me.ZoomRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(Me.ZoomRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ZoomOutItem1)
        CType(Me.ZoomRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(Me.ZoomInItem1)
        CType(Me.ZoomRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "ZoomRibbonPageGroup1"
        '
        'BackstageViewControl1
        '
        resources.ApplyResources(Me.BackstageViewControl1, "BackstageViewControl1")
        Me.BackstageViewControl1.Controls.Add(Me.BackstageViewClientControl1)
        CType(Me.BackstageViewControl1.Items, DevExpress.XtraBars.Ribbon.BackstageViewControlItemCollecton).Add(Me.BackstageViewTabItem1)
        Me.BackstageViewControl1.Name = "BackstageViewControl1"
        Me.BackstageViewControl1.OwnerControl = Me.RibbonControl1
        Me.BackstageViewControl1.VisibleInDesignTime = True
        '
        'BackstageViewClientControl1
        '
        resources.ApplyResources(Me.BackstageViewClientControl1, "BackstageViewClientControl1")
        Me.BackstageViewClientControl1.Name = "BackstageViewClientControl1"
        '
        'BackstageViewTabItem1
        '
        resources.ApplyResources(Me.BackstageViewTabItem1, "BackstageViewTabItem1")
        Me.BackstageViewTabItem1.ContentControl = Me.BackstageViewClientControl1
        Me.BackstageViewTabItem1.Name = "BackstageViewTabItem1"
        '
        'Form_Allgemeines_Bericht_2019
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RichEditControl1)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Controls.Add(Me.BackstageViewControl1)
        Me.Name = "Form_Allgemeines_Bericht_2019"
        CType(Me.RichEditBarController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemFontEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRichEditFontSizeEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemBorderLineStyle1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemBorderLineWeight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemFloatingObjectOutlineWeight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackstageViewControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackstageViewControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
End Namespace
