#region Namespaces

using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Settings = Brivelin.CyCore.Settings;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Application = Brivelin.CyCore.Application;

#endregion


namespace Brivelin.CyDocMan
{
	/// <summary>
	/// A DocumentViewer control to show hierarchyical drving objects.
	/// </summary>
	[ToolboxItem(true)]
	public partial class DocumentViewer : UserControl, ISupportInitialize
	{
		/// <summary>
		/// Default color for empty book label
		/// </summary>
		private static readonly Color color_normal = Color.Black;

		/// <summary>
		/// Alert color for empty book label when editing label
		/// </summary>
		private static readonly Color color_alert = Color.IndianRed;

		/// <summary>
		/// Component designer object.
		/// </summary>
		private IContainer components;

		/// <summary>
        /// Book tree.
        /// </summary>
		private UltraTree ultraTree1;
		
		/// <summary>
		/// Book tool bar manager.
		/// </summary>
		private UltraToolbarsManager hierarchyTBManager;

		/// <summary>
		/// Toolbarmanager's toolbar dock area left.		
		/// </summary>
		private UltraToolbarsDockArea hierarchyToolbarsDockAreaLeft;

		/// <summary>
		/// Toolbarmanager's toolbar dock area right.		
		/// </summary>
		private UltraToolbarsDockArea hierarchyToolbarsDockAreaRight;

		/// <summary>
		/// Toolbarmanager's toolbar dock area top.		
		/// </summary>
		private UltraToolbarsDockArea hierarchyToolbarsDockAreaTop;

		/// <summary>
		/// Toolbarmanager's toolbar dock area bottom.		
		/// </summary>
		private UltraToolbarsDockArea hierarchyToolbarsDockAreaBottom;

		/// <summary>
        /// Tool bar flags.
        /// </summary>
		private ViewerToolbarFlags toolbarFlags;

		/// <summary>
        /// Indicating whether a document is being loaded.
        /// </summary>
		private bool loadingDocument;

		/// <summary>
        /// Indicating whether a document has been created and its view is not created yet.
        /// </summary>
		private bool creatingDocument;

		/// <summary>
        /// Indicating whether the nodes were already updated by an active document change.
        /// </summary>
		private bool documentActivated;

		/// <summary>
        /// Indicating whether the checking state is being changed by code.
        /// </summary>
		private bool allowUpdateCheckState;

		/// <summary>
        /// Indicating whether the checking state is being distributed to the views.
        /// </summary>
		private bool distributeCheckToTest;

		/// <summary>
		/// Indicating whether or not drawing a floor horizontally in a multiple level floor building.
		/// </summary>
		private Settings.eToolBarSetting drawFloorHorizontallyCheckBoxValue = Settings.eToolBarSetting.ToolBarOption1;

		/// <summary>
		/// DocMan constructor
		/// </summary>
		public DocumentViewer()
		{
			// This call required by the designer.
			InitializeComponent();

			// Register events
			// Register document events
			Application.DocManager.DocumentLoading += RaiseDocumentLoading;
			// Loading, creating and closing each set or clear the loadingDocument and
			// creatingDocument flags. Those flags decide whether the view and active-document
			// events add nodes, update them or are ignored.
			Application.DocManager.DocumentLoaded += RaiseDocumentLoaded;
			Application.DocManager.DocumentCreated += RaiseDocumentCreated;
			Application.DocManager.DocumentClosed += RaiseDocumentClosed;
			// Register view events
			Application.DocManager.ViewCreated += RaiseViewCreated;
			// Active-document and active-view changes fire in sequence. documentActivated prevents
			// the nodes from being refreshed twice for a single switch.
			Application.DocManager.ActiveDocumentChanged += RaiseActiveDocumentChanged;
			Application.DocManager.ActiveViewChanged += RaiseActiveViewChanged;
			Application.DocManager.ViewClosed += RaiseViewClosed;
			Application.DocManager.ViewVisibilityChanged += RaiseViewVisibilityChanged;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// components is disposed only for an explicit Dispose. The finalizer path only calls
			// the base class.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}

				// Unregister document and view events
				Application.DocManager.DocumentLoading -= RaiseDocumentLoading;
				Application.DocManager.DocumentLoaded -= RaiseDocumentLoaded;
				Application.DocManager.DocumentCreated -= RaiseDocumentCreated;
				Application.DocManager.DocumentClosed -= RaiseDocumentClosed;
				Application.DocManager.ViewCreated -= RaiseViewCreated;
				Application.DocManager.ActiveDocumentChanged -= RaiseActiveDocumentChanged;
				Application.DocManager.ActiveViewChanged -= RaiseActiveViewChanged;
				Application.DocManager.ViewClosed -= RaiseViewClosed;
				Application.DocManager.ViewVisibilityChanged -= RaiseViewVisibilityChanged;
			}

