/*
 * A page dialog whose only page container is a CyDialogTree, built from resources in
 * InitializeComponent and then linked back to the dialog. Resizing lays out the tree first, then
 * fits the window around it within a minimum height.
 */
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	public class CyTreeDialog
		: CyPageDialog
	{
		protected CyDialogTree dialogTree;
		private System.ComponentModel.IContainer components;

		// A CyTreeDialog must have a CyDialogTree in order to work
		public CyTreeDialog()
			: this(DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton | DialogCreateFlags.HelpButton |
			 DialogCreateFlags.PresetNewButton | DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton |
			 DialogCreateFlags.Preview3DButton)
		{
			
		}

		public CyTreeDialog(DialogCreateFlags createFlags)
			: base(createFlags)
		{
			InitializeComponent();
			// This runs after InitializeComponent, because that method creates the tree and leaves
			// ParentPageDialog null.
			dialogTree.ParentPageDialog = this;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyTreeDialog));
			this.dialogTree = new Brivelin.CyGUI.Base.CyDialogTree();
			((System.ComponentModel.ISupportInitialize)(this.dialogTree)).BeginInit();
			this.SuspendLayout();
			// 
			// dialogTree
			// 
			this.dialogTree.AccessibleDescription = resources.GetString("dialogTree.AccessibleDescription");
			this.dialogTree.AccessibleName = resources.GetString("dialogTree.AccessibleName");
			this.dialogTree.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("dialogTree.Anchor")));
			this.dialogTree.AutoScroll = ((bool)(resources.GetObject("dialogTree.AutoScroll")));
			this.dialogTree.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("dialogTree.AutoScrollMargin")));
			this.dialogTree.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("dialogTree.AutoScrollMinSize")));
			this.dialogTree.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("dialogTree.BackgroundImage")));
			this.dialogTree.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("dialogTree.Dock")));
			this.dialogTree.Enabled = ((bool)(resources.GetObject("dialogTree.Enabled")));
			this.dialogTree.Font = ((System.Drawing.Font)(resources.GetObject("dialogTree.Font")));
			this.dialogTree.ImageList = null;
			this.dialogTree.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("dialogTree.ImeMode")));
			this.dialogTree.Indent = 19;
			this.dialogTree.Location = ((System.Drawing.Point)(resources.GetObject("dialogTree.Location")));
			this.dialogTree.Name = "dialogTree";
			this.dialogTree.ParentPageDialog = null;
			this.dialogTree.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("dialogTree.RightToLeft")));
			this.dialogTree.SelectedPageNode = null;
			this.dialogTree.ShowLines = true;
			this.dialogTree.ShowRootLines = true;
			this.dialogTree.Size = ((System.Drawing.Size)(resources.GetObject("dialogTree.Size")));
			this.dialogTree.SplitterColor = System.Drawing.SystemColors.AppWorkspace;
			this.dialogTree.SplitterLeft = 128;
			this.dialogTree.TabIndex = ((int)(resources.GetObject("dialogTree.TabIndex")));
			this.dialogTree.Visible = ((bool)(resources.GetObject("dialogTree.Visible")));
			// 
			// CyTreeDialog
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Controls.Add(this.dialogTree);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "CyTreeDialog";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
			this.Controls.SetChildIndex(this.dialogTree, 0);
			((System.ComponentModel.ISupportInitialize)(this.dialogTree)).EndInit();
			this.ResumeLayout(false);
		}

		// Summary:
		//     Gets the currently visible dialog page control.
		//
		// Returns:
		//     A CyDialogPageContainer representing the currently visible page dialog
		//     control.
		//
		// (!NOTE):In a CyTreeDialog, the only visible CyDialogPageContainer is the CyDialogTree
		public override CyDialogPageContainer PageContainer
		{
			get { return dialogTree; }
		}

		internal override void AdjustDialogSize()
		{
			dialogTree.AdjustLayout();
			AdjustPageContainerSize();
		}

		internal override void AdjustPageContainerSize()
		{
			dialogTree.ResizeLayout();
			// deltaHeight is the non-client height: a Height of 300 with a ClientSize.Height of
			// 270 gives 30, so a 400-high tree makes the dialog 430.
			int deltaHeight = this.Height - this.ClientSize.Height;
			this.Height = dialogTree.Height + deltaHeight;

			// Width is calculated from the size of the pageContainer and the size of the DialogPageControlBar (Size is static)
			this.Width = dialogTree.Width + ControlBarWidth;

			// When the minimum height wins, the tree is stretched to fill the larger client area
			// so the two stay matched.
			if (this.Height < minimumDialogHeight)
			{
				this.Height = minimumDialogHeight;
				dialogTree.Height = this.Height - deltaHeight;
			}
		}
	}
}
