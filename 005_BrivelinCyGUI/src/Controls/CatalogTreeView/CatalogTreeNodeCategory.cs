/*
 * Tree node for a catalog category: the constructor tags it with NodeType Category, and it holds
 * the category's and catalog's DBID strings plus a category type.
 */
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public class CatalogTreeNodeCategory : CatalogTreeNode
    {
        /// <summary>
        /// Both IDs start as empty strings, so reading them before assignment gives empty text
        /// rather than null; the setters store any value, null included.
        /// </summary>
        private string _CategoryDBID = string.Empty;
        private string _CatalogDBID = string.Empty;
        /// <summary>
        /// The category type is CatalogIncluded until set.
        /// </summary>
        private CatalogTreeNodeCategoryType _CategoryType = CatalogTreeNodeCategoryType.CatalogIncluded;

        public CatalogTreeNodeCategory()
            : base()
        {
            base.NodeType = CatalogTreeNodeType.Category;
        }

        public string CategoryDBID
        {
            get
            {
                return this._CategoryDBID;
            }
            set
            {
                this._CategoryDBID = value;
            }
        }

        public CatalogTreeNodeCategoryType CategoryType
        {
            get
            {
                return _CategoryType;
            }
            set
            {
                _CategoryType = value;
            }
        }

        public string CatalogDBID
        {
            get
            {
                return this._CatalogDBID;
            }
            set
            {
                this._CatalogDBID = value;
            }
        }
    }
}
