namespace Brivelin.PlugIns.C1DxfDwg.Resources
{
	[System.Diagnostics.DebuggerNonUserCode()]
	[System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
	public class Strings
	{
		private static System.Resources.ResourceManager resourceMan;
		private static System.Globalization.CultureInfo resourceCulture;

		internal Strings()
		{
		}

		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
		public static System.Resources.ResourceManager ResourceManager
		{
			get
			{
				if (resourceMan == null)
				{
					resourceMan = new System.Resources.ResourceManager("Brivelin.PlugIns.C1DxfDwg.Resources.Strings", typeof(Strings).Assembly);
				}
				return resourceMan;
			}
		}

		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
		public static System.Globalization.CultureInfo Culture
		{
			get { return resourceCulture; }
			set { resourceCulture = value; }
		}

		public static string mnuAdjustScaling
		{
			get { return ResourceManager.GetString("mnuAdjustScaling", resourceCulture); }
		}

		public static string strAttention
		{
			get { return ResourceManager.GetString("strAttention", resourceCulture); }
		}

		public static string strColor
		{
			get { return ResourceManager.GetString("strColor", resourceCulture); }
		}

		public static string strDescription
		{
			get { return ResourceManager.GetString("strDescription", resourceCulture); }
		}

		public static string strDrawingPlural
		{
			get { return ResourceManager.GetString("strDrawingPlural", resourceCulture); }
		}

		public static string strDrawingProps
		{
			get { return ResourceManager.GetString("strDrawingProps", resourceCulture); }
		}

		public static string strDXFSymbol
		{
			get { return ResourceManager.GetString("strDXFSymbol", resourceCulture); }
		}

		public static string strDXFSymbols
		{
			get { return ResourceManager.GetString("strDXFSymbols", resourceCulture); }
		}

		public static string strFileLoad
		{
			get { return ResourceManager.GetString("strFileLoad", resourceCulture); }
		}

		public static string strFreeze
		{
			get { return ResourceManager.GetString("strFreeze", resourceCulture); }
		}

		public static string strHelpDXDDWG
		{
			get { return ResourceManager.GetString("strHelpDXDDWG", resourceCulture); }
		}

		public static string strHelpFile
		{
			get { return ResourceManager.GetString("strHelpFile", resourceCulture); }
		}

		public static string strIsNotInStandard
		{
			get { return ResourceManager.GetString("strIsNotInStandard", resourceCulture); }
		}

		public static string strLayer
		{
			get { return ResourceManager.GetString("strLayer", resourceCulture); }
		}

		public static string strMB
		{
			get { return ResourceManager.GetString("strMB", resourceCulture); }
		}

		public static string strMenuDxfImport
		{
			get { return ResourceManager.GetString("strMenuDxfImport", resourceCulture); }
		}

		public static string strMessageEntyties1
		{
			get { return ResourceManager.GetString("strMessageEntyties1", resourceCulture); }
		}

		public static string strMessageEntyties2
		{
			get { return ResourceManager.GetString("strMessageEntyties2", resourceCulture); }
		}

		public static string strMessageFileSize1
		{
			get { return ResourceManager.GetString("strMessageFileSize1", resourceCulture); }
		}

		public static string strMessageFileSize2
		{
			get { return ResourceManager.GetString("strMessageFileSize2", resourceCulture); }
		}

		public static string strName
		{
			get { return ResourceManager.GetString("strName", resourceCulture); }
		}

		public static string strView
		{
			get { return ResourceManager.GetString("strView", resourceCulture); }
		}

		public static string strVisible
		{
			get { return ResourceManager.GetString("strVisible", resourceCulture); }
		}
	}
}
