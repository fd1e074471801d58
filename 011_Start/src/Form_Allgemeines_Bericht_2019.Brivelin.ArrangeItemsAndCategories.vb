Namespace Start
Partial Class Form_Allgemeines_Bericht_2019
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Allgemeines_Bericht_2019))
        Dim ReduceOperation7 As DevExpress.XtraBars.Ribbon.ReduceOperation = New DevExpress.XtraBars.Ribbon.ReduceOperation()
        CType(SetFloatingObjectBehindTextWrapTypeItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectBehindTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectBehindTextWrapTypeItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectBehindTextWrapTypeItem1"
        resources.ApplyResources(SetFloatingObjectInFrontOfTextWrapTypeItem1, "SetFloatingObjectInFrontOfTextWrapTypeItem1")
        CType(SetFloatingObjectInFrontOfTextWrapTypeItem1, DevExpress.XtraBars.BarItem).Id = 229
        CType(SetFloatingObjectInFrontOfTextWrapTypeItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectInFrontOfTextWrapTypeItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectInFrontOfTextWrapTypeItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectInFrontOfTextWrapTypeItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectInFrontOfTextWrapTypeItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectInFrontOfTextWrapTypeItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectInFrontOfTextWrapTypeItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectInFrontOfTextWrapTypeItem1"
        resources.ApplyResources(ChangeFloatingObjectAlignmentItem1, "ChangeFloatingObjectAlignmentItem1")
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 230
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("ChangeFloatingObjectAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("ChangeFloatingObjectAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("ChangeFloatingObjectAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarItem))})
        CType(ChangeFloatingObjectAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "ChangeFloatingObjectAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectTopLeftAlignmentItem1, "SetFloatingObjectTopLeftAlignmentItem1")
        CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 231
        CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectTopLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectTopLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectTopLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectTopLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectTopLeftAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectTopCenterAlignmentItem1, "SetFloatingObjectTopCenterAlignmentItem1")
        CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 232
        CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectTopCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectTopCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectTopCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectTopCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectTopCenterAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectTopRightAlignmentItem1, "SetFloatingObjectTopRightAlignmentItem1")
        CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 233
        CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectTopRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectTopRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectTopRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectTopRightAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectTopRightAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectMiddleLeftAlignmentItem1, "SetFloatingObjectMiddleLeftAlignmentItem1")
        CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 234
        CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectMiddleLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectMiddleLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectMiddleLeftAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectMiddleCenterAlignmentItem1, "SetFloatingObjectMiddleCenterAlignmentItem1")
        CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 235
        CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectMiddleCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectMiddleCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectMiddleCenterAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectMiddleRightAlignmentItem1, "SetFloatingObjectMiddleRightAlignmentItem1")
        CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 236
        CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectMiddleRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectMiddleRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectMiddleRightAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectMiddleRightAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectBottomLeftAlignmentItem1, "SetFloatingObjectBottomLeftAlignmentItem1")
        CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 237
        CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectBottomLeftAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectBottomLeftAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectBottomLeftAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectBottomLeftAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectBottomLeftAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectBottomCenterAlignmentItem1, "SetFloatingObjectBottomCenterAlignmentItem1")
        CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 238
        CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectBottomCenterAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectBottomCenterAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectBottomCenterAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectBottomCenterAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectBottomCenterAlignmentItem1"
        resources.ApplyResources(SetFloatingObjectBottomRightAlignmentItem1, "SetFloatingObjectBottomRightAlignmentItem1")
        CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarItem).Id = 239
        CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("SetFloatingObjectBottomRightAlignmentItem1.ImageOptions.ImageIndex"), Integer)
        CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("SetFloatingObjectBottomRightAlignmentItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("SetFloatingObjectBottomRightAlignmentItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(SetFloatingObjectBottomRightAlignmentItem1, DevExpress.XtraBars.BarItem).Name = "SetFloatingObjectBottomRightAlignmentItem1"
        resources.ApplyResources(FloatingObjectBringForwardSubItem1, "FloatingObjectBringForwardSubItem1")
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarItem).Id = 240
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectBringForwardSubItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectBringForwardSubItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectBringForwardSubItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarItem))})
        CType(FloatingObjectBringForwardSubItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectBringForwardSubItem1"
        resources.ApplyResources(FloatingObjectBringForwardItem1, "FloatingObjectBringForwardItem1")
        CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarItem).Id = 241
        CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectBringForwardItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectBringForwardItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectBringForwardItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectBringForwardItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectBringForwardItem1"
        resources.ApplyResources(FloatingObjectBringToFrontItem1, "FloatingObjectBringToFrontItem1")
        CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarItem).Id = 242
        CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectBringToFrontItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectBringToFrontItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectBringToFrontItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectBringToFrontItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectBringToFrontItem1"
        resources.ApplyResources(FloatingObjectBringInFrontOfTextItem1, "FloatingObjectBringInFrontOfTextItem1")
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarItem).Id = 243
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.Image = CType(resources.GetObject("FloatingObjectBringInFrontOfTextItem1.ImageOptions.Image"), System.Drawing.Image)
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectBringInFrontOfTextItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectBringInFrontOfTextItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectBringInFrontOfTextItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectBringInFrontOfTextItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectBringInFrontOfTextItem1"
        resources.ApplyResources(FloatingObjectSendBackwardSubItem1, "FloatingObjectSendBackwardSubItem1")
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarItem).Id = 244
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectSendBackwardSubItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectSendBackwardSubItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectSendBackwardSubItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarLinkContainerItem).LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarItem)), New DevExpress.XtraBars.LinkPersistInfo(CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarItem))})
        CType(FloatingObjectSendBackwardSubItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectSendBackwardSubItem1"
        resources.ApplyResources(FloatingObjectSendBackwardItem1, "FloatingObjectSendBackwardItem1")
        CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarItem).Id = 245
        CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectSendBackwardItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectSendBackwardItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectSendBackwardItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectSendBackwardItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectSendBackwardItem1"
        resources.ApplyResources(FloatingObjectSendToBackItem1, "FloatingObjectSendToBackItem1")
        CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarItem).Id = 246
        CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectSendToBackItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectSendToBackItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectSendToBackItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectSendToBackItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectSendToBackItem1"
        resources.ApplyResources(FloatingObjectSendBehindTextItem1, "FloatingObjectSendBehindTextItem1")
        CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarItem).Id = 247
        CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.ImageIndex = CType(resources.GetObject("FloatingObjectSendBehindTextItem1.ImageOptions.ImageIndex"), Integer)
        CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.LargeImageIndex = CType(resources.GetObject("FloatingObjectSendBehindTextItem1.ImageOptions.LargeImageIndex"), Integer)
        CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarButtonItem).ImageOptions.SvgImage = CType(resources.GetObject("FloatingObjectSendBehindTextItem1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(FloatingObjectSendBehindTextItem1, DevExpress.XtraBars.BarItem).Name = "FloatingObjectSendBehindTextItem1"
        resources.ApplyResources(SkinDropDownButtonItem1, "SkinDropDownButtonItem1")
        CType(SkinDropDownButtonItem1, DevExpress.XtraBars.BarItem).Id = 250
        CType(SkinDropDownButtonItem1, DevExpress.XtraBars.BarItem).Name = "SkinDropDownButtonItem1"
        resources.ApplyResources(Button_Beenden, "Button_Beenden")
        CType(Button_Beenden, DevExpress.XtraBars.BarItem).Id = 254
        Button_Beenden.ImageOptions.Image = CType(resources.GetObject("Button_Beenden.ImageOptions.Image"), System.Drawing.Image)
        Button_Beenden.ImageOptions.ImageIndex = CType(resources.GetObject("Button_Beenden.ImageOptions.ImageIndex"), Integer)
        Button_Beenden.ImageOptions.LargeImage = CType(resources.GetObject("Button_Beenden.ImageOptions.LargeImage"), System.Drawing.Image)
        Button_Beenden.ImageOptions.LargeImageIndex = CType(resources.GetObject("Button_Beenden.ImageOptions.LargeImageIndex"), Integer)
        Button_Beenden.ImageOptions.SvgImage = CType(resources.GetObject("Button_Beenden.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        CType(Button_Beenden, DevExpress.XtraBars.BarItem).Name = "Button_Beenden"
        CType(HeaderFooterToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(35, Byte), Integer))
        CType(HeaderFooterToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.Options.UseBackColor = True
        CType(HeaderFooterToolsRibbonPageCategory1, DevExpress.XtraBars.Commands.Ribbon.ControlCommandBasedRibbonPageCategory(Of DevExpress.XtraRichEdit.RichEditControl, DevExpress.XtraRichEdit.Commands.RichEditCommandId)).Control = Me.RichEditControl1
        CType(HeaderFooterToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Name = "HeaderFooterToolsRibbonPageCategory1"
        CType(HeaderFooterToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.HeaderFooterToolsDesignRibbonPage1})
        resources.ApplyResources(HeaderFooterToolsRibbonPageCategory1, "HeaderFooterToolsRibbonPageCategory1")
        CType(HeaderFooterToolsDesignRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.HeaderFooterToolsDesignNavigationRibbonPageGroup1, Me.HeaderFooterToolsDesignOptionsRibbonPageGroup1, Me.HeaderFooterToolsDesignCloseRibbonPageGroup1})
        CType(HeaderFooterToolsDesignRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "HeaderFooterToolsDesignRibbonPage1"
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(GoToPageHeaderItem1, "E")
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(GoToPageFooterItem1, "G")
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(GoToNextHeaderFooterItem1, "X")
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(GoToPreviousHeaderFooterItem1, "R")
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleLinkToPreviousItem1, "K")
        CType(HeaderFooterToolsDesignNavigationRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "HeaderFooterToolsDesignNavigationRibbonPageGroup1"
        CType(HeaderFooterToolsDesignOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(HeaderFooterToolsDesignOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleDifferentFirstPageItem1, "A")
        CType(HeaderFooterToolsDesignOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleDifferentOddAndEvenPagesItem1, "V")
        CType(HeaderFooterToolsDesignOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "HeaderFooterToolsDesignOptionsRibbonPageGroup1"
        CType(HeaderFooterToolsDesignCloseRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(HeaderFooterToolsDesignCloseRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ClosePageHeaderFooterItem1, "C")
        CType(HeaderFooterToolsDesignCloseRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "HeaderFooterToolsDesignCloseRibbonPageGroup1"
        CType(TableToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(20, Byte), Integer))
        CType(TableToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.Options.UseBackColor = True
        CType(TableToolsRibbonPageCategory1, DevExpress.XtraBars.Commands.Ribbon.ControlCommandBasedRibbonPageCategory(Of DevExpress.XtraRichEdit.RichEditControl, DevExpress.XtraRichEdit.Commands.RichEditCommandId)).Control = Me.RichEditControl1
        CType(TableToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Name = "TableToolsRibbonPageCategory1"
        CType(TableToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.TableDesignRibbonPage1, Me.TableLayoutRibbonPage1})
        resources.ApplyResources(TableToolsRibbonPageCategory1, "TableToolsRibbonPageCategory1")
        CType(TableDesignRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.TableStyleOptionsRibbonPageGroup1, Me.TableStylesRibbonPageGroup1, Me.TableDrawBordersRibbonPageGroup1})
        CType(TableDesignRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "TableDesignRibbonPage1"
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleFirstRowItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleLastRowItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleBandedRowsItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleFirstColumnItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleLastColumnItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleBandedColumnsItem1)
        CType(TableStyleOptionsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableStyleOptionsRibbonPageGroup1"
        CType(TableStylesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(TableStylesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(GalleryChangeTableStyleItem1)
        CType(TableStylesRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableStylesRibbonPageGroup1"
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTableBorderLineStyleItem1)
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTableBorderLineWeightItem1)
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTableBorderColorItem1, "C")
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTableBordersItem1, "B")
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTableCellsShadingItem1, "H")
        CType(TableDrawBordersRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableDrawBordersRibbonPageGroup1"
        CType(TableLayoutRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.TableTableRibbonPageGroup1, Me.TableRowsAndColumnsRibbonPageGroup1, Me.TableMergeRibbonPageGroup1, Me.TableCellSizeRibbonPageGroup1, Me.TableAlignmentRibbonPageGroup1})
        CType(TableLayoutRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "TableLayoutRibbonPage1"
        CType(TableTableRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(TableTableRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(SelectTableElementsItem1, "K")
        CType(TableTableRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleShowTableGridLinesItem1, "TG")
        CType(TableTableRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ShowTablePropertiesFormItem1, "O")
        CType(TableTableRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableTableRibbonPageGroup1"
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(DeleteTableElementsItem1, "D")
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(InsertTableRowAboveItem1, "A")
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(InsertTableRowBelowItem1, "E")
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(InsertTableColumnToLeftItem1, "L")
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(InsertTableColumnToRightItem1, "R")
        CType(TableRowsAndColumnsRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableRowsAndColumnsRibbonPageGroup1"
        CType(TableMergeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(TableMergeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(MergeTableCellsItem1, "M")
        CType(TableMergeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ShowSplitTableCellsForm1, "P")
        CType(TableMergeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(SplitTableItem1, "Q")
        CType(TableMergeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableMergeRibbonPageGroup1"
        CType(TableCellSizeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).AllowTextClipping = False
        CType(TableCellSizeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(TableCellSizeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableAutoFitItem1, "F")
        CType(TableCellSizeRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableCellSizeRibbonPageGroup1"
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ImageOptions.Image = CType(resources.GetObject("TableAlignmentRibbonPageGroup1.ImageOptions.Image"), System.Drawing.Image)
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsTopLeftAlignmentItem1, "TL")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsMiddleLeftAlignmentItem1, "CL")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsBottomLeftAlignmentItem1, "BL")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsTopCenterAlignmentItem1, "TC")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsMiddleCenterAlignmentItem1, "CC")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsBottomCenterAlignmentItem1, "BC")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsTopRightAlignmentItem1, "TR")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsMiddleRightAlignmentItem1, "CR")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ToggleTableCellsBottomRightAlignmentItem1, "BR")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ShowTableOptionsFormItem1, "N")
        CType(TableAlignmentRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "TableAlignmentRibbonPageGroup1"
        CType(FloatingPictureToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(119, Byte), Integer))
        CType(FloatingPictureToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Appearance.Options.UseBackColor = True
        CType(FloatingPictureToolsRibbonPageCategory1, DevExpress.XtraBars.Commands.Ribbon.ControlCommandBasedRibbonPageCategory(Of DevExpress.XtraRichEdit.RichEditControl, DevExpress.XtraRichEdit.Commands.RichEditCommandId)).Control = Me.RichEditControl1
        CType(FloatingPictureToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Name = "FloatingPictureToolsRibbonPageCategory1"
        CType(FloatingPictureToolsRibbonPageCategory1, DevExpress.XtraBars.Ribbon.RibbonPageCategory).Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.FloatingPictureToolsFormatPage1})
        resources.ApplyResources(FloatingPictureToolsRibbonPageCategory1, "FloatingPictureToolsRibbonPageCategory1")
        CType(FloatingPictureToolsFormatPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.FloatingPictureToolsShapeStylesPageGroup1, Me.FloatingPictureToolsArrangePageGroup1})
        CType(FloatingPictureToolsFormatPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "FloatingPictureToolsFormatPage1"
        CType(FloatingPictureToolsShapeStylesPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(FloatingPictureToolsShapeStylesPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeFloatingObjectFillColorItem1)
        CType(FloatingPictureToolsShapeStylesPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeFloatingObjectOutlineColorItem1)
        CType(FloatingPictureToolsShapeStylesPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeFloatingObjectOutlineWeightItem1)
        CType(FloatingPictureToolsShapeStylesPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "FloatingPictureToolsShapeStylesPageGroup1"
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeFloatingObjectTextWrapTypeItem1, "TW")
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeFloatingObjectAlignmentItem1, "PO")
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FloatingObjectBringForwardSubItem1, "AF")
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FloatingObjectSendBackwardSubItem1, "AE")
        CType(FloatingPictureToolsArrangePageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "FloatingPictureToolsArrangePageGroup1"
        CType(FileRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.CommonRibbonPageGroup1, Me.InfoRibbonPageGroup1})
        CType(FileRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "FileRibbonPage1"
        CType(RibbonPageGroup1.ItemLinks, DevExpress.XtraBars.BarItemLinkCollection).Add(Button_Beenden)
        RibbonPageGroup1.Name = "RibbonPageGroup1"
        resources.ApplyResources(RibbonPageGroup1, "RibbonPageGroup1")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(UndoItem1)
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(RedoItem1)
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FileNewItem1, "N")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FileOpenItem1, "O")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FileSaveItem1, "S")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(FileSaveAsItem1, "A")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(QuickPrintItem1)
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(PrintItem1, "P")
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(PrintPreviewItem1)
        CType(CommonRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "CommonRibbonPageGroup1"
        CType(InfoRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(InfoRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ShowDocumentPropertiesFormItem1)
        CType(InfoRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "InfoRibbonPageGroup1"
        CType(HomeRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.ClipboardRibbonPageGroup1, Me.FontRibbonPageGroup1, Me.ParagraphRibbonPageGroup1, Me.StylesRibbonPageGroup1, Me.EditingRibbonPageGroup1})
        CType(HomeRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).Name = "HomeRibbonPage1"
        ReduceOperation7.Behavior = DevExpress.XtraBars.Ribbon.ReduceOperationBehavior.UntilAvailable
        ReduceOperation7.GroupName = Nothing
        ReduceOperation7.ItemLinkIndex = 0
        ReduceOperation7.ItemLinksCount = 0
        ReduceOperation7.Operation = DevExpress.XtraBars.Ribbon.ReduceOperationType.LargeButtons
        CType(HomeRibbonPage1, DevExpress.XtraBars.Ribbon.RibbonPage).ReduceOperations.Add(ReduceOperation7)
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[False]
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(PasteItem1, "V")
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(CutItem1, "X")
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(CopyItem1, "C")
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(PasteSpecialItem1)
        CType(ClipboardRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "ClipboardRibbonPageGroup1"
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(BarButtonGroup1)
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(BarButtonGroup2)
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(BarButtonGroup3)
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ChangeTextCaseItem1)
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(ClearFormattingItem1, "E")
        CType(FontRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).Name = "FontRibbonPageGroup1"
        CType(ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.[True]
        CType(ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(BarButtonGroup4)
        CType(ParagraphRibbonPageGroup1, DevExpress.XtraBars.Ribbon.RibbonPageGroup).ItemLinks.Add(BarButtonGroup5)
    End Sub

End Class
End Namespace
