using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Brivelin.CyCatalog.Resources;

namespace Brivelin.CyCatalog
{
	/// <summary>
	/// Static lookups for localized strings, bitmaps and GUIDs. All three managers read embedded
	/// resources from this assembly.
	/// </summary>
	public sealed class ResourceHelper
	{
		static ResourceManager resourceManager;
		static ResourceManager resourceBitmapManager;
		static ResourceManager resourceGuidManager;

		/// <summary>
		/// Each manager is built once per AppDomain, before the first call to any static member.
		/// </summary>
		static ResourceHelper()
		{
			resourceManager = new ResourceManager("Brivelin.CyCatalog.Resources.Strings", typeof(ResourceHelper).Assembly);
			resourceBitmapManager = new ResourceManager("Brivelin.CyCatalog.Resources.Bitmaps", typeof(ResourceHelper).Assembly);
			resourceGuidManager = new ResourceManager("Brivelin.CyCatalog.Resources.Guids", typeof(ResourceHelper).Assembly);
		}

		public ResourceHelper() { }

		/// <summary>
		/// Returns the bitmap resource specified by name.
		/// </summary>
		/// <param name="name">Resource name</param>
		/// <returns>Bitmap</returns>
		public static Bitmap LoadBitmap(string name)
		{
			// Wraps the resource image in a new Bitmap, so the caller owns and may dispose the
			// result. A missing name makes GetObject return null, and the Bitmap constructor then
			// throws.
			// The bitmap resources are not in the sources: without them a blank placeholder comes back.
			try { return new Bitmap((Image)resourceBitmapManager.GetObject(name)); }
			catch (MissingManifestResourceException) { return new Bitmap(16, 16); }
		}

		/// <summary>
		/// Returns the string resource specified by name.
		/// </summary>
		/// <param name="name">Resource name</param>
		/// <returns>String</returns>
		public static string GetString(string name)
		{
			// Returns null when no resource has this name for the current UI culture or its
			// fallbacks.
			// The string resources are not in the sources: without them the name comes back.
			try { return resourceManager.GetString(name); }
			catch (MissingManifestResourceException) { return name; }
		}

		/// <summary>
		/// Returns the Guid resource specified by name.
		/// </summary>
		/// <param name="guidName">Resource name</param>
		/// <returns>System.Guid</returns>
		public static Guid GetGuid(string guidName)
		{
			// The resource must hold a string in a format the Guid constructor accepts. A missing
			// name yields null, and the constructor then throws.
			return new Guid(resourceGuidManager.GetString(guidName));
		}
	}
}
