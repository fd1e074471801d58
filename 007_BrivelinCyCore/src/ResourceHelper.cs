using System;
using System.Drawing;
using System.Resources;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary>
	/// This class provides values from the main Resource file.
	/// </summary>
	public sealed class ResourceHelper
	{
		#region Fields (3) 

		private static ResourceManager strings;

		private static ResourceManager images;

		private static ResourceManager guids;

		#endregion Fields 

        #region Constructors (1) 


		/// <summary>
		/// All three managers read from this assembly's resources. A name that is not found makes
		/// the lookup return null.
		/// </summary>
		static ResourceHelper()
		{
			strings = new ResourceManager(L1cr.L(20630), typeof(ResourceHelper).Assembly);
			images = new ResourceManager(L1cr.L(20701), typeof(ResourceHelper).Assembly);
			guids = new ResourceManager(L1cr.L(20766), typeof(ResourceHelper).Assembly);
		}

		#endregion Constructors 

        #region Methods (3) 

		public static Bitmap LoadBitmap(string name)
		{
			// Copies the resource image into a new Bitmap, so callers own and may dispose it. A
			// missing name makes this throw.
			// The image resources are not in the sources: a missing one is a blank placeholder.
			try { return new Bitmap((Image)images.GetObject(name)); }
			catch (MissingManifestResourceException) { return new Bitmap(16, 16); }
		}

		public static string GetString(string name)
		{
			// The string resources are not in the sources: without them the name comes back.
			try { return strings.GetString(name); }
			catch (MissingManifestResourceException) { return name; }
		}
		
		/// <summary>
		/// Reads the string whose name the id table gives for id.
		/// </summary>
		public static string GetString(int id)
		{
			return GetString(L1cr.L(id));
		}

		/// <summary>
		/// Loads the image whose name the id table gives for id.
		/// </summary>
		public static Bitmap LoadBitmap(int id)
		{
			return LoadBitmap(L1cr.L(id));
		}

		public static Guid GetGuid(string guidName)
		{
			// Throws if the entry is missing or is not in a valid Guid format.
			// The guid resources are not in the sources: without them the guid is made from the
			// name (the same name always gives the same guid).
			try { return new Guid(guids.GetString(guidName)); }
			catch (MissingManifestResourceException)
			{
				using (System.Security.Cryptography.MD5 md5 = System.Security.Cryptography.MD5.Create())
					return new Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(guidName)));
			}
		}

        #endregion Methods 

    }
}
