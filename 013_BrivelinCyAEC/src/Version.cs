// stand-in: the part's version constants of another version; each member holds its own name.
namespace Brivelin.CyAEC
{
    /// <summary>
    /// stand-in: the part's version constants; the class is in no file, so each member holds its
    /// own name (the layout files' extension, shared by LayoutLoader and LayoutWriter).
    /// </summary>
    internal static class Version
    {
        public const string FILE_EXTENSION = "FILE_EXTENSION";
    }
}
