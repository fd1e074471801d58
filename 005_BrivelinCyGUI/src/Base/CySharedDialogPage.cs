using Brivelin.CyGUI;
using Brivelin.PrilaZo;

using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Brivelin.CyGUI.Base
{
	[ToolboxItem(false)]
	[Designer(typeof(ControlDesigner))]
	[DesignTimeVisible(false)]
	public class CySharedDialogPage : CyDialogPage
	{
		public CySharedDialogPage()
		{
		}

		/// <summary>
		/// Assigns the given PageNode to this page instance.
		/// </summary>
		/// <param name="pageNode"></param>
		public virtual void OnPageInstanceChanged(CyPageNode pageNode)
		{
			// Overrides must call base, or dialogPageNode keeps pointing at the previous node.
			AssignedPageNode = pageNode;
		}
	}
}
