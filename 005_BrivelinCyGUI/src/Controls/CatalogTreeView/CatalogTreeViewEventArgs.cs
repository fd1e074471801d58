using System;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
	/// <summary>
	/// Event data for an action taken by the user on a catalog treeview node.
	/// </summary>
	public class CatalogTreeViewEventArgs : EventArgs
	{
		private System.Windows.Forms.TreeNode treeNode;
		private System.Drawing.Point currentPoint;
		/// <summary>
		/// Default constructor.
		/// </summary>
		public CatalogTreeViewEventArgs()
		{
			// The click point starts as (0,0) until it is set.
			treeNode = null;
		}
		/// <summary>
		/// The treenode associated with the action taken by the user on the catalogtreeview.
		/// </summary>
		public System.Windows.Forms.TreeNode Node
		{
			get 
			{
				return treeNode;
			}
			set 
			{
				treeNode = value;
			}

		}
		/// <summary>
		/// On an event like mouse down, where this action took place.
		/// </summary>
		public System.Drawing.Point ClickPoint
		{
			get 
			{
				return currentPoint;
			}
			set 
			{
				currentPoint = value;
			}
		}
	}
}
