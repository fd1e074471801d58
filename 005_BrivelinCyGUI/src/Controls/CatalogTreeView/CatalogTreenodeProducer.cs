/*
 * Keeps a producer's contact details, three images and an HTML info path on a catalogue tree node,
 * so tree code can read them back from that node. Each property is a plain get and set over one
 * field, with no checks or side effects, so callers may fill them in any order after construction.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    /// <summary>
    /// Holds producer contact details, images and an HTML info path; fields other than the path
    /// start as null.
    /// </summary>
    public class CatalogTreeNodeProducer : CatalogTreeNode
    {
        private string _Country;
        private string _Name;
        private string _Address1;
        private string _Address2;
        private string _PostalCode;
        private string _Town;
        private string _Url;
        private string _Phone;
        private string _Fax;
        /// <summary>
        /// The setters keep the Image reference they are given; nothing here copies the image.
        /// </summary>
        private Image _imgSmallIcon;
        private  Image _imgLargeIcon;
        /// <summary>
        /// This field has no property of its own name and is reached only through Logo.
        /// </summary>
        private  Image _imgPicture;
        private string _MailAddress;
        
        /// <summary>
        /// Starting empty means string methods can be called on the path before it is set, which
        /// the null fields above would not allow.
        /// </summary>
        private string _PathToHTMLInfo = string.Empty;

        public CatalogTreeNodeProducer()
            : base()
        {
            // Producer nodes are marked Information, not Producer; code that switches on NodeType
            // relies on this pairing.
            base.NodeType = CatalogTreeNodeType.Information;
        }

        /// <summary>
        /// Name is kept in its own field and never touches PreviewDescription, so setting it
        /// changes neither that text nor the order CatalogTreeNodeSorter gives.
        /// </summary>
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                this._Name = value;
            }
        }

        public string Address1
        {
            get
            {
                return this._Address1;
            }
            set
            {
                this._Address1 = value;
            }
        }

        public string Address2
        {
            get
            {
                return this._Address2;
            }
            set
            {
                this._Address2 = value;
            }
        }

        public string PostalCode
        {
            get
            {
                return this._PostalCode;
            }
            set
            {
                this._PostalCode = value;
            }
        }

        public string Town
        {
            get
            {
                return this._Town;
            }
            set
            {
                this._Town = value;
            }
        }

        public string Url
        {
            get
            {
                return this._Url;
            }
            set
            {
                this._Url = value;
            }
        }

        public string Phone
        {
            get
            {
                return this._Phone;
            }
            set
            {
                this._Phone = value;
            }
        }

        public string Fax
        {
            get
            {
                return this._Fax;
            }
            set
            {
                this._Fax = value;
            }
        }

        /// <summary>
        /// LargeIcon and SmallIcon are separate fields; setting one leaves the other as it was.
        /// </summary>
        public Image LargeIcon
        {
            get
            {
                return this._imgLargeIcon;
            }
            set
            {
                this._imgLargeIcon = value;
            }
        }

        /// <summary>
        /// Backed by the picture field, so Logo and the picture are the same image.
        /// </summary>
        public Image Logo
        {
            get
            {
                return this._imgPicture;
            }
            set
            {
                this._imgPicture = value;
            }
        }

        public Image SmallIcon
        {
            get
            {
                return this._imgSmallIcon;
            }
            set
            {
                this._imgSmallIcon = value;
            }
        }

        /// <summary>
        /// Null is accepted here and replaces the empty default, so a later read can return null.
        /// </summary>
        public string PathToHTMLInfo
        {
            get
            {              
                return this._PathToHTMLInfo;             
            }
            set
            { 
                this._PathToHTMLInfo = value;
            }
        }

        public string MailAddress
        {
            get
            {
                return this._MailAddress;
            }
            set
            {
                this._MailAddress = value;
            }
        }

        /// <summary>
        /// Stored exactly as given, with no trimming or checks, like the other contact strings.
        /// </summary>
        public string Country
        {
            get
            {
                return this._Country;
            }
            set
            {
                this._Country = value;
            }
        }
	}
}
