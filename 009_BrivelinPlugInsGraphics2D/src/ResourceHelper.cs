// stand-in: the plug-in's resources (strings, bitmaps, GUIDs) are not in the sources.
using System;
using System.Drawing;
using System.Security.Cryptography;
using System.Text;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// stand-in: a string gives its name back, a bitmap is a blank placeholder, a GUID is made from its name (the same
	/// name always gives the same GUID).
	/// </summary>
	public sealed class ResourceHelper
	{
		public static string GetString(string name)
		{
			return name;
		}

		public static Bitmap LoadBitmap(string name)
		{
			return new Bitmap(16, 16);
		}

		public static Guid GetGuid(string guidName)
		{
			using (MD5 md5 = MD5.Create())
			{
				return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(guidName)));
			}
		}
	}
}
