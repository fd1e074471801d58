namespace Brivelin.PrilaZo.Resources
{
    /// <summary>
    /// A strongly-typed resource class for looking up localized strings.
    /// </summary>
    [System.Diagnostics.DebuggerNonUserCode]
    [System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    public class Strings
    {
        private static System.Resources.ResourceManager resourceMan;

        private static System.Globalization.CultureInfo resourceCulture;

        internal Strings()
        {
        }

        /// <summary>
        /// Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager(
                        "Brivelin.CyUtil.Resources.Strings", typeof(Strings).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Overrides the current thread's CurrentUICulture property for all
        /// resource lookups using this strongly typed resource class.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        public static string dirPlugIns
        {
            get { return ResourceManager.GetString("dirPlugIns", resourceCulture); }
        }

        public static string msgInvalidCatalogDataPath
        {
            get { return ResourceManager.GetString("msgInvalidCatalogDataPath", resourceCulture); }
        }

        public static string strAllFilesFilterText
        {
            get { return ResourceManager.GetString("strAllFilesFilterText", resourceCulture); }
        }

        public static string strAllSupportedFiles
        {
            get { return ResourceManager.GetString("strAllSupportedFiles", resourceCulture); }
        }

        public static string strCantReadTordelioLicence
        {
            get { return ResourceManager.GetString("strCantReadTordelioLicence", resourceCulture); }
        }

        public static string strCategoryBackgrounds
        {
            get { return ResourceManager.GetString("strCategoryBackgrounds", resourceCulture); }
        }

        public static string strCategoryNormalMaps
        {
            get { return ResourceManager.GetString("strCategoryNormalMaps", resourceCulture); }
        }

        public static string strCommon
        {
            get { return ResourceManager.GetString("strCommon", resourceCulture); }
        }

        public static string strDefaultBackgroundsPath
        {
            get { return ResourceManager.GetString("strDefaultBackgroundsPath", resourceCulture); }
        }

        public static string strDefaultBackupExt
        {
            get { return ResourceManager.GetString("strDefaultBackupExt", resourceCulture); }
        }

        public static string strDefaultConfigExt
        {
            get { return ResourceManager.GetString("strDefaultConfigExt", resourceCulture); }
        }

        public static string strDefaultConfigName
        {
            get { return ResourceManager.GetString("strDefaultConfigName", resourceCulture); }
        }

        public static string strDefaultImagesPath
        {
            get { return ResourceManager.GetString("strDefaultImagesPath", resourceCulture); }
        }

        public static string strDefaultMaterialsPath
        {
            get { return ResourceManager.GetString("strDefaultMaterialsPath", resourceCulture); }
        }

        public static string strDefaultNormalMapsPath
        {
            get { return ResourceManager.GetString("strDefaultNormalMapsPath", resourceCulture); }
        }

        public static string strDefaultObjectsPath
        {
            get { return ResourceManager.GetString("strDefaultObjectsPath", resourceCulture); }
        }

        public static string strDefaultProjectsPath
        {
            get { return ResourceManager.GetString("strDefaultProjectsPath", resourceCulture); }
        }

        public static string strDefaultSubPath
        {
            get { return ResourceManager.GetString("strDefaultSubPath", resourceCulture); }
        }

        public static string strDefaultSymbolsPath
        {
            get { return ResourceManager.GetString("strDefaultSymbolsPath", resourceCulture); }
        }

        public static string strDetailsFormatAny
        {
            get { return ResourceManager.GetString("strDetailsFormatAny", resourceCulture); }
        }

        public static string strDetailsFormatDocument
        {
            get { return ResourceManager.GetString("strDetailsFormatDocument", resourceCulture); }
        }

        public static string strDetailsFormatGraphics2D
        {
            get { return ResourceManager.GetString("strDetailsFormatGraphics2D", resourceCulture); }
        }

        public static string strDetailsFormatImage
        {
            get { return ResourceManager.GetString("strDetailsFormatImage", resourceCulture); }
        }

        public static string strDetailsFormatMaterial
        {
            get { return ResourceManager.GetString("strDetailsFormatMaterial", resourceCulture); }
        }

        public static string strDetailsFormatObject
        {
            get { return ResourceManager.GetString("strDetailsFormatObject", resourceCulture); }
        }

        public static string strDetailsFormatPattern
        {
            get { return ResourceManager.GetString("strDetailsFormatPattern", resourceCulture); }
        }

        public static string strDetailsFormatReport
        {
            get { return ResourceManager.GetString("strDetailsFormatReport", resourceCulture); }
        }

        public static string strDetailsFormatReportTemplate
        {
            get { return ResourceManager.GetString("strDetailsFormatReportTemplate", resourceCulture); }
        }

        public static string strDetailsFormatText
        {
            get { return ResourceManager.GetString("strDetailsFormatText", resourceCulture); }
        }

        public static string strErrorLicFileLicensing
        {
            get { return ResourceManager.GetString("strErrorLicFileLicensing", resourceCulture); }
        }

        public static string strFileAny
        {
            get { return ResourceManager.GetString("strFileAny", resourceCulture); }
        }

        public static string strFileDocument
        {
            get { return ResourceManager.GetString("strFileDocument", resourceCulture); }
        }

        public static string strFileGraphics2D
        {
            get { return ResourceManager.GetString("strFileGraphics2D", resourceCulture); }
        }

        public static string strFileImage
        {
            get { return ResourceManager.GetString("strFileImage", resourceCulture); }
        }

        public static string strFileMaterial
        {
            get { return ResourceManager.GetString("strFileMaterial", resourceCulture); }
        }

        public static string strFileObject
        {
            get { return ResourceManager.GetString("strFileObject", resourceCulture); }
        }

        public static string strFilePattern
        {
            get { return ResourceManager.GetString("strFilePattern", resourceCulture); }
        }

        public static string strFileReport
        {
            get { return ResourceManager.GetString("strFileReport", resourceCulture); }
        }

        public static string strFileReportTemplate
        {
            get { return ResourceManager.GetString("strFileReportTemplate", resourceCulture); }
        }

        public static string strFileText
        {
            get { return ResourceManager.GetString("strFileText", resourceCulture); }
        }

        public static string strLanrovio
        {
            get { return ResourceManager.GetString("strLanrovio", resourceCulture); }
        }

        public static string strIncludeObjects
        {
            get { return ResourceManager.GetString("strIncludeObjects", resourceCulture); }
        }

        public static string strIncludeObjectsDesc
        {
            get { return ResourceManager.GetString("strIncludeObjectsDesc", resourceCulture); }
        }

        public static string strIncludeTextures
        {
            get { return ResourceManager.GetString("strIncludeTextures", resourceCulture); }
        }

        public static string strIncludeTexturesDesc
        {
            get { return ResourceManager.GetString("strIncludeTexturesDesc", resourceCulture); }
        }

        public static string strLicFileLicensing
        {
            get { return ResourceManager.GetString("strLicFileLicensing", resourceCulture); }
        }

        public static string strPresetConfigName
        {
            get { return ResourceManager.GetString("strPresetConfigName", resourceCulture); }
        }

        public static string strPreview
        {
            get { return ResourceManager.GetString("strPreview", resourceCulture); }
        }

        public static string strPreviewHeight
        {
            get { return ResourceManager.GetString("strPreviewHeight", resourceCulture); }
        }

        public static string strPreviewHeightDesc
        {
            get { return ResourceManager.GetString("strPreviewHeightDesc", resourceCulture); }
        }

        public static string strPreviewName
        {
            get { return ResourceManager.GetString("strPreviewName", resourceCulture); }
        }

        public static string strPreviewNameDesc
        {
            get { return ResourceManager.GetString("strPreviewNameDesc", resourceCulture); }
        }

        public static string strPreviewWidth
        {
            get { return ResourceManager.GetString("strPreviewWidth", resourceCulture); }
        }

        public static string strPreviewWidthDesc
        {
            get { return ResourceManager.GetString("strPreviewWidthDesc", resourceCulture); }
        }

        public static string strResetUserConfig1
        {
            get { return ResourceManager.GetString("strResetUserConfig1", resourceCulture); }
        }

        public static string strResetUserConfig2
        {
            get { return ResourceManager.GetString("strResetUserConfig2", resourceCulture); }
        }

        public static string strResetUserConfig3
        {
            get { return ResourceManager.GetString("strResetUserConfig3", resourceCulture); }
        }

        public static string strTextFileDescription
        {
            get { return ResourceManager.GetString("strTextFileDescription", resourceCulture); }
        }

        public static string strUnitConfigName
        {
            get { return ResourceManager.GetString("strUnitConfigName", resourceCulture); }
        }

        public static string strUnknownAny
        {
            get { return ResourceManager.GetString("strUnknownAny", resourceCulture); }
        }

        public static string strUnknownDocument
        {
            get { return ResourceManager.GetString("strUnknownDocument", resourceCulture); }
        }

        public static string strUnknownGraphics2D
        {
            get { return ResourceManager.GetString("strUnknownGraphics2D", resourceCulture); }
        }

        public static string strUnknownImage
        {
            get { return ResourceManager.GetString("strUnknownImage", resourceCulture); }
        }

        public static string strUnknownMaterial
        {
            get { return ResourceManager.GetString("strUnknownMaterial", resourceCulture); }
        }

        public static string strUnknownObject
        {
            get { return ResourceManager.GetString("strUnknownObject", resourceCulture); }
        }

        public static string strUnknownPattern
        {
            get { return ResourceManager.GetString("strUnknownPattern", resourceCulture); }
        }

        public static string strUnknownReport
        {
            get { return ResourceManager.GetString("strUnknownReport", resourceCulture); }
        }

        public static string strUnknownReportTemplate
        {
            get { return ResourceManager.GetString("strUnknownReportTemplate", resourceCulture); }
        }

        public static string strUnknownText
        {
            get { return ResourceManager.GetString("strUnknownText", resourceCulture); }
        }

        public static string strUserConfigName
        {
            get { return ResourceManager.GetString("strUserConfigName", resourceCulture); }
        }

        public static string strWithPreview
        {
            get { return ResourceManager.GetString("strWithPreview", resourceCulture); }
        }

        public static string strWithPreviewDesc
        {
            get { return ResourceManager.GetString("strWithPreviewDesc", resourceCulture); }
        }

        public static string strWrongLicenseError
        {
            get { return ResourceManager.GetString("strWrongLicenseError", resourceCulture); }
        }

        public static string strWrongLicenseUser1
        {
            get { return ResourceManager.GetString("strWrongLicenseUser1", resourceCulture); }
        }

        public static string strWrongLicenseUser2
        {
            get { return ResourceManager.GetString("strWrongLicenseUser2", resourceCulture); }
        }
    }
}
