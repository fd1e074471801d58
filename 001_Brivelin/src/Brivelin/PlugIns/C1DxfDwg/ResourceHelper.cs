/*
 * Gives the plugin access to its embedded resources. A static constructor creates two
 * ResourceManagers over this assembly once, one for display strings and one for GUID text. Bitmaps
 * are read from manifest resources scoped to the C1DxfDwg type, under a name prefix followed by
 * the caller's name.
 */
using System;
using System.Resources;
using System.Drawing;
using System.Reflection;
using System.Drawing.Imaging;
using C = A.KB;

namespace Brivelin.Plugins.C1DxfDwg
{
    public sealed class ResourceHelper
    {
        private static readonly ResourceManager stringManager;
        private static readonly ResourceManager guidManager;

        static ResourceHelper()
        {
            ResourceHelper.stringManager = new ResourceManager(C.L(1157), typeof(ResourceHelper).Assembly);
            ResourceHelper.guidManager = new ResourceManager(C.L(1244), typeof(ResourceHelper).Assembly);
        }

        public ResourceHelper()
        {
        }

        /// <summary>
        /// Returns the bitmap at its stored size; the caller owns and disposes it.
        /// </summary>
        public static Bitmap LoadBitmap(string name)
        {
            return new Bitmap(typeof(C1DxfDwg), C.L(1142) + name);
        }

        /// <summary>
        /// Loads the embedded bitmap and stretches it to a size-by-size square; the intermediate
        /// full-size bitmap is disposed here.
        /// </summary>
        public static Bitmap LoadBitmap(string name, int size)
        {
            using (Bitmap source = new Bitmap(typeof(C1DxfDwg), C.L(1142) + name))
            {
                return new Bitmap(source, size, size);
            }
        }

        /// <summary>
        /// Stretches to sizeX by sizeY without keeping the aspect ratio; the full-size source is
        /// disposed before returning.
        /// </summary>
        public static Bitmap LoadBitmap(string name, int sizeX, int sizeY)
        {
            using (Bitmap source = new Bitmap(typeof(C1DxfDwg), C.L(1142) + name))
            {
                return new Bitmap(source,
                    sizeX,
                    sizeY
                );
            }
        }

        /// <summary>
        /// Falls back to the key itself when the resource is missing or the lookup throws, so a
        /// non-null key always yields a non-null string.
        /// </summary>
        public static string GetString(string name)
        {
            try
            {
                string text = ResourceHelper.stringManager.GetString(name);
                if (text != null)
                {
                    return text;
                }

                string result = name;
                return result;
            }
            catch
            {
                return name;
            }
        }

        /// <summary>
        /// Has no fallback: a missing key leaves new Guid with null and it throws, and malformed
        /// text throws a format error.
        /// </summary>
        public static Guid GetGuid(string guidName)
        {
            return new Guid(ResourceHelper.guidManager.GetString(guidName));
        }
    }
}
