/*
 * Holds process-wide settings as static state: lazily built user, preset and unit configurations,
 * plus the catalog, database and per-file-type search paths read from the executable's
 * appSettings. ReadExeConfigFile resolves the catalog root through a chain of fallback folders and
 * throws when none exists. It then registers read-only catalog sub-paths with IOManager's
 * registries and categories, and calls ReadUserPaths to set and create per-user folders under the
 * root chosen by GetLocalStoragePath. Only PreReadExeConfigFile reads the storage sub-type, which
 * the catalog and storage paths use, so it must run before ReadExeConfigFile for a configured
 * sub-type to take effect. The category-name helpers build path-like keys into a CyConfig
 * hierarchy from object types.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Configuration;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;

namespace Brivelin.PrilaZo
{
    /// <summary>
    /// Has only static members; the private constructor keeps it from being instantiated.
    /// </summary>
    public sealed class GlobalConfig
    {
        public const string CyViewerInteropMessage = "BriveLinCyViewerInterop";

        private GlobalConfig()
        {
        }

        #region Internal variables
        /// <summary>
        /// Built on the first read of UserConfig.
        /// </summary>
        private static CyConfig _userConfig = null;
        /// <summary>
        /// Stays LocalUserAppData until PreReadExeConfigFile or ReadExeConfigFile overrides it from
        /// appSettings; GetLocalStoragePath(bool) uses it.
        /// </summary>
        private static CyConfigStorageType _storageType = CyConfigStorageType.LocalUserAppData;
        /// <summary>
        /// Adds a folder level under CommonApplicationData\FLUX3D for AllUsersAppData storage and
        /// for catalog candidates. An empty value adds no level, since Path.Combine with an empty
        /// second part returns the first part unchanged.
        /// </summary>
        private static string _storageSubType = "";
        private static LoggingLevelType _loggingLevel = LoggingLevelType.Release;
        /// <summary>
        /// Stays null while the preset file is absent, so every PresetConfig read checks the disk
        /// again.
        /// </summary>
        private static CyConfig _presetConfig = null;
        /// <summary>
        /// Fixed at type initialization to a Data folder under the startup folder.
        /// </summary>
        private static readonly string _appDataPath = Path.Combine(Application.StartupPath, "Data");
        /// <summary>
        /// Filled by ReadExeConfigFile; its first entry is also added to the Object file type's
        /// default paths.
        /// </summary>
        private static readonly PathList _aecPaths = new PathList();
        /// <summary>
        /// Indexed by each UnitType value cast to int; filled by InitializeUnits.
        /// </summary>
        private static Unit[] _units = null;

        /// <summary>
        /// This and _databasePath stay null until ReadExeConfigFile runs.
        /// </summary>
        private static string _catalogPath;
        private static string _databasePath;
        #endregion

        public static CyConfig UserConfig
        {
            get
            {
                // Lazily created on first access; the null check is repeated inside the lock, so
                // only one config is built.
                if (_userConfig == null)
                {
                    // PresetConfig locks on the same object.
                    lock (typeof(CyConfig))
                    {
                        if (_userConfig == null)
                            _userConfig = new CyConfig(
                                ResourceHelper.GetString("defaultConfigFileName"), true 
                                );
                    }
                }
                return _userConfig;

            }

        }

        /// <summary>
        /// Reading this forces UserConfig to be created if it doesn't exist yet.
        /// </summary>
        public static CyConfigCategoryCollection Categories
        {
            get { return GlobalConfig.UserConfig.Categories; }
        }

        public static CyConfigStorageType StorageType
        {
            get { return _storageType; }
        }

        public static LoggingLevelType LoggingLevel
        {
            get { return _loggingLevel; }
        }

        /// <summary>
        /// Loads the culture-specific preset file, marked read-only, on the first read where the
        /// file exists; returns null while it doesn't.
        /// </summary>
        public static CyConfig PresetConfig
        {
            get
            {
                if (_presetConfig == null)
                {
                    // Example: with culture en-US, the file is StartupPath\en-US\ followed by the
                    // cyDefaultPresets resource value and CyConfig.DefaultConfigExtension.
                    string path = Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString("cyDefaultPresets") +
                        CyConfig.DefaultConfigExtension);
                    if (File.Exists(path))
                    {
                        lock (typeof(CyConfig))
                        {
                            _presetConfig = new CyConfig(path);
                            _presetConfig.ReadOnly = true;
                        }
                    }

                }

                return _presetConfig;
            }
        }

        public static string AppDataPath
        {
            get
            {
                return _appDataPath;
            }
        }

        /// <summary>
        /// Combines the startup folder with the current culture's Name, e.g. de-DE. HelpFilePath,
        /// PresetConfig and InitializeUnits look here first.
        /// </summary>
        public static string AppCulturePath
        {
            get
            {
                return Path.Combine(Application.StartupPath, Application.CurrentCulture.Name);
            }
        }

        /// <summary>
        /// The folder name comes from the dalraVelPath resource.
        /// </summary>
        public static string AppPlugInPath
        {
            get
            {
                return Path.Combine(Application.StartupPath, ResourceHelper.GetString("dalraVelPath"));
            }
        }

        public static string AppPlugInCulturePath
        {
            get
            {
                return Path.Combine(GlobalConfig.AppPlugInPath, Application.CurrentCulture.Name);
            }
        }

        /// <summary>
        /// Always the system temp folder plus the config sub-path, whatever storage type is
        /// configured.
        /// </summary>
        public static string TempDataPath
        {
            get
            {
                return GetLocalStoragePath(CyConfigStorageType.TempPath, true);
            }
        }

        /// <summary>
        /// Null until ReadExeConfigFile runs. After that it is an existing folder, because
        /// ReadExeConfigFile throws otherwise.
        /// </summary>
        public static string CatalogPath
        {
            get
            {
                return _catalogPath;

            }
        }

        public static string DatabasePath
        {
            get
            {
                return _databasePath;
            }
        }

        /// <summary>
        /// Looks for the start page in the culture folder first, then in the startup folder. The
        /// second path is returned even if it doesn't exist either. Example: with no
        /// WikiDefaultStartPage setting and culture en-US, the result is
        /// StartupPath\en-US\_help_page.html if present, else StartupPath\_help_page.html.
        /// </summary>
        public static string HelpFilePath
        {
            get
            {
                string fileName = ConfigurationManager.AppSettings["WikiDefaultStartPage"];
                if (String.IsNullOrEmpty(fileName))
                {
                    fileName = "_help_page.html";
                }
                string helpFilePath = Path.Combine(GlobalConfig.AppCulturePath, fileName);

                if (!File.Exists(helpFilePath))
                {
                    helpFilePath = Path.Combine(Application.StartupPath, fileName);
                }


                return helpFilePath;
            }
        }

        public static PathList AECPaths
        {
            get
            {
                return _aecPaths;
            }
        }

        /// <summary>
        /// Built by InitializeUnits on the first read.
        /// </summary>
        public static Unit[] Units
        {
            get
            {
                if (_units == null)
                {
                    InitializeUnits();
                }
                return _units;
            }
        }

        /// <summary>
        /// Reads just the storage type and sub-type. A missing sub-type key clears the sub-type to
        /// empty, while a missing type key leaves the type unchanged. int.Parse throws
        /// FormatException on non-numeric text, and the cast to the enum does not check the range.
        /// </summary>
        public static void PreReadExeConfigFile()
        {
            string value = ConfigurationManager.AppSettings["CyConfigStorageType"];
            if (!String.IsNullOrEmpty(value))
            {
                _storageType = (CyConfigStorageType)int.Parse(value);
            }

            value = ConfigurationManager.AppSettings["CyConfigStorageSubType"];
            if (!String.IsNullOrEmpty(value))
            {
                _storageSubType = value;
            }
            else
                _storageSubType = "";
        }

        /// <summary>
        /// Must run before CatalogPath, DatabasePath, AECPaths or the IOManager default paths are
        /// used. Throws BaseUserException when no catalog folder can be found. Uses whatever
        /// storage sub-type PreReadExeConfigFile left.
        /// </summary>
        public static void ReadExeConfigFile()
        {
            string value = ConfigurationManager.AppSettings["CyConfigStorageType"];
            if (!String.IsNullOrEmpty(value))
            {
                _storageType = (CyConfigStorageType)int.Parse(value);
            }

            // LoggingLevel is parsed and cast the same way as the storage type, so non-numeric
            // text throws here too.
            value = ConfigurationManager.AppSettings["LoggingLevel"];
            if (!String.IsNullOrEmpty(value))
            {
                _loggingLevel = (LoggingLevelType)int.Parse(value);
            }

            //CatalogPath
            //=============================

            _catalogPath = ConfigurationManager.AppSettings["UserStartupPath"];
            // Without UserStartupPath, the first existing candidate wins. The order is
            // CommonApplicationData\FLUX3D\<sub-type>\Catalog, then Catalog beside the part of the
            // startup path before Eclips, then the FLUX3D path with CyConfig.DefaultSubPath
            // inserted, then LocalApplicationData\Catalog, then CommonApplicationData\Catalog.
            if (String.IsNullOrEmpty(_catalogPath))
            {
                string appPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                _catalogPath = Path.Combine(appPath, "FLUX3D");
                _catalogPath = Path.Combine(_catalogPath, _storageSubType);
                _catalogPath = Path.Combine(_catalogPath, "Catalog");
                if (!Directory.Exists(_catalogPath))
                {
                    appPath = Application.StartupPath;
                    // Example: for startup path C:\Apps\Eclips\bin, the prefix is C:\Apps\ and the
                    // candidate is C:\Apps\Catalog. index > 0 skips a path that lacks Eclips or
                    // starts with it.
                    int index = appPath.LastIndexOf("Eclips");
                    if (index > 0)
                    {
                        appPath = appPath.Substring(0, index);
                        _catalogPath = appPath + @"Catalog";
                    }
                }

                if (!Directory.Exists(_catalogPath))
                {
                    appPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    _catalogPath = Path.Combine(appPath, "FLUX3D");
                    _catalogPath = Path.Combine(_catalogPath, _storageSubType);
                    _catalogPath = Path.Combine(_catalogPath, CyConfig.DefaultSubPath);
                    _catalogPath = Path.Combine(_catalogPath, "Catalog");
                }

                if (!Directory.Exists(_catalogPath))
                {
                    appPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                    _catalogPath = appPath + @"\Catalog";
                }

                // Last candidate; if it is missing too, the check below throws.
                if (!Directory.Exists(_catalogPath))
                {
                    appPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    _catalogPath = appPath + @"\Catalog";
                }

            }
            
            else //UserStartupPath is set
            {
                // A relative UserStartupPath that does not exist as given is resolved against
                // CommonApplicationData; an absolute one makes Path.Combine return it unchanged.
                // One that exists as given is made absolute against the current folder, like the other
                // branches' roots, so GetRelativePath matches the dialogs' absolute paths.
                if (!Directory.Exists(_catalogPath))
                {
                    _catalogPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _catalogPath);
                }
                _catalogPath = Path.GetFullPath(_catalogPath);
            }

            // Also reached when a configured UserStartupPath still doesn't exist after being
            // resolved.
            if (String.IsNullOrEmpty(_catalogPath) || !Directory.Exists(_catalogPath))
            {
                throw new BaseUserException("No valid resource path found in app.exe.config (key=UserStartupPath).", ResourceHelper.GetString("noCatalogPathError"));
            }

            // Only the name is combined here; the database file itself is not checked for
            // existence.
            _databasePath = Path.Combine(CatalogPath, GetExeConfigValue("DefaultDatabaseFilename", "Datastore.sqlite"));

            //Setup Catalog PathList
            //=============================

            int index_aecpathlist;

            // Each call passes the catalog root, a sub-folder setting or its default, and ReadOnly
            // to the default paths of one file type in IORegistry or one category in IOCategories.
            index_aecpathlist = _aecPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultCatAECPathList", "aec"), PathFlags.ReadOnly);
            IOManager.IORegistry[CyFileType.Object].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultCatObjectPathList", "Objects"), PathFlags.ReadOnly);

            IORegister currRegister = IOManager.IORegistry[CyFileType.Image];
            int index_image = currRegister.DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultCatImagePathList", "Image;Materials\\Texture;Materials\\Flags"), PathFlags.ReadOnly);

            currRegister = IOManager.IORegistry[CyFileType.Material];
            int index_material = currRegister.DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultCatMaterialPathList", "Materials"), PathFlags.ReadOnly);
            IOManager.IORegistry[CyFileType.Document].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultDocumentPathList", "doc"), PathFlags.ReadOnly);
            int index_drw = IOManager.IORegistry[CyFileType.Graphics2D].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultDrawingPathList", @"drw\DefaultHeader;drw\R00Drawings"), PathFlags.ReadOnly);

            int index_pattern = IOManager.IORegistry[CyFileType.Pattern].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultPatternPathList", "Patterns"), PathFlags.ReadOnly);
            IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultReportTemplatePathList", @"drw\ReportTemplates"), PathFlags.ReadOnly);

            int index_background = IOManager.IOCategories[FileTypeCategoryType.Backgrounds].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultImageBackgroundPathList", @"Materials\Backgrounds"), PathFlags.ReadOnly);

            int index_normalmaps = IOManager.IOCategories[FileTypeCategoryType.NormalMaps].DefaultPaths.AddSplittedPath(CatalogPath, GetExeConfigValue("DefaultImageNormalMapsPathList", @"Materials\NormalMaps"), PathFlags.ReadOnly);

            // The first AEC path also becomes an object search location; this is skipped when no
            // AEC path was added.
            if (_aecPaths.Count > 0)
            {
                int index = IOManager.IORegistry[CyFileType.Object].DefaultPaths.Add(_aecPaths[0]);
            }
            // The database file is added as a read-only location for objects, images and
            // materials, after their catalog folders.
            IOManager.IORegistry[CyFileType.Object].DefaultPaths.AddPath(DatabasePath, PathFlags.ReadOnly);
            IOManager.IORegistry[CyFileType.Image].DefaultPaths.AddPath(DatabasePath, PathFlags.ReadOnly);
            IOManager.IORegistry[CyFileType.Material].DefaultPaths.AddPath(DatabasePath, PathFlags.ReadOnly);

            // User paths are set after the catalog paths and depend on the storage type and
            // sub-type already read.
            ReadUserPaths();

            // Convert.ToBoolean accepts True or False in any letter case and throws
            // FormatException on other text.
            bToolbarsEnable = Convert.ToBoolean(GetExeConfigValue("ToolbarsEnable", "False"));

        }

        /// <summary>
        /// Safely read attribute from the app.settings/app.config section of the config files. If not found, return the default value.  
        /// </summary>
        /// <param name="key">Key attribute value.</param>
        /// <param name="defaultValue">Default attribute value in the case the key is not found or empty.</param>
        /// <returns>The string representation of the config value, otherwise the default value.</returns>
        public static string GetExeConfigValue(string key, string defaultValue)
        {
            string val = ConfigurationManager.AppSettings[key];
            if (String.IsNullOrEmpty(val))
            {
                val = defaultValue;
            }
            return val;
        }

        /// <summary>
        /// Returns false for a null category or for one whose ItemName starts with the data
        /// object's short or full type name, and true otherwise. The match is by prefix: for an
        /// object of type Wall, both ItemName Wall and WallStyle give false. dataObject must not be
        /// null, since GetType is called on it.
        /// </summary>
        public static bool IsEmbeddedCategory(CyConfigCategory configCategory, object dataObject)
        {
            if (configCategory == null)
            {
                return false;
            }

            Type dataObjectType = dataObject.GetType();

            if (configCategory.ItemName.StartsWith(dataObjectType.Name) || configCategory.ItemName.StartsWith(dataObjectType.FullName))
            {
                return false;
            }
            else
                return true;
        }


        /// <summary>
        /// Passes -1, which selects the name without a prefix.
        /// </summary>
        public static CyConfigCategory CreateSubCategory(CyConfigCategory configCategory, object dataObject)
        {
            return CreateSubCategory(configCategory, dataObject, -1);
        }

        /// <summary>
        /// Returns null for a null data object. Otherwise it takes the child category named after
        /// the object's short type name, prefixed by the index and
        /// CyConfig.DefaultPrefixIndexSeparator when prefixIndex is zero or more. Example:
        /// prefixIndex 2 and type Door give "2", the separator, then "Door".
        /// </summary>
        public static CyConfigCategory CreateSubCategory(CyConfigCategory configCategory, object dataObject, int prefixIndex)
        {
            if (dataObject == null)
            {
                return null;
            }
            else
                if (prefixIndex >= 0)
                {
                    return configCategory.Categories[prefixIndex.ToString() + CyConfig.DefaultPrefixIndexSeparator + dataObject.GetType().Name, true];
                }
                else
                {
                    return configCategory.Categories[dataObject.GetType().Name, true];
                }
        }


        /// <summary>
        /// Passes a null objectType. The DefaultData and PlugIn cases ignore it, and
        /// DefaultDialogData takes its Default Dialog Data form. The default case would throw
        /// NullReferenceException on objectType.FullName.
        /// </summary>
        public static string GetCategoryName(CyConfigCategoryType type, object dataObject)
        {
            return GetCategoryName(type, null, 0, dataObject.GetType()); //objectSubType = 0, because not valid for this case
        }

        public static string GetCategoryName(CyConfigCategoryType type, Type objectType, int objectSubType, object dataObject)
        {

            return GetCategoryName(type, objectType, objectSubType, dataObject.GetType());

        }

        /// <summary>
        /// Builds a category path whose parts are joined by CyConfig.DefaultPathSeparator. Example:
        /// DefaultDialogData with a null objectType and data type B.Opts gives the separator,
        /// Default Dialog Data, the separator, then B.Opts. DefaultData and PlugIn use the short
        /// data type name, and any unlisted type returns objectType.FullName.
        /// </summary>
        public static string GetCategoryName(CyConfigCategoryType type, Type objectType, int objectSubType, Type dataObjectType)
        {

            switch (type)
            {

                default:

                    return objectType.FullName;

                case CyConfigCategoryType.DefaultDialogData:

                    if (objectType == null)
                    {
                        return string.Format("{0}Default Dialog Data{0}{1}", CyConfig.DefaultPathSeparator, dataObjectType.FullName);
                    }

                    return string.Format("{0}Dialog Data{0}{1}{2}{3}{0}{4}",
                        CyConfig.DefaultPathSeparator,
                        objectType.FullName,
                        CyConfig.DefaultTypeSubTypeSeparator, objectSubType, CyConfig.DefaultPathSeparator,
                        dataObjectType.FullName);

                case CyConfigCategoryType.DefaultData:

                    return string.Format("{0}Default Data{0}{1}",
                        CyConfig.DefaultPathSeparator,
                        dataObjectType.Name);


                case CyConfigCategoryType.PlugIn:

                    return string.Format("{0}PlugIn Data{0}{1}",
                    CyConfig.DefaultPathSeparator,
                        dataObjectType.Name);
            }

        }


        /// <summary>
        /// Uses the storage type from the settings read so far.
        /// </summary>
        public static string GetLocalStoragePath(bool useConfigSubPath)
        {
            return GetLocalStoragePath(_storageType, useConfigSubPath);
        }

        /// <summary>
        /// Example: AllUsersAppData, sub-type Site, useConfigSubPath true and no
        /// CyConfigStorageSubPath setting give CommonApplicationData\FLUX3D\Site followed by
        /// CyConfig.DefaultSubPath.
        /// </summary>
        public static string GetLocalStoragePath(CyConfigStorageType localStorageType, bool useConfigSubPath)
        {
            string localStoragePath = string.Empty;
            switch (localStorageType)
            {
                case CyConfigStorageType.LocalUserAppData:
                    localStoragePath = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData);
                    break;
                case CyConfigStorageType.AllUsersAppData:
                    localStoragePath = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
                    localStoragePath = Path.Combine(localStoragePath, "FLUX3D");
                    localStoragePath = Path.Combine(localStoragePath, _storageSubType);
                    break;
                case CyConfigStorageType.TempPath:
                    localStoragePath = System.IO.Path.GetTempPath();
                    break;
                case CyConfigStorageType.AppPath:
                    localStoragePath = Application.StartupPath;
                    break;
            }

            // A storage type with no case leaves the path empty, so it falls back to the temp
            // folder.
            if (localStoragePath.Length == 0)
            {
                localStoragePath = System.IO.Path.GetTempPath();
            }



            // The sub-path is added for every storage type, including the temp fallback.
            if (useConfigSubPath)
            {
                string subPath = ConfigurationManager.AppSettings["CyConfigStorageSubPath"];
                if (subPath == null || subPath.Length == 0)
                {
                    subPath = CyConfig.DefaultSubPath;
                }

                localStoragePath = Path.Combine(localStoragePath, subPath);
            }

            return localStoragePath;
        }

        /// <summary>
        /// Sizes the array by the number of UnitType values. Each value cast to int must lie below
        /// that count, or the indexing throws.
        /// </summary>
        public static void InitializeUnits()
        {
            Array types = Enum.GetValues(typeof(UnitType));
            _units = new Unit[types.Length];

            CyConfig unitsConfig = null;
            try
            {
                // Prefers the units file in the culture folder; otherwise CyConfig gets the
                // resource name with AppPath storage.
                string path = Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString("DefaultUnitsConfigFileName") + CyConfig.DefaultConfigExtension);
                if (File.Exists(path))
                {
                    unitsConfig = new CyConfig(path);
                }
                else unitsConfig = new CyConfig(ResourceHelper.GetString("DefaultUnitsConfigFileName"), false, CyConfigStorageType.AppPath);
            }
            catch (Exception ex)
            {
                // A failed load is logged and leaves unitsConfig null, so every unit falls back to
                // the built-in descriptions below.
                Logging.Log(null, "Initialize units in caad exe", ex.ToString(), LoggingType.ExceptionCaught);
            }

            // With a loaded config, every unit reads its descriptions from it.
            if (unitsConfig != null)
            {
                foreach (UnitType t in types)
                {

                    _units[(int)t] = new Unit(t);
                    _units[(int)t].ReadDescriptions(unitsConfig);
                }
            }

            // The second pass fills gaps: it creates units missing after a failed load and gives
            // each unit that still has no descriptions exactly one default.
            foreach (UnitType t in types)
            {
                if (_units[(int)t] == null)
                {
                    _units[(int)t] = new Unit(t);
                }

                if (_units[(int)t].Descriptions.Count == 0)
                {
                    // Default types by type
                    UnitDescription description;
                    switch (t)
                    {
                        // Any UnitType without its own case gets the cm description.
                        default:
                            description = new UnitDescription(0, "cm", "0.05", 1.0, 0);
                            break;
                        case UnitType.Angle:
                            description = new UnitDescription(0, "deg", "0.5", 1.0, 4);
                            break;
                        case UnitType.Common:
                            description = new UnitDescription(0, "1/1", "0.05", 1.0, 0);
                            break;
                        case UnitType.Length:
                            description = new UnitDescription(0, "mm", "5", 1.0, 3);
                            break;
                        case UnitType.Percentage:
                            description = new UnitDescription(0, "1/1", "0.05", 1.0, 3);
                            break;
                        case UnitType.Density:
                            description = new UnitDescription(0, "kg/m^3", "kg/m^3", 1.0, 3);
                            break;
                        case UnitType.WeightDensity:
                            description = new UnitDescription(0, "kg/m^2", "kg/m^2", 1.0, 2);
                            break;
                        case UnitType.ThermalConductivity:
                            description = new UnitDescription(0, "W/m/K", "W/m/K", 1.0, 3);
                            break;
                        case UnitType.ThermalCapacity:
                            description = new UnitDescription(0, "J/kg/K", "J/kg/K", 1.0, 2);
                            break;
                        case UnitType.Stress:
                            description = new UnitDescription(0, "N/m^2", "N/m^2", 1.0, 2);
                            break;
                        case UnitType.Ratio:
                            description = new UnitDescription(0, "1/1", "0.05", 1.0, 3);
                            break;
                        case UnitType.Area:
                            description = new UnitDescription(0, "m^2", "m^2", 1.0, 2);
                            break;
                        case UnitType.Volume:
                            description = new UnitDescription(0, "m^3", "10m^3", 1.0, 2);
                            break;
                        case UnitType.CustomHatchDistance:
                            description = new UnitDescription(0, "in", "in", 1.0, 2);
                            break;
                    }

                    _units[(int)t].Descriptions.Add(description);
                }
            }
        }

        /// <summary>
        /// DontSaveUserConfig is set once the file is deleted so the in-memory settings are not
        /// written back. All exceptions, including a failed delete, are ignored.
        /// </summary>
        public static void ResetUserConfig()
        {
            try
            {
                // Nothing happens when the user config file doesn't exist or the user answers No.
                if (File.Exists(UserConfig.Path))
                {
                    if (MessageBox.Show(ResourceHelper.GetString("resetUserConfigQuestion"), ResourceHelper.GetString("cyUtil"),
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        File.Delete(UserConfig.Path);
                        UserConfig.DontSaveUserConfig = true;
                        MessageBox.Show(ResourceHelper.GetString("explainConfigFileCouldntLoad"), ResourceHelper.GetString("cyUtil"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch
            {
            }
        }

        #region Internals

        /// <summary>
        /// Read paths on dependency to the selected environment type (configured in UserStarupPath via app.exe.config.
        /// </summary>
        private static void ReadUserPaths()
        {

            // Every user folder set below lies under the storage root plus the config sub-path.
            string localStoragePath = GetLocalStoragePath(true); // use subpath

            // Each user folder name comes from its appSettings key, or from a resource string when
            // the key is missing or empty.
            string subPath = ConfigurationManager.AppSettings["UserDocumentPath"];
            if (string.IsNullOrEmpty(subPath))
            {
                subPath = ResourceHelper.GetString("configDocumentPath");
            }
            IOManager.IORegistry[CyFileType.Document].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);


            subPath = ConfigurationManager.AppSettings["UserObjectPath"];
            if (string.IsNullOrEmpty(subPath))
            {
                subPath = ResourceHelper.GetString("configObjectPath");
            }
            IOManager.IORegistry[CyFileType.Object].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);

            subPath = ConfigurationManager.AppSettings["UserImagePath"];
            if (String.IsNullOrEmpty(subPath))


            {


                subPath = ResourceHelper.GetString("configImagePath");


            }


            IOManager.IORegistry[CyFileType.Image].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);


            subPath = ConfigurationManager.AppSettings["UserMaterialPath"];
            if (String.IsNullOrEmpty(subPath))


            {


                subPath = ResourceHelper.GetString("configMaterialPath");


            }


            IOManager.IORegistry[CyFileType.Material].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);


            subPath = ConfigurationManager.AppSettings["UserGraphics2DPath"];
            if (String.IsNullOrEmpty(subPath))
            {
                subPath = ResourceHelper.GetString("configGraphics2DPath");
            }
            IOManager.IORegistry[CyFileType.Graphics2D].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);

            //Create the user paths of all registered file types.
            foreach (CyFileType type in Enum.GetValues(typeof(CyFileType)))
            {
                IORegister register = IOManager.IORegistry[type];

                if (register != null && register.DefaultPaths != null)
                {
                    subPath = register.DefaultPaths.UserPath;
                    if (!String.IsNullOrEmpty(subPath))
                    {
                        if (!Directory.Exists(subPath))
                        {
                            DirectoryInfo info = Directory.CreateDirectory(subPath);
                        }
                    }
                }
            }

            subPath = ConfigurationManager.AppSettings["UserBackgroundPath"];
            if (String.IsNullOrEmpty(subPath))
            {
                subPath = ResourceHelper.GetString("configBackgroundPath");
            }
            IOManager.IOCategories[FileTypeCategoryType.Backgrounds].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);

            // save normal maps
            subPath = ConfigurationManager.AppSettings["configNormalMapsPath"];
            if (String.IsNullOrEmpty(subPath))
            {
                subPath = ResourceHelper.GetString("configNormalMapsPath");
            }

            IOManager.IOCategories[FileTypeCategoryType.NormalMaps].DefaultPaths.UserPath = Path.Combine(localStoragePath, subPath);

            // save material library entries
            UserMaterialPath = ConfigurationManager.AppSettings["CyUserMaterialPath"];

            // Runs the same creation pass for the file type categories.
            foreach (IFileTypeCategory category in IOManager.IOCategories)
            {
                if (category != null)
                {
                    if (category.DefaultPaths != null)
                    {
                        subPath = category.DefaultPaths.UserPath;
                        if (!String.IsNullOrEmpty(subPath))
                        {
                            if (!Directory.Exists(subPath))
                            {
                                DirectoryInfo info = Directory.CreateDirectory(subPath);
                            }
                        }
                    }
                }
            }

        }
        #endregion

        /// <summary>
        /// Set from the ToolbarsEnable setting by ReadExeConfigFile; false until then.
        /// </summary>
        public static bool bToolbarsEnable = false;

        public static string UserMaterialPath = string.Empty;

        public static char RelativePathAsteriskChar = '*';
    }
}
