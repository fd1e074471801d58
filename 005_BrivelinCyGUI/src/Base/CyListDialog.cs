/*
 * Hosts dialog pages in a CyDialogList control and hands that control to the base dialog as its
 * page container. The constructor builds the list in InitializeComponent and then links it back to
 * this dialog. SetupDialog shows the first page and then sizes the window around the extent the
 * list calculates.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Base
{
	public class CyListDialog : CyPageDialog
	{
		protected	CyDialogList dialogList;
		private System.ComponentModel.IContainer components;
	
		/// <summary>
		/// Turns on the apply, default, help, preset new, open and save, and 3D preview buttons.
		/// </summary>
		public CyListDialog() : this(DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton | DialogCreateFlags.HelpButton | DialogCreateFlags.PresetNewButton | DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton | DialogCreateFlags.Preview3DButton)
		{
		}

		public CyListDialog(DialogCreateFlags createFlags) : base(createFlags)
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			InitializeComponent();

			// This must follow InitializeComponent, which creates dialogList and sets its
			// ParentPageDialog to null.
			dialogList.ParentPageDialog = this;
		}
	
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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

		#region Windows Forms Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyListDialog));
			this.dialogList = new CyDialogList();
			((System.ComponentModel.ISupportInitialize)(this.dialogList)).BeginInit();
			this.SuspendLayout();
			// 
			// dialogList
			// 
			this.dialogList.AccessibleDescription = resources.GetString(((string)(StringProtection.StringTable.Get(42192))));
			this.dialogList.AccessibleName = resources.GetString(((string)(StringProtection.StringTable.Get(42257))));
			this.dialogList.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject(((string)(StringProtection.StringTable.Get(42308))))));
			this.dialogList.AutoScroll = ((bool)(resources.GetObject(((string)(StringProtection.StringTable.Get(42343))))));
			this.dialogList.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(42386))))));
			this.dialogList.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(42441))))));
			this.dialogList.BackgroundImage = ((System.Drawing.Image)(resources.GetObject(((string)(StringProtection.StringTable.Get(42498))))));
			this.dialogList.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject(((string)(StringProtection.StringTable.Get(42551))))));
			this.dialogList.Enabled = ((bool)(resources.GetObject(((string)(StringProtection.StringTable.Get(42582))))));
			this.dialogList.Font = ((System.Drawing.Font)(resources.GetObject(((string)(StringProtection.StringTable.Get(42619))))));
			this.dialogList.ImageList = null;
			this.dialogList.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject(((string)(StringProtection.StringTable.Get(42650))))));
			this.dialogList.Location = ((System.Drawing.Point)(resources.GetObject(((string)(StringProtection.StringTable.Get(42687))))));
			this.dialogList.Name = ((string)(StringProtection.StringTable.Get(42726)));
			this.dialogList.ParentPageDialog = null;
			this.dialogList.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject(((string)(StringProtection.StringTable.Get(42747))))));
			this.dialogList.SelectedPageNode = null;
			this.dialogList.Size = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(42792))))));
			this.dialogList.SplitterColor = System.Drawing.SystemColors.AppWorkspace;
			this.dialogList.SplitterLeft = 92;
			this.dialogList.SplitterVisible = true;
			this.dialogList.TabIndex = ((int)(resources.GetObject(((string)(StringProtection.StringTable.Get(42823))))));
			this.dialogList.Visible = ((bool)(resources.GetObject(((string)(StringProtection.StringTable.Get(42862))))));
			// 
			// CyListDialog
			// 
			this.AccessibleDescription = resources.GetString(((string)(StringProtection.StringTable.Get(1547))));
			this.AccessibleName = resources.GetString(((string)(StringProtection.StringTable.Get(1602))));
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(1643))))));
			this.AutoScroll = ((bool)(resources.GetObject(((string)(StringProtection.StringTable.Get(1690))))));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(1723))))));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(1768))))));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject(((string)(StringProtection.StringTable.Get(1815))))));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(1858))))));
			this.Controls.Add(this.dialogList);
			this.Enabled = ((bool)(resources.GetObject(((string)(StringProtection.StringTable.Get(1891))))));
			this.Font = ((System.Drawing.Font)(resources.GetObject(((string)(StringProtection.StringTable.Get(1918))))));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject(((string)(StringProtection.StringTable.Get(1939))))));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject(((string)(StringProtection.StringTable.Get(1960))))));
			this.Location = ((System.Drawing.Point)(resources.GetObject(((string)(StringProtection.StringTable.Get(1987))))));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(2016))))));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject(((string)(StringProtection.StringTable.Get(2051))))));
			this.Name = ((string)(StringProtection.StringTable.Get(42899)));
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject(((string)(StringProtection.StringTable.Get(2119))))));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject(((string)(StringProtection.StringTable.Get(2154))))));
			this.Text = resources.GetString(((string)(StringProtection.StringTable.Get(2193))));
			this.Controls.SetChildIndex(this.dialogList, 0);
			((System.ComponentModel.ISupportInitialize)(this.dialogList)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		public override CyDialogPageContainer PageContainer
		{
			get
			{
				return dialogList;
			}
		}

		internal override void SetupDialog()
		{
			dialogList.ShowFirstPage();
			AdjustDialogSize();
		}
	
		internal override void AdjustDialogSize()
		{
			dialogList.CalculateDialogExtent();
	
			// This is the height of the non-client frame. For example, Height 400 with a client
			// height of 370 gives 30.
			int frameWidth = Height - ClientSize.Height;
			Height = dialogList.Height + frameWidth;
			// The width adds ControlBarWidth to the width of the list.
			Width = dialogList.Width + ControlBarWidth;
			// When the window is shorter than minimumDialogHeight, it is raised to that height and
			// the list is stretched to fill the new client height.
			if (Height < minimumDialogHeight)
			{
				Height = minimumDialogHeight;
				dialogList.Height = Height - frameWidth;
			}
		}
	}
}