			base.Dispose(disposing);
		}

		/// <summary>
        /// Gets or sets tool bar flags.
        /// </summary>
		[
		DefaultValue(ViewerToolbarFlags.None),
		Category("DocumentViewer"),
		Description("Indicating which toolbar items should not be visible.")
		]
		public ViewerToolbarFlags ToolbarFlags
		{
			get
			{
				return toolbarFlags;
			}
			set
			{
				// Do nothing if the new value equals the old one.
				if (toolbarFlags == value)
				{
					return;
				}

				// Set new value.
				toolbarFlags = value;
			}
		}

		/// <summary>
        /// Gets toolbars manager.
        /// </summary>
		public UltraToolbarsManager ToolbarsManager
		{
			get
			{
				return hierarchyTBManager;
			}
		}

		/// <summary>
		/// Starts the initialization of the control.
		/// </summary>
		public void BeginInit()
		{
		}

		/// <summary>
		/// Completes the control initialization.
		/// </summary>
		public void EndInit()
		{
		}

		/// <summary>
        /// Delegate method after a building is changed.
        /// </summary>
		void RaiseDocumentBaseObjectModified(Document SenderL, BaseObjectEventArgs EventArgsL)
		{
			// Do nothing while a document is being created.
			if (creatingDocument)
			{
				return;
			}

			// Add new story or swithing story
			if (EventArgsL.Description == BaseObjectEventDescription.ObjectDocInserted)
			{
				// Refresh nodes for a new building, story or foil.
				if (EventArgsL.Sender is BBuilding || EventArgsL.Sender is BStory || EventArgsL.Sender.GetType().IsSubclassOf(typeof(BFoil)))
				{
					UpdateDocumentNode(SenderL);
				}
			}
			// Switching foil/story
			else if (EventArgsL.Description == BaseObjectEventDescription.EO_Select)
			{
				// Switch foil from hierarchy control directly.
				if (EventArgsL.Sender is BBuilding || EventArgsL.Sender is BStory || EventArgsL.Sender.GetType().IsSubclassOf(typeof(BFoil)))
				{
					// allowUpdateCheckState stays set while the active story and foil are switched
					// and the nodes refresh. This makes RaiseBeforeCheck ignore the check changes
					// that result, so they don't hide or show views.
					allowUpdateCheckState = true;

					BFoil FoilL = EventArgsL.Sender as BFoil;

					if (FoilL != null)
					{
						BStory StoryL = AECManager.GetStoryFromFoil(FoilL.Document, FoilL);
						if (StoryL != null)
						{
							BBuilding BuildingL = StoryL.Parent as BBuilding;
							if (BuildingL != null)
							{
								// The story is made current on its building before every view's
								// active foil is set, so the building and the views agree on the
								// selected layer.
								BuildingL.CurrentStory = StoryL;
							}
						}
						foreach (IView ViewL in FoilL.Document.Views)
						{
							ViewL.ViewMap.ActiveFoil = FoilL;
						}
					}

					// Reset control nodes to correct state.
					UpdateDocumentNode(SenderL);
					allowUpdateCheckState = false;
				}
			}
			// Modify/changes type one document/story/building object.
			else if (EventArgsL.Description == BaseObjectEventDescription.ObjectChanged)
			{
				// Change view case.
				if (EventArgsL.Sender is BView)
				{
					UpdateDocumentNode(SenderL);
					UpdateViewNames(SenderL);
				}
				// Change foil type case.
				else if (EventArgsL.Sender is BFoil)
				{
					BFoil FoilL = EventArgsL.Sender as BFoil;
					BFoil FoilNewL = EventArgsL.Data as BFoil;
					if (FoilL != null && FoilNewL != null)
					{
						BStory StoryL = AECManager.GetStoryFromFoil(SenderL, FoilL);
						if (StoryL != null)
						{
							// Remove and insert foil immediately to have story layer indeces switched.
							StoryL.RemoveFoil(FoilL, true, Document.UndoMode.None);
							StoryL.AddFoil(FoilNewL);
						}
						foreach (IView ViewL in SenderL.Views)
						{
							ViewL.ViewMap.ActiveFoil = FoilNewL;
						}
					}

					// Refresh control nodes.
					UpdateDocumentNode(SenderL);
					// Update foil view's name.
					UpdateViewNames(SenderL);
				}
				// Change story type case.
				else if (EventArgsL.Sender is BStory)
				{
					BStory StoryL = EventArgsL.Sender as BStory;
					BStory StoryNewL = EventArgsL.Data as BStory;
					if (StoryL != null && StoryNewL != null)
					{
						allowUpdateCheckState = true;

						BBuilding BuildingL = StoryL.Building;
						if (BuildingL != null)
						{
							// Remove and insert story immediately to have story layer indeces switched.
							BuildingL.RemoveStory(StoryL, true, false);
							StoryNewL.ReInsertIndex = StoryL.ReInsertIndex;
							BuildingL.AddStory(StoryNewL);
							BEnvironment EnvironmentL = BuildingL.Parent as BEnvironment;
							if (EnvironmentL != null)
							{
								if (EnvironmentL.Terrain.TerrainObject != null)
								{
									double minHL = (StoryL.Level + StoryL.Height);
									double maxHL = (StoryNewL.Level + StoryNewL.Height);
									// The terrain is rebuilt only when the old or the new story
									// spans the terrain top level, meaning its level is below the
									// top and its level plus height reaches it. For example, with
									// the top at 0, a story at -3 with height 3 gives -3 < 0 and 0
									// >= 0, so it triggers a rebuild.
									if ((StoryL.Level < EnvironmentL.Terrain.TopLevel && minHL >= EnvironmentL.Terrain.TopLevel) ||
										(StoryNewL.Level < EnvironmentL.Terrain.TopLevel && maxHL >= EnvironmentL.Terrain.TopLevel))
									{
										EnvironmentL.Terrain.TerrainObject.Rebuild(false);
									}
								}
							}
							foreach (IView ViewL in SenderL.Views)
							{
								ViewL.ViewMap.ActiveFoil = StoryNewL.CurrentFoil;
							}

							// Reset control nodes to correct state.
							UpdateDocumentNode(SenderL);
						}
						allowUpdateCheckState = false;
					}
				}
				// Change building type case.
				else if (EventArgsL.Sender is BBuilding)
				{
					BBuilding BuildingL = EventArgsL.Sender as BBuilding;
					BEnvironment EnvironmentL = BuildingL.Parent as BEnvironment;
					if (EnvironmentL != null)
					{
						// Remove and insert building immediately to set it the last layer.
						EnvironmentL.RemoveBuilding(BuildingL);
						EnvironmentL.AddBuilding(BuildingL);
					}
					foreach (IView ViewL in SenderL.Views)
					{
						// This assumes the building has a CurrentStory. A building with no current
						// story throws here.
						ViewL.ViewMap.ActiveFoil = BuildingL.CurrentStory.CurrentFoil;
					}

					// Refresh control nodes to correct state.
					UpdateDocumentNode(SenderL);
				}
			}
			// Delete an object.
			else if (EventArgsL.Description == BaseObjectEventDescription.ObjectDeleted)
			{
				// Deleting building.
				if (EventArgsL.Sender is BBuilding)
				{
					BBuilding BuildingL = EventArgsL.Sender as BBuilding;
					BEnvironment EnvironmentL = BuildingL.Parent as BEnvironment;
					if (EnvironmentL != null)
					{
						EnvironmentL.RemoveBuilding(BuildingL);
					}
					
					UpdateDocumentNode(SenderL);
				}
				// Deleting story.
				else if (EventArgsL.Sender is BStory)
				{
					BStory StoryL = EventArgsL.Sender as BStory;
					// This assumes the deleted story still has a Building.
					StoryL.Building.RemoveStory(StoryL, true);

					UpdateDocumentNode(SenderL);
				}
				// Deleting foil.
				else if (EventArgsL.Sender is BFoilAEC)
				{
					BFoilAEC FoilL = EventArgsL.Sender as BFoilAEC;
					bool storyEmptyL = true;
					// When the story still has a Foil, storyEmptyL stays true. Otherwise the
					// document group is searched for another AEC foil of the same story, and if
					// one is found the terrain rebuild and node refresh are skipped.
					if (FoilL.Story.Foil == null)
					{
						foreach (BFoil foilL in SenderL.DocumentGroup.BaseObjectList)
						{
							if (foilL is BFoilAEC)
							{
								if ((foilL as BFoilAEC).Story == FoilL.Story)
								{
									storyEmptyL = false;
									break;
								}
							}
						}
					}

					// Re-draw terrain
					if (storyEmptyL)
					{
						BEnvironment Environment = AECManager.GetEnvironment(SenderL);
						if (Environment != null)
						{
							if (Environment.Terrain.TerrainObject != null)
							{
								Environment.Terrain.TerrainObject.Rebuild(false);
							}
						}

						// Refresh control nodes to correct state.
						UpdateDocumentNode(SenderL);
					}
				}
			}
			// Undo change.
			else if (EventArgsL.Description == BaseObjectEventDescription.ObjectUndoInserted)
			{
				// Undoing add a building.
				if (EventArgsL.Sender is BBuilding)
				{
					BBuilding BuildingL = EventArgsL.Sender as BBuilding;
					BEnvironment EnvironmentL = BuildingL.Parent as BEnvironment;
					if (EnvironmentL != null)
					{
						// Undoing an add puts the building back into its environment and makes its
						// current foil active in every view.
						EnvironmentL.AddBuilding(BuildingL);
					}
					foreach (IView ViewL in SenderL.Views)
					{
						ViewL.ViewMap.ActiveFoil = BuildingL.CurrentStory.CurrentFoil;
					}

					// Refresh control nodes to correct state.
					UpdateDocumentNode(BuildingL.Document);
				}
				// Undoing add a story.
				else if (EventArgsL.Sender is BStory)
				{
					BStory StoryL = EventArgsL.Sender as BStory;
					// This assumes the story still refers to its Building.
					StoryL.Building.AddStory(StoryL);
					BEnvironment EnvironmentL = AECManager.GetEnvironment(SenderL);
					if (EnvironmentL != null)
					{
						if (EnvironmentL.Terrain.TerrainObject != null)
						{
							EnvironmentL.Terrain.TerrainObject.Rebuild(false);
						}
					}
					foreach (IView ViewL in StoryL.Document.Views)
					{
						ViewL.ViewMap.ActiveFoil = StoryL.CurrentFoil;
					}
					
					// Refresh control nodes to correct state.
					UpdateDocumentNode(StoryL.Document);
				}
			}
		}

