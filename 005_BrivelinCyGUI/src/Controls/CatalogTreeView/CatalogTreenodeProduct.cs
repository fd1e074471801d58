/*
 * Tree node that its constructor tags as NodeType Product, holding the product details named by
 * IProductDetails: names, links and link texts, PDF bytes and database IDs. The product name is
 * stored in the base PreviewDescription, not in a field here. Assigning AssemblyDrawingPath also
 * classifies that path with IOManager.GetTypeOfFile and keeps the result as the read-only
 * ProductType.
 */
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public class CatalogTreeNodeProduct : CatalogTreeNode, IProductDetails
    {
        /// <summary>
        /// These fields have no initializer, so they read as null until set, unlike the ID and path
        /// fields below, which start as empty strings.
        /// </summary>
        private string _ProductLink;
        private string _ProductLinkText;
        private string _Company;
        private string _CompanyLink;
        private string _CompanyLinkText;
        private byte[] _PdfData;

        private string _AssemblyDBID = string.Empty;
        private string _AssemblyDrawingPath = string.Empty;
        private string _CatalogDBID = string.Empty;

        // File type of the assembly drawing
        //
        private Brivelin.PrilaZo.IO.CyFileType _ProductType = CyUtil.IO.CyFileType.Unknown;

        public CatalogTreeNodeProduct()
            : base()
        {
            base.NodeType = CatalogTreeNodeType.Product;
        }

        /// <summary>
        /// Reads and writes base PreviewDescription, so changing the product name also changes the
        /// text CatalogTreeNodeSorter compares, case-insensitively, when ordering nodes.
        /// </summary>
        public string Product
        {
            get
            {
                return base.PreviewDescription;
            }
            set
            {
                base.PreviewDescription = value;
            }
        }

        public string ProductLink
        {
            get
            {
                return _ProductLink;
            }
            set
            {
                _ProductLink = value;
            }
        }

        public string ProductLinkText
        {
            get
            {
                return _ProductLinkText;
            }
            set
            {
                _ProductLinkText = value;
            }
        }

        public string Company
        {
            get
            {
                return _Company;
            }
            set
            {
                _Company = value;
            }
        }

        public string CompanyLink
        {
            get
            {
                return _CompanyLink;
            }
            set
            {
                _CompanyLink = value;
            }
        }

        public string CompanyLinkText
        {
            get
            {
                return _CompanyLinkText;
            }
            set
            {
                _CompanyLinkText = value;
            }
        }

        /// <summary>
        /// The getter returns the same array reference the setter received.
        /// </summary>
        public byte[] PdfData
        {
            get
            {
                return _PdfData;
            }
            set
            {
                _PdfData = value;
            }
        }

        /// <summary>
        /// Used for non coupled products,
        /// DBID of the assembly
        /// </summary>
        public string AssemblyDBID
        {
            get
            {
                return this._AssemblyDBID;
            }
            set
            {
                this._AssemblyDBID = value;
            }
        }

        /// <summary>
        /// Drawing file path for the Product, also determines the ProductType
        /// </summary>
        public string AssemblyDrawingPath
        {
            get
            {
                return this._AssemblyDrawingPath;
            }
            // The path is stored first and then classified. This setter is the only code that
            // changes ProductType, so writing the field directly would leave the type stale; until
            // a path is set it stays Unknown.
            set
            {
                this._AssemblyDrawingPath = value;
                this._ProductType = Brivelin.PrilaZo.IO.IOManager.GetTypeOfFile(this._AssemblyDrawingPath);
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

        /// <summary>
        /// Read-only: it changes only through the AssemblyDrawingPath setter.
        /// </summary>
        public Brivelin.PrilaZo.IO.CyFileType ProductType
        {
            get
            {
                return this._ProductType;
            }
        }
    }
}
