/*
 * Message dialog whose two resource-built labels are alternatives. The constructor shows lblAbove
 * when above is true and lblBelow otherwise, so exactly one label is visible.
 */
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
    /// <summary>
    /// FoilLevelChangedDialog.
    /// </summary>
    public class FoilLevelChangedDialog : CyDialog
    {
        private Label lblAbove;
        private Label lblBelow;
        private Container components = null;

        // --------------------------------------------------------------
        /// <summary>
        /// FoilLevelChangedDialog.
        /// </summary>
        public FoilLevelChangedDialog( bool above )
        {
            this.InitializeComponent();

            // The two assignments mirror each other; for example, above = false hides lblAbove and
            // shows lblBelow.
            this.lblAbove.Visible = above;
            this.lblBelow.Visible = !above;
        }



        // --------------------------------------------------------------
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // The components container is disposed only on an explicit Dispose, and only when it
            // was created.
            if ( disposing )
            {
                if ( components != null )
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region InitializeComponent
        // --------------------------------------------------------------
        /// <summary>
        /// InitializeComponent.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FoilLevelChangedDialog));
            this.lblAbove = new System.Windows.Forms.Label();
            this.lblBelow = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblAbove
            // 
            resources.ApplyResources( this.lblAbove, "lblAbove" );
            this.lblAbove.Name = "lblAbove";
            // 
            // lblBelow
            // 
            resources.ApplyResources( this.lblBelow, "lblBelow" );
            this.lblBelow.Name = "lblBelow";
            // 
            // FoilLevelChangedDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.lblBelow);
            this.Controls.Add(this.lblAbove);
            this.Name = "FoilLevelChangedDialog";
            this.Controls.SetChildIndex(this.lblAbove, 0);
            this.Controls.SetChildIndex(this.lblBelow, 0);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
