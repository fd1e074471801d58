/*
 * Provides design-time editing for a CyDialogList: verbs and drag-and-drop from the toolbox create
 * CyDialogPage components through the designer host and attach them as page nodes, and removing a
 * page destroys its whole subtree. The designer intercepts the control's window messages so that
 * clicks on the list bar select pages, track a mouse drag with a highlighted target node, and open
 * the designer context menu. The verb enabled states are refreshed whenever a page is activated or
 * a context menu is requested. Initialize must run first, because it sets the owner and the
 * designer services that every other member uses.
 */
using System;
using System.Security.Permissions;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// Designer for CyDialogList; the owner and the service fields stay null unless the designed
	/// control is a CyDialogList.
	/// </summary>
	public class CyDialogListDesigner : ControlDesigner
	{
		private DesignerVerbCollection verbs;
		private CyDialogList owner;
		private IDesignerHost host = null;
		private ISelectionService selectionService;
		private IToolboxService toolboxService;
		private IMenuCommandService menuService;
		/// <summary>
		/// Node currently highlighted while a toolbox item is dragged over the list.
		/// </summary>
		private CyPageNode dropHilite = null;
		/// <summary>
		/// The next four fields track a left-button drag inside the list bar: the press state,
		/// whether the pointer moved, the node pressed on, and the node currently highlighted under
		/// the pointer.
		/// </summary>
		private bool mouseDown;
		private bool dragged;
		private CyPageNode task;
		private CyPageNode target;
		private Point mouseDownAt;

		public CyDialogListDesigner() 
		{
			// Initialize Verb Collection
			verbs = new DesignerVerbCollection();
			// Verb order matters: UpdateMenuCommands addresses the verbs by index 0, 1 and 2.
			verbs.Add(new DesignerVerb("Add Page"		, new EventHandler(OnAddPage)));
			verbs.Add(new DesignerVerb("Add Page as Child"	, new EventHandler(OnAddPageAsChild)));
			verbs.Add(new DesignerVerb("Remove Page"		, new EventHandler(OnRemovePage)));			
			// Remove Page starts disabled until a selected page enables it through
			// UpdateMenuCommands.
			verbs[2].Enabled = false;
			dragged = false;
			mouseDown = false;
			task = null;
			target = null;
			mouseDownAt.X = -10000;
			mouseDownAt.Y = -10000;
		}

		/// <summary>
		/// Returns the dialog page of every node below rootPage, so that designer operations on the
		/// list, such as copy or delete, include its pages.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get
			{
				ArrayList list = new ArrayList();
				foreach (CyPageNode node in this.GetDescendants(owner.rootPage))
				{
					list.Add(node.DialogPage);
				}
				return list;
			}
		}

		public override DesignerVerbCollection Verbs
		{
			get
			{
				return verbs;
			}
		}

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			if (Control is CyDialogList)
			{
				owner = (CyDialogList)Control;
				// Verb states are refreshed on each page activation.
				owner.PageActivated += new CyDialogPageContainer.PageActivatedEventHandler(OnPageActivated);
				host = (IDesignerHost)GetService(typeof(IDesignerHost));
				selectionService = (ISelectionService)GetService(typeof(ISelectionService));
				toolboxService = (IToolboxService)GetService(typeof(IToolboxService));
				menuService = (IMenuCommandService)GetService(typeof(IMenuCommandService));
				// Drop is enabled so that the OnDrag* overrides receive toolbox drags.
				owner.AllowDrop = true;
				EnableDragDrop(true);
			}
		}

		public override SelectionRules SelectionRules
		{
			get
			{
				// Lets the list be moved and resized on all four sides.
				return SelectionRules.Moveable | SelectionRules.Visible | SelectionRules.TopSizeable | SelectionRules.BottomSizeable | SelectionRules.LeftSizeable | SelectionRules.RightSizeable;
			}			
		}


		/// <summary>
		/// Adds a new page as a sibling of the selected node; it becomes top-level when nothing is
		/// selected or the selected node has no parent.
		/// </summary>
		public void OnAddPage(Object sender, EventArgs e)
		{
			string newPageName = GenerateNewPageName();
			CyPageNode selectedPageNode = owner.SelectedPageNode;
			CyPageNode parentPageNode = null;
			if (selectedPageNode != null)
				parentPageNode = selectedPageNode.Parent;

			// CreateComponent registers the page with the designer host under the generated name.
			CyDialogPage newPage = host.CreateComponent(typeof(CyDialogPage), newPageName) as CyDialogPage;
			newPage.Text = newPageName;
			CyPageNode newPageNode = null;
			
			if (parentPageNode == null)
				newPageNode = owner.PageNodes.Add(newPage);
			else
				newPageNode = parentPageNode.PageNodes.Add(newPage);

			owner.SelectedPageNode = newPageNode;
		}

		/// <summary>
		/// Adds a new page under the selected node, or at top level when nothing is selected, and
		/// then selects it.
		/// </summary>
		public void OnAddPageAsChild(Object sender, EventArgs e)
		{
			string newPageName = GenerateNewPageName();
			CyPageNode selectedPageNode = owner.SelectedPageNode;
			
			CyDialogPage newPage = host.CreateComponent(typeof(CyDialogPage), newPageName) as CyDialogPage;
			newPage.Text = newPageName;
			CyPageNode newPageNode = null;

			if (selectedPageNode == null)
				newPageNode = owner.PageNodes.Add(newPage);
			else
				newPageNode = selectedPageNode.PageNodes.Add(newPage);

			owner.SelectedPageNode = newPageNode;
		}
		
		/// <summary>
		/// Destroys the components of every descendant first, then the selected page's own
		/// component, and finally detaches the node from its parent's collection.
		/// </summary>
		public void OnRemovePage(Object sender, EventArgs e)
		{
			CyListBarItem item = owner.ListBar.SelectedItem();
			CyPageNode pageNode = owner.SelectedPageNode;
		
			foreach (CyPageNode n in GetDescendants(pageNode))
			{
				host.DestroyComponent(n.DialogPage);
			}
		
			host.DestroyComponent(pageNode.DialogPage);
			
			pageNode.Parent.PageNodes.Remove(pageNode);
		}

		public void OnPageActivated(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
			UpdateMenuCommands();
		}

		/// <summary>
		/// Makes the list the designer's sole selection when it isn't already, so that the property
		/// grid and context menu refer to it.
		/// </summary>
		private void ForceSelection()
		{
			if (!selectionService.GetComponentSelected(owner))
			{
				ArrayList components = new ArrayList();
				components.Add(owner);
				selectionService.SetSelectedComponents(components, SelectionTypes.Replace);
			}
		}

		/// <summary>
		/// Handles messages only once the list bar exists and only for the list bar or owner
		/// window; all others go to the default designer handling.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			if (owner.ListBar.Created)
			{
				if (m.HWnd == owner.ListBar.Handle || m.HWnd == owner.Handle)
				{
					Point pt;
					CyListBarItem item;
					// Force selection
					switch(m.Msg)
					{
						case (int)User32Api.WM_LBUTTONDOWN:
							// LParam holds the client coordinates, with x in the low 16 bits and y
							// in the high 16 bits, which is how Point(int) unpacks them.
							pt = new Point((int)m.LParam.ToInt32());
							item = owner.ListBar.GetItemAt(pt.X, pt.Y);
							ForceSelection();
							if (item != null)
							{
								owner.SelectedPageNode = owner.GetPageNodeAt(pt);
								mouseDown = true;
								dragged = false;
								task = owner.SelectedPageNode;
								mouseDownAt = new Point(m.LParam.ToInt32());
							}
							// BaseWndProc hands the click to the control's own processing, so the
							// list bar reacts to it as it would at run time.
							BaseWndProc(ref m);
							break;
						case (int)User32Api.WM_MOUSEMOVE:
							if (mouseDown && task != null)
							{	
								// Any move away from the press point counts as a drag; the
								// highlight moves from the previous target to the node under the
								// pointer, or is cleared when there is none.
								if (!mouseDownAt.Equals(new Point(m.LParam.ToInt32())))
								{
									dragged = true;
							
									CyPageNode moveAt = owner.GetPageNodeAt(new Point(m.LParam.ToInt32()));
									if (moveAt != target)
									{
										if (target != null)
											DropHilite(target, false);
										if (moveAt != null)
											DropHilite(moveAt, true);
										target = moveAt;
									}
								}
							}
							base.WndProc(ref m);
							break;
						case (int)User32Api.WM_LBUTTONUP:
							// Releasing the button ends the drag and removes any target highlight.
							mouseDown = false;
							dragged = false;
							task = null;
							if (target != null)
								DropHilite(target, false);
							target = null;
							base.WndProc(ref m);
							break;
						case (int)User32Api.WM_RBUTTONDOWN:
							BaseWndProc(ref m);
							break;
						case (int)User32Api.WM_RBUTTONUP:
							pt = new Point(m.LParam.ToInt32());
							// The context menu needs screen coordinates, while the hit test uses
							// client coordinates.
							Point menuPoint = owner.PointToScreen(pt);
							item = owner.ListBar.GetItemAt(pt.X, pt.Y);
							owner.SelectedPageNode = owner.GetPageNodeAt(pt);
							ForceSelection();
							// Shows the designer's standard selection menu, whose verbs reflect
							// the page just selected.
							menuService.ShowContextMenu(MenuCommands.SelectionMenu, menuPoint.X, menuPoint.Y);
							BaseWndProc(ref m);
							break;
						default:
							base.WndProc(ref m);
							break;
					}
				}
				else
					base.WndProc(ref m);
			}
			else
				base.WndProc(ref m);
		}

		protected void SelectPage(CyPageNode page)
		{
			object[] objs = new object[1];
			objs[0] = page.DialogPage;
			selectionService.SetSelectedComponents(objs, SelectionTypes.Replace);
		}

		/// <summary>
		/// With no selected page, only Add Page is enabled, because adding a child and removing a
		/// page both need a selected node.
		/// </summary>
		protected void UpdateMenuCommands()
		{
			if (owner.SelectedPageNode == null)
			{
				Verbs[0].Enabled = true;
				Verbs[1].Enabled = false;
				Verbs[2].Enabled = false;
			}
			else
			{
				Verbs[0].Enabled = true;
				Verbs[1].Enabled = true;
				Verbs[2].Enabled = true;
			}
		}

		/// <summary>
		/// Converts the screen point into list bar coordinates; returning true tells the designer
		/// that the control handles the mouse there.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			Point wpt = owner.ListBar.PointToClient(point);
			return owner.ListBar.Bounds.Contains(wpt);
		}

		protected override void OnDragDrop(DragEventArgs de)
		{
			base.OnDragDrop (de);
			// Only toolbox items are accepted; the created page is added at top level, selected,
			// and reported as a PageNodes change so that the designer records it.
			if (toolboxService.IsToolboxItem(de.Data, host))
			{
				CyPageNodeCollection pageNodes = owner.PageNodes;
				ToolboxItem toolboxItem = toolboxService.DeserializeToolboxItem(de.Data, host);
				Type type = Type.GetType(toolboxItem.TypeName);
				if (!typeof(CyDialogPage).IsAssignableFrom(type))
				{
					System.Windows.Forms.DialogResult r = MessageBox.Show("The toolbox item you are creating isn't a CyDialogPage or a CyDialogPage sub-class.");
					return;
				}
				// A CySharedDialogPage type also passes the CyDialogPage check, so it is rejected
				// here separately.
				if (typeof(CySharedDialogPage).IsAssignableFrom(type))
				{
					System.Windows.Forms.DialogResult r = MessageBox.Show("Type, CySharedDialogPage, and derivative types are not intended to be dragged onto a designer. To use the shared content page add a single CyDialogPage to a blank CyDialogList using the above method, then set its BehaviorType to Copy and its SharedPageName to the name of the CySharedDialogPage instance on you CyShell.");
					return;
				}
				
				string newPageName = GenerateNewPageName();
				CyDialogPage newPage = host.CreateComponent(type, newPageName) as CyDialogPage;
				newPage.Text = newPageName;
        CyPageNode newPageNode = pageNodes.Add(newPage);
				owner.SelectedPageNode = newPageNode;

				toolboxService.SelectedToolboxItemUsed();		// We're done with the toolbox item.
	
				RaiseComponentChanging(TypeDescriptor.GetProperties(typeof(CyDialogList))["PageNodes"]);
				RaiseComponentChanged(TypeDescriptor.GetProperties(typeof(CyDialogList))["PageNodes"], null, null);
			}
			// The drag highlight is cleared after every drop, whether or not a page was created.
			if (dropHilite != null)
				DropHilite(dropHilite, false);
			dropHilite = null;		// Reset drag hilite.
		}

		/// <summary>
		/// Shows Copy only for CyDialogPage types that are not CySharedDialogPage types;
		/// unresolvable types and non-toolbox data show None.
		/// </summary>
		protected override void OnDragEnter(DragEventArgs de)
		{
			base.OnDragEnter (de);
			IDataObject dataObj = de.Data;
			if (!toolboxService.IsToolboxItem(dataObj))
			{
				de.Effect = DragDropEffects.None;
				return;
			}
			
			Type type = Type.GetType(toolboxService.DeserializeToolboxItem(dataObj).TypeName);
			if (type == null)
			{
				de.Effect = DragDropEffects.None;
				return;
			}

			if (typeof(CyDialogPage).IsAssignableFrom(type))
			{
				if (!typeof(CySharedDialogPage).IsAssignableFrom(type))
					de.Effect = DragDropEffects.Copy;
				else
					de.Effect = DragDropEffects.None;
			}
			else
				de.Effect = DragDropEffects.None;
		}
		
		protected override void OnDragOver(DragEventArgs de)
		{
			base.OnDragOver (de);
			// The drag coordinates are screen-based, so they are converted before the node lookup.
			Point point = owner.ListBar.PointToClient(new Point(de.X, de.Y));
			CyPageNode pageNode = owner.GetPageNodeAt(point);
			if (pageNode != dropHilite)
			{
				if (pageNode != null)
					DropHilite(pageNode, true);
				if (dropHilite != null)
					DropHilite(dropHilite, false);
			}
			dropHilite = pageNode;
		}
		
		/// <summary>
		/// Swaps the node's list colors between the system highlight colors and the list bar's own
		/// colors; nodes without a CListNode are ignored.
		/// </summary>
		protected void DropHilite(CyPageNode pageNode, bool hilite)
		{
			if (pageNode.CListNode != null)
			{
				if (hilite)
				{
					pageNode.CListNode.BackColor = SystemColors.Highlight;
					pageNode.CListNode.ForeColor = SystemColors.HighlightText;
				}
				else
				{
					pageNode.CListNode.BackColor = owner.ListBar.BackColor;
					pageNode.CListNode.ForeColor = owner.ListBar.ForeColor;
				}
			}
		}
		
		/// <summary>
		/// Tries panePage1, panePage2 and so on until the reference service knows no such name; if
		/// panePage1 and panePage2 exist, the result is panePage3.
		/// </summary>
		protected string GenerateNewPageName()
		{
			int num = 1;
			bool nameExists = false;
			IReferenceService referenceService = GetService(typeof(IReferenceService)) as IReferenceService;
			string name = string.Empty;
			do
			{
				name = "panePage" + num.ToString();
				nameExists = referenceService.GetReference(name) != null;
				num++;
			}
			while(nameExists);
			return name;
		}

		/// <summary>
		/// Returns all nodes below the given node in depth-first order, excluding the node itself:
		/// a root with children A (child A1) and B yields A, A1, B.
		/// </summary>
		CyPageNode[] GetDescendants(CyPageNode node)
		{
			ArrayList pageNodes = new ArrayList();
			GetDescendants(node, pageNodes);
			CyPageNode[] temp = new CyPageNode[pageNodes.Count];
			pageNodes.CopyTo(temp);
			return temp;
		}
		 
		void GetDescendants(CyPageNode node, ArrayList pageNodes)
		{
			foreach (CyPageNode n in node.PageNodes)
			{
				pageNodes.Add(n);
				GetDescendants(n, pageNodes);
			}
		}
    
    /// <summary>
    /// Only refreshes the verb states; the menu itself is shown from WndProc on right button up.
    /// </summary>
    protected override void OnContextMenu(int x, int y)
    {
      UpdateMenuCommands();
    }
	}
}
