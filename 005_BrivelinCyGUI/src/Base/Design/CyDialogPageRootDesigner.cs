/*
 * Acts as the root designer for documents whose root component is a CyDialogPage. Initialize
 * subscribes to the host's LoadComplete event. When loading finishes, the handler unsubscribes
 * and, unless the root type is CySharedDialogPage or derives from it, adds a linked toolbox item
 * for the designed class to the Components category, removing an equal existing item first.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Base.Design
{
	class CyDialogPageRootDesigner : System.Windows.Forms.Design.DocumentDesigner
	{
    IDesignerHost host;

		public CyDialogPageRootDesigner():base() {	}


		void OnLoadComplete(object sender, EventArgs e)
		{
			IDesignerHost idh = (IDesignerHost)sender;
			// Unsubscribing makes the toolbox registration run once per load.
			idh.LoadComplete -= new EventHandler(OnLoadComplete);
			System.Drawing.Design.IToolboxService its = (System.Drawing.Design.IToolboxService)GetService(typeof(System.Drawing.Design.IToolboxService));
			Type t = idh.RootComponent.GetType();
			if (its != null)
			{
				if (!t.Equals(typeof(Brivelin.CyGUI.Base.CySharedDialogPage)))
        {
          if (!t.IsSubclassOf(typeof(Brivelin.CyGUI.Base.CySharedDialogPage)))
          {
					  string className = idh.RootComponentClassName;
					  System.Drawing.Design.ToolboxItem item = new System.Drawing.Design.ToolboxItem();
					  item.TypeName = className;
					  // The display name is the part after the last dot, so "A.B.Page1" gives
					  // "Page1".
					  int pos = className.LastIndexOf('.');
					  if (pos != -1)
						  item.DisplayName = className.Substring(pos + 1);
					  else
						  item.DisplayName = className;
					  item.Bitmap = GetIcon(Type.GetType(className), item.DisplayName);
					  item.Lock();		
		
					  System.Drawing.Design.ToolboxItemCollection toolboxitems = its.GetToolboxItems();
					  if (toolboxitems.Contains(item))
						  its.RemoveToolboxItem(item, "Components");
					  its.AddLinkedToolboxItem(item, "Components", idh);
				  }
        }
			}
		}	 // OnLoadComplete
		
		/// <summary>
		/// Loads the "&lt;res&gt;.bmp" resource for the type, falling back to CyDialogPage's
		/// ToolboxItem.bmp on any failure, including a null type; magenta pixels become
		/// transparent.
		/// </summary>
		System.Drawing.Bitmap GetIcon(Type type, string res)
		{
			System.Drawing.Bitmap bitmap;
			try
			{
				bitmap = new System.Drawing.Bitmap(type, res + ".bmp");
			}
			catch(Exception)
			{
				bitmap = new System.Drawing.Bitmap(typeof(CyDialogPage), "ToolboxItem.bmp");
			}
			bitmap.MakeTransparent(Color.FromArgb(255, 0, 255));
			return bitmap;
		}

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			if (component == null)
			{
				throw new BaseArgumentNullException("component");
			}
      if (!(component is CyDialogPage))
      { throw new BaseArgumentException("DesignerDocumentDesigner can only be used with a " + typeof(CyDialogPage).FullName + " Name=" + component.GetType().FullName, "component"); }
      IDesignerHost idh = (IDesignerHost)GetService(typeof(IDesignerHost));
			if (idh != null)
				idh.LoadComplete += new EventHandler(OnLoadComplete);
		}
    
    /// <summary>
    /// Fetches the designer host on first use and caches it.
    /// </summary>
    IDesignerHost Host
		{
			get
			{
				if (host == null)
				{
					host = (IDesignerHost)GetService(typeof(IDesignerHost));
				}
				return host;
			}
		}
  }
}
