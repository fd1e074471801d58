/*
 * Resolves drawing-related text variables. CoreTextVariable takes the document and view from
 * CoreTextVariableArgs and returns the document name, last edit date or user, view name or view
 * scale for the matching key. It defers to the base TextVariable for any other key, or when the
 * needed object is absent.
 */
using Brivelin.CyGUI.Drawing;


namespace Brivelin.CyCore.Text
{
	public class CoreTextVariable : TextVariable
	{
		#region  Constructors / Destructor

		public CoreTextVariable(string key, string name) 
			: base(key, name)
		{
		}
		#endregion

		#region  Public methods

		/// <summary>
		/// Keys are compared case-sensitively with internalKey. A view is recognized only when its
		/// view map's foil is a BView2D or BView3D. Args of another type leave everything null, so
		/// every key falls to the base.
		/// </summary>
		public override string GetValue(TextVariableArgs args)
		{
			DocumentData dd = null;

			CoreTextVariableArgs coreArgs = args as CoreTextVariableArgs;
			if (coreArgs != null)
			{
				if (coreArgs.Document != null)
					dd = coreArgs.Document.Data;
			}

			BView2D view2D = null;
			BView3D view3D = null;

			if (coreArgs != null)
			{
				if (coreArgs.View != null)
				{
					if (coreArgs.View.ViewMap != null)
					{
						if (coreArgs.View.ViewMap.ViewFoil != null)
						{
							view2D = coreArgs.View.ViewMap.ViewFoil as BView2D;
							view3D = coreArgs.View.ViewMap.ViewFoil as BView3D;
						}
					}
				}
			}

			if (string.Compare(internalKey, "#DWGNAME#", false) == 0)
			{
				if (dd != null)
					return dd.Name;
			}
			else if (string.Compare(internalKey, "#DWGLSTEDITDATE#", false) == 0)
			{
				if (dd != null)
					return dd.LastEditDate.ToString();
			}
			else if (string.Compare(internalKey, "#DWGLSTEDITBY#", false) == 0)
			{
				if (dd != null)
					return dd.LastEditUser;
			}
			else if (string.Compare(internalKey, "#DWGVIEWNAME#", false) == 0)
			{
				if (view2D != null)
					return view2D.ViewName;

				if (view3D != null)
					return view3D.ViewName;
			}
			else if (string.Compare(internalKey, "#DWGVIEWSCALE#", false) == 0)
			{
				// For a 2D view with an integer scale of 100 this yields "1 : 100"; a 3D view gets
				// an empty string.
				if (view2D != null)
					return string.Format("1 : {0:d}", view2D.Scale);

				if (view3D != null)
					return "";
			}

			return base.GetValue(args);
		}
		#endregion
	}

	public class CoreTextVariableArgs : TextVariableArgs
	{
		private Document document;
		private IView view;

		#region  Constructors / Destructor

		/// <summary>
		/// Leaves document and view null, so GetValue answers every key from the base class.
		/// </summary>
		public CoreTextVariableArgs()
		{
		}
		public CoreTextVariableArgs(Document document, IView view)
		{
			this.document = document;
			this.view = view;
		}
		#endregion

		#region  Public properties

		public Document Document
		{
			get	{ return document;	}
		}
		public IView View
		{
			get	{ return view;		}
		}
		#endregion
	}
}
