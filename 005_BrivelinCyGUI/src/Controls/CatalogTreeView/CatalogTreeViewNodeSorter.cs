using System.Collections;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
	/// <summary>
	/// Compares tree nodes by their text.
	/// </summary>
	public class CatalogTreeViewNodeSorter : System.Collections.IComparer
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public CatalogTreeViewNodeSorter()
		{}

		/// <summary>
		/// x and y must be TreeNode, or the cast throws; the comparison is culture-sensitive and
		/// case-sensitive.
		/// </summary>
		public int Compare(object x, object y)
		{
			TreeNode treeview1 = (TreeNode)x;
			TreeNode treeview2 = (TreeNode)y;
			// A null or empty Text sorts before any other text.
			return string.Compare(treeview1.Text,treeview2.Text);
		}
	}
}
