// Stand-in for the native PDF engine: the engine functions outside the print path. The stand-in does not have
// them, so each reports failure (0) and leaves its arguments as they were.
using System;

namespace PdfEngine
{
    public static partial class Engine
    {
        public static int pdfClearAutoTemplates(IntPtr inst) { return 0; }
        public static int pdfClearErrorLog(IntPtr inst) { return 0; }
        public static int pdfClearHostFonts(IntPtr inst) { return 0; }
        public static int pdfClipPath(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCloseAndSignFile(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCloseAndSignFileEx(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8) { return 0; }
        public static int pdfCloseAndSignFileExt(IntPtr inst, object a1) { return 0; }
        public static int pdfCloseImage(IntPtr inst) { return 0; }
        public static int pdfCloseImportFileEx(IntPtr inst, object a1) { return 0; }
        public static int pdfClosePath(IntPtr inst, object a1) { return 0; }
        public static int pdfCloseTag(IntPtr inst) { return 0; }
        public static int pdfComputeBBox(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfConvColor(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfConvToUnicode(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfConvertColors(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfConvertEMFSpool(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCopyMemIntPtr(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreate3DAnnot(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8) { return 0; }
        public static int pdfCreate3DBackground(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreate3DGotoViewAction(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreate3DProjection(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfCreate3DView(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateAnnotAP(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateArticleThreadA(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateArticleThreadW(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateAxialShading(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8, object a9) { return 0; }
        public static int pdfCreateBarcodeField(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateButtonA(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateButtonW(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateCIEColorSpace(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfCreateCheckBox(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8) { return 0; }
        public static int pdfCreateColItemDate(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateColItemNumber(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateColItemStringA(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateColItemStringW(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateCollection(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateCollectionFieldA(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int pdfCreateCollectionFieldW(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int pdfCreateComboBox(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateDeviceNColorSpace(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfCreateExtGState(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateGoToAction(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int pdfCreateGoToActionEx(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateGoToEActionA(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateGoToEActionW(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateGoToRAction(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateGoToRActionExA(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateGoToRActionExUA(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateGoToRActionExUW(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateGoToRActionExW(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateGoToRActionW(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateGroupField(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateHideAction(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateICCBasedColorSpaceA(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateICCBasedColorSpaceEx(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateICCBasedColorSpaceW(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateImageA(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateImageW(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateImpDataActionA(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateImpDataActionW(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateIndexedColorSpace(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateJSActionA(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateJSActionW(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateLaunchAction(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfCreateLaunchActionExA(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateLaunchActionExW(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateListBox(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateNamedAction(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateNamedDestA(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateNamedDestW(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateOCGA(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateOCGW(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateOCMD(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateRadialShading(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8, object a9, object a10, object a11) { return 0; }
        public static int pdfCreateRadioButton(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8) { return 0; }
        public static int pdfCreateResetAction(IntPtr inst) { return 0; }
        public static int pdfCreateSeparationCS(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfCreateSetOCGStateAction(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfCreateSigField(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int pdfCreateSigFieldAP(IntPtr inst, object a1) { return 0; }
        public static int pdfCreateSoftMask(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfCreateStdPattern(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfCreateStructureTree(IntPtr inst) { return 0; }
        public static int pdfCreateSubmitAction(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfCreateTextField(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7, object a8) { return 0; }
        public static int pdfCreateURIAction(IntPtr inst, object a1) { return 0; }
        public static int pdfDecryptPDFA(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfDecryptPDFW(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfDeleteAcroForm(IntPtr inst) { return 0; }
        public static int pdfDeleteActionFromObj(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfDeleteActionFromObjEx(IntPtr inst, object a1, object a2, object a3) { return 0; }
        public static int pdfDeleteAnnotation(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteBookmark(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteEmbeddedFile(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteField(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteFieldEx(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteJavaScripts(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteOCGFromAppEvent(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfDeleteOutputIntent(IntPtr inst, object a1) { return 0; }
        public static int pdfDeletePage(IntPtr inst, object a1) { return 0; }
        public static int pdfDeletePageLabels(IntPtr inst) { return 0; }
        public static int pdfDeleteSeparationInfo(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteTemplate(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteTemplateEx(IntPtr inst, object a1) { return 0; }
        public static int pdfDeleteXFAForm(IntPtr inst) { return 0; }
        public static int pdfDrawArc(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfDrawArcEx(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int pdfDrawChord(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfDrawCircle(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int pdfDrawPie(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfEditPage(IntPtr inst, object a1) { return 0; }
        public static int pdfEditTemplate(IntPtr inst, object a1) { return 0; }
        public static int pdfEditTemplate2(IntPtr inst, object a1) { return 0; }
        public static int pdfEllipse(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfEncryptPDFA(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfEncryptPDFW(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfEndContinueText(IntPtr inst) { return 0; }
        public static int pdfEndLayer(IntPtr inst) { return 0; }
        public static int pdfEndPage(IntPtr inst) { return 0; }
        public static int pdfEndPattern(IntPtr inst) { return 0; }
        public static int pdfEndTemplate(IntPtr inst) { return 0; }
        public static int pdfEnumDocFonts(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfEnumHostFonts(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfEnumHostFontsEx(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfExchangeBookmarks(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfExchangePages(IntPtr inst, object a1, object a2) { return 0; }
        public static int pdfFileAttachAnnotA(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfFileAttachAnnotW(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6, object a7) { return 0; }
        public static int pdfFileLinkA(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfFileLinkW(IntPtr inst, object a1, object a2, object a3, object a4, object a5) { return 0; }
        public static int pdfSetOnPageBreakProc(IntPtr inst, object a1, object a2) { return 0; }
        public static int rasCreateRasterizer(IntPtr inst, object a1, object a2, object a3, object a4, object a5, object a6) { return 0; }
        public static int rasCreateRasterizerEx(IntPtr inst, object a1, object a2, object a3, object a4) { return 0; }
        public static int rasDeleteRasterizer(IntPtr inst) { return 0; }
    }
}
