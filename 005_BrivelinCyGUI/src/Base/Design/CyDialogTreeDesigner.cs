using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Collections;

using Infragistics.Win.UltraWinTree;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// A custom designer for the CyDialogTree control.
	/// </summary>
	public class CyDialogTreeDesigner : ControlDesigner
	{

		#region " Member Variables "

		/// <summary>
		/// Holds the designer verbs that appear on the right click menu when the control is designed.
		/// </summary>
		private DesignerVerbCollection			_verbs;

		/// <summary>
		/// A reference to the sourced CyDialogTree control.
		/// </summary>
		private CyDialogTree					_dialogTree;

		/// <summary>
		/// An <see cref="IDesignerHost"/> interface for this control at design time.
		/// </summary>
		private IDesignerHost					_designerHost;

		/// <summary>
		/// An <see cref="ISelectionService"/> interface for this control at design time.
		/// </summary>
		private ISelectionService				_selectionService;

		/// <summary>
		/// An <see cref="IToolboxService"/> interface for this control at design time.
		/// </summary>
		private IToolboxService					_toolboxService;

		/// <summary>
		/// Used to show the host's selection context menu when the right button is released over
		/// the tree.
		/// </summary>
		private IMenuCommandService				_menuCommandService;

		/// <summary>
		/// Page node under the cursor during a toolbox drag. OnDragOver highlights it, and
		/// OnDragDrop reads it and then clears it.
		/// </summary>
		private CyPageNode						_dropPad;

		/// <summary>
		/// Set on a left button down over a node and cleared on every left button up.
		/// </summary>
		private bool				_mouseDownNode;
		/// <summary>
		/// Becomes true only after the mouse has moved from the button-down position. A plain click
		/// therefore never moves a page.
		/// </summary>
		private bool				_down;
		/// <summary>
		/// The page selected after the click has been handled, not the raw node under the cursor.
		/// </summary>
		private CyPageNode			_dragPageNode;
		/// <summary>
		/// The highlighted node under the cursor while a page is being dragged. It is null when the
		/// cursor is over no node.
		/// </summary>
		private CyPageNode			_dropTargetNode;

		/// <summary>
		/// Holds a placeholder until a left button down records the real start position.
		/// </summary>
		private System.Drawing.Point		_startDragPos;

		#endregion

		#region " Constructors "
	
		/// <summary>
		/// The default constructor.
		/// </summary>
		public CyDialogTreeDesigner()
		{
			// The order of these verbs is fixed. UpdateMenuCommands addresses them by position: 0
			// add, 1 add as child, 2 remove.
			_verbs = new DesignerVerbCollection();

			// Add a new DesignerVerb.
			int addPageNdx = _verbs.Add( new DesignerVerb( "Add new tree page", new EventHandler( OnAddPage ) ) );
			int addChildPageNdx = _verbs.Add( new DesignerVerb( "Add new tree page as child", new EventHandler( OnAddPageAsChild ) ) );
			int deletePageNdx = _verbs.Add( new DesignerVerb( "Remove selected tree page", new EventHandler( OnRemovePage ) ) );
			
			// Disable some verbs, as they are only enabled if the correct page itme is selected.
			_verbs[ deletePageNdx ].Enabled = false;

			_down = false;
			_mouseDownNode = false;
			_dragPageNode = null;
			_dropTargetNode = null;
			_startDragPos.X = -10000;
			_startDragPos.Y = -10000;

		}      

		#endregion

		#region " Initialisation "

		/// <summary>
		/// Gets the collection of components to hide at design time.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get
			{
				ArrayList	list = new ArrayList();

				// The walk collects descendants only, so the root node's own page is never in this
				// list. Every nested page is included, not just direct children.
				foreach( CyPageNode page in GetSelectableChildPageNodes( _dialogTree.rootPage ) )
				{
					list.Add( page.DialogPage );
				}

				return list;
			}
		}

		/// <summary>
		/// Gets the collection of commands to display on the right click menu for this control.
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{
				return (_verbs);
			}
		}
		
		/// <summary>
		/// Initialises the designer at design time.
		/// </summary>
		/// <param name="component"></param>
		public override void Initialize(IComponent component)
		{
			// The base call must come first, because Control is only available after it.
			base.Initialize( component );

			// Get a reference to the sourced component.
			if( Control is CyDialogTree )
			{
				this._dialogTree = (CyDialogTree)Control;

				// Add an event handler for page activation.
				this._dialogTree.PageActivated += new CyDialogPageContainer.PageActivatedEventHandler(OnPageActivated);

				// Set up design time services.
				_designerHost = (IDesignerHost)GetService( typeof( IDesignerHost ) );
				_selectionService = (ISelectionService)GetService( typeof( ISelectionService ) );
				_toolboxService = (IToolboxService)GetService( typeof( IToolboxService ) );
				_menuCommandService = (IMenuCommandService)GetService( typeof( IMenuCommandService ) );

				// Setup the control to be able to have controls dragged on to it.
				_dialogTree.AllowDrop = true;
				// Together with AllowDrop, this makes the designer receive OnDragEnter, OnDragOver
				// and OnDragDrop.
				EnableDragDrop( true );
			}
		}
		
		#endregion

		#region " Methods "

		/// <summary>
		/// Gets the selection rules that indicate the movement capabilities of a component.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				return SelectionRules.Visible | 
					SelectionRules.Moveable | 
					SelectionRules.TopSizeable | 
					SelectionRules.BottomSizeable | 
					SelectionRules.LeftSizeable | 
					SelectionRules.RightSizeable;
			}
		}
		

		/// <summary>
		/// Adds a new page to the <see cref="CyDialogTree"/> at the top level if no page 
		/// is selected, or at the same level as the selected page if one is already selected.
		/// </summary>
		/// <remarks>The new page is also added to the <see cref="IContainer"/> container.</remarks>
		public void OnAddPage( object sender, EventArgs e )
		{
			// The same generated name is used for the component and for its displayed text.
			string		newPageName = GenerateNewPageName();

			// Get the currently selected page, and the parent of the currently selected page.
			CyPageNode	selectedPage = _dialogTree.SelectedPageNode;
			CyPageNode	selectedPageParent = null;

			if( selectedPage != null )
			{
				// The new page becomes a sibling of the selected page. With no parent, it goes to
				// the top level.
				selectedPageParent = selectedPage.Parent;
			}
		
			// Create the new page component and add it to the container.
			CyDialogPage	newPage = _designerHost.CreateComponent( typeof(CyDialogPage), newPageName ) as CyDialogPage;
			newPage.Text = newPageName;

			CyPageNode		ann = null;
			if( selectedPageParent == null )
			{
				ann = _dialogTree.PageNodes.Add( newPage );
			}
			else
			{
				ann = selectedPageParent.PageNodes.Add( newPage );
			}

			// Select the newly added item as though is was by the user.
			_dialogTree.SelectedPageNode = ann;
		}		

		/// <summary>
		/// Adds a new page to the <see cref="CyDialogTree"/> as a child of the selected page if one 
		/// is selected, or at the top level if no page is selected.
		/// </summary>
		/// <remarks>The new page is also added to the <see cref="IContainer"/> container.</remarks>
		public void OnAddPageAsChild( object sender, EventArgs e )
		{
			string		newPageName = GenerateNewPageName();

			// Get the currently selected page.
			CyPageNode	selectedPage = _dialogTree.SelectedPageNode;

			// Create the new page component and add it to the container.
			CyDialogPage	newPage = _designerHost.CreateComponent( typeof(CyDialogPage), newPageName ) as CyDialogPage;
			newPage.Text = newPageName;

			CyPageNode		ann = null;
			if( selectedPage == null )
			{
				ann = _dialogTree.PageNodes.Add( newPage );
			}
			else
			{
				ann = selectedPage.PageNodes.Add( newPage );
			}

			// Select the newly added item as though is was by the user.
			_dialogTree.SelectedPageNode = ann;
		}		
		
		/// <summary>
		/// Removes a page from the <see cref="CyDialogTree"/>, if a page is selected.
		/// </summary>
		/// <remarks>The page is also removed from the <see cref="IContainer"/> container.</remarks>
		public void OnRemovePage( object sender, EventArgs e )
		{
			// The remove verb is enabled only while a page is selected (see UpdateMenuCommands).
			CyPageNode		selectedPage = _dialogTree.SelectedPageNode;

			CyPageNode[]	array;

			// Nested pages of every depth are destroyed first, then the page itself, and the node
			// is removed last.
			array = GetSelectableChildPageNodes( selectedPage );

			foreach( CyPageNode page in array )
			{
				_designerHost.DestroyComponent( page.DialogPage );
			}

			_designerHost.DestroyComponent( selectedPage.DialogPage );

			selectedPage.Parent.PageNodes.Remove( selectedPage );
		}

		/// <summary>
		/// Handler for the <see cref="CyDialogTree.PageActivated"/> event.
		/// </summary>
		/// <remarks>Here we need to ensure the right items are enabled in the right click menu when
		/// a tree page is selected.</remarks>
		public void OnPageActivated( CyDialogPageContainer sender, CyPageSelectionEventArgs psea )
		{
			UpdateMenuCommands();
		}

		/// <summary>
		/// True when drag is any ancestor of target, not just its direct parent. For A &gt; B &gt;
		/// C, IsParent(A, C) is true. It is false when drag equals target.
		/// </summary>
		protected bool IsParent( UltraTreeNode drag, UltraTreeNode target )
		{
			if( target.Parent != null )
			{
				if( target.Parent == drag )
				{
					return true;
				}
				else
				{
					return IsParent( drag, target.Parent );
				}
			}
			else
			{
				return false;
			}
		}

		protected void DoDragDrop( CyPageNode dragPageNode, CyPageNode dropTargetNode, bool dropAsChild )
		{
			// Configuration handler for the drag and drop. Determines the action taken for:
			//
			//		setting page nodes into a child relationship, and
			//		setting page nodes after other pages in an hierarchical tree

			if( dragPageNode == null || dropTargetNode == null )
			{
				return;
			}
			if( dragPageNode == dropTargetNode )
			{
				return;
			}
			// Dropping a node onto one of its own descendants would make it its own ancestor, so
			// the move is refused.
			if( IsParent( dragPageNode.CTreeNode, dropTargetNode.CTreeNode ) )
			{		
				// Cannot allow drag to child nodes. Show a message and stop the process.

				DialogResult	result = MessageBox.Show(
					"You cannot add " + dragPageNode.Text + " to " + dropTargetNode.Text + "\n\n" +
					dragPageNode.Text + " is not in " + dropTargetNode.Text + "'s branches.",
					"Tree Structure Error",
					MessageBoxButtons.OK,
					MessageBoxIcon.Hand );
				return;
			}

			int									index;
			CyPageNodeCollection				pageNodes;

			if( dropAsChild )
			{
				// Add as child to tree.
				pageNodes = dropTargetNode.PageNodes;
				// With Ctrl held, the dragged page becomes the first child of the target.
				index = 0;
			}
			else
			{
				// Add after the sibling item.
				pageNodes = dropTargetNode.Parent.PageNodes;
				// The target's index is captured before the dragged node leaves its old
				// collection.
				index = dropTargetNode.Index;
			}

			// Steps run in this order: detach from the old parent, set the index, then add. The
			// node is never in two collections at once.
			dragPageNode.Parent.PageNodes.Remove(dragPageNode);
			dragPageNode.CIndex = index;
			CyPageNode		addedPage = pageNodes.Add( dragPageNode );
			_dialogTree.SelectedPageNode = dragPageNode;

			// The designer must raise these events so that changes to the component
			// are persisted at design time by the designer host.
			RaiseComponentChanging( TypeDescriptor.GetProperties( typeof( CyDialogTree ) )[ "PageNodes" ] );
			RaiseComponentChanged( TypeDescriptor.GetProperties( typeof( CyDialogTree ) )[ "PageNodes" ], null, null );
		}

		/// <summary>
		/// Determines whether or not the point passed is a node expander or not.
		/// This is used to toggle a node at design time without invoking collision editing issues.
		/// </summary>
		/// <param name="p">The coordinates to check.</param>
		/// <returns><c>true</c> if the point is a node expander, <c>false</c> otherwise.</returns>
		private bool IsNodeExpander( System.Drawing.Point p )
		{
			User32Api.TVHITTESTINFO		ht;

			ht = new User32Api.TVHITTESTINFO();
			ht.pt.x = p.X;
			ht.pt.y = p.Y;

			User32Api.SendMessage( _dialogTree.Tree.Handle, User32Api.TVM_HITTEST, 0, ref ht );

			// TVHT_ONITEMBUTTON (16) is the expand/collapse button area of an item.
			return ( ht.flags & (uint)UITVHitTestFlags.TVHT_ONITEMBUTTON ) != 0;
		}
		
		/// <summary>
		/// Despite the name, this makes the tree control the only selected component. If the tree
		/// is already selected, the selection is left as it is.
		/// </summary>
		private void ClearSelection()
		{
			if( !_selectionService.GetComponentSelected( _dialogTree ) )
			{
				ArrayList		nextSel = new ArrayList();
				nextSel.Add( _dialogTree );
				_selectionService.SetSelectedComponents( nextSel, SelectionTypes.Replace );
			}
		}

		
		/// <summary>
		/// Handles messages passed from Windows to this control. For a full list of message IDs,
		/// see Winuser.h in the SDK or the documentation on MSDN.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			// Control.Handle would create the handle, so messages are only inspected once the
			// inner tree exists.
			if( _dialogTree.Tree.Created )
			{
				// Messages for the inner tree and for the outer control are handled alike.
				if( m.HWnd == _dialogTree.Tree.Handle || m.HWnd == _dialogTree.Handle )
				{
					System.Drawing.Point		p;
					UltraTreeNode				node;

					switch( m.Msg )
					{
						case (int)User32Api.WM_LBUTTONDOWN:
						{
							// LParam packs client x in the low word and y in the high word.
							p = new Point( m.LParam.ToInt32() );
							node = _dialogTree.Tree.GetNodeFromPoint( p );      

							ClearSelection();
							if( node != null )
							{
								_dialogTree.SelectTreeNode( node );

								// Now we have to check to see if we should expand or collapse
								// the node.
								if( IsNodeExpander( p ) )
								{
									// Expanding or collapsing is done here explicitly, after the
									// click has been handled.
									node.Toggle();
								}

								_mouseDownNode = true;
								_down = false;
								_dragPageNode = _dialogTree.SelectedPageNode;
								// There is no drag threshold. Any later move to a different
								// position starts the drag.
								_startDragPos = new System.Drawing.Point( m.LParam.ToInt32() );
							}
							// Hands the message straight to the control instead of the designer's
							// default handling.
							BaseWndProc( ref m );
							return;
						}

						case (int)User32Api.WM_MOUSEMOVE:
						{
							if( _mouseDownNode && _dragPageNode != null )
							{
								if( !_startDragPos.Equals( new System.Drawing.Point( m.LParam.ToInt32() ) ) )
								{
									// Dragging NOW!!!!
									_down = true;

									CyPageNode	tempDropTargetNode = _dialogTree.GetPageNodeAt( new System.Drawing.Point( m.LParam.ToInt32() ) );
									// The highlight changes only when the target changes. The old
									// one is cleared first, so at most one node stays highlighted.
									if( tempDropTargetNode != _dropTargetNode )
									{
										if( _dropTargetNode != null )
										{
											DropHilite( _dropTargetNode, false );
										}
										if( tempDropTargetNode != null )
										{
											DropHilite( tempDropTargetNode, true );
										}
										_dropTargetNode = tempDropTargetNode;
									}
								}
							}

							base.WndProc( ref m );
							return;
						}

						case (int)User32Api.WM_LBUTTONUP:
						{
							if( _down )
							{
								if( _dragPageNode != null )
								{
									int		keystate = m.WParam.ToInt32();
									bool				dropAsChild;

									// The Ctrl key state at release decides: child of the target,
									// or placed at the target's index among its siblings.
									if( ( keystate & User32Api.MK_CONTROL ) != 0 )
									{
										dropAsChild = true;
									}
									else
									{
										dropAsChild = false;
									}

									// Now move the selected TreeNode to the this new parent
									DoDragDrop( _dragPageNode, _dropTargetNode, dropAsChild );

									// DoDragDrop returns early on a null, equal or descendant
									// target. The highlight is still cleared afterwards.
									if( _dropTargetNode != null )
									{
										DropHilite( _dropTargetNode, false );
									}
								}
							}

							// Drag state resets on every left button up, whether or not a drag
							// took place.
							_mouseDownNode = false;
							_down = false;
							_dragPageNode = null;
							_dropTargetNode = null;

							base.WndProc( ref m );
							return;
						}

						// Like left button down, this goes straight to the control.
						case (int)User32Api.WM_RBUTTONDOWN:
						{
							BaseWndProc( ref m );
							return;
						}

						case (int)User32Api.WM_RBUTTONUP:
						{
							p = new System.Drawing.Point( m.LParam.ToInt32() );
							Point		screenPt = _dialogTree.PointToScreen( p );
							node = _dialogTree.Tree.GetNodeFromPoint( p );      

							_dialogTree.SelectTreeNode( node );

							ClearSelection();
							// Coordinates here are screen coordinates, taken from the click
							// position.
							_menuCommandService.ShowContextMenu( MenuCommands.SelectionMenu, screenPt.X, screenPt.Y );

							BaseWndProc( ref m );
							return;
						}

						default:
						{
							base.WndProc( ref m );
							return;
						}
					}
				}
			}

			base.WndProc( ref m );
		}

		/// <summary>
		/// Selects the passed page node as a designer selection service selection.
		/// </summary>
		/// <param name="page"></param>
		protected void SelectPage( CyPageNode page )
		{
			// Replaces the whole designer selection with the page's component.
			object[]		nextSel = new object[1];
			nextSel[0] = page.DialogPage;
			_selectionService.SetSelectedComponents( nextSel, SelectionTypes.Replace );
		}

		/// <summary>
		/// Updates the enabled state of the designer verbs depending on which pages are selected.
		/// </summary>
		protected void UpdateMenuCommands()
		{
			// With no page selected, only "add" stays enabled, even though OnAddPageAsChild also
			// handles a null selection.
			if( _dialogTree.SelectedPageNode == null )
			{
				_verbs[ 0 ].Enabled = true;
				_verbs[ 1 ].Enabled = false;
				_verbs[ 2 ].Enabled = false;
			}
			else
			{
				// A page is selected
				_verbs[ 0 ].Enabled = true;
				_verbs[ 1 ].Enabled = true;
				_verbs[ 2 ].Enabled = true;
			}
		}

		/// <summary>
		/// The point arrives in screen coordinates. Returning true passes mouse input at that point
		/// to the control instead of the designer.
		/// </summary>
		protected override bool GetHitTest( System.Drawing.Point point )
		{
			System.Drawing.Point		p = _dialogTree.Tree.PointToClient( point );
			return _dialogTree.Tree.Bounds.Contains( p );
		}


		/// <summary>
		/// Handles the <see cref="ControlDesigner.OnDragDrop"/> event. Drops a new component
		/// on the control at the drop point from the toolbox.
		/// </summary>
		/// <param name="de"></param>
		protected override void OnDragDrop( DragEventArgs de )
		{
			base.OnDragDrop(de);
			
			// First we should determine if the object is a toolboxitem ...
			if( _toolboxService.IsToolboxItem( de.Data, _designerHost ) )
			{
				// The target collection is chosen, and the highlight removed, before the type
				// checks below run.
				CyPageNodeCollection	pageNodes = null;

				// Is there a page node where the drop occurred?
				if( _dropPad == null )
				{
					// No, so let's add the page to the top level pages of the tree.
					pageNodes = _dialogTree.PageNodes;
				}
				else
				{
					// Yes, but is this a child or a sibling that the dragged control will be added
					// to the tree at?
					if( ( de.KeyState & (int)User32Api.MK_CONTROL ) != 0 )
					{
						// Child
						pageNodes = _dropPad.PageNodes;
					}
					else
					{
						// Sibling
						pageNodes = _dropPad.Parent.PageNodes;
					}

					// No longer hilite the node dropped on because the drop has now completed.
					DropHilite( _dropPad, false );
				}

				// Check to see if the tool is actually a page type.
				Type		componentType = Type.GetType( _toolboxService.DeserializeToolboxItem( de.Data, _designerHost ).TypeName );
				// Applies the same rule as OnDragEnter: only dialog page types are created.
				if( !typeof( CyDialogPage ).IsAssignableFrom( componentType ) )
				{
					DialogResult		result = MessageBox.Show( "Only pages can be added to a dialog tree control." );
					return;
				}

				// Shared dialog page types are refused here as well.
				if( typeof( CySharedDialogPage ).IsAssignableFrom( componentType ) )
				{
					DialogResult		result = MessageBox.Show( "You cannot add shared dialog pages to a dialog tree control." );
					return;
				}
			
				// All is well, so create a component on the design surface ...
				string		newPageName = GenerateNewPageName();
				// The actual dragged type is created, so page subclasses keep their own type.
				CyDialogPage	newPage = _designerHost.CreateComponent( componentType, newPageName ) as CyDialogPage;
				newPage.Text = newPageName;

				CyPageNode		ann = pageNodes.Add( newPage );
				_dialogTree.SelectedPageNode = ann;

				// Tells the toolbox that the selected item has been consumed.
				_toolboxService.SelectedToolboxItemUsed();

				// The designer must raise these events so that changes to the component
				// are persisted at design time by the designer host.
				RaiseComponentChanging( TypeDescriptor.GetProperties( typeof( CyDialogTree ) )[ "PageNodes" ] );
				RaiseComponentChanged( TypeDescriptor.GetProperties( typeof( CyDialogTree ) )[ "PageNodes" ], null, null );			
			}

			// Cleared so the next drag does not start with a stale drop target.
			_dropPad = null;
		}

		/// <summary>
		/// Handles the <see cref="ControlDesigner.OnDragEnter"/> event. Determines which 
		/// cursor to show if the object can be dragged on to the control.
		/// </summary>
		/// <param name="de"></param>
		protected override void OnDragEnter( DragEventArgs de)
		{
			base.OnDragEnter(de);
			
			// Get the data to be dragged
			IDataObject		objData = de.Data;

			// Determine whether it's a toolboxitem - in which case we can add to our designer ...
			if( !_toolboxService.IsToolboxItem( objData ) )
			{
				de.Effect = DragDropEffects.None;
			}
			else
			{
				// And whether it has an acceptable control type
				Type		componentType = Type.GetType( _toolboxService.DeserializeToolboxItem( objData ).TypeName );
				// Type.GetType yields null when the type name cannot be resolved, and the drag is
				// then refused.
				if( componentType == null )
				{
					de.Effect = DragDropEffects.None;
				}
				else
				{
					// Give user feedback on dragging an object over the control.
					// Only non-shared dialog pages are accepted here.
					if( typeof( CyDialogPage ).IsAssignableFrom( componentType ) )
					{
						if( typeof( CySharedDialogPage ).IsAssignableFrom( componentType ) )
						{
							de.Effect = DragDropEffects.None;
						}
						else
						{
							de.Effect = DragDropEffects.Copy;
						}
					}
					else
					{
						de.Effect = DragDropEffects.None;
					}
				}
			}
		}

		/// <summary>
		/// Handles the <see cref="ControlDesigner.OnDragOver"/> event. Highlights page
		/// nodes in the tree as the user drags controls over the tree.
		/// </summary>
		/// <param name="de"></param>
		protected override void OnDragOver( DragEventArgs de )
		{		
			// DragEventArgs X and Y are screen coordinates. They are converted to the inner tree's
			// client space before the node lookup.
			base.OnDragOver(de);
			Point				treeLocation = new Point( de.X, de.Y );

			// Highlight the drop node
			treeLocation = _dialogTree.Tree.PointToClient( treeLocation );
			CyPageNode		newDropPad = _dialogTree.GetPageNodeAt( treeLocation );
			if( newDropPad != _dropPad )
			{
				if( newDropPad != null )
				{
					// Highlight new dropPad
					DropHilite( newDropPad, true );
				}

				if( _dropPad != null )
				{
					// Remove highlighting to prevent multiple hilites
					DropHilite( _dropPad, false );
				}
			}

			// Assigned on every call, so moving off all nodes stores null. A drop there then goes
			// to the top level.
			_dropPad = newDropPad;
		}

		/// <summary>
		/// Highlights or de-highlights the passed page node depending on the passed state.
		/// </summary>
		/// <param name="pageNode">The page node to alter.</param>
		/// <param name="hilite"><c>true</c> to highlight the passed <seealso cref="CyPageNode"/>, <c>false</c> to un-highlight it.</param>
		protected void DropHilite( CyPageNode pageNode, bool hilite )
		{
			// Page nodes without a tree node are ignored. Un-highlighting restores the inner
			// tree's colors, not any earlier per-node colors.
			if( pageNode.CTreeNode != null )
			{
				if( hilite )
				{
					pageNode.CTreeNode.Override.NodeAppearance.BackColor = SystemColors.Highlight;
					pageNode.CTreeNode.Override.NodeAppearance.ForeColor = SystemColors.HighlightText;
				}
				else
				{
					pageNode.CTreeNode.Override.NodeAppearance.BackColor = _dialogTree.Tree.BackColor;
					pageNode.CTreeNode.Override.NodeAppearance.ForeColor = _dialogTree.Tree.ForeColor;
				}
			}
		}

		/// <summary>
		/// Genereates a new page name for this dialog tree control.
		/// </summary>
		/// <returns>A new page name as a string.</returns>
		protected string GenerateNewPageName()
		{
			// Returns the first free "_tPageN", counting from 1. If _tPage1 and _tPage2 exist, the
			// result is _tPage3. If only _tPage2 exists, gaps are reused and the result is
			// _tPage1.
			int			count = 1;
			bool		exists = false;

			IReferenceService referenceService = GetService( typeof( IReferenceService ) ) as IReferenceService;
			string		name = string.Empty;

			do
			{
				name = "_tPage" + count.ToString();
				exists = referenceService.GetReference( name ) != null;

				count++;
			}
			while( exists );

			return name;
		}

		/// <summary>
		/// Gets all the child pages for this page node.
		/// </summary>
		/// <param name="selectablePage">The <see cref="CyPageNode"/> whose child pages are collected.</param>
		/// <returns>An array of all the child pages.</returns>
		private CyPageNode[] GetSelectableChildPageNodes( CyPageNode selectablePage )
		{
			// Depth-first, with each parent listed before its own descendants. The node passed in
			// is not part of the result.
			ArrayList	outList = new ArrayList();
			GetSelectableChildPageNodes( selectablePage, outList );

			CyPageNode[]	output = new CyPageNode[ outList.Count ];
			outList.CopyTo( output );

			return output;
		}

		/// <summary>
		/// Recursively collects the child pages of the passed page.
		/// </summary>
		/// <param name="selectablePage">The parent page whose children will be added to the list.</param>
		/// <param name="list">An <see cref="ArrayList"/> receiving all the child pages.</param>
		private void GetSelectableChildPageNodes( CyPageNode selectablePage, ArrayList list )
		{
			foreach( CyPageNode childPage in selectablePage.PageNodes )
			{
				list.Add( childPage );
				GetSelectableChildPageNodes( childPage, list );
			}
		}

		#endregion

		#region " Events "
		
		/// <summary>
		/// The <see cref="ControlDesigner.OnContextMenu"/> event.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		protected override void OnContextMenu( int x, int y )
		{
			// Refreshes the verbs' enabled state before the menu appears.
			UpdateMenuCommands();
		}

		#endregion

		#region " Types "

		/// <summary>
		/// Tree view hit test flags.
		/// </summary>
		[Flags]
		private enum UITVHitTestFlags : int
		{
			TVHT_ABOVE = 256,
			TVHT_BELOW = 512,
			TVHT_TOLEFT = 2048,
			TVHT_TORIGHT = 1024,
			TVHT_NOWHERE = 1,
			/// <summary>
			/// 70 is the combination ONITEMICON (2) + ONITEMLABEL (4) + ONITEMSTATEICON (64). Only
			/// TVHT_ONITEMBUTTON is tested in this class.
			/// </summary>
			TVHT_ONITEM = 70,
			TVHT_ONITEMBUTTON = 16,
			TVHT_ONITEMICON = 2,
			TVHT_ONITEMINDENT = 8,
			TVHT_ONITEMLABEL = 4,
			TVHT_ONITEMSTATEICON = 64,
			TVHT_ONITEMRIGHT = 32,
		}

		#endregion
	}
}