		/// <summary>
        /// Delegate method before loading a document.
        /// </summary>
		void RaiseDocumentLoading(DocumentCancelEventArgs EventArgsL)
		{
			// This flag blocks RaiseActiveDocumentChanged until RaiseDocumentLoaded adds the
			// document's nodes itself.
			loadingDocument = true;
		}

		/// <summary>
        /// Delegate method after loading a document.
        /// </summary>
		void RaiseDocumentLoaded(DocumentEventArgs EventArgsL)
		{
			loadingDocument = false;
			// The nodes are added before the modification handler is attached. Model events for
			// this document then always find its node in the tree.
			AddDocumentNode(EventArgsL.Document);
			// Register delegate before a story's binding changed.
			EventArgsL.Document.DocumentBaseObjectModified
				+= RaiseDocumentBaseObjectModified;
		}

		/// <summary>
        /// Delegate method after creating a document.
        /// </summary>
		void RaiseDocumentCreated(DocumentEventArgs EventArgsL)
		{
			loadingDocument = false;
			// creatingDocument stays true until the first view is created (RaiseViewCreated).
			// While it is set, model edits are ignored and the active-document change adds the
			// nodes instead.
			creatingDocument = true;
			
			// Register delegate before a story's binding changed.
			EventArgsL.Document.DocumentBaseObjectModified
				+= RaiseDocumentBaseObjectModified;
		}

