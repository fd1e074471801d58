using System;
using System.Drawing;
using System.Reflection;
using System.Resources;

namespace Brivelin.PlugIns.Diagnostics
{
	/// <summary>
	/// Enables loading and retrieval of resources in the current assembly that are used in common
	/// functions.
	/// </summary>
	public sealed class ResourceHelper
	{
		private	static ResourceManager	Resources;
		private	static ResourceManager	Bitmaps;
		private	static ResourceManager	Guids;

		/// <summary>
		/// All three managers read resource files embedded in this assembly; a missing name makes
		/// the Get methods return null or throw when the result is used.
		/// </summary>
		static ResourceHelper()
		{
			Resources = new ResourceManager("Brivelin.PlugIns.Diagnostics.Diagnostics.Resources", typeof(ResourceHelper).Assembly);
			Bitmaps = new ResourceManager("Brivelin.PlugIns.Diagnostics.Diagnostics.Bitmaps", typeof(ResourceHelper).Assembly);
			Guids = new ResourceManager("Brivelin.PlugIns.Diagnostics.Diagnostics.Guids", typeof(ResourceHelper).Assembly);
		}

		/// <summary>
		/// Never constructed.
		/// </summary>
		public ResourceHelper()
		{}

		public	static Bitmap LoadBitmap(string name)
		{
			// The stored image is copied into a new Bitmap, so callers may dispose the result
			// without affecting the cached resource.
			// The image resources are not in the sources: a missing one is a blank placeholder.
			try { return new Bitmap((Image) Bitmaps.GetObject(name)); }
			catch (MissingManifestResourceException) { return new Bitmap(16, 16); }
		}
		
		public	static string GetString(string name)
		{
			// The string resources are not in the sources: without them the name comes back.
			try { return Resources.GetString(name); }
			catch (MissingManifestResourceException) { return name; }
		}
		
		public	static Guid GetGuid(string guidName)
		{
			// The resource string must be in a form Guid accepts, otherwise the constructor
			// throws.
			// The GUID resources are not in the sources: without them the GUID is made from the name.
			try { return new Guid(Guids.GetString(guidName)); }
			catch (MissingManifestResourceException) { return NameGuid(guidName); }
		}

		private static Guid NameGuid(string name)
		{
			using (System.Security.Cryptography.MD5 md5 = System.Security.Cryptography.MD5.Create())
			{
				return new Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(name)));
			}
		}
	}
}
