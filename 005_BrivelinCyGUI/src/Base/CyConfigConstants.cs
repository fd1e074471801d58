// stand-in: the hidden-string table of the configuration names; decodes nothing.
namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Names of the configuration categories and options. Each lookup gives its key as text.
    /// </summary>
    internal sealed class CyConfigConstants
    {
        private CyConfigConstants()
        {
        }

        internal static string FrameworkConfigPath
        {
            get { return "FrameworkConfigPath"; }
        }

        internal static string NormalLeft
        {
            get { return "NormalLeft"; }
        }

        internal static string NormalTop
        {
            get { return "NormalTop"; }
        }

        internal static string NormalWidth
        {
            get { return "NormalWidth"; }
        }

        internal static string NormalHeight
        {
            get { return "NormalHeight"; }
        }

        internal static string IconizedLeft
        {
            get { return "IconizedLeft"; }
        }

        internal static string IconizedTop
        {
            get { return "IconizedTop"; }
        }

        internal static string WindowState
        {
            get { return "WindowState"; }
        }
    }
}