		/// <summary>
        /// Delegate method after closing a document.
        /// </summary>
		void RaiseDocumentClosed(DocumentEventArgs EventArgsL)
		{
			if (Application.DocList.Count > 0)
			{
				// If other documents stay open, only their nodes are refreshed. If the last one
				// closed, the tree is cleared and the popup menus are reset for an empty tree.
				RefreshDocumentNodes(EventArgsL.Document);
			}
			else
			{
				ultraTree1.Nodes.Clear();
				SetPopupMenus();
			}

			// Remove delegate consiquently to updating book tree.
			EventArgsL.Document.DocumentBaseObjectModified
				-= RaiseDocumentBaseObjectModified;
		}

		/// <summary>
        /// Delegate method after creating a view.
        /// </summary>
		void RaiseViewCreated(ViewEventArgs EventArgsL)
		{
			creatingDocument = false;
		}

		/// <summary>
        /// Delegate method after the active document changed.
        /// </summary>
		void RaiseActiveDocumentChanged(DocumentEventArgs EventArgsL)
		{
			if (loadingDocument)
			{
				return;
			}

			// Add nodes of a newly created document.
			if (creatingDocument)
			{
				AddDocumentNode(EventArgsL.Document);
				return;
			}

			if (GetOpenedViewNode(EventArgsL.Document) == null)
			{
				// Add new nodes if does not exist at all.
				AddDocumentNode(EventArgsL.Document);
			}
			else
			{
				// Update current nodes if does.
				UpdateDocumentNode(EventArgsL.Document);
			}

			// The following RaiseActiveViewChanged reads this flag to skip a second update, then
			// clears it.
			documentActivated = true;
		}

