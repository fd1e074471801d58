using System.Windows.Forms;
using System.Collections;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    /// <summary>
    /// Quick class designed to compare two CatalogTreeNodes
    /// </summary>
    public class CatalogTreeNodeSorter : IComparer
    {
        public CatalogTreeNodeSorter()
        {
        }
        /// <summary>
        /// Orders nodes by PreviewDescription ignoring case; both arguments must be CatalogTreeNode
        /// or the casts throw.
        /// </summary>
        public int Compare(object x, object y)
        {
            // Cast both objects into CatalogTreeNodes
            //
            CatalogTreeNode nodeA = (CatalogTreeNode)x;
            CatalogTreeNode nodeB = (CatalogTreeNode)y;

            // Compare both nodes PreviewDescriptions and return IComparer Value
            //
            return (new CaseInsensitiveComparer()).Compare(nodeA.PreviewDescription, nodeB.PreviewDescription);
        }
    }

}
