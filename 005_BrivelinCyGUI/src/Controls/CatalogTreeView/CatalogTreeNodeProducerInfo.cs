using System;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    /// <summary>
    /// This class is a subclass of the CatalogTreeNode class and is only used technically to mimick the more visible Producer information
    /// Whereas CatalogTreeNodeProduct would represent the Product Information for a part, these Product Information nodes will contain information
    /// about the products as a whole
    /// </summary>
    public class CatalogTreeNodeProducerInfo : CatalogTreeNode
    {
        private string _PathToHTMLInfo = string.Empty;

        public CatalogTreeNodeProducerInfo()
            : base()
        {
            base.NodeType = CatalogTreeNodeType.Producer;
        }

        /// <summary>
        /// Path to html info file for this node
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

        #region Overrides
        /// <summary>
        /// Checks for equality between a CatalogTreeNodeProducerInfo
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            if (!base.Equals(obj))
                return false;

            // Cast Object to CatalogTreeNodeProducerInfo
            //
            CatalogTreeNodeProducerInfo test = obj as CatalogTreeNodeProducerInfo;

            // Check whether or not this is the same object we're testing against
            //
            if (test == (CatalogTreeNodeProducerInfo)null)
                return false;

            if (this._PathToHTMLInfo != test._PathToHTMLInfo)
                return false;

            return true;
        }

        /// <summary>
        /// Returns a Hashcode for the CatalogTreeNodeProducerInfo, which basically is a combo of all properties - calls base class
        /// implementation
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Complex, but it gets the job done
            return base.GetHashCode() ^ this._PathToHTMLInfo.GetHashCode();
        }

        #region ==, != Operators Overloaded
        /// <summary>
        /// The = Operator
        /// </summary>
        /// <param name="left"></param>
        /// <param name="right"></param>
        /// <returns></returns>
        public static bool operator ==(CatalogTreeNodeProducerInfo left, CatalogTreeNodeProducerInfo right)
        {
            // Check for same pointers
            //
            if ((object)left == (object)right)
                return true;

            // Compare if Nulls
            //
            if ((object)left == null || (object)right == null)
                return false;

            // Fall back on comparing objects using .Equals()
            //
            return left.Equals(right);
        }

        /// <summary>
        /// The != Operator
        /// </summary>
        /// <param name="left"></param>
        /// <param name="right"></param>
        /// <returns></returns>
        public static bool operator !=(CatalogTreeNodeProducerInfo left, CatalogTreeNodeProducerInfo right)
        {
            return !(left == right);
        }
        #endregion
        #endregion
    }
}
