// stand-in: the resource class of this part; its resources are not in the sources.
using System.Drawing;

namespace Brivelin.CyAEC
{
	/// <summary>
	/// Gives the part's string and image resources. The resources are not in the sources: a string
	/// lookup returns the key's name, an image lookup a blank placeholder bitmap.
	/// </summary>
	public sealed class ResourceHelper
	{
		/// <summary>
		/// The names of the image resources.
		/// </summary>
		public enum Names
		{
			Bmp16_Room_16,
			Bmp24_Room_24,
			Bmp24_Story_24
		}

		public static string strContourLineProps { get { return GetString("strContourLineProps"); } }
		public static string strEnevCeilType { get { return GetString("strEnevCeilType"); } }
		public static string strLevel { get { return GetString("strLevel"); } }
		public static string strLogObjectLoad { get { return GetString("strLogObjectLoad"); } }
		public static string strMaterial { get { return GetString("strMaterial"); } }
		public static string strTextureTransform { get { return GetString("strTextureTransform"); } }
		public static string strThickness { get { return GetString("strThickness"); } }
		public static string strUseMaterialFillProps { get { return GetString("strUseMaterialFillProps"); } }

		public static string GetString(string name)
		{
			return name;
		}

		/// <summary>A numbered string: the id as text ("#id").</summary>
		public static string GetString(int id)
		{
			return "#" + id;
		}

		/// <summary>A string of a named table: the key's name.</summary>
		public static string GetString(string table, string name)
		{
			return name;
		}

		public static string GetResourceString(string name)
		{
			return GetString(name);
		}

		public static Bitmap LoadBitmap(string name)
		{
			return new Bitmap(16, 16);
		}
	}
}
