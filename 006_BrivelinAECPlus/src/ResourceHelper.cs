using System;
using System.Reflection;
using System.Resources;
using System.Drawing;

namespace Brivelin.AECPlus
{
	/// <summary>
	/// Summary description for ResourceHelper.
	/// </summary>
	public sealed class ResourceHelper
	{
		static ResourceManager m_resourceManager = new ResourceManager(A.SL.L(83), typeof(ResourceHelper).Assembly); //$NON-NLS-1
		static ResourceManager m_resourceGuidManager = new ResourceManager(A.SL.L(152), typeof(ResourceHelper).Assembly); //$NON-NLS-1

		public ResourceHelper()
		{
		}

		/// <summary>
		/// Loads a bitmap.
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public static Bitmap LoadBitmap(string name)
		{
			// The embedded resource name is a fixed prefix followed by name, resolved against the
			// assembly and namespace of AECEvents.
			return Load(name); //$NON-NLS-1
		}

		/// <summary>
		/// Loads a bitmap and resize it.
		/// </summary>
		public static Bitmap LoadBitmap(string name, int size) 
		{
			// The source bitmap is scaled to a square of size by size pixels, so the aspect ratio
			// is lost.
			using (Bitmap source = Load(name))
			{
				return new Bitmap (source, size, size); //$NON-NLS-1
			}
		}


		/// <summary>
		/// Loads a bitmap and resize it with X and Y.
		/// </summary>
		public static Bitmap LoadBitmap(string name, int x, int y) 
		{
			using (Bitmap source = Load(name))
			{
				return new Bitmap(source, x, y); //$NON-NLS-1
			}
		}


		// The bitmap resources are not in the sources: without them a blank placeholder comes back.
		private static Bitmap Load(string name)
		{
			try { return new Bitmap(typeof(Brivelin.AECPlus.AECEvents), A.SL.L(68) + name); } //$NON-NLS-1
			catch (ArgumentException) { return new Bitmap(16, 16); }
		}

		/// <summary>
		/// Gets a string loaded by ResourceManager
		/// </summary>
		public static String GetString(string name)
		{
			// Any failure of the lookup makes the method return the key itself, so callers always
			// get text. A key that is simply missing yields null rather than the key.
			try 
			{
				return m_resourceManager.GetString(name);
			}
			catch 
			{
				return name;
			}
		}


		/// <summary>
		/// Gets a string by its hidden-string id (the key is the part's table entry).
		/// </summary>
		public static String GetString(int id)
		{
			return GetString(A.SL.L(id));
		}

		/// <summary>
		/// Loads a bitmap by its hidden-string id and resizes it.
		/// </summary>
		public static Bitmap LoadBitmap(int id, int size)
		{
			return LoadBitmap(A.SL.L(id), size);
		}

		/// <summary>
		/// Gets a guid loaded by ResourceManager
		/// </summary>
		public static Guid GetGuid(string guidName)
		{
			// The Guid constructor throws if the resource is missing or is not a valid GUID
			// string.
			return new Guid(m_resourceGuidManager.GetString(guidName));
		}
	}
}
