using System;
using System.Reflection;
using System.Resources;

namespace Brivelin.CyDocMan
{
    /// <summary>
    /// A resource class that exposes all localization files in the application
    /// </summary>
    public sealed class ResourceHelper
    {
        private static ResourceManager resourceManager;
        private static ResourceManager resourceManagerImg;
        private static ResourceManager resourceManagerIdString;
        /// <summary>
        /// Runs once per AppDomain. The base names must match the embedded .resources names
        /// exactly, or every lookup throws MissingManifestResourceException.
        /// </summary>
        static ResourceHelper()
        {
            resourceManager = new ResourceManager("Brivelin.CyDocMan.Resources.Strings", typeof(ResourceHelper).Assembly);
            resourceManagerImg = new ResourceManager("Brivelin.CyDocMan.Resources.Images", typeof(ResourceHelper).Assembly);
            resourceManagerIdString = new ResourceManager("Brivelin.CyDocMan.Resources.CyDocManLibGuids", typeof(ResourceHelper).Assembly);
        }

        /// <summary>
        /// Initializes a new instance of the ResourceHelper class.
        /// </summary>
        public ResourceHelper()
        {
        }

        /// <summary>
        /// Loads the bitmap.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns>A bitmap.</returns>
        public static System.Drawing.Bitmap LoadBitmap(string name)
        {
            // Copies the image into a new Bitmap the caller owns. An unknown name makes GetObject
            // return null, and this line then throws.
            return new System.Drawing.Bitmap((System.Drawing.Image)resourceManagerImg.GetObject(name));
        }

        /// <summary>
        /// Gets the string.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns>The string.</returns>
        public static string GetString(string name)
        {
            // Returns null for an unknown name, and uses the current UI culture.
            return resourceManager.GetString(name);
        }

        /// <summary>
        /// Gets the GUID.
        /// </summary>
        /// <param name="guidName">Name of the GUID.</param>
        /// <returns></returns>
        public static System.Guid GetGuid(string guidName)
        {
            // The stored text must be a valid GUID. A missing name gives ArgumentNullException and
            // bad text gives FormatException.
            return new Guid(resourceManagerIdString .GetString(guidName));
        }
    }
}
