/*
 * Hosts dialog pages beside a vertical list bar. Each registered page node gets a list bar item,
 * and pageNodeTable maps that item back to its node, so clicks, hit tests and the current
 * selection all resolve to pages. Page changes from a click, from the SelectedPageNode setter or
 * from a page's PageTabOut all run through DoSelectPage. It raises the deactivating and activating
 * events, can be cancelled, then hides the old page and shows the new one. Callers must store the
 * current node in oldPageNode first, and setChangingSelection makes the click handler ignore list
 * bar changes made from code.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base.Design;

namespace Brivelin.CyGUI.Base
{
	[DefaultEvent("PageDeactivating")]
	[DesignerSerializer(typeof(CyDialogListCodeDomSerializer), typeof(CodeDomSerializer))]
	[Designer(typeof(CyDialogListDesigner))]
	[DesignTimeVisible(true)]
	public class CyDialogList : CyDialogPageContainer
	{
		/// <summary>
		/// Docked left, with MaxSelectedItems set to 1, so the selection is at most one item.
		/// </summary>
		private CyListBar lstb;
		private Panel pnl;
		private System.ComponentModel.IContainer components;
		private Splitter splLeft;
		/// <summary>
		/// DoSelectPage writes the selected node's text here, and ResizePage places every page just
		/// below its bottom edge.
		/// </summary>
		private CyPageHeader pghdChild;
		/// <summary>
		/// Holds the node selected before the current change; the setter and the click handler fill
		/// it just before DoSelectPage reads it.
		/// </summary>
		private CyPageNode oldPageNode;
		/// <summary>
		/// Set while the list bar selection is changed from code, so an ItemClick raised meanwhile
		/// returns at once instead of starting a second page change.
		/// </summary>
		private bool setChangingSelection;
		
		public CyDialogList()
		{
			InitializeComponent();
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

		#region Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.pnl = new System.Windows.Forms.Panel();
			this.pghdChild = new CyPageHeader();
			this.lstb = new CyListBar();
			this.splLeft = new System.Windows.Forms.Splitter();
			this.pnl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.lstb)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// pnl
			// 
			this.pnl.Controls.Add(this.pghdChild);
			this.pnl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnl.Location = new System.Drawing.Point(94, 0);
			this.pnl.Name = "pnl";
			this.pnl.Size = new System.Drawing.Size(162, 256);
			this.pnl.TabIndex = 2;
			// 
			// pghdChild
			// 
			this.pghdChild.Dock = System.Windows.Forms.DockStyle.Top;
			this.pghdChild.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.pghdChild.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(0)), ((System.Byte)(100)));
			this.pghdChild.Location = new System.Drawing.Point(0, 0);
			this.pghdChild.Name = "pghdChild";
			this.pghdChild.Size = new System.Drawing.Size(162, 20);
			this.pghdChild.TabIndex = 2;
			// 
			// lstb
			// 
			this.lstb.BackColor = System.Drawing.Color.White;
			this.lstb.BorderColor = System.Drawing.Color.FromArgb(((System.Byte)(127)), ((System.Byte)(157)), ((System.Byte)(185)));
			this.lstb.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid;
			this.lstb.Dock = System.Windows.Forms.DockStyle.Left;
			this.lstb.DockPadding.All = 4;
			this.lstb.ImageList = null;
			this.lstb.ItemBorderStyles.Focus = System.Windows.Forms.ButtonBorderStyle.Solid;
			this.lstb.ItemBorderStyles.Normal = System.Windows.Forms.ButtonBorderStyle.None;
			this.lstb.ItemBorderStyles.Selected = System.Windows.Forms.ButtonBorderStyle.Solid;
			this.lstb.ItemColors.Background = System.Drawing.Color.White;
			this.lstb.ItemColors.BorderColor = System.Drawing.Color.Black;
			this.lstb.ItemColors.Divider = System.Drawing.Color.FromArgb(((System.Byte)(127)), ((System.Byte)(157)), ((System.Byte)(185)));
			this.lstb.ItemColors.FocusBackground = System.Drawing.Color.FromArgb(((System.Byte)(224)), ((System.Byte)(232)), ((System.Byte)(246)));
			this.lstb.ItemColors.FocusBorder = System.Drawing.Color.FromArgb(((System.Byte)(152)), ((System.Byte)(180)), ((System.Byte)(226)));
			this.lstb.ItemColors.FocusText = System.Drawing.Color.Black;
			this.lstb.ItemColors.SelectedBackground = System.Drawing.Color.FromArgb(((System.Byte)(193)), ((System.Byte)(210)), ((System.Byte)(238)));
			this.lstb.ItemColors.SelectedBorder = System.Drawing.Color.FromArgb(((System.Byte)(49)), ((System.Byte)(106)), ((System.Byte)(197)));
			this.lstb.ItemColors.SelectedText = System.Drawing.Color.Black;
			this.lstb.ItemColors.Text = System.Drawing.Color.Black;
			this.lstb.Location = new System.Drawing.Point(0, 0);
			this.lstb.MaxSelectedItems = 1;
			this.lstb.Name = "lstb";
			this.lstb.Padding.Horizontal = 2;
			this.lstb.Padding.Vertical = 2;
			this.lstb.SelectButton = Brivelin.CyGUI.Base.MouseButtonType.Left;
			this.lstb.Size = new System.Drawing.Size(92, 256);
			this.lstb.Style = Brivelin.CyGUI.Base.ListBarStyle.Vertical;
			this.lstb.TabIndex = 0;
			this.lstb.Theme = false;
			this.lstb.Toggle = false;
			this.lstb.ItemClick += new Brivelin.CyGUI.Base.CyListBarItemClickEventHandler(this.OnLstbItemClick);
			// 
			// splLeft
			// 
			this.splLeft.BackColor = System.Drawing.SystemColors.AppWorkspace;
			this.splLeft.Location = new System.Drawing.Point(92, 0);
			this.splLeft.Name = "splLeft";
			this.splLeft.Size = new System.Drawing.Size(2, 256);
			this.splLeft.TabIndex = 1;
			this.splLeft.TabStop = false;
			this.splLeft.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.OnSplLeftSplitterMoved);
			// 
			// CyDialogList
			// 
			this.Controls.Add(this.pnl);
			this.Controls.Add(this.splLeft);
			this.Controls.Add(this.lstb);
			this.Name = "CyDialogList";
			this.Size = new System.Drawing.Size(256, 256);
			this.pnl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.lstb)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		[Browsable(false)]
		public override CyPageNode SelectedPageNode 
		{
			get 
			{ 
				// SelectedItems is compared with 0 as a count, so an empty selection yields null.
				if(this.lstb.SelectedItems == 0)
					return null;

				CyListBarItem item = this.lstb.SelectedItem();

				if(item == null)
					return null;

				// RegisterPage fills this item-to-node mapping.
				return (CyPageNode) this.pageNodeTable[item];
			}

			set 
			{
				this.oldPageNode = this.SelectedPageNode;
				// DoSelectPage returns true only when a handler cancelled. In that case the list
				// bar is cleared and the item of value is selected, under the guard flag so the
				// click handler does not rerun the change.
				if(this.DoSelectPage(value) == false)
				{
					setChangingSelection = true;
					this.lstb.ClearSelection();
					if(value != null)
						this.lstb.SelectItem(value.CListNode);
					setChangingSelection = false;
				}
			}
		}
		

		[Category("Behavior"),
		 Description("The ImageList control from which images are taken.")]
		public override ImageList ImageList 
		{
			get { return  this.lstb.ImageList; }
			set { this.lstb.ImageList = value; }
		}

		#region Internal CyListBar Property

		internal CyListBar ListBar
		{
			get { return  this.lstb; }
		}

		#endregion

		[Category("Appearance")]
		[DefaultValue(true)]
		public bool PageHeaderVisible 
		{
			get { return  pghdChild.Visible; }
			set { pghdChild.Visible = value; }
		}


		#region Splitter Properties

		/// <summary>
		/// Setting it makes the list bar that wide and moves the splitter to the same x. With the
		/// 2-pixel splitter, 120 puts the splitter right at 122 and the panel left at 123.
		/// </summary>
		[Category("Appearance")]
		public int SplitterLeft 
		{
			get { return  splLeft.Left; }
			set 
			{
				lstb.Width = value;
				splLeft.Left = value;
				UpdateSplitterPosition();
			}
		}


		[Category("Appearance")]
		public System.Drawing.Color SplitterColor 
		{
			get { return  splLeft.BackColor; }
			set { splLeft.BackColor = value; }
		}

		/// <summary>
		/// DarkGray is treated as the default both here and in ResetSplitterColor.
		/// </summary>
		public bool ShouldSerializeSplitterColor()
		{
			return this.splLeft.BackColor != System.Drawing.Color.DarkGray;
		}

		public void ResetSplitterColor()
		{
			this.splLeft.BackColor = System.Drawing.Color.DarkGray;
		}


		[Category("Appearance")]
		public bool SplitterVisible 
		{
			get { return  splLeft.Visible; }
			set { splLeft.Visible = value; }
		}

		#endregion

		/// <summary>
		/// Moves to the neighbouring node in flattened order, forward or back per e.Forward, and
		/// focuses the boundary control that GetBoundaryControl returns for that direction.
		/// e.Success stays false when there is no neighbour or no such control.
		/// </summary>
		private void OnPageTabOut(Object source, CyPageTabOutEventArgs e)
		{
			CyPageNode pn = GetNextPageNode((CyPageNode) source, e.Forward);
			if(pn != null)
			{
				this.SelectedPageNode = pn;

				pn.DialogPage.Select();

				Control ctrl = GetBoundaryControl(pn.DialogPage, e.Forward);
				if(ctrl != null)
				{
					pn.DialogPage.ActiveControl = ctrl;
					e.Success = true;
				}
				else
					e.Success = false;
			}
			else
				e.Success = false;
		}

		internal void OnLstbItemClick(CyListBarItem item)
		{
			if(item != null)
				this.lstb.SelectItem(item);
		}

		/// <summary>
		/// Pre-order depth first: a node precedes its children, so A(B, C(D)) flattens to A, B, C,
		/// D.
		/// </summary>
		private void FlattenPageNodeTree(CyPageNode rootPageNode, ArrayList pageNodes)
		{
			pageNodes.Add(rootPageNode);

			foreach(CyPageNode childPageNode in rootPageNode.PageNodes)
				FlattenPageNodeTree(childPageNode, pageNodes);
		}

		/// <summary>
		/// Scans the flattened order for pn. With order A, B, C, pn B gives C forward and A
		/// backward; A backward, C forward or an unknown pn gives null.
		/// </summary>
		private CyPageNode GetNextPageNode(CyPageNode pn, bool next)
		{
			CyPageNode[] pns = this.GetOrderedPageNodes();

			CyPageNode lastPageNode = null;
			CyPageNode curPageNode = null;

			for(int i = 0; i < pns.Length; i++)
			{
				lastPageNode = curPageNode;
				curPageNode = pns[i];

				CyPageNode nextPageNode;
				if(i < pns.Length - 1)
					nextPageNode = pns[i+1];
				else
					nextPageNode = null;

				if(curPageNode == pn)
				{
					if(!next)
						return lastPageNode;
					else
						return nextPageNode;
				}
			}
			return null;
		}

		/// <summary>
		/// Inserts the node's item at its Index, with -1 meaning the end, records the item mapping,
		/// resolves a shared page and subscribes to the page's tab-out.
		/// </summary>
		internal override void RegisterPage(CyPageNode parentNode, CyPageNode pageNode)
		{
			int listIndex = pageNode.Index;
			CyListBar listBar = this.lstb;


			CyListBar.CyListBarItemCollection items = listBar.Items;
			
			if(listIndex == -1)
			{
				// insert at end.
				listIndex = items.Count;
			}
			
			CyListBarItem item;

			// Only with a ListImage does the item also get the selected-state image; otherwise it
			// has no image.
			if(pageNode.ListImage != null)
			{
				item = new CyListBarItem(pageNode.Text, 
										 pageNode.ListImage,
										 pageNode.ListSelectedImage);
			}
			else
			{
				item = new CyListBarItem(pageNode.Text,
										 (Image) null);
			}
			

			// The item goes in at listIndex, so an Index of -1 places it at the end.
			items.Insert(listIndex, item);
			pageNode.CListNode = item;

			// SelectedPageNode, GetPageNodeAt and the click handler depend on this mapping to turn
			// an item back into its node.
			this.pageNodeTable[pageNode.CListNode] = pageNode;

			if(pageNode.IsShared == true)
				pageNode.CDialogPage = GetSharedDialogPage(pageNode.SharedPageType);

			pageNode.DialogPage.PageTabOut += new CyPageTabOutHandler(this.OnPageTabOut);

		}

		internal override void UnregisterPage(CyPageNode pageNode)
		{
			// The mapping is removed while CListNode still holds the key; it is nulled below.
			this.pageNodeTable.Remove(pageNode.CListNode);

			if(pageNode.CListNode.ListBar != null)
				pageNode.CListNode.ListBar.Items.Remove(pageNode.CListNode);

			pageNode.CListNode = null;
			
			// A fresh delegate still unsubscribes, because delegate equality compares target and
			// method.
			pageNode.DialogPage.PageTabOut -= new CyPageTabOutHandler(this.OnPageTabOut);
		}

		/// <summary>
		/// Update the Width and Left of the panels that
		/// are used to display the pages.
		/// </summary>
		private void UpdateSplitterPosition()
		{
			// With width 256 and splitter right 94, the panel gets left 95 and width 161.
			this.pnl.Left = this.splLeft.Right + 1;
			this.pnl.Width = this.Width - this.splLeft.Right - 1;

			// OnControlAdded shows pages are children of this control, not of pnl, so each is
			// repositioned here.
			foreach(Control ctrl in this.Controls)
			{
				if((ctrl is CyDialogPage))
				{
					this.ResizePage((CyDialogPage) ctrl);
				}
					
			}
		}

		/// <summary>
		/// Returns true if cancelled, false once the new page is shown. Deactivating runs first,
		/// then lazy initialization and activating, each with a cancel check. After that the list
		/// bar is updated, the old page hidden and deactivated, and the new page shown and
		/// activated.
		/// </summary>
		protected bool DoSelectPage(CyPageNode newPageNode)
		{
			CyPageNode oldPageNode = this.oldPageNode;

			CyPageSelectionEventArgs e = 
				new CyPageSelectionEventArgs(oldPageNode,
											 newPageNode);

			bool bSameSelectPage = false;

			// Two nodes on the same DialogPage skip the hide and show further down.
			if((oldPageNode != null) && (newPageNode != null))
				bSameSelectPage = (oldPageNode.DialogPage == newPageNode.DialogPage);


			this.FirePageDeactivating(e);


			if(oldPageNode != null)
				oldPageNode.DialogPage.OnPageDeactivating(this, e);



			// A cancel during deactivation returns before any state has changed.
			if(e.Cancel == true)
				return true;

			// Lazy initialization
			ISupportPreInitialize spi = null;
			
			if(newPageNode != null)
				spi = newPageNode.DialogPage as ISupportPreInitialize;
			
			if(spi != null)
			{
				// A page still marked PreInitialized completes initialization here and receives
				// OnInitDialog with the parent dialog's init arguments.
				if(spi.PreInitialized == true)
				{
					spi.PostInitialize();
					newPageNode.DialogPage.OnInitDialog(this.ParentPageDialog.initDialogEventArgs);
				}
			}

			this.FirePageActivating(e);


			if(newPageNode != null)
				newPageNode.DialogPage.OnPageActivating(this, e);

			if(e.Cancel == true)
				return true;

			this.setChangingSelection = true;
			if(newPageNode != null)
			{
				// If the node's item is no longer in this list bar, the selection is cleared
				// instead.
				if(this.lstb.Items.Contains(newPageNode.CListNode))
					this.lstb.SelectItem(newPageNode.CListNode);
				else
					this.lstb.ClearSelection();
			}
			else
				this.lstb.ClearSelection();
			this.setChangingSelection = false;


			if((oldPageNode != null) && (bSameSelectPage == false))
				oldPageNode.DialogPage.Hide();

			if(oldPageNode != null)
				oldPageNode.DialogPage.OnPageDeactivated(this, e);

			FirePageDeactivated(e);

			if((newPageNode != null) && (bSameSelectPage == false))
				this.ShowPageNode(newPageNode);


			//notify shared dialog pages of their new page instance
			if(newPageNode != null)
			{
				if(newPageNode.IsShared == true)
				{
					CySharedDialogPage sharedPage = newPageNode.DialogPage as CySharedDialogPage;
					if(sharedPage != null)
						sharedPage.OnPageInstanceChanged(newPageNode);
				}
				
				newPageNode.DialogPage.OnPageActivated(this, e);
				pghdChild.Text = newPageNode.Text;
			}
			else
				pghdChild.Text = string.Empty;

			FirePageActivated(e);
					
			return false;
		}

		protected void ResizePage(CyDialogPage page)
		{
			Point pagePos = this.pnl.Location;
			// With the panel at (95,0) and the header bottom at 20, the page sits at (95,21) with
			// height 256 - 21 = 235.
			pagePos.Y += (this.pghdChild.Bottom + 1);

			Size pageSize = new Size(0, 0);
			pageSize.Width = this.pnl.Width;
			pageSize.Height = this.Height - this.pghdChild.Bottom - 1;

			page.Location = pagePos;
			page.Size = pageSize;
		}


		/// <summary>
		/// Flattens the root's children, not the root itself; GetNextPageNode walks this order.
		/// </summary>
		protected virtual CyPageNode[] GetOrderedPageNodes()
		{
			ArrayList pns = new ArrayList();

			foreach(CyPageNode pn in this.rootPage.PageNodes)
				this.FlattenPageNodeTree(pn, pns);

			CyPageNode[] nodes = new CyPageNode[pns.Count];
			pns.CopyTo(nodes);

			return nodes;
		}
		
		public CyPageNode GetPageNodeAt(Point pnt)
		{
			CyListBarItem item;

			item = this.lstb.GetItemAt(pnt.X, pnt.Y);
			if(item == null)
				return null;

			// Gives null when no item is at the point.
			return this.pageNodeTable[item] as CyPageNode;
		}

		#region CyDialogPageContainer Overrides

		internal override void ShowFirstPage()
		{
		}

		internal override void CalculateDialogExtent()
		{
			// A largest page of 300x200, with list 92, splitter 2 and header 20, gives 394x220.
			Size maxPageSize = this.GetMaxPageExtent();
			maxPageSize.Width += this.lstb.Width;
			maxPageSize.Width += this.splLeft.Width;
			maxPageSize.Height += this.pghdChild.Height;

			this.Size = maxPageSize;
		}

		#endregion

		private void OnLstbItemClick(object source, CyListBarItemClickEventArgs e)
		{
			// Ignores clicks raised while code is setting the selection.
			if(this.setChangingSelection == true)
				return;
			
			oldPageNode = this.SelectedPageNode;
				
			CyPageNode selectedDialogPage = (CyPageNode) this.pageNodeTable[e.ListBarItem];
				
			bool bRes = this.DoSelectPage(selectedDialogPage);
				
		}
		
		private void OnSplLeftSplitterMoved(object sender, System.Windows.Forms.SplitterEventArgs e)
		{
			UpdateSplitterPosition();

			// After relayout, the parent dialog, if any, readjusts its size.
			if(this.ParentPageDialog != null)
				this.ParentPageDialog.AdjustDialogSize();
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded(e);
			
			// Every page added is bound to this container and sized to the page area at once.
			if(e.Control is CyDialogPage)
			{
				CyDialogPage dp = (CyDialogPage) e.Control;
				dp.PageContainer = this;

				ResizePage(dp);
			}
		}

		protected override void OnResize(System.EventArgs e)
		{
			base.OnResize (e);

			UpdateSplitterPosition();
		}


	}
}
