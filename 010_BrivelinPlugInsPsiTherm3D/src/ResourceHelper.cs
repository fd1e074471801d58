using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using System.Drawing;


namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Static access to this assembly's localized strings and embedded bitmaps.
    /// </summary>
    public sealed class ResourceHelper
    {
        private static System.Resources.ResourceManager GetSoResMan;

        static ResourceHelper()
        {
            // The resource manager is created once per process, on first use of the class.
            GetSoResMan = new System.Resources.ResourceManager("Brivelin.PlugIns.PsiTherm3D.PsiTherm3DResources", typeof(ResourceHelper).Assembly);
        }
        
        public ResourceHelper()
        {}

        // Resource keys the files name through this class (each key its own name).
        public const string STR_SUPERSLABELEMENT = "STR_SUPERSLABELEMENT";
        public const string STR_SUPERSLABELEMENT_UPPER = "STR_SUPERSLABELEMENT_UPPER";
        public const string ERR_IS_NOT_OF_TYPE = "ERR_IS_NOT_OF_TYPE";

        /// <summary>
        /// The manifest name of a symbol picture, beside the other pictures ("Bmps.").
        /// </summary>
        public static string GetSymbolName(string name)
        {
            return "Bmps." + name;
        }

        public static Bitmap LoadBitmap(string name)
        {
            // Bitmaps are looked up as manifest resources under the PsiTherm3D type's namespace
            // with a "Bmps." prefix; a picture the sources do not hold gives a blank placeholder.
            try
            {
                return new Bitmap(typeof(PsiTherm3D), "Bmps." + name);
            }
            catch
            {
                return new Bitmap(16, 16);
            }
        }

        public static Bitmap LoadBitmap(string name, int size)
        {
            // Scales the loaded image to a square of the given size. The intermediate bitmap is
            // disposed here.
            using (Bitmap source = LoadBitmap(name))
            {
                return new Bitmap(source, size, size);
            }
        }

        public static Bitmap LoadBitmap(string name, int sizeX, int sizeY)
        {
            using (Bitmap source = LoadBitmap(name))
            {
                return new Bitmap(source, sizeX, sizeY);
            }
        }

        /// <summary>
        /// A text by its hidden id: the key the table gives for it (A.CLL.L), looked up as above.
        /// </summary>
        public static string GetString(int id)
        {
            return GetString(A.CLL.L(id));
        }

        public static string GetString(string name)
        {
            try
            {
                string retVal = GetSoResMan.GetString(name);
                // A missing key, or any exception, yields the key itself, so callers always get a
                // non-null text.
                return ((retVal == null)) ? name : retVal;
            }
            catch
            {
                return name;
            }
        }
    }
}