		/// <summary>
        /// Delegate method to update the book after the active view changed. 
        /// </summary>
		void RaiseActiveViewChanged(ViewEventArgs EventArgsL)
		{
			if (!creatingDocument)
			{
				if (!documentActivated && !loadingDocument)
				{
					// Updates current book.
					UpdateDocumentNode(EventArgsL.View.Document);
				}
			}

			// The flag is always cleared, even when no update ran, so only the view change that
			// directly follows a document change gets skipped.
			documentActivated = false;
		}

		/// <summary>
        /// Delegate method to close current view node.
        /// </summary>
		void RaiseViewClosed(ViewEventArgs EventArgsL)
		{
			// Update current nodes.
			if (EventArgsL.View.Document.Views.Count > 0)
			{
				// Updates current book if there are other view opened.
				UpdateDocumentNode(EventArgsL.View.Document);
			}
		}

		/// <summary>
        /// Delegate method to set node acive state when a view is shown.
        /// </summary>
		void RaiseViewVisibilityChanged(ViewEventArgs EventArgsL)
		{
			// distributeCheckToTest is set while check changes are pushed to the views. The
			// visibility changes that result must not set the current node again or redistribute.
			if (EventArgsL.View == null || distributeCheckToTest)
			{
				return;
			}

			// Activate the document node after a view's visibility changed.
			UltraTreeNode NodeL = GetOpenedViewNode(EventArgsL.View.Document);
			if (NodeL == null)
			{
				return;
			}

			SetCurrentNode(EventArgsL.View.ViewMap.ViewMan, NodeL);
			DistributeCheckingState(EventArgsL.View.ViewMap.ViewMan, NodeL);
		}

		/// <summary>
        /// Delegate method when a button is clicked on tool bar.
        /// </summary>
		private void RaiseToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// User clicks an option to switch displaying tool bar only.
			if (e.Tool.Key == "DocViewToolbarSetting")
			{
				SwitchToolbarSetting();
				// The toolbar-setting tool needs no active node, so it is handled before the
				// active-node test.
				return;
			}

			// Return if it is caused by clicking display option.
			if (RaisePopuptoolClickEvents(e.Tool))
			{
				return;
			}

			// Get the current node.
			if (ultraTree1.ActiveNode == null)
			{
				return;
			}
			UltraTreeNode CurrentNodeL = ultraTree1.ActiveNode;

