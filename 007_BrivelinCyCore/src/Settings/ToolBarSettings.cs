/*
 * Holds the default visibility of menu and toolbar entries as public static eToolBarSetting
 * fields. The fields are grouped in nested classes whose nesting follows the menu path, such as
 * MainMenu.OutputMenu.ReportsMenu. Every nested class except MainMenu has a field named setting
 * next to the fields for single entries, so a group and each of its entries have separate values.
 * The fields are neither readonly nor guarded, so code that assigns one changes it for the whole
 * process and for every later reader. Apart from DisableTooltipText, which is loaded when the type
 * is first used, every value is a fixed initializer that nothing in this type changes.
 */
using Brivelin.PrilaZo.Serialization;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Contains the visibility options of the menus and toolbars
    /// </summary>
    public sealed class ToolBarSettings
    {
        /// <summary>
        /// Resolved by Util.GetLoading during static initialization and then kept. Because it is a
        /// plain static field, an assignment elsewhere replaces it for all readers.
        /// </summary>
        public static string DisableTooltipText = (Util.GetLoading("14a4500e"));

        #region MainMenu Settings

        /// <summary>
        /// Has no setting field of its own; values exist only on its nested submenu classes.
        /// </summary>
        public sealed class MainMenu
        {
            public sealed class FileMenu
            {
                public static eToolBarSetting setting = eToolBarSetting.visible;

                public static eToolBarSetting saveAs = eToolBarSetting.visible;
            }

            public class SettingsMenu
            {
                public static eToolBarSetting setting = eToolBarSetting.visible;

                public static eToolBarSetting visuSettings = eToolBarSetting.visible;

                /// <summary>
                /// The only entry in this submenu whose default is invisible.
                /// </summary>
                public static eToolBarSetting customHatchEdit = eToolBarSetting.invisible;
            }

            public class OutputMenu
            {
                public static eToolBarSetting setting = eToolBarSetting.visible;
                public static eToolBarSetting _3DOutput = eToolBarSetting.visible;
                public static eToolBarSetting _2DFormats = eToolBarSetting.visible;
                public static eToolBarSetting batchOutput = eToolBarSetting.visible;
                public static eToolBarSetting cNC = eToolBarSetting.visible;

                //reports
                public class ReportsMenu
                {
                    /// <summary>
                    /// Nested inside OutputMenu, so its full path is
                    /// ToolBarSettings.MainMenu.OutputMenu.ReportsMenu.
                    /// </summary>
                    public static eToolBarSetting setting = eToolBarSetting.visible;

                    public static eToolBarSetting lists = eToolBarSetting.visible;
                    public static eToolBarSetting roombook = eToolBarSetting.visible;
                }
            }
        }

        #endregion MainMenu Settings

        #region StandardBar Settings

        public sealed class StandardBar
        {
            /// <summary>
            /// The bar's own value defaults to invisible, although save, saveAll and print default
            /// to visible. The two levels are separate fields, and nothing here links them.
            /// </summary>
            public static eToolBarSetting setting = eToolBarSetting.invisible;

            public static eToolBarSetting save = eToolBarSetting.visible;

            public static eToolBarSetting saveAll = eToolBarSetting.visible;

            public static eToolBarSetting print = eToolBarSetting.visible;

            public static eToolBarSetting grid = eToolBarSetting.invisible;

            public static eToolBarSetting snap = eToolBarSetting.invisible;

            public static eToolBarSetting showLineWidth = eToolBarSetting.invisible;

            public static eToolBarSetting showGuides = eToolBarSetting.invisible;

            public static eToolBarSetting showRoofDetails = eToolBarSetting.invisible;

        }

        #endregion StandardBar Settings

        #region 3DView Toolbar Settings

        public sealed class View3DBar
        {
            public static eToolBarSetting setting = eToolBarSetting.visible;
            public static eToolBarSetting internalLights = eToolBarSetting.visible;
            public static eToolBarSetting viewOrtho = eToolBarSetting.visible;
            public static eToolBarSetting replaceMaterial = eToolBarSetting.visible;
            public static eToolBarSetting replaceTexture = eToolBarSetting.visible;
            public static eToolBarSetting editMaterial = eToolBarSetting.visible;
            /// <summary>
            /// The only direct entry of this bar whose default is invisible.
            /// </summary>
            public static eToolBarSetting raytrace = eToolBarSetting.invisible;
            public static eToolBarSetting walkthroughMode = eToolBarSetting.visible;

            #region DefaultViewpoint
            /// <summary>
            /// The viewpoint combo and its add button are plain fields of View3DBar; the region
            /// only groups them and adds no nesting level.
            /// </summary>
            public static eToolBarSetting viewPointCombo = eToolBarSetting.visible;

            public static eToolBarSetting addViewpointButton = eToolBarSetting.visible;
            #endregion DefaultViewpoint

            /// <summary>
            /// A sub-group of the 3D bar with its own setting field; it and every display mode
            /// entry default to visible.
            /// </summary>
            public class DisplayModeTool
            {
                public static eToolBarSetting setting = eToolBarSetting.visible;
                public static eToolBarSetting dispGTex = eToolBarSetting.visible;
                public static eToolBarSetting dispWire = eToolBarSetting.visible;
                public static eToolBarSetting dispHiddenLine = eToolBarSetting.visible;
                public static eToolBarSetting dispInklined = eToolBarSetting.visible;
                public static eToolBarSetting dispFullFeatured = eToolBarSetting.visible;
            }

            /// <summary>
            /// Like DisplayModeTool, a sub-group of the 3D bar whose own setting and every
            /// background entry default to visible.
            /// </summary>
            public class BackgroundModeTool
            {
                public static eToolBarSetting setting = eToolBarSetting.visible;

                public static eToolBarSetting backColor = eToolBarSetting.visible;

                public static eToolBarSetting backGradient = eToolBarSetting.visible;

                public static eToolBarSetting backPic = eToolBarSetting.visible;

                public static eToolBarSetting backPicTile = eToolBarSetting.visible;

                public static eToolBarSetting backPicCenter = eToolBarSetting.visible;

                public static eToolBarSetting backPicEnvironment = eToolBarSetting.visible;
            }

        }

        #endregion 3DView Toolbar Settings

        #region WindowsTool Toolbar Settings

        public sealed class WindowsBar
        {
            /// <summary>
            /// The bar and its window-management entries up to mdiLayoutVerticalTile default to
            /// invisible; from savePicture on, the entries default to visible.
            /// </summary>
            public static eToolBarSetting setting = eToolBarSetting.invisible;

            public static eToolBarSetting new2DView = eToolBarSetting.invisible;

            public static eToolBarSetting new3DView = eToolBarSetting.invisible;

            public static eToolBarSetting newSectionView = eToolBarSetting.invisible;

            public static eToolBarSetting fullscreenWalkthrough = eToolBarSetting.invisible;

            public static eToolBarSetting tabbedMDI = eToolBarSetting.invisible;

            public static eToolBarSetting mdiLayoutCascade = eToolBarSetting.invisible;

            public static eToolBarSetting mdiLayoutHorizontalTile = eToolBarSetting.invisible;

            public static eToolBarSetting mdiLayoutVerticalTile = eToolBarSetting.invisible;

            public static eToolBarSetting savePicture = eToolBarSetting.visible;

            public static eToolBarSetting setPointOfView = eToolBarSetting.visible;

            public static eToolBarSetting graphicsView = eToolBarSetting.visible;

            public static eToolBarSetting perspectiveView = eToolBarSetting.visible;
        }

        #endregion WindowsTool Toolbar Settings

        #region ModificationTool Toolbar Settings

        public sealed class ModificationBar
        {
            /// <summary>
            /// The bar defaults to invisible, while its entries, except closeViewsWizard, default
            /// to visible.
            /// </summary>
            public static eToolBarSetting setting = eToolBarSetting.invisible;

            public static eToolBarSetting modificationCategories = eToolBarSetting.visible;

            public static eToolBarSetting selectWizard = eToolBarSetting.visible;

            public static eToolBarSetting deleteWizard = eToolBarSetting.visible;

            public static eToolBarSetting closeViewsWizard = eToolBarSetting.invisible;
        }

        #endregion ModificationTool Toolbar Settings
    }
}
