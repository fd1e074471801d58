using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls.Design;

namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
	/// <summary>
	/// Defines a class for using a treeview control to navigate through a hierarchy of datatables.
	/// </summary>
	[Designer(typeof(CatalogTreeViewDesigner))]
	public class CatalogTreeView : TreeView
	{
		private ImageList ilTreeIcons;
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		/// An event that is raised when the user double clicks on a node.
		/// </summary>
		[Category("CatalogTreeView"), Description("Occurs when an item is double clicked.")]
		public event TreeNodeEventHandler CatalogTreeNodeDoubleClick;
		

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CatalogTreeView()
		{
			InitializeComponent();
			this.ImageList = ilTreeIcons;
		}

		/// <summary>
		/// Constructor. 
		/// </summary>
		/// <param name="container">A container object that contains this control.</param>
		public CatalogTreeView(IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			if(container != null)
				container.Add(this);
			
			InitializeComponent();
			// This replaces the icon list just loaded with an empty one; ShowNodeList puts
			// ilTreeIcons back before nodes are added.
			this.ImageList = new ImageList();
		}

		/// <summary>
		/// Shows a list of CatalogTreeNodes using a set of treenodes with a hierarchical structure.
		/// </summary>
		/// <param name="theArrayList">The Arraylist of Cataloguetreenodes.</param>
		/// <param name="Sorted">Whether or not the treeview is to be sorted.</param>
		public void ShowNodeList(System.Collections.ArrayList theArrayList, bool Sorted)
		{
			if (theArrayList != null)
			{
				//clear everything from the tree.
				this.Nodes.Clear();
				//reset the images.
				this.ImageList = ilTreeIcons;

				// Every non-null element must be a CatalogTreeNode, or the cast in the loop throws
				// InvalidCastException.
				foreach (CatalogTreeNode currentNode in theArrayList)
				{
					if (currentNode != null)
						AddTreeNodes(currentNode, null);
				}
				// Sort uses the tree's own Sorted setting and TreeViewNodeSorter; this flag only
				// decides whether Sort is called again here.
				if (Sorted)
					this.Sort();
			}
		}

		/// <summary>
		/// Shows a list of treenodes that already a hierarchy established as per the parameter
		/// given as a treenode.
		/// </summary>
		/// <param name="node">A treenode containing child nodes in the required form.</param>
		/// <param name="Sorted">Whether or not the treeview is to be sorted alphabetically.</param>
		public void ShowNodeList(TreeNode node, bool Sorted)
		{
			if (node != null)
			{
				this.ImageList = ilTreeIcons;
				//clear everything from the tree.
				this.Nodes.Clear();
				
				// Each child must not belong to another tree; Add throws if the node still has a
				// parent or tree.
				foreach (TreeNode currentNode in node.Nodes)
				{
					int currentCount = this.Nodes.Add(currentNode);
				}
				if (Sorted)
					this.Sort();
			}
			// This runs even when node is null, so the existing tree is expanded unchanged.
			this.ExpandAll();
		}
		/// <summary>
		/// Shows a list of CatalogTreeNodes using a set of treenodes with a hierarchical structure.
		/// </summary>
		/// <param name="theArrayList">The Arraylist of Cataloguetreenodes.</param>
		/// <param name="theParentNode">A treenode from this CatalogTreeView that will
		/// become the root node of all subsequent nodes in the Catalogtreenode arraylist.</param>
		/// <param name="Sorted">Whether or not the treeview is to be sorted alphabetically.</param>
		public void ShowNodeListForParentNode(System.Collections.ArrayList theArrayList, TreeNode theParentNode, bool Sorted)
		{
			if (theArrayList != null)
			{
				if (theParentNode != null)
				{
					//clear everything from the tree node if the there are subnodes.
					if (theParentNode.Nodes.Count > 0)
						theParentNode.Nodes.Clear();
                    
					// As in ShowNodeList, null entries are skipped, since AddTreeNodes
					// throws on a null node.
					foreach (CatalogTreeNode currentNode in theArrayList)
					{
						if (currentNode != null)
							AddTreeNodes(currentNode, theParentNode);
					}
					// Sort reorders the whole tree, not only the children of theParentNode.
					if (Sorted)
						this.Sort();
					theParentNode.Expand();
				}
			}
		}
		/// <summary>
		/// Clears the contents of the treeview.
		/// </summary>
		public void ClearTree()
		{
			this.Nodes.Clear();
		}

		#region Private Methods

		private void AddTreeNodes(CatalogTreeNode node, TreeNode parent)
		{
			//create a new node.
			TreeNode currentNode = new TreeNode();
			currentNode.Text = node.PreviewDescription;
			currentNode.Tag = node;
			// These checks are not exclusive; if one type derives from another, the last matching
			// check sets the index. A node matching none keeps index 0, the category icon.
			if (node is CatalogTreeNodeCategory)
				currentNode.ImageIndex = 0;
			if (node is CatalogTreeNodeProducer)
				currentNode.ImageIndex = 3;
			if (node is CatalogTreeNodeProduct)
				currentNode.ImageIndex = 4;
			if (node is CatalogTreeNodeInfo)
				currentNode.ImageIndex = 2;
			if (node is CatalogTreeNodeProducerInfo)
				currentNode.ImageIndex = 1;

			// Keeping the selected index equal stops the icon from changing to image 0 when the
			// node is selected.
			currentNode.SelectedImageIndex = currentNode.ImageIndex;
			if (parent != null)
			{
				int currentCount = parent.Nodes.Add(currentNode);
				return;
			}
            
			int currentCount2 = this.Nodes.Add(currentNode);
		}
		private void HandleDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			// The event is raised only while it has handlers; e.Location is in client coordinates
			// of the tree.
			if (CatalogTreeNodeDoubleClick != null)
			{
				CatalogTreeViewEventArgs args = new CatalogTreeViewEventArgs();
				args.Node = e.Node;
				args.ClickPoint = e.Location;
				CatalogTreeNodeDoubleClick(this, args);
			}
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CatalogTreeView));
			this.ilTreeIcons = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// ilTreeIcons
			// 
			this.ilTreeIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilTreeIcons.ImageStream")));
			this.ilTreeIcons.TransparentColor = System.Drawing.Color.Transparent;
			this.ilTreeIcons.Images.SetKeyName(0, "");
			this.ilTreeIcons.Images.SetKeyName(1, "");
			this.ilTreeIcons.Images.SetKeyName(2, "");
			this.ilTreeIcons.Images.SetKeyName(3, "");
			this.ilTreeIcons.Images.SetKeyName(4, "");
			this.Sorted = true;
			this.NodeMouseDoubleClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.HandleDoubleClick);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
