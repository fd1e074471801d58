// stand-in: the hidden-string table of the text controls; decodes nothing.
namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// Localized texts of the text controls. Each lookup gives its key as text.
    /// </summary>
    internal sealed class TextCGUI
    {
        /// <summary>
        /// Private and empty, so no instance can be made; every member is static.
        /// </summary>
        private TextCGUI()
        {
        }

        /// <summary>
        /// Each getter returns a constant literal equal to its property name, with no resource or
        /// culture lookup, so the text stays the same in every language.
        /// </summary>
        internal static string LOCALIZED_TINY
        {
            get { return "LOCALIZED_TINY"; }
        }

        internal static string LOCALIZED_SMALL
        {
            get { return "LOCALIZED_SMALL"; }
        }

        internal static string LOCALIZED_NORMAL
        {
            get { return "LOCALIZED_NORMAL"; }
        }

        internal static string LOCALIZED_LARGE
        {
            get { return "LOCALIZED_LARGE"; }
        }

        internal static string LOCALIZED_VERY_LARGE
        {
            get { return "LOCALIZED_VERY_LARGE"; }
        }

        internal static string LOCALIZED_HUGE
        {
            get { return "LOCALIZED_HUGE"; }
        }

        internal static string LOCALIZED_VERY_HUGE
        {
            get { return "LOCALIZED_VERY_HUGE"; }
        }

        internal static string LOCALIZED_GIGANTIC
        {
            get { return "LOCALIZED_GIGANTIC"; }
        }

        /// <summary>
        /// Every property here follows the same pattern, so adding a key means adding a getter that
        /// returns that key's own name.
        /// </summary>
        internal static string LOCALIZED_COLOSSAL
        {
            get { return "LOCALIZED_COLOSSAL"; }
        }

        internal static string LOCALIZED_USER_FORMAT
        {
            get { return "LOCALIZED_USER_FORMAT"; }
        }

        /// <summary>
        /// Read like the others: the returned text is only the key name, with nothing to fill in.
        /// </summary>
        internal static string LOCALIZED_CONVERSION_OF
        {
            get { return "LOCALIZED_CONVERSION_OF"; }
        }
    }
}
