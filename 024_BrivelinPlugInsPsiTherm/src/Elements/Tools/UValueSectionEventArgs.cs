/*
 * Event argument carrying the U-value section properties for a single line together with a parent
 * form. Both are set once in the constructor, and their private setters leave them read-only to
 * everyone else.
 */
using System;
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class UValueSectionEventArgs : EventArgs
    {
        #region Properties

        /// <summary>
        /// Form passed in by the sender along with the properties; this class only stores it.
        /// </summary>
        public Form ParentForm
        {
            get { return parentForm; }
            private set { parentForm = value; }
        }
        Form parentForm;

        public UValueSectionProperties UValueProps
        {
            get { return properties; }
            private set { properties = value; }
        }
        UValueSectionProperties properties;

        #endregion // Properties

        #region constructor and destructor

        /// <summary>
        /// Defines a UValueSectionEventArgs for a single line.
        /// </summary>
        /// <param name="uValueProps">UValueSectionProperties for line;</param>
        public UValueSectionEventArgs(UValueSectionProperties uValueProps, Form parentForm)
        {
            ParentForm = parentForm;
            UValueProps = uValueProps;
        }

        #endregion // constructor and destructor
    }
}
