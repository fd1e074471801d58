namespace Brivelin.CyGUI.Base {
    /// <summary>
    /// Names of the configuration category and options under which the form properties
    /// (position, size, window state) are kept.
    /// </summary>
    internal sealed class CyConfigConstants {
        private CyConfigConstants() {
        }

        public const string FrameworkConfigPath = "Framework";
        public const string NormalLeft = "NormalLeft";
        public const string NormalTop = "NormalTop";
        public const string NormalWidth = "NormalWidth";
        public const string NormalHeight = "NormalHeight";
        public const string IconizedLeft = "IconizedLeft";
        public const string IconizedTop = "IconizedTop";
        public const string WindowState = "WindowState";
    }
}
