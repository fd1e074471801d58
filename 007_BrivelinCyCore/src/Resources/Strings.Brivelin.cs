namespace Brivelin.CyCore.Resources {
    [System.Diagnostics.DebuggerNonUserCode()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    public class Strings {
        
        private static System.Resources.ResourceManager resourceMan;
        
        private static System.Globalization.CultureInfo resourceCulture;
        
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    System.Resources.ResourceManager temp = new System.Resources.ResourceManager("Brivelin.CyCore.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string filPlugInsXmlFile {
            get {
                return ResourceManager.GetString("filPlugInsXmlFile", resourceCulture);
            }
        }
        
        public static string menuActiveFoil {
            get {
                return ResourceManager.GetString("menuActiveFoil", resourceCulture);
            }
        }
        
        public static string menuSnapSettings {
            get {
                return ResourceManager.GetString("menuSnapSettings", resourceCulture);
            }
        }
        
        public static string menuVisibility {
            get {
                return ResourceManager.GetString("menuVisibility", resourceCulture);
            }
        }
        
        public static string mnuAddReplacement2D {
            get {
                return ResourceManager.GetString("mnuAddReplacement2D", resourceCulture);
            }
        }
        
        public static string mnuDefaultTaskText {
            get {
                return ResourceManager.GetString("mnuDefaultTaskText", resourceCulture);
            }
        }
        
        public static string mnuDelete {
            get {
                return ResourceManager.GetString("mnuDelete", resourceCulture);
            }
        }
        
        public static string mnuProperties {
            get {
                return ResourceManager.GetString("mnuProperties", resourceCulture);
            }
        }
        
        public static string mnuSaveSelectionAsSymbol {
            get {
                return ResourceManager.GetString("mnuSaveSelectionAsSymbol", resourceCulture);
            }
        }
        
        public static string mnuShowAll {
            get {
                return ResourceManager.GetString("mnuShowAll", resourceCulture);
            }
        }
        
        public static string mnuToolAbort {
            get {
                return ResourceManager.GetString("mnuToolAbort", resourceCulture);
            }
        }
        
        public static string mnuToolAssignProperties {
            get {
                return ResourceManager.GetString("mnuToolAssignProperties", resourceCulture);
            }
        }
        
        public static string mnuToolDone {
            get {
                return ResourceManager.GetString("mnuToolDone", resourceCulture);
            }
        }
        
        public static string mnuToolEditItemText {
            get {
                return ResourceManager.GetString("mnuToolEditItemText", resourceCulture);
            }
        }
        
        public static string mnuToolExit {
            get {
                return ResourceManager.GetString("mnuToolExit", resourceCulture);
            }
        }
        
        public static string mnuToolMultiCopy {
            get {
                return ResourceManager.GetString("mnuToolMultiCopy", resourceCulture);
            }
        }
        
        public static string mnuToolPCAngleAndLength {
            get {
                return ResourceManager.GetString("mnuToolPCAngleAndLength", resourceCulture);
            }
        }
        
        public static string mnuToolPCCoordinates {
            get {
                return ResourceManager.GetString("mnuToolPCCoordinates", resourceCulture);
            }
        }
        
        public static string mnuToolPCCoordinatesRel {
            get {
                return ResourceManager.GetString("mnuToolPCCoordinatesRel", resourceCulture);
            }
        }
        
        public static string mnuToolPCIntersectionPoint {
            get {
                return ResourceManager.GetString("mnuToolPCIntersectionPoint", resourceCulture);
            }
        }
        
        public static string mnuToolPCMidpoint {
            get {
                return ResourceManager.GetString("mnuToolPCMidpoint", resourceCulture);
            }
        }
        
        public static string mnuToolPCOffsetPoint {
            get {
                return ResourceManager.GetString("mnuToolPCOffsetPoint", resourceCulture);
            }
        }
        
        public static string mnuToolPCPerpendicular {
            get {
                return ResourceManager.GetString("mnuToolPCPerpendicular", resourceCulture);
            }
        }
        
        public static string mnuToolPCPointInDistance {
            get {
                return ResourceManager.GetString("mnuToolPCPointInDistance", resourceCulture);
            }
        }
        
        public static string mnuToolPCPointInExtension {
            get {
                return ResourceManager.GetString("mnuToolPCPointInExtension", resourceCulture);
            }
        }
        
        public static string mnuToolPointConstruction {
            get {
                return ResourceManager.GetString("mnuToolPointConstruction", resourceCulture);
            }
        }
        
        public static string mnuToolProperties {
            get {
                return ResourceManager.GetString("mnuToolProperties", resourceCulture);
            }
        }
        
        public static string mnuToolSelection {
            get {
                return ResourceManager.GetString("mnuToolSelection", resourceCulture);
            }
        }
        
        public static string mnuToolView {
            get {
                return ResourceManager.GetString("mnuToolView", resourceCulture);
            }
        }
        
        public static string mnuVisibilities {
            get {
                return ResourceManager.GetString("mnuVisibilities", resourceCulture);
            }
        }
        
        public static string msgDocumentAlreadyLoaded {
            get {
                return ResourceManager.GetString("msgDocumentAlreadyLoaded", resourceCulture);
            }
        }
        
        public static string msgDocumentFileNotFound {
            get {
                return ResourceManager.GetString("msgDocumentFileNotFound", resourceCulture);
            }
        }
        
        public static string msgEmptyViewPointName {
            get {
                return ResourceManager.GetString("msgEmptyViewPointName", resourceCulture);
            }
        }
        
        public static string msgFileAccessDenied {
            get {
                return ResourceManager.GetString("msgFileAccessDenied", resourceCulture);
            }
        }
        
        public static string msgFileInUse {
            get {
                return ResourceManager.GetString("msgFileInUse", resourceCulture);
            }
        }
        
        public static string msgLoadedWithErrors {
            get {
                return ResourceManager.GetString("msgLoadedWithErrors", resourceCulture);
            }
        }
        
        public static string msgLoadingAborted {
            get {
                return ResourceManager.GetString("msgLoadingAborted", resourceCulture);
            }
        }
        
        public static string msgNoAssignableProperties {
            get {
                return ResourceManager.GetString("msgNoAssignableProperties", resourceCulture);
            }
        }
        
        public static string msgNoFileSelected {
            get {
                return ResourceManager.GetString("msgNoFileSelected", resourceCulture);
            }
        }
        
        public static string msgNoLoaderAvailable {
            get {
                return ResourceManager.GetString("msgNoLoaderAvailable", resourceCulture);
            }
        }
        
        public static string msgNoResultingObjectsInScope {
            get {
                return ResourceManager.GetString("msgNoResultingObjectsInScope", resourceCulture);
            }
        }
        
        public static string msgNoTargetObjectsInScope {
            get {
                return ResourceManager.GetString("msgNoTargetObjectsInScope", resourceCulture);
            }
        }
        
        public static string msgNoValidTargetObjects {
            get {
                return ResourceManager.GetString("msgNoValidTargetObjects", resourceCulture);
            }
        }
        
        public static string msgNoWriterAvailable {
            get {
                return ResourceManager.GetString("msgNoWriterAvailable", resourceCulture);
            }
        }
        
        public static string msgObjectFileNotFound {
            get {
                return ResourceManager.GetString("msgObjectFileNotFound", resourceCulture);
            }
        }
        
        public static string msgOverWriteFile {
            get {
                return ResourceManager.GetString("msgOverWriteFile", resourceCulture);
            }
        }
        
        public static string msgOverWriteFiles {
            get {
                return ResourceManager.GetString("msgOverWriteFiles", resourceCulture);
            }
        }
        
        public static string msgSymbolChunkAlreadyExists {
            get {
                return ResourceManager.GetString("msgSymbolChunkAlreadyExists", resourceCulture);
            }
        }
        
        public static string msgSymbolFileNotFound {
            get {
                return ResourceManager.GetString("msgSymbolFileNotFound", resourceCulture);
            }
        }
        
        public static string msgViewPointExists {
            get {
                return ResourceManager.GetString("msgViewPointExists", resourceCulture);
            }
        }
        
        public static string msgWarningAnyViewSpecificData {
            get {
                return ResourceManager.GetString("msgWarningAnyViewSpecificData", resourceCulture);
            }
        }
        
        public static string msgWarningViewSpecificData {
            get {
                return ResourceManager.GetString("msgWarningViewSpecificData", resourceCulture);
            }
        }
        
        public static string msgWriteBackupRestore {
            get {
                return ResourceManager.GetString("msgWriteBackupRestore", resourceCulture);
            }
        }
        
        public static string msgWritingAborted {
            get {
                return ResourceManager.GetString("msgWritingAborted", resourceCulture);
            }
        }
        
        public static string msgWrittenEmptyFile {
            get {
                return ResourceManager.GetString("msgWrittenEmptyFile", resourceCulture);
            }
        }
        
        public static string msgWrittenWithErrors {
            get {
                return ResourceManager.GetString("msgWrittenWithErrors", resourceCulture);
            }
        }
        
        public static string SelectableObjectColumn {
            get {
                return ResourceManager.GetString("SelectableObjectColumn", resourceCulture);
            }
        }
        
        public static string SelectableObjectDoor {
            get {
                return ResourceManager.GetString("SelectableObjectDoor", resourceCulture);
            }
        }
        
        public static string SelectableObjectLabel {
            get {
                return ResourceManager.GetString("SelectableObjectLabel", resourceCulture);
            }
        }
        
        public static string SelectableObjectObject {
            get {
                return ResourceManager.GetString("SelectableObjectObject", resourceCulture);
            }
        }
        
        public static string SelectableObjectRoof {
            get {
                return ResourceManager.GetString("SelectableObjectRoof", resourceCulture);
            }
        }
        
        public static string SelectableObjectWall {
            get {
                return ResourceManager.GetString("SelectableObjectWall", resourceCulture);
            }
        }
        
        public static string SelectableObjectWindow {
            get {
                return ResourceManager.GetString("SelectableObjectWindow", resourceCulture);
            }
        }
        
        public static string SnapableObjectColumn {
            get {
                return ResourceManager.GetString("SnapableObjectColumn", resourceCulture);
            }
        }
        
        public static string SnapableObjectDoor {
            get {
                return ResourceManager.GetString("SnapableObjectDoor", resourceCulture);
            }
        }
        
        public static string SnapableObjectLabel {
            get {
                return ResourceManager.GetString("SnapableObjectLabel", resourceCulture);
            }
        }
        
        public static string SnapableObjectObject {
            get {
                return ResourceManager.GetString("SnapableObjectObject", resourceCulture);
            }
        }
        
        public static string SnapableObjectRoof {
            get {
                return ResourceManager.GetString("SnapableObjectRoof", resourceCulture);
            }
        }
        
        public static string SnapableObjectWall {
            get {
                return ResourceManager.GetString("SnapableObjectWall", resourceCulture);
            }
        }
        
        public static string SnapableObjectWindow {
            get {
                return ResourceManager.GetString("SnapableObjectWindow", resourceCulture);
            }
        }
        
        public static string strAllProps {
            get {
                return ResourceManager.GetString("strAllProps", resourceCulture);
            }
        }
        
        public static string strAllSelectedObjects {
            get {
                return ResourceManager.GetString("strAllSelectedObjects", resourceCulture);
            }
        }
        
        public static string strAngle {
            get {
                return ResourceManager.GetString("strAngle", resourceCulture);
            }
        }
        
        public static string strAppSettingsDialogTitle {
            get {
                return ResourceManager.GetString("strAppSettingsDialogTitle", resourceCulture);
            }
        }
        
        public static string strArcGenitive {
            get {
                return ResourceManager.GetString("strArcGenitive", resourceCulture);
            }
        }
        
        public static string strArcPlural {
            get {
                return ResourceManager.GetString("strArcPlural", resourceCulture);
            }
        }
        
        public static string strArcSingular {
            get {
                return ResourceManager.GetString("strArcSingular", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesAssigning {
            get {
                return ResourceManager.GetString("strAssignPropertiesAssigning", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesEvaluating {
            get {
                return ResourceManager.GetString("strAssignPropertiesEvaluating", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesFinalizing {
            get {
                return ResourceManager.GetString("strAssignPropertiesFinalizing", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesInitializing {
            get {
                return ResourceManager.GetString("strAssignPropertiesInitializing", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesTitle {
            get {
                return ResourceManager.GetString("strAssignPropertiesTitle", resourceCulture);
            }
        }
        
        public static string strAssignPropertiesUndo {
            get {
                return ResourceManager.GetString("strAssignPropertiesUndo", resourceCulture);
            }
        }
        
        public static string strAutor {
            get {
                return ResourceManager.GetString("strAutor", resourceCulture);
            }
        }
        
        public static string strBaseModul {
            get {
                return ResourceManager.GetString("strBaseModul", resourceCulture);
            }
        }
        
        public static string strBaseModulDiscription {
            get {
                return ResourceManager.GetString("strBaseModulDiscription", resourceCulture);
            }
        }
        
        public static string strBaseObjectDialogTitle {
            get {
                return ResourceManager.GetString("strBaseObjectDialogTitle", resourceCulture);
            }
        }
        
        public static string strBaseObjectGenitive {
            get {
                return ResourceManager.GetString("strBaseObjectGenitive", resourceCulture);
            }
        }
        
        public static string strBaseObjectPlural {
            get {
                return ResourceManager.GetString("strBaseObjectPlural", resourceCulture);
            }
        }
        
        public static string strBaseObjectSingular {
            get {
                return ResourceManager.GetString("strBaseObjectSingular", resourceCulture);
            }
        }
        
        public static string strBasePropertiesDialogTitle {
            get {
                return ResourceManager.GetString("strBasePropertiesDialogTitle", resourceCulture);
            }
        }
        
        public static string strCapPerspectiveViewBox {
            get {
                return ResourceManager.GetString("strCapPerspectiveViewBox", resourceCulture);
            }
        }
        
        public static string strCatConstrAid {
            get {
                return ResourceManager.GetString("strCatConstrAid", resourceCulture);
            }
        }
        
        public static string strCatGraphics2D {
            get {
                return ResourceManager.GetString("strCatGraphics2D", resourceCulture);
            }
        }
        
        public static string strCatGraphics3D {
            get {
                return ResourceManager.GetString("strCatGraphics3D", resourceCulture);
            }
        }
        
        public static string strCatMeasurement {
            get {
                return ResourceManager.GetString("strCatMeasurement", resourceCulture);
            }
        }
        
        public static string strChildTextLabelGenitive {
            get {
                return ResourceManager.GetString("strChildTextLabelGenitive", resourceCulture);
            }
        }
        
        public static string strChildTextLabelPlural {
            get {
                return ResourceManager.GetString("strChildTextLabelPlural", resourceCulture);
            }
        }
        
        public static string strChildTextLabelSingular {
            get {
                return ResourceManager.GetString("strChildTextLabelSingular", resourceCulture);
            }
        }
        
        public static string strCircleGenitive {
            get {
                return ResourceManager.GetString("strCircleGenitive", resourceCulture);
            }
        }
        
        public static string strCirclePlural {
            get {
                return ResourceManager.GetString("strCirclePlural", resourceCulture);
            }
        }
        
        public static string strCircleSingular {
            get {
                return ResourceManager.GetString("strCircleSingular", resourceCulture);
            }
        }
        
        public static string strColor {
            get {
                return ResourceManager.GetString("strColor", resourceCulture);
            }
        }
        
        public static string strCommonProps {
            get {
                return ResourceManager.GetString("strCommonProps", resourceCulture);
            }
        }
        
        public static string strConformDIN1356 {
            get {
                return ResourceManager.GetString("strConformDIN1356", resourceCulture);
            }
        }
        
        public static string strCoordinateInput {
            get {
                return ResourceManager.GetString("strCoordinateInput", resourceCulture);
            }
        }
        
        public static string strCoordinateRelInput {
            get {
                return ResourceManager.GetString("strCoordinateRelInput", resourceCulture);
            }
        }
        
        public static string strCopy {
            get {
                return ResourceManager.GetString("strCopy", resourceCulture);
            }
        }
        
        public static string strCopyBufferContent {
            get {
                return ResourceManager.GetString("strCopyBufferContent", resourceCulture);
            }
        }
        
        public static string strCopyCutPasteExceptionMsg {
            get {
                return ResourceManager.GetString("strCopyCutPasteExceptionMsg", resourceCulture);
            }
        }
        
        public static string strCopyCutPasteExceptionTitle {
            get {
                return ResourceManager.GetString("strCopyCutPasteExceptionTitle", resourceCulture);
            }
        }
        
        public static string strCopyElementsToo {
            get {
                return ResourceManager.GetString("strCopyElementsToo", resourceCulture);
            }
        }
        
        public static string strCreateGraphicsView {
            get {
                return ResourceManager.GetString("strCreateGraphicsView", resourceCulture);
            }
        }
        
        public static string strCreatePerspectiveView {
            get {
                return ResourceManager.GetString("strCreatePerspectiveView", resourceCulture);
            }
        }
        
        public static string strCurrentView {
            get {
                return ResourceManager.GetString("strCurrentView", resourceCulture);
            }
        }
        
        public static string strCut {
            get {
                return ResourceManager.GetString("strCut", resourceCulture);
            }
        }
        
        public static string strDecimalPlaces {
            get {
                return ResourceManager.GetString("strDecimalPlaces", resourceCulture);
            }
        }
        
        public static string strDefaultFoilName {
            get {
                return ResourceManager.GetString("strDefaultFoilName", resourceCulture);
            }
        }
        
        public static string strDefaultObjectCompany {
            get {
                return ResourceManager.GetString("strDefaultObjectCompany", resourceCulture);
            }
        }
        
        public static string strDefaultObjectCompanyLink {
            get {
                return ResourceManager.GetString("strDefaultObjectCompanyLink", resourceCulture);
            }
        }
        
        public static string strDefaultObjectCompanyLinkText {
            get {
                return ResourceManager.GetString("strDefaultObjectCompanyLinkText", resourceCulture);
            }
        }
        
        public static string strDemoversion {
            get {
                return ResourceManager.GetString("strDemoversion", resourceCulture);
            }
        }
        
        public static string strDeviationHeight {
            get {
                return ResourceManager.GetString("strDeviationHeight", resourceCulture);
            }
        }
        
        public static string strDisplayModeFlat {
            get {
                return ResourceManager.GetString("strDisplayModeFlat", resourceCulture);
            }
        }
        
        public static string strDisplayModeFlatTextured {
            get {
                return ResourceManager.GetString("strDisplayModeFlatTextured", resourceCulture);
            }
        }
        
        public static string strDisplayModeFullFeatured {
            get {
                return ResourceManager.GetString("strDisplayModeFullFeatured", resourceCulture);
            }
        }
        
        public static string strDisplayModeGouraudTextured {
            get {
                return ResourceManager.GetString("strDisplayModeGouraudTextured", resourceCulture);
            }
        }
        
        public static string strDisplayModeHiddenLine {
            get {
                return ResourceManager.GetString("strDisplayModeHiddenLine", resourceCulture);
            }
        }
        
        public static string strDisplayModeInklined {
            get {
                return ResourceManager.GetString("strDisplayModeInklined", resourceCulture);
            }
        }
        
        public static string strDisplayModeWire {
            get {
                return ResourceManager.GetString("strDisplayModeWire", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressChunk {
            get {
                return ResourceManager.GetString("strDocLoadProgressChunk", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressFinishing {
            get {
                return ResourceManager.GetString("strDocLoadProgressFinishing", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressGeometries {
            get {
                return ResourceManager.GetString("strDocLoadProgressGeometries", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressInitializing {
            get {
                return ResourceManager.GetString("strDocLoadProgressInitializing", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressInsert {
            get {
                return ResourceManager.GetString("strDocLoadProgressInsert", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressMaterial {
            get {
                return ResourceManager.GetString("strDocLoadProgressMaterial", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressReferences {
            get {
                return ResourceManager.GetString("strDocLoadProgressReferences", resourceCulture);
            }
        }
        
        public static string strDocLoadProgressTitle {
            get {
                return ResourceManager.GetString("strDocLoadProgressTitle", resourceCulture);
            }
        }
        
        public static string strDocumentDialogTitle {
            get {
                return ResourceManager.GetString("strDocumentDialogTitle", resourceCulture);
            }
        }
        
        public static string strDocumentFileName {
            get {
                return ResourceManager.GetString("strDocumentFileName", resourceCulture);
            }
        }
        
        public static string strDocumentGenitive {
            get {
                return ResourceManager.GetString("strDocumentGenitive", resourceCulture);
            }
        }
        
        public static string strDocumentManager {
            get {
                return ResourceManager.GetString("strDocumentManager", resourceCulture);
            }
        }
        
        public static string strDocumentPlural {
            get {
                return ResourceManager.GetString("strDocumentPlural", resourceCulture);
            }
        }
        
        public static string strDocumentSingular {
            get {
                return ResourceManager.GetString("strDocumentSingular", resourceCulture);
            }
        }
        
        public static string strDocumentTitle {
            get {
                return ResourceManager.GetString("strDocumentTitle", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressChunk {
            get {
                return ResourceManager.GetString("strDocWriteProgressChunk", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressInitializing {
            get {
                return ResourceManager.GetString("strDocWriteProgressInitializing", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressMaterial {
            get {
                return ResourceManager.GetString("strDocWriteProgressMaterial", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressPreview {
            get {
                return ResourceManager.GetString("strDocWriteProgressPreview", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressTextures {
            get {
                return ResourceManager.GetString("strDocWriteProgressTextures", resourceCulture);
            }
        }
        
        public static string strDocWriteProgressTitle {
            get {
                return ResourceManager.GetString("strDocWriteProgressTitle", resourceCulture);
            }
        }
        
        public static string strEditingCloseViewsWizard {
            get {
                return ResourceManager.GetString("strEditingCloseViewsWizard", resourceCulture);
            }
        }
        
        public static string strEditingClosingViews {
            get {
                return ResourceManager.GetString("strEditingClosingViews", resourceCulture);
            }
        }
        
        public static string strEditingDeleteWizard {
            get {
                return ResourceManager.GetString("strEditingDeleteWizard", resourceCulture);
            }
        }
        
        public static string strEditingSelectWizard {
            get {
                return ResourceManager.GetString("strEditingSelectWizard", resourceCulture);
            }
        }
        
        public static string strEditingToolbar {
            get {
                return ResourceManager.GetString("strEditingToolbar", resourceCulture);
            }
        }
        
        public static string strEditItemTextTitle {
            get {
                return ResourceManager.GetString("strEditItemTextTitle", resourceCulture);
            }
        }
        
        public static string strEditMaterial {
            get {
                return ResourceManager.GetString("strEditMaterial", resourceCulture);
            }
        }
        
        public static string strElementsMirrowQuestion {
            get {
                return ResourceManager.GetString("strElementsMirrowQuestion", resourceCulture);
            }
        }
        
        public static string strEllipseGenitive {
            get {
                return ResourceManager.GetString("strEllipseGenitive", resourceCulture);
            }
        }
        
        public static string strEllipsePlural {
            get {
                return ResourceManager.GetString("strEllipsePlural", resourceCulture);
            }
        }
        
        public static string strEllipseSingular {
            get {
                return ResourceManager.GetString("strEllipseSingular", resourceCulture);
            }
        }
        
        public static string strEnableToolCaption {
            get {
                return ResourceManager.GetString("strEnableToolCaption", resourceCulture);
            }
        }
        
        public static string strEnableToolMsg {
            get {
                return ResourceManager.GetString("strEnableToolMsg", resourceCulture);
            }
        }
        
        public static string strExcAlreadySet {
            get {
                return ResourceManager.GetString("strExcAlreadySet", resourceCulture);
            }
        }
        
        public static string strExcBasePropertiesInvalid {
            get {
                return ResourceManager.GetString("strExcBasePropertiesInvalid", resourceCulture);
            }
        }

        public static string strExcCategoryToolsDataInvalid {
            get {
                return ResourceManager.GetString("strExcCategoryToolsDataInvalid", resourceCulture);
            }
        }

        public static string strExcGuidArgumentEmpty {
            get {
                return ResourceManager.GetString("strExcGuidArgumentEmpty", resourceCulture);
            }
        }

        public static string strExcPlugInMenuEntryInvalid {
            get {
                return ResourceManager.GetString("strExcPlugInMenuEntryInvalid", resourceCulture);
            }
        }
        
        public static string strExtensionLength {
            get {
                return ResourceManager.GetString("strExtensionLength", resourceCulture);
            }
        }
        
        public static string strFillProperties {
            get {
                return ResourceManager.GetString("strFillProperties", resourceCulture);
            }
        }
        
        public static string strFoilGenitive {
            get {
                return ResourceManager.GetString("strFoilGenitive", resourceCulture);
            }
        }
        
        public static string strFoilPlural {
            get {
                return ResourceManager.GetString("strFoilPlural", resourceCulture);
            }
        }
        
        public static string strFoilShellName {
            get {
                return ResourceManager.GetString("strFoilShellName", resourceCulture);
            }
        }
        
        public static string strFoilSingular {
            get {
                return ResourceManager.GetString("strFoilSingular", resourceCulture);
            }
        }
        
        public static string strGif {
            get {
                return ResourceManager.GetString("strGif", resourceCulture);
            }
        }
        
        public static string strGraphicsView {
            get {
                return ResourceManager.GetString("strGraphicsView", resourceCulture);
            }
        }
        
        public static string strGridRect {
            get {
                return ResourceManager.GetString("strGridRect", resourceCulture);
            }
        }
        
        public static string strGridUndoText {
            get {
                return ResourceManager.GetString("strGridUndoText", resourceCulture);
            }
        }
        
        public static string strGroupObjects {
            get {
                return ResourceManager.GetString("strGroupObjects", resourceCulture);
            }
        }
        
        public static string strGuideElement {
            get {
                return ResourceManager.GetString("strGuideElement", resourceCulture);
            }
        }
        
        public static string strGuideEnterEdge {
            get {
                return ResourceManager.GetString("strGuideEnterEdge", resourceCulture);
            }
        }
        
        public static string strGuideEnterPlane {
            get {
                return ResourceManager.GetString("strGuideEnterPlane", resourceCulture);
            }
        }
        
        public static string strGuideEnterPoint1 {
            get {
                return ResourceManager.GetString("strGuideEnterPoint1", resourceCulture);
            }
        }
        
        public static string strGuideEnterPoint2 {
            get {
                return ResourceManager.GetString("strGuideEnterPoint2", resourceCulture);
            }
        }
        
        public static string strGuideLength {
            get {
                return ResourceManager.GetString("strGuideLength", resourceCulture);
            }
        }
        
        public static string strGuideLine {
            get {
                return ResourceManager.GetString("strGuideLine", resourceCulture);
            }
        }
        
        public static string strGuideLineParallel {
            get {
                return ResourceManager.GetString("strGuideLineParallel", resourceCulture);
            }
        }
        
        public static string strGuideLineProperties {
            get {
                return ResourceManager.GetString("strGuideLineProperties", resourceCulture);
            }
        }
        
        public static string strGuidePlaceLine {
            get {
                return ResourceManager.GetString("strGuidePlaceLine", resourceCulture);
            }
        }
        
        public static string strGuides {
            get {
                return ResourceManager.GetString("strGuides", resourceCulture);
            }
        }
        
        public static string strGuides3D {
            get {
                return ResourceManager.GetString("strGuides3D", resourceCulture);
            }
        }
        
        public static string strGuideType {
            get {
                return ResourceManager.GetString("strGuideType", resourceCulture);
            }
        }
        
        public static string strHeight {
            get {
                return ResourceManager.GetString("strHeight", resourceCulture);
            }
        }
        
        public static string strHeightFillProperties {
            get {
                return ResourceManager.GetString("strHeightFillProperties", resourceCulture);
            }
        }
        
        public static string strHTMLFileDescription {
            get {
                return ResourceManager.GetString("strHTMLFileDescription", resourceCulture);
            }
        }
        
        public static string strImageGenitive {
            get {
                return ResourceManager.GetString("strImageGenitive", resourceCulture);
            }
        }
        
        public static string strImagePlural {
            get {
                return ResourceManager.GetString("strImagePlural", resourceCulture);
            }
        }
        
        public static string strImageProps {
            get {
                return ResourceManager.GetString("strImageProps", resourceCulture);
            }
        }
        
        public static string strImages {
            get {
                return ResourceManager.GetString("strImages", resourceCulture);
            }
        }
        
        public static string strImageSingular {
            get {
                return ResourceManager.GetString("strImageSingular", resourceCulture);
            }
        }
        
        public static string strInsulation {
            get {
                return ResourceManager.GetString("strInsulation", resourceCulture);
            }
        }
        
        public static string strJpg {
            get {
                return ResourceManager.GetString("strJpg", resourceCulture);
            }
        }
        
        public static string strKeepAspectRatio {
            get {
                return ResourceManager.GetString("strKeepAspectRatio", resourceCulture);
            }
        }
        
        public static string strKeepWidth {
            get {
                return ResourceManager.GetString("strKeepWidth", resourceCulture);
            }
        }
        
        public static string strLabelAutoItemDescription {
            get {
                return ResourceManager.GetString("strLabelAutoItemDescription", resourceCulture);
            }
        }
        
        public static string strLabelAutoItemText {
            get {
                return ResourceManager.GetString("strLabelAutoItemText", resourceCulture);
            }
        }
        
        public static string strLabelItemDescription {
            get {
                return ResourceManager.GetString("strLabelItemDescription", resourceCulture);
            }
        }
        
        public static string strLabelItemText {
            get {
                return ResourceManager.GetString("strLabelItemText", resourceCulture);
            }
        }
        
        public static string strLabelSeparator {
            get {
                return ResourceManager.GetString("strLabelSeparator", resourceCulture);
            }
        }
        
        public static string strLabelShowItemDescription {
            get {
                return ResourceManager.GetString("strLabelShowItemDescription", resourceCulture);
            }
        }
        
        public static string strLabelShowItemText {
            get {
                return ResourceManager.GetString("strLabelShowItemText", resourceCulture);
            }
        }
        
        public static string strLabelShowSeparator {
            get {
                return ResourceManager.GetString("strLabelShowSeparator", resourceCulture);
            }
        }
        
        public static string strLabelType {
            get {
                return ResourceManager.GetString("strLabelType", resourceCulture);
            }
        }
        
        public static string strLength {
            get {
                return ResourceManager.GetString("strLength", resourceCulture);
            }
        }
        
        public static string strLicence {
            get {
                return ResourceManager.GetString("strLicence", resourceCulture);
            }
        }
        
        public static string strLicenceCompany {
            get {
                return ResourceManager.GetString("strLicenceCompany", resourceCulture);
            }
        }
        
        public static string strLicenceDemoversion {
            get {
                return ResourceManager.GetString("strLicenceDemoversion", resourceCulture);
            }
        }
        
        public static string strLicenceErrorCode {
            get {
                return ResourceManager.GetString("strLicenceErrorCode", resourceCulture);
            }
        }
        
        public static string strLicenceFor {
            get {
                return ResourceManager.GetString("strLicenceFor", resourceCulture);
            }
        }
        
        public static string strLicenceKey {
            get {
                return ResourceManager.GetString("strLicenceKey", resourceCulture);
            }
        }
        
        public static string strLicenceMsgTxt {
            get {
                return ResourceManager.GetString("strLicenceMsgTxt", resourceCulture);
            }
        }
        
        public static string strLicenceViewerversion {
            get {
                return ResourceManager.GetString("strLicenceViewerversion", resourceCulture);
            }
        }
        
        public static string strLicenseExpired {
            get {
                return ResourceManager.GetString("strLicenseExpired", resourceCulture);
            }
        }
        
        public static string strLicenseFailure {
            get {
                return ResourceManager.GetString("strLicenseFailure", resourceCulture);
            }
        }
        
        public static string strLicenseFileFilter {
            get {
                return ResourceManager.GetString("strLicenseFileFilter", resourceCulture);
            }
        }
        
        public static string strLicenseSuccess {
            get {
                return ResourceManager.GetString("strLicenseSuccess", resourceCulture);
            }
        }
        
        public static string strLineGenitive {
            get {
                return ResourceManager.GetString("strLineGenitive", resourceCulture);
            }
        }
        
        public static string strLinePlural {
            get {
                return ResourceManager.GetString("strLinePlural", resourceCulture);
            }
        }
        
        public static string strLineProperties {
            get {
                return ResourceManager.GetString("strLineProperties", resourceCulture);
            }
        }
        
        public static string strLineSingular {
            get {
                return ResourceManager.GetString("strLineSingular", resourceCulture);
            }
        }
        
        public static string strMachineIDMailAddress {
            get {
                return ResourceManager.GetString("strMachineIDMailAddress", resourceCulture);
            }
        }
        
        public static string strMachineIDMailSupject {
            get {
                return ResourceManager.GetString("strMachineIDMailSupject", resourceCulture);
            }
        }
        
        public static string strMarginLength {
            get {
                return ResourceManager.GetString("strMarginLength", resourceCulture);
            }
        }
        
        public static string strMarginLineProperties {
            get {
                return ResourceManager.GetString("strMarginLineProperties", resourceCulture);
            }
        }
        
        public static string strMarginStyle {
            get {
                return ResourceManager.GetString("strMarginStyle", resourceCulture);
            }
        }
        
        public static string strMarkerProperties {
            get {
                return ResourceManager.GetString("strMarkerProperties", resourceCulture);
            }
        }
        
        public static string strMaterial {
            get {
                return ResourceManager.GetString("strMaterial", resourceCulture);
            }
        }
        
        public static string strMaterialDialogTitle {
            get {
                return ResourceManager.GetString("strMaterialDialogTitle", resourceCulture);
            }
        }
        
        public static string strMeasure {
            get {
                return ResourceManager.GetString("strMeasure", resourceCulture);
            }
        }
        
        public static string strMeasure3D {
            get {
                return ResourceManager.GetString("strMeasure3D", resourceCulture);
            }
        }
        
        public static string strMeasure3DGenitive {
            get {
                return ResourceManager.GetString("strMeasure3DGenitive", resourceCulture);
            }
        }
        
        public static string strMeasure3DPlural {
            get {
                return ResourceManager.GetString("strMeasure3DPlural", resourceCulture);
            }
        }
        
        public static string strMeasure3DSingular {
            get {
                return ResourceManager.GetString("strMeasure3DSingular", resourceCulture);
            }
        }
        
        public static string strMeasureFlags {
            get {
                return ResourceManager.GetString("strMeasureFlags", resourceCulture);
            }
        }
        
        public static string strMeasureGenitive {
            get {
                return ResourceManager.GetString("strMeasureGenitive", resourceCulture);
            }
        }
        
        public static string strMeasureHeight1 {
            get {
                return ResourceManager.GetString("strMeasureHeight1", resourceCulture);
            }
        }
        
        public static string strMeasureHeight2 {
            get {
                return ResourceManager.GetString("strMeasureHeight2", resourceCulture);
            }
        }
        
        public static string strMeasurelines {
            get {
                return ResourceManager.GetString("strMeasurelines", resourceCulture);
            }
        }
        
        public static string strMeasurementPoint1 {
            get {
                return ResourceManager.GetString("strMeasurementPoint1", resourceCulture);
            }
        }
        
        public static string strMeasurementPoint2 {
            get {
                return ResourceManager.GetString("strMeasurementPoint2", resourceCulture);
            }
        }
        
        public static string strMeasurementPoint3 {
            get {
                return ResourceManager.GetString("strMeasurementPoint3", resourceCulture);
            }
        }
        
        public static string strMeasurementPoint4 {
            get {
                return ResourceManager.GetString("strMeasurementPoint4", resourceCulture);
            }
        }
        
        public static string strMeasurementPoints {
            get {
                return ResourceManager.GetString("strMeasurementPoints", resourceCulture);
            }
        }
        
        public static string strMeasurePlural {
            get {
                return ResourceManager.GetString("strMeasurePlural", resourceCulture);
            }
        }
        
        public static string strMeasures {
            get {
                return ResourceManager.GetString("strMeasures", resourceCulture);
            }
        }
        
        public static string strMeasureSingular {
            get {
                return ResourceManager.GetString("strMeasureSingular", resourceCulture);
            }
        }
        
        public static string strMeasureTextGenitive {
            get {
                return ResourceManager.GetString("strMeasureTextGenitive", resourceCulture);
            }
        }
        
        public static string strMeasureTextPlural {
            get {
                return ResourceManager.GetString("strMeasureTextPlural", resourceCulture);
            }
        }
        
        public static string strMeasureTextSingular {
            get {
                return ResourceManager.GetString("strMeasureTextSingular", resourceCulture);
            }
        }
        
        public static string strMeasureUnit {
            get {
                return ResourceManager.GetString("strMeasureUnit", resourceCulture);
            }
        }
        
        public static string strMeasuring {
            get {
                return ResourceManager.GetString("strMeasuring", resourceCulture);
            }
        }
        
        public static string strMeshObjectDepth {
            get {
                return ResourceManager.GetString("strMeshObjectDepth", resourceCulture);
            }
        }
        
        public static string strMeshObjectDimensions {
            get {
                return ResourceManager.GetString("strMeshObjectDimensions", resourceCulture);
            }
        }
        
        public static string strMeshObjectDropMode {
            get {
                return ResourceManager.GetString("strMeshObjectDropMode", resourceCulture);
            }
        }
        
        public static string strMeshObjectGenitive {
            get {
                return ResourceManager.GetString("strMeshObjectGenitive", resourceCulture);
            }
        }
        
        public static string strMeshObjectHeight {
            get {
                return ResourceManager.GetString("strMeshObjectHeight", resourceCulture);
            }
        }
        
        public static string strMeshObjectHeightFloor {
            get {
                return ResourceManager.GetString("strMeshObjectHeightFloor", resourceCulture);
            }
        }
        
        public static string strMeshObjectMaterials {
            get {
                return ResourceManager.GetString("strMeshObjectMaterials", resourceCulture);
            }
        }
        
        public static string strMeshObjectPlural {
            get {
                return ResourceManager.GetString("strMeshObjectPlural", resourceCulture);
            }
        }
        
        public static string strMeshObjects {
            get {
                return ResourceManager.GetString("strMeshObjects", resourceCulture);
            }
        }
        
        public static string strMeshObjectSingular {
            get {
                return ResourceManager.GetString("strMeshObjectSingular", resourceCulture);
            }
        }
        
        public static string strMeshObjectWidth {
            get {
                return ResourceManager.GetString("strMeshObjectWidth", resourceCulture);
            }
        }
        
        public static string strMessageNorthArrowNoFile {
            get {
                return ResourceManager.GetString("strMessageNorthArrowNoFile", resourceCulture);
            }
        }
        
        public static string strMessageNorthArrowNoShow {
            get {
                return ResourceManager.GetString("strMessageNorthArrowNoShow", resourceCulture);
            }
        }
        
        public static string strMoveInputPoint {
            get {
                return ResourceManager.GetString("strMoveInputPoint", resourceCulture);
            }
        }
        
        public static string strMoveNumeric {
            get {
                return ResourceManager.GetString("strMoveNumeric", resourceCulture);
            }
        }
        
        public static string strMultiCopy {
            get {
                return ResourceManager.GetString("strMultiCopy", resourceCulture);
            }
        }
        
        public static string strMultiLinesGenitive {
            get {
                return ResourceManager.GetString("strMultiLinesGenitive", resourceCulture);
            }
        }
        
        public static string strMultiLinesPlural {
            get {
                return ResourceManager.GetString("strMultiLinesPlural", resourceCulture);
            }
        }
        
        public static string strMultiLinesSingular {
            get {
                return ResourceManager.GetString("strMultiLinesSingular", resourceCulture);
            }
        }
        
        public static string strMultiSelectionDialogTitle {
            get {
                return ResourceManager.GetString("strMultiSelectionDialogTitle", resourceCulture);
            }
        }
        
        public static string strNoMat {
            get {
                return ResourceManager.GetString("strNoMat", resourceCulture);
            }
        }
        
        public static string strNorthArrowGenitive {
            get {
                return ResourceManager.GetString("strNorthArrowGenitive", resourceCulture);
            }
        }
        
        public static string strNorthArrowPlural {
            get {
                return ResourceManager.GetString("strNorthArrowPlural", resourceCulture);
            }
        }
        
        public static string strNorthArrowSingular {
            get {
                return ResourceManager.GetString("strNorthArrowSingular", resourceCulture);
            }
        }
        
        public static string strObjectInfo {
            get {
                return ResourceManager.GetString("strObjectInfo", resourceCulture);
            }
        }
        
        public static string strOffsetInput {
            get {
                return ResourceManager.GetString("strOffsetInput", resourceCulture);
            }
        }
        
        public static string strOrigin {
            get {
                return ResourceManager.GetString("strOrigin", resourceCulture);
            }
        }
        
        public static string strOverWriteFileTitle {
            get {
                return ResourceManager.GetString("strOverWriteFileTitle", resourceCulture);
            }
        }
        
        public static string strOverWriteViewPoint {
            get {
                return ResourceManager.GetString("strOverWriteViewPoint", resourceCulture);
            }
        }
        
        public static string strPaste {
            get {
                return ResourceManager.GetString("strPaste", resourceCulture);
            }
        }
        
        public static string strVELVATIXLicenseFileFilter {
            get {
                return ResourceManager.GetString("strVELVATIXLicenseFileFilter", resourceCulture);
            }
        }
        
        public static string strPDFFileDescription {
            get {
                return ResourceManager.GetString("strPDFFileDescription", resourceCulture);
            }
        }
        
        public static string strPerspectiveView {
            get {
                return ResourceManager.GetString("strPerspectiveView", resourceCulture);
            }
        }
        
        public static string strPlacingPOV {
            get {
                return ResourceManager.GetString("strPlacingPOV", resourceCulture);
            }
        }
        
        public static string strPlugInLoadFailed {
            get {
                return ResourceManager.GetString("strPlugInLoadFailed", resourceCulture);
            }
        }
        
        public static string strPlugInLoadFailedCaption {
            get {
                return ResourceManager.GetString("strPlugInLoadFailedCaption", resourceCulture);
            }
        }
        
        public static string strPointGenitive {
            get {
                return ResourceManager.GetString("strPointGenitive", resourceCulture);
            }
        }
        
        public static string strPointPlural {
            get {
                return ResourceManager.GetString("strPointPlural", resourceCulture);
            }
        }
        
        public static string strPointSingular {
            get {
                return ResourceManager.GetString("strPointSingular", resourceCulture);
            }
        }
        
        public static string strPol2D {
            get {
                return ResourceManager.GetString("strPol2D", resourceCulture);
            }
        }
        
        public static string strPolyExGenitive {
            get {
                return ResourceManager.GetString("strPolyExGenitive", resourceCulture);
            }
        }
        
        public static string strPolyExPlural {
            get {
                return ResourceManager.GetString("strPolyExPlural", resourceCulture);
            }
        }
        
        public static string strPolyExSingular {
            get {
                return ResourceManager.GetString("strPolyExSingular", resourceCulture);
            }
        }
        
        public static string strPolyGenitive {
            get {
                return ResourceManager.GetString("strPolyGenitive", resourceCulture);
            }
        }
        
        public static string strPolyPlural {
            get {
                return ResourceManager.GetString("strPolyPlural", resourceCulture);
            }
        }
        
        public static string strPolySingular {
            get {
                return ResourceManager.GetString("strPolySingular", resourceCulture);
            }
        }
        
        public static string strPrintAreaExceed {
            get {
                return ResourceManager.GetString("strPrintAreaExceed", resourceCulture);
            }
        }
        
        public static string strPrintAreaExceedCaption {
            get {
                return ResourceManager.GetString("strPrintAreaExceedCaption", resourceCulture);
            }
        }
        
        public static string strPrintModelContent {
            get {
                return ResourceManager.GetString("strPrintModelContent", resourceCulture);
            }
        }
        
        public static string strPrintModelContentCaption {
            get {
                return ResourceManager.GetString("strPrintModelContentCaption", resourceCulture);
            }
        }
        
        public static string strPrintPreview {
            get {
                return ResourceManager.GetString("strPrintPreview", resourceCulture);
            }
        }
        
        public static string strProjectFileDescription {
            get {
                return ResourceManager.GetString("strProjectFileDescription", resourceCulture);
            }
        }
        
        public static string strProjectName {
            get {
                return ResourceManager.GetString("strProjectName", resourceCulture);
            }
        }
        
        public static string strProps2D {
            get {
                return ResourceManager.GetString("strProps2D", resourceCulture);
            }
        }
        
        public static string strRayCanceled {
            get {
                return ResourceManager.GetString("strRayCanceled", resourceCulture);
            }
        }
        
        public static string strRayDone {
            get {
                return ResourceManager.GetString("strRayDone", resourceCulture);
            }
        }
        
        public static string strRayProgress {
            get {
                return ResourceManager.GetString("strRayProgress", resourceCulture);
            }
        }
        
        public static string strRectGenitive {
            get {
                return ResourceManager.GetString("strRectGenitive", resourceCulture);
            }
        }
        
        public static string strRectPlural {
            get {
                return ResourceManager.GetString("strRectPlural", resourceCulture);
            }
        }
        
        public static string strRectSingular {
            get {
                return ResourceManager.GetString("strRectSingular", resourceCulture);
            }
        }
        
        public static string strReferencePoint {
            get {
                return ResourceManager.GetString("strReferencePoint", resourceCulture);
            }
        }
        
        public static string strRegistered {
            get {
                return ResourceManager.GetString("strRegistered", resourceCulture);
            }
        }
        
        public static string strRegisteredMsg {
            get {
                return ResourceManager.GetString("strRegisteredMsg", resourceCulture);
            }
        }
        
        public static string strRenderHandlerDialogTitle {
            get {
                return ResourceManager.GetString("strRenderHandlerDialogTitle", resourceCulture);
            }
        }
        
        public static string strRenderPictures {
            get {
                return ResourceManager.GetString("strRenderPictures", resourceCulture);
            }
        }
        
        public static string strReplaceMaterial {
            get {
                return ResourceManager.GetString("strReplaceMaterial", resourceCulture);
            }
        }
        
        public static string strReplaceSymbolChunk {
            get {
                return ResourceManager.GetString("strReplaceSymbolChunk", resourceCulture);
            }
        }
        
        public static string strReplaceTexture {
            get {
                return ResourceManager.GetString("strReplaceTexture", resourceCulture);
            }
        }
        
        public static string strRoundLastPlace05 {
            get {
                return ResourceManager.GetString("strRoundLastPlace05", resourceCulture);
            }
        }
        
        public static string strRTFFileDescription {
            get {
                return ResourceManager.GetString("strRTFFileDescription", resourceCulture);
            }
        }
        
        public static string strSaveDocumentChanges {
            get {
                return ResourceManager.GetString("strSaveDocumentChanges", resourceCulture);
            }
        }
        
        public static string strSectionSingular {
            get {
                return ResourceManager.GetString("strSectionSingular", resourceCulture);
            }
        }
        
        public static string strSectionSymbols {
            get {
                return ResourceManager.GetString("strSectionSymbols", resourceCulture);
            }
        }
        
        public static string strSectionTextGenitive {
            get {
                return ResourceManager.GetString("strSectionTextGenitive", resourceCulture);
            }
        }
        
        public static string strSectionTextPlural {
            get {
                return ResourceManager.GetString("strSectionTextPlural", resourceCulture);
            }
        }
        
        public static string strSectionTextSingular {
            get {
                return ResourceManager.GetString("strSectionTextSingular", resourceCulture);
            }
        }
        
        public static string strSelectDestinationMaterial {
            get {
                return ResourceManager.GetString("strSelectDestinationMaterial", resourceCulture);
            }
        }
        
        public static string strSelectDestinationTexture {
            get {
                return ResourceManager.GetString("strSelectDestinationTexture", resourceCulture);
            }
        }
        
        public static string strSelectEditMaterial {
            get {
                return ResourceManager.GetString("strSelectEditMaterial", resourceCulture);
            }
        }
        
        public static string strSelection {
            get {
                return ResourceManager.GetString("strSelection", resourceCulture);
            }
        }
        
        public static string strSelectSourceMaterial {
            get {
                return ResourceManager.GetString("strSelectSourceMaterial", resourceCulture);
            }
        }
        
        public static string strSelectSourceTexture {
            get {
                return ResourceManager.GetString("strSelectSourceTexture", resourceCulture);
            }
        }
        
        public static string strSeparateToBaseObjects {
            get {
                return ResourceManager.GetString("strSeparateToBaseObjects", resourceCulture);
            }
        }
        
        public static string strSeparateToSingleMeasures {
            get {
                return ResourceManager.GetString("strSeparateToSingleMeasures", resourceCulture);
            }
        }

        public static string strStatusChooseObject {
            get {
                return ResourceManager.GetString("strStatusChooseObject", resourceCulture);
            }
        }
        
        public static string strStatusGuideLineOnePoint {
            get {
                return ResourceManager.GetString("strStatusGuideLineOnePoint", resourceCulture);
            }
        }
        
        public static string strStatusGuideLineParallel {
            get {
                return ResourceManager.GetString("strStatusGuideLineParallel", resourceCulture);
            }
        }
        
        public static string strStatusHintArcEnterPoint {
            get {
                return ResourceManager.GetString("strStatusHintArcEnterPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintCircleEnterCenter {
            get {
                return ResourceManager.GetString("strStatusHintCircleEnterCenter", resourceCulture);
            }
        }
        
        public static string strStatusHintCircleEnterPoint {
            get {
                return ResourceManager.GetString("strStatusHintCircleEnterPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintEllipseEnterPoint {
            get {
                return ResourceManager.GetString("strStatusHintEllipseEnterPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintEndPoint {
            get {
                return ResourceManager.GetString("strStatusHintEndPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintPlacementPoint {
            get {
                return ResourceManager.GetString("strStatusHintPlacementPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintPoint {
            get {
                return ResourceManager.GetString("strStatusHintPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintPrintArea {
            get {
                return ResourceManager.GetString("strStatusHintPrintArea", resourceCulture);
            }
        }
        
        public static string strStatusHintRectPoint1 {
            get {
                return ResourceManager.GetString("strStatusHintRectPoint1", resourceCulture);
            }
        }
        
        public static string strStatusHintRectPoint2 {
            get {
                return ResourceManager.GetString("strStatusHintRectPoint2", resourceCulture);
            }
        }
        
        public static string strStatusHintRectPoint3 {
            get {
                return ResourceManager.GetString("strStatusHintRectPoint3", resourceCulture);
            }
        }
        
        public static string strStatusHintStartPoint {
            get {
                return ResourceManager.GetString("strStatusHintStartPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintTextLabelFirstPoint {
            get {
                return ResourceManager.GetString("strStatusHintTextLabelFirstPoint", resourceCulture);
            }
        }
        
        public static string strStatusHintTextLabelSecondPoint {
            get {
                return ResourceManager.GetString("strStatusHintTextLabelSecondPoint", resourceCulture);
            }
        }
        
        public static string strStatusMoveSelection {
            get {
                return ResourceManager.GetString("strStatusMoveSelection", resourceCulture);
            }
        }
        
        public static string strStatusToolAngle {
            get {
                return ResourceManager.GetString("strStatusToolAngle", resourceCulture);
            }
        }
        
        public static string strStatusToolArc {
            get {
                return ResourceManager.GetString("strStatusToolArc", resourceCulture);
            }
        }
        
        public static string strStatusToolCenter {
            get {
                return ResourceManager.GetString("strStatusToolCenter", resourceCulture);
            }
        }
        
        public static string strStatusToolCircle {
            get {
                return ResourceManager.GetString("strStatusToolCircle", resourceCulture);
            }
        }
        
        public static string strStatusToolConstraintLinePoint1 {
            get {
                return ResourceManager.GetString("strStatusToolConstraintLinePoint1", resourceCulture);
            }
        }
        
        public static string strStatusToolConstraintLinePoint2 {
            get {
                return ResourceManager.GetString("strStatusToolConstraintLinePoint2", resourceCulture);
            }
        }
        
        public static string strStatusToolDistance {
            get {
                return ResourceManager.GetString("strStatusToolDistance", resourceCulture);
            }
        }
        
        public static string strStatusToolDoneByEnter {
            get {
                return ResourceManager.GetString("strStatusToolDoneByEnter", resourceCulture);
            }
        }
        
        public static string strStatusToolEllipse {
            get {
                return ResourceManager.GetString("strStatusToolEllipse", resourceCulture);
            }
        }
        
        public static string strStatusToolHeight {
            get {
                return ResourceManager.GetString("strStatusToolHeight", resourceCulture);
            }
        }
        
        public static string strStatusToolIntersection1 {
            get {
                return ResourceManager.GetString("strStatusToolIntersection1", resourceCulture);
            }
        }
        
        public static string strStatusToolIntersection2 {
            get {
                return ResourceManager.GetString("strStatusToolIntersection2", resourceCulture);
            }
        }
        
        public static string strStatusToolLastPoint {
            get {
                return ResourceManager.GetString("strStatusToolLastPoint", resourceCulture);
            }
        }
        
        public static string strStatusToolLength {
            get {
                return ResourceManager.GetString("strStatusToolLength", resourceCulture);
            }
        }
        
        public static string strStatusToolNPoints {
            get {
                return ResourceManager.GetString("strStatusToolNPoints", resourceCulture);
            }
        }
        
        public static string strStatusToolOnePoint {
            get {
                return ResourceManager.GetString("strStatusToolOnePoint", resourceCulture);
            }
        }
        
        public static string strStatusToolPerpendicularLinePoint1 {
            get {
                return ResourceManager.GetString("strStatusToolPerpendicularLinePoint1", resourceCulture);
            }
        }
        
        public static string strStatusToolPerpendicularLinePoint2 {
            get {
                return ResourceManager.GetString("strStatusToolPerpendicularLinePoint2", resourceCulture);
            }
        }
        
        public static string strStatusToolPointWithOffsetPoint1 {
            get {
                return ResourceManager.GetString("strStatusToolPointWithOffsetPoint1", resourceCulture);
            }
        }
        
        public static string strStatusToolPointWithOffsetPoint2 {
            get {
                return ResourceManager.GetString("strStatusToolPointWithOffsetPoint2", resourceCulture);
            }
        }
        
        public static string strStatusToolPolygon {
            get {
                return ResourceManager.GetString("strStatusToolPolygon", resourceCulture);
            }
        }
        
        public static string strStatusToolPOVPosition {
            get {
                return ResourceManager.GetString("strStatusToolPOVPosition", resourceCulture);
            }
        }
        
        public static string strStatusToolPOVTarget {
            get {
                return ResourceManager.GetString("strStatusToolPOVTarget", resourceCulture);
            }
        }
        
        public static string strStatusToolRadius {
            get {
                return ResourceManager.GetString("strStatusToolRadius", resourceCulture);
            }
        }
        
        public static string strStatusToolRect {
            get {
                return ResourceManager.GetString("strStatusToolRect", resourceCulture);
            }
        }
        
        public static string strStatusToolSelectTarget {
            get {
                return ResourceManager.GetString("strStatusToolSelectTarget", resourceCulture);
            }
        }
        
        public static string strStatusToolStartPoint {
            get {
                return ResourceManager.GetString("strStatusToolStartPoint", resourceCulture);
            }
        }
        
        public static string strStatusToolTwoPoints {
            get {
                return ResourceManager.GetString("strStatusToolTwoPoints", resourceCulture);
            }
        }
        
        public static string strStatusToolWidth {
            get {
                return ResourceManager.GetString("strStatusToolWidth", resourceCulture);
            }
        }
        
        public static string strStudentUserText {
            get {
                return ResourceManager.GetString("strStudentUserText", resourceCulture);
            }
        }
        
        public static string strSuperscriptLastPlace {
            get {
                return ResourceManager.GetString("strSuperscriptLastPlace", resourceCulture);
            }
        }
        
        public static string strSymbolFileDescription {
            get {
                return ResourceManager.GetString("strSymbolFileDescription", resourceCulture);
            }
        }
        
        public static string strSymbolGenitive {
            get {
                return ResourceManager.GetString("strSymbolGenitive", resourceCulture);
            }
        }
        
        public static string strSymbolPlural {
            get {
                return ResourceManager.GetString("strSymbolPlural", resourceCulture);
            }
        }
        
        public static string strSymbolSingular {
            get {
                return ResourceManager.GetString("strSymbolSingular", resourceCulture);
            }
        }
        
        public static string strTemplateReportFileDescription {
            get {
                return ResourceManager.GetString("strTemplateReportFileDescription", resourceCulture);
            }
        }
        
        public static string strText {
            get {
                return ResourceManager.GetString("strText", resourceCulture);
            }
        }
        
        public static string strTextAngle {
            get {
                return ResourceManager.GetString("strTextAngle", resourceCulture);
            }
        }
        
        public static string strTextBehaviour {
            get {
                return ResourceManager.GetString("strTextBehaviour", resourceCulture);
            }
        }
        
        public static string strTextData {
            get {
                return ResourceManager.GetString("strTextData", resourceCulture);
            }
        }
        
        public static string strTextGenitive {
            get {
                return ResourceManager.GetString("strTextGenitive", resourceCulture);
            }
        }
        
        public static string strTextPageTitle {
            get {
                return ResourceManager.GetString("strTextPageTitle", resourceCulture);
            }
        }
        
        public static string strTextProperties {
            get {
                return ResourceManager.GetString("strTextProperties", resourceCulture);
            }
        }
        
        public static string strTexts {
            get {
                return ResourceManager.GetString("strTexts", resourceCulture);
            }
        }
        
        public static string strTextVarDocumentLastEditDate {
            get {
                return ResourceManager.GetString("strTextVarDocumentLastEditDate", resourceCulture);
            }
        }
        
        public static string strTextVarDocumentLastEditUser {
            get {
                return ResourceManager.GetString("strTextVarDocumentLastEditUser", resourceCulture);
            }
        }
        
        public static string strTextVarDocumentName {
            get {
                return ResourceManager.GetString("strTextVarDocumentName", resourceCulture);
            }
        }
        
        public static string strTextVarViewName {
            get {
                return ResourceManager.GetString("strTextVarViewName", resourceCulture);
            }
        }
        
        public static string strTextVarViewScale {
            get {
                return ResourceManager.GetString("strTextVarViewScale", resourceCulture);
            }
        }
        
        public static string strTheLicense {
            get {
                return ResourceManager.GetString("strTheLicense", resourceCulture);
            }
        }
        
        public static string strTheLicenseExpired {
            get {
                return ResourceManager.GetString("strTheLicenseExpired", resourceCulture);
            }
        }
        
        public static string strTheLicenseWillbe {
            get {
                return ResourceManager.GetString("strTheLicenseWillbe", resourceCulture);
            }
        }
        
        public static string strTif {
            get {
                return ResourceManager.GetString("strTif", resourceCulture);
            }
        }
        
        public static string strTitleEditViewPoints {
            get {
                return ResourceManager.GetString("strTitleEditViewPoints", resourceCulture);
            }
        }
        
        public static string strTitleFileAccessError {
            get {
                return ResourceManager.GetString("strTitleFileAccessError", resourceCulture);
            }
        }
        
        public static string strTitleFrontend {
            get {
                return ResourceManager.GetString("strTitleFrontend", resourceCulture);
            }
        }
        
        public static string strTitleSaveBitmapDlg {
            get {
                return ResourceManager.GetString("strTitleSaveBitmapDlg", resourceCulture);
            }
        }
        
        public static string strTitleSavePictureDlg {
            get {
                return ResourceManager.GetString("strTitleSavePictureDlg", resourceCulture);
            }
        }
        
        public static string strToolPlaceObjectDescription {
            get {
                return ResourceManager.GetString("strToolPlaceObjectDescription", resourceCulture);
            }
        }
        
        public static string strToolPlaceSymbolDescription {
            get {
                return ResourceManager.GetString("strToolPlaceSymbolDescription", resourceCulture);
            }
        }
        
        public static string strTrial {
            get {
                return ResourceManager.GetString("strTrial", resourceCulture);
            }
        }
        
        public static string strTrialExpired {
            get {
                return ResourceManager.GetString("strTrialExpired", resourceCulture);
            }
        }
        
        public static string strTrialLeft {
            get {
                return ResourceManager.GetString("strTrialLeft", resourceCulture);
            }
        }
        
        public static string strTrialLeftOne {
            get {
                return ResourceManager.GetString("strTrialLeftOne", resourceCulture);
            }
        }
        
        public static string strTxtPerspectiveViewBox {
            get {
                return ResourceManager.GetString("strTxtPerspectiveViewBox", resourceCulture);
            }
        }
        
        public static string strUndoChanged {
            get {
                return ResourceManager.GetString("strUndoChanged", resourceCulture);
            }
        }
        
        public static string strUndoDeleted {
            get {
                return ResourceManager.GetString("strUndoDeleted", resourceCulture);
            }
        }
        
        public static string strUndoInserted {
            get {
                return ResourceManager.GetString("strUndoInserted", resourceCulture);
            }
        }
        
        public static string strUndoMaterial {
            get {
                return ResourceManager.GetString("strUndoMaterial", resourceCulture);
            }
        }
        
        public static string strUndoMirrored {
            get {
                return ResourceManager.GetString("strUndoMirrored", resourceCulture);
            }
        }
        
        public static string strUndoMoved {
            get {
                return ResourceManager.GetString("strUndoMoved", resourceCulture);
            }
        }
        
        public static string strUndoRedoEntryOpen {
            get {
                return ResourceManager.GetString("strUndoRedoEntryOpen", resourceCulture);
            }
        }
        
        public static string strUndoRedoNoOpenEntry {
            get {
                return ResourceManager.GetString("strUndoRedoNoOpenEntry", resourceCulture);
            }
        }
        
        public static string strUndoResized {
            get {
                return ResourceManager.GetString("strUndoResized", resourceCulture);
            }
        }
        
        public static string strUndoRotated {
            get {
                return ResourceManager.GetString("strUndoRotated", resourceCulture);
            }
        }
        
        public static string strUndoSection {
            get {
                return ResourceManager.GetString("strUndoSection", resourceCulture);
            }
        }
        
        public static string strUndoTexture {
            get {
                return ResourceManager.GetString("strUndoTexture", resourceCulture);
            }
        }
        
        public static string strUndoTransformed {
            get {
                return ResourceManager.GetString("strUndoTransformed", resourceCulture);
            }
        }
        
        public static string strUngroupObjects {
            get {
                return ResourceManager.GetString("strUngroupObjects", resourceCulture);
            }
        }
        
        public static string strVersion {
            get {
                return ResourceManager.GetString("strVersion", resourceCulture);
            }
        }
        
        public static string strView {
            get {
                return ResourceManager.GetString("strView", resourceCulture);
            }
        }

        public static string strView2DGenitive {
            get {
                return ResourceManager.GetString("strView2DGenitive", resourceCulture);
            }
        }
        
        public static string strView2DPlural {
            get {
                return ResourceManager.GetString("strView2DPlural", resourceCulture);
            }
        }
        
        public static string strView2DSingular {
            get {
                return ResourceManager.GetString("strView2DSingular", resourceCulture);
            }
        }
        
        public static string strView3DGenitive {
            get {
                return ResourceManager.GetString("strView3DGenitive", resourceCulture);
            }
        }
        
        public static string strView3DPlural {
            get {
                return ResourceManager.GetString("strView3DPlural", resourceCulture);
            }
        }
        
        public static string strView3DSingular {
            get {
                return ResourceManager.GetString("strView3DSingular", resourceCulture);
            }
        }
        
        public static string strViewerversion {
            get {
                return ResourceManager.GetString("strViewerversion", resourceCulture);
            }
        }
        
        public static string strViewExists {
            get {
                return ResourceManager.GetString("strViewExists", resourceCulture);
            }
        }
        
        public static string strViewPointDefaultName {
            get {
                return ResourceManager.GetString("strViewPointDefaultName", resourceCulture);
            }
        }
        
        public static string strViewPointTitle {
            get {
                return ResourceManager.GetString("strViewPointTitle", resourceCulture);
            }
        }
        
        public static string strViewVisibilitySettings {
            get {
                return ResourceManager.GetString("strViewVisibilitySettings", resourceCulture);
            }
        }
        
        public static string strViewVisibilitySettingsDialog {
            get {
                return ResourceManager.GetString("strViewVisibilitySettingsDialog", resourceCulture);
            }
        }
        
        public static string strVisuSettingsDialogTitle {
            get {
                return ResourceManager.GetString("strVisuSettingsDialogTitle", resourceCulture);
            }
        }
        
        public static string strVWLicenseFileFilter {
            get {
                return ResourceManager.GetString("strVWLicenseFileFilter", resourceCulture);
            }
        }
        
        public static string strWalkthrough {
            get {
                return ResourceManager.GetString("strWalkthrough", resourceCulture);
            }
        }
        
        public static string strWidth {
            get {
                return ResourceManager.GetString("strWidth", resourceCulture);
            }
        }
        
        public static string strWmf {
            get {
                return ResourceManager.GetString("strWmf", resourceCulture);
            }
        }
        
        public static string strXLSFileDescription {
            get {
                return ResourceManager.GetString("strXLSFileDescription", resourceCulture);
            }
        }
        
        public static string tipLoadImage {
            get {
                return ResourceManager.GetString("tipLoadImage", resourceCulture);
            }
        }
    }
}
