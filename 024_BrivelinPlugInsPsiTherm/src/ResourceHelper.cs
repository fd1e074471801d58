using System.Drawing;
using System.Windows.Forms;
using System.Resources;

using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;

using Brivelin.CyMath;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;

using Brivelin.DalraVel;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

using Brivelin.CyGUI;


using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm.Elements.ColorBar;
using Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Resources;

namespace Brivelin.PlugIns.PsiTherm
{
	/// <summary>
	/// Static access to the plug-in's embedded bitmaps and localized strings; it has no instance
	/// state.
	/// </summary>
	public sealed class ResourceHelper
	{	
		private static ResourceManager resourceMan;
		
		static ResourceHelper()
		{
			// One ResourceManager is shared by every caller and is built once, when the type is
			// first touched.
			resourceMan = new ResourceManager(A.TF.L(11846), typeof(ResourceHelper).Assembly);
		}

		public ResourceHelper()
		{
		}
		
		public static Bitmap LoadBitmap(string name)
		{
			// Bitmaps come from the assembly's manifest resources relative to the PsiTherm type,
			// with the name appended to a fixed prefix, so callers pass only the trailing part of
			// the resource name. A picture the sources do not hold gives a blank placeholder.
			try
			{
				return new Bitmap(typeof(PsiTherm), A.TF.L(11831) + name);
			}
			catch
			{
				return new Bitmap(16, 16);
			}
		}
		public static Bitmap LoadBitmap(string name, int size)
		{
			// The inner bitmap is only the source for scaling to a size by size square.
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
		/// Never returns null: a missing resource or any lookup failure yields the key itself, so
		/// the UI shows the key instead of an empty label.
		/// </summary>
		public static string GetString(string name)
		{
			string resourceText = "";
			try
			{
				string text = resourceMan.GetString(name);
				if (text != null)
				{
					resourceText = text;
				}
				else
				{
					resourceText = name;
				}
			}
			catch
			{
				resourceText = name;
			}
			return resourceText; 
		}
	}
}
