using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// CyBaseChild is a base form class, defines all general properties of a
    /// child form used in a MDI Frame.
    /// </summary>
    public class CyBaseChild : Form
    {
        private bool autoHide = false;
        private ICyPersistFormProps _persistentProps;
        /// <summary>
        /// Creates a default base child form.
        /// </summary>
        public CyBaseChild() : this(null, false)
        {
        }

        /// <summary>
        /// Creates a base child form given the mdi parent and also
        /// specifies whether or not to autohide when closing.
        /// </summary>
        /// <param name="mdiParent">A reference to the MDI parent.</param>
        /// <param name="autoHide">Whether or not to hide the MDI child instead of closing it when the window is closed.</param>
        public CyBaseChild(Form mdiParent, bool autoHide)
        {
            // Designer settings are applied first, so MdiParent and the persisted properties set
            // after this can override them.
            InitializeComponent();

            this.MdiParent = mdiParent;
            this.autoHide = autoHide;
            // Created after InitializeComponent so the resource defaults are in place before saved
            // properties are read.
            _persistentProps = new CyPersistFormProps(this, CyPersistFormProps.PersistType.AllProps);
        }

        /// <summary>
        /// Is the MDI child just hidden when closed ?
        /// </summary>
        public bool AutoHide
        {
            get { return autoHide; }
        }

        /// <summary>
        /// Access to encapsulated CyPersistFormProps object to read the persistent
        /// Form Properties like location, size and State of the window.
        /// </summary>
        public ICyPersistFormProps PersistentFormProps
        {
            get { return _persistentProps; }
        }

        /// <summary>
        /// Controls the way the window is closed for all childs using this base class.
        /// Objects with AutoHide property just get hidden when closed by user.
        /// </summary>		
        private void cyMDIChild_Closing(object sender, FormClosingEventArgs e)
        {
            // When autoHide is set, a close by the user is cancelled; closes raised as the parent
            // frame or the application closes go through. The form is only hidden, so it keeps its state and can be shown again.
            if (autoHide && e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;	// Cancel the close event
                this.Visible = false;
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyBaseChild));
            this.AccessibleDescription = ((string)(resources.GetString("$this.AccessibleDescription")));
            this.AccessibleName = ((string)(resources.GetString("$this.AccessibleName")));
            this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
            this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
            this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
            this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
            this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
            this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
            this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
            this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
            this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
            this.Name = "CyBaseChild";
            this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
            this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
            this.Text = resources.GetString("$this.Text");
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.cyMDIChild_Closing);
        }
        #endregion
    }
}
