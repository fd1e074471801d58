namespace Brivelin.CyAEC
{
    /// <summary>
    /// Names AECManager reads: resource keys (Resource) and application settings keys with their
    /// default values (Configuration). The class is in no file of the sources; each member holds its
    /// own name, as the part's other name tables do, so a config file can set the paths by these keys.
    /// </summary>
    internal static class AecConstants
    {
        // the terrain's control point and surface materials (loaded by name)
        internal const string MatControlPointSurface = "MatControlPointSurface";
        internal const string MatSurface = "MatSurface";

        // the AEC tables' settings category, its net layout area section and the DIN 277 split height option
        internal static class AecTables
        {
            internal const string Settings = "Settings";
            internal const string NetLayoutArea = "NetLayoutArea";
            internal const string SplitHeight = "SplitHeight";
        }

        internal static class Resource
        {
            internal const string AEC_TABLES_CONFIG_FILE_NAME = "AEC_TABLES_CONFIG_FILE_NAME";
            internal const string CUSTOM_BAR_ARRANGEMENT_FILE_DETAILS_FORMAT = "CUSTOM_BAR_ARRANGEMENT_FILE_DETAILS_FORMAT";
            internal const string CUSTOM_BAR_ARRANGEMENT_IOREGISTRY_NAME = "CUSTOM_BAR_ARRANGEMENT_IOREGISTRY_NAME";
            internal const string CUSTOM_BAR_ARRANGEMENT_UNKNOWN_FORMAT = "CUSTOM_BAR_ARRANGEMENT_UNKNOWN_FORMAT";
            internal const string CUSTOM_OPENING_CONSTRUCTION_FILE_DETAILS_FORMAT = "CUSTOM_OPENING_CONSTRUCTION_FILE_DETAILS_FORMAT";
            internal const string CUSTOM_OPENING_CONSTRUCTION_IOREGISTRY_NAME = "CUSTOM_OPENING_CONSTRUCTION_IOREGISTRY_NAME";
            internal const string CUSTOM_OPENING_CONSTRUCTION_UNKNOWN_FORMAT = "CUSTOM_OPENING_CONSTRUCTION_UNKNOWN_FORMAT";
            internal const string INSET_DEFINITION_FILE_DETAILS_FORMAT = "INSET_DEFINITION_FILE_DETAILS_FORMAT";
            internal const string INSET_DEFINITION_IOREGISTRY_NAME = "INSET_DEFINITION_IOREGISTRY_NAME";
            internal const string INSET_DEFINITION_UNKNOWN_FORMAT = "INSET_DEFINITION_UNKNOWN_FORMAT";
        }

        internal static class Configuration
        {
            internal const string CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_NAME = "CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_NAME";
            internal const string CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE = "CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE";
            internal const string CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_NAME = "CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_NAME";
            internal const string CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE = "CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE";
            internal const string CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_NAME = "CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_NAME";
            internal const string CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_VALUE_DEFAULT = "CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_VALUE_DEFAULT";
            internal const string CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_NAME = "CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_NAME";
            internal const string CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_VALUE_DEFAULT = "CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_VALUE_DEFAULT";
            internal const string DOOR_DEFAULT_PATH_CONFIG_NAME = "DOOR_DEFAULT_PATH_CONFIG_NAME";
            internal const string DOOR_DEFAULT_PATH_CONFIG_VALUE_VARIABLE = "DOOR_DEFAULT_PATH_CONFIG_VALUE_VARIABLE";
            internal const string ROOF_WINDOW_DEFAULT_PATH_CONFIG_NAME = "ROOF_WINDOW_DEFAULT_PATH_CONFIG_NAME";
            internal const string ROOF_WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT = "ROOF_WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT";
            internal const string WINDOW_DEFAULT_PATH_CONFIG_NAME = "WINDOW_DEFAULT_PATH_CONFIG_NAME";
            internal const string WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT = "WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT";
        }
    }
}
