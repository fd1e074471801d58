namespace Brivelin.CyGUI.Properties {
    /// <summary>
    ///   Stand-in: the strongly-typed class of the project's Resources.resx, which is not in the
    ///   sources. Each string gives its own key back as text.
    /// </summary>
    internal class Resources {

        internal Resources() {
        }

        /// <summary>
        ///   Text of the "up one level" entry of a catalog list.
        /// </summary>
        internal static string GuiDialogLookupPath {
            get {
                return "GuiDialogLookupPath";
            }
        }
    }
}
