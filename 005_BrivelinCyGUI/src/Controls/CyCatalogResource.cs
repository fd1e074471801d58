// stand-in: the catalog's resource class; its resources are not in the sources, so each text is
// its key's name (through the part's ResourceHelper stand-in).
namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// stand-in: the catalog search texts; each gives its resource key's name.
    /// </summary>
    public sealed class CyCatalogResource
    {
        private static readonly CyCatalogResource defaultInstance = new CyCatalogResource();

        public static CyCatalogResource Default
        {
            get { return defaultInstance; }
        }

        public string SearchString_EnterKeywordMouseEnter
        {
            get { return ResourceHelper.GetString("SearchString_EnterKeywordMouseEnter"); }
        }

        public string SearchString_EnterKeywordMouseLeave
        {
            get { return ResourceHelper.GetString("SearchString_EnterKeywordMouseLeave"); }
        }
    }
}
