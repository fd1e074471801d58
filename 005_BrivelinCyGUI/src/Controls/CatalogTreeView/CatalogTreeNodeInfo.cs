/*
 * Tree node that its constructor tags as NodeType Presentation, holding one info file path that
 * reads as an empty string until assigned.
 */
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public class CatalogTreeNodeInfo : CatalogTreeNode
    {
        private string _InfoFile = string.Empty;

        public CatalogTreeNodeInfo()
            : base()
		{
            base.NodeType = CatalogTreeNodeType.Presentation;
        }

        public string InfoFile
        {
            get
            {
                return _InfoFile;
            }
            set
            {
                _InfoFile = value;
            }
        }
    }
}
