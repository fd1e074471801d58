using System.Resources;
using System.Drawing;

namespace Brivelin.CyGUI {
    /// <summary>
    /// Static access to three embedded resource sets in this assembly: strings, bitmaps and GUID
    /// texts.
    /// </summary>
    public sealed class ResourceHelper {
	    static ResourceManager resourceManager;
	    static ResourceManager bitmapResMan;
	    static ResourceManager guidResMan;
	    static ResourceHelper () {
            resourceManager = new ResourceManager (StringProtection.StringTable.Get(6371), typeof (ResourceHelper).Assembly);
            bitmapResMan = new ResourceManager (StringProtection.StringTable.Get(6436), typeof (ResourceHelper).Assembly);
            guidResMan = new ResourceManager (StringProtection.StringTable.Get(6499), typeof (ResourceHelper).Assembly);
        }

        public ResourceHelper () {
        }

        public static Bitmap LoadBitmap (string name) {
            // Returns a new Bitmap copy, which the caller owns and must dispose.
            // The bitmap resources are not in the sources: without them a blank placeholder comes back.
            try { return new Bitmap ((Image)bitmapResMan.GetObject (name)); }
            catch (MissingManifestResourceException) { return new Bitmap (16, 16); }
        }

        public static string GetString (string name) {
            // The string resources are not in the sources: without them the name comes back.
            try { return resourceManager.GetString (name); }
            catch (MissingManifestResourceException) { return name; }
        }

        public static string GetString (int id) {
            // Stand-in for the numbered string table, which is hidden: the id comes back as text.
            return "#" + id.ToString ();
        }

        public static System.Guid GetGuid (string guidName) {
            // The stored string must be in a format Guid accepts, or the constructor throws.
            return new System.Guid (guidResMan.GetString (guidName));
        }
    }
}
