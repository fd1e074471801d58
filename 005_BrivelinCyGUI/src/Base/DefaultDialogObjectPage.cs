/*
 * Displays a single label. The label's text and layout, and the page's own settings, all come from
 * resources applied in InitializeComponent, and Dispose releases the components container before
 * disposing the base.
 */
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;


namespace Brivelin.CyGUI.Base
{
    public class DefaultDialogObjectPage : CySharedDialogPage
	{
		private Label label1;
		private IContainer components;

		#region Initialization / Constructor
		public DefaultDialogObjectPage()
		{
            this.InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DefaultDialogObjectPage));
            this.label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // DefaultDialogObjectPage
            // 
            this.Controls.Add(this.label1);
            this.Name = "DefaultDialogObjectPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
	}
}