			// Dispatch other events.
			switch (e.Tool.Key)
			{
				// Rename node.
				case "Rename":
					{
						CurrentNodeL.BeginEdit();
					}
					break;
				// Remove node.
				case "Remove":
					{
						RemoveViewNode(CurrentNodeL);
					}
					break;
				// Expand all.
				case "ExpanAll":
					{
						// Both flags stay set while the node status changes and the node expands,
						// so the check events raised during the expansion don't open or hide
						// views.
						allowUpdateCheckState = true;
						distributeCheckToTest = true;
						SetNodeStatus(CurrentNodeL);
						CurrentNodeL.ExpandAll(ExpandAllType.OnlyNodesWithChildren);
						distributeCheckToTest = false;
						allowUpdateCheckState = false;
					}
					break;
				// Add new book.
				case "NewBook":
					{
						NewDocument(CurrentNodeL);
					}
					break;
				// Create new test file and test view from the current view.
				case "NewTest":
					{
						CreateTestFromCurrentView(CurrentNodeL);
					}
					break;
				// Switch to currently opened test file.
				case "OpeningTest":
					{
						SwitchTestFile(CurrentNodeL);
					}
					break;
				// Activate view.
				case "Open":
					{
						ActivateView(CurrentNodeL);
					}
					break;
				// Show scope tree nodes.
				case "ShowEnvironment":
					{
						ShowScopeNode(CurrentNodeL, true);
						break;
					}
				// Hide scope tree nodes.
				case "HideEnvironment":
					{
						ShowScopeNode(CurrentNodeL, false);
						break;
					}
				// Insert building.
				case "InsertBuilding":
					{
						InsertBuilding(CurrentNodeL);
					}
					break;
			}
		}

		/// <summary>
        /// Delegate when right click a node in the treee.
        /// </summary>
		private void RaiseMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Right)
			{
				return;
			}

			// Selected the node where the mouse was right clicked.
			UltraTreeNode NodeL = ultraTree1.GetNodeFromPoint(new Point(e.X, e.Y));
			if (NodeL != null)
			{
				// The node under the cursor is selected and made active before the popup menus are
				// set, so the menu and its commands act on the clicked node.
				NodeL.Selected = true;
				ultraTree1.ActiveNode = NodeL;

				// Dispatch pop up menus.
				SetPopupMenus();
			}
		}

		/// <summary>
        /// Delegate before before drawing a label
        /// </summary>
		void RaiseBeforeLabelEdit(object sender, System.EventArgs e)
		{
			NewDocument(ultraTree1.ActiveNode);
		}

		/// <summary>
        /// Delegate when switch a node selection.
        /// </summary>
		private void RaiseAfterSelect(object sender, SelectEventArgs e)
		{
			if (e.NewSelections.Count == 0)
			{
				return;
			}

			// Set popup menus for right mouse button
			SetPopupMenus();

			// Change to the multiple selected node.
			if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
			{
				SetNodeStatus(e.NewSelections[0]);
			}
		}

		/// <summary>
        /// Delegate after drawing node graphics
        /// </summary>
		private void RaiseAfterDrawNode(object sender, NodeEventArgs e)
		{
		}

		/// <summary>
        /// Delegate after a node get focused (before it is considered as one changed in selection)
        /// </summary>
		private void RaiseSelectionChanged(object sender, NodeEventArgs e)
		{
		}

		/// <summary>
        /// Delegate after editing a label.
        /// </summary>
		private void RaiseAfterLabelEdit(object sender, NodeEventArgs e)
		{
			// Rename a document.
			if (e.TreeNode.Tag is Document)
			{
				Document Document1L = e.TreeNode.Tag as Document;
				// Change document name
				Document1L.DocumentName = e.TreeNode.Text;

				// Reset opened views labels (named as "Document1L.Name - named view's label)
				foreach (IView viewL in Document1L.Views)
				{
					string viewNameL = viewL.ViewMap.ViewFoil.ViewName;
					string newViewNameL = e.TreeNode.Text + Document.docNameViewNameSeperator + viewNameL;
					viewL.ViewName = newViewNameL;
					viewL.ViewMap.UpdateView(ViewUpdateReason.InvalidateView, viewL.ViewMap);
				}
				Application.MDIParent.UpdateTitleBar();

				// Refresh all nodes.
				UpdateDocumentNode(Document1L);

				return;
			}

			// Rename a view.
			if (e.TreeNode.Tag is IView)
			{
				IView ViewL = e.TreeNode.Tag as IView;
				Document DocumentL = ViewL.Document;
				BView BViewL = ViewL.ViewMap.ViewFoil;
				// An undo entry is added only when none is open yet, so the rename joins an entry
				// that is already in progress.
				if (DocumentL.DocUndoManager.CurrentEntry == null)
				{
					DocumentL.DocUndoManager.AddOneEntry(UndoManager.UndoType.Changed, BViewL);
				}

				// Set view name
				string newViewName = "";
				// The node text may hold "BookName<separator>ViewName". Without a separator only
				// the view name was typed, so the node label is rebuilt with the current document
				// name in front.
				int separatorIndex = e.TreeNode.Text.IndexOf(Document.docNameViewNameSeperator);
				if (separatorIndex < 0)
				{
					newViewName = e.TreeNode.Text;
					e.TreeNode.Text = DocumentL.DocumentName + Document.docNameViewNameSeperator + newViewName;
				}
				else // Default "BookName - ViewName" case (Book name should be parent node's name).
				{
					newViewName = e.TreeNode.Text.Substring(separatorIndex + Document.docNameViewNameSeperator.Length);
					// Keeps the text before the separator, so for "Book - Plan" with a " - "
					// separator the document name becomes "Book".
					DocumentL.DocumentName = e.TreeNode.Text.Substring(0, separatorIndex);
				}

				BViewL.ViewName = newViewName;
				ViewL.ViewName = e.TreeNode.Text;
				ViewL.ViewMap.UpdateView(ViewUpdateReason.InvalidateView, ViewL.ViewMap);

				// Refresh all nodes.
				UpdateDocumentNode(DocumentL);

				return;
			}

			// Modify the name of a story
			if (e.TreeNode.Tag is BStory)
			{
				BStory storyL = e.TreeNode.Tag as BStory;
				if (storyL != null)
				{
					storyL.Props.ObjectName = e.TreeNode.Text;
				}

				return;
			}

			// Modify the name of a foil.
			if (e.TreeNode.Tag is BFoil || e.TreeNode.Tag is BFoilAEC)
			{
				BFoil foilL = e.TreeNode.Tag as BFoil;
				if (foilL != null)
				{
					if (foilL.Document.DocUndoManager.CurrentEntry == null)
					{
						foilL.Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Changed, foilL);
					}

					foilL.Name = e.TreeNode.Text;
				}

				return;
			}

			// Modify the name of a building.
			if (e.TreeNode.Tag is BBuilding)
			{
				BBuilding bldTagL = e.TreeNode.Tag as BBuilding;
				if (bldTagL != null)
				{
					bldTagL.Props.ObjectName = e.TreeNode.Text;
				}

				return;
			}

			// Modify the name of an apartment.
			if (e.TreeNode.Tag is BApartment)
			{
				BApartment apartmentL = e.TreeNode.Tag as BApartment;
				if (apartmentL != null)
				{
					apartmentL.Props.ObjectName = e.TreeNode.Text;
				}

				// Refresh rooms
				foreach (BRoom roomL in apartmentL.Props.Rooms)
				{
					roomL.FireChangedEvent(false);
				}
			}
		}

		/// <summary>
        /// Delegate before checking node state.
        /// </summary>
		private void RaiseBeforeCheck(object sender, NodeEventArgs e)
		{
			// Do nothing while the checking state is changed or distributed by code.
			if (allowUpdateCheckState || distributeCheckToTest)
			{
				return;
			}

			// Get active view map.
			IViewMap viewMapL = Application.ActiveViewMap;
			if (viewMapL == null)
			{
				// Not active because this is triggered by showing a view (no activateion happened).
				// Simply get visible view in the document node and do the same thing as showing case.
				viewMapL = GetViewMap(e.TreeNode);
			}
			if (viewMapL == null)
			{
				return;
			}

			// Check whether or not it is last opened document
			bool allowChangeL = true;

			ViewMan ViewManL = viewMapL.ViewMan;
			IView ViewL = e.TreeNode.Tag as IView;

			// Count opend view count
			int visibleView = 0;
			foreach (IView viewL in ViewManL.ViewManDoc.Views)
			{
				if (viewL.ViewMap.ViewForm.Visible)
				{
					visibleView++;
				}
			}

			// Check to ensure that there is always at least one view opened or visible (case switching bottom panel)
			if (e.TreeNode.CheckedState == CheckState.Unchecked && ViewL != null)
			{
				// Do not allow hiding view if there
				// a. are no other view in document and no other visible view globally
				// b. are other view in the document but no other visible view globally
				if (ViewManL.ViewManDoc.Views.Count <= 1 || visibleView <= 1)
				{
					allowUpdateCheckState = true;
					e.TreeNode.CheckedState = CheckState.Checked;
					allowChangeL = false;
					allowUpdateCheckState = false;
				}
			}

			if (allowChangeL)
			{
				// Do open/close view while checking.
				distributeCheckToTest = true;
				CheckViewNode(ViewManL, e.TreeNode, e.TreeNode.CheckedState == CheckState.Checked);
				UltraTreeNode DocumentNodeL = GetOpenedViewNode(ViewManL.ViewManDoc);
				SetCurrentNode(ViewManL, DocumentNodeL);
				// Adjust visibility
				ViewManL.AdjustVisibility();
				distributeCheckToTest = false;
			}
		}

		/// <summary>
		/// Sets the toolbar(s)...
		/// </summary>
		private void InitializeToolbarOptionSetting()
		{
			// Set the toolbar.
			hierarchyTBManager.Toolbars["TB_Document"].DockedColumn = 1;
			hierarchyTBManager.Toolbars["TB_Document"].Visible = true;

			hierarchyTBManager.Toolbars["TB_Document"].Tools["ExpanAll"].SharedProps.Visible = true;
			hierarchyTBManager.Toolbars["TB_Document"].Tools["NewBook"].SharedProps.Visible = true;

			hierarchyTBManager.Toolbars["DocViewToolbarSetting"].DockedColumn = 2;
			hierarchyTBManager.Toolbars["DocViewToolbarSetting"].Visible = true;
			SetToolbarOptionsChecked(
				hierarchyTBManager.Toolbars["DocViewToolbarSetting"].Tools["OpeningTest"],
				drawFloorHorizontallyCheckBoxValue);

			// Call the popup menu default created by desiner.
			hierarchyTBManager.SetContextMenuUltra(ultraTree1, "popup_Document");
		}

		/// <summary>
		/// Sets the toolbar(s) for AEC Environment viewing
		/// </summary>
		/// <param name="EnvironmentL"></param>
		private void InitializeToolbarOptionSetting( BEnvironment EnvironmentL)
		{
			// Set the toolbar.
			hierarchyTBManager.Toolbars["TB_Document"].DockedColumn = 1;
			hierarchyTBManager.Toolbars["TB_Document"].Visible = true;

			hierarchyTBManager.Toolbars["TB_Document"].Tools["ExpanAll"].SharedProps.Visible = true;
			hierarchyTBManager.Toolbars["TB_Document"].Tools["NewBook"].SharedProps.Visible = true;
			// "NewTest" is shown only when the environment has more than one building.
			hierarchyTBManager.Toolbars["TB_Document"].Tools["NewTest"].SharedProps.Visible
				= EnvironmentL.Buildings.Count > 1 ? true : false;

			hierarchyTBManager.Toolbars["TB_Scope"].DockedColumn = 2;

			SetToolbarOptionsChecked(
				hierarchyTBManager.Toolbars["TB_Scope"].Tools["ShowEnvironment"],
				drawFloorHorizontallyCheckBoxValue);
			SetToolbarOptionsChecked(
				hierarchyTBManager.Toolbars["TB_Scope"].Tools["HideEnvironment"],
				drawFloorHorizontallyCheckBoxValue);
			SetToolbarOptionsChecked(
				hierarchyTBManager.Toolbars["TB_Scope"].Tools["Open"],
				drawFloorHorizontallyCheckBoxValue);

			// Call the popup menu default created by desiner.
			hierarchyTBManager.SetContextMenuUltra(ultraTree1, "popup_Application");
		}
	}
}
