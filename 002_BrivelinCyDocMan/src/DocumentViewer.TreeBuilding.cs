using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;

using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win;

using Brivelin.CyCore;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.PrilaZo;

using Application = Brivelin.CyCore.Application;
using Settings = Brivelin.CyCore.Settings;

namespace Brivelin.CyDocMan
{
    /// <summary>
    /// This user control displays the current document and its associated views in a tree view.  In so doing
    /// provides the user a simple way to manipulate associated view items.
    /// </summary>
    public partial class DocumentViewer : System.Windows.Forms.UserControl, ISupportInitialize
    {
        #region Private Methods

        /// <summary>
        /// Adds a single view to the DocumentViewer
        /// </summary>
        /// <param name="parentNode">The parent node to add this view node to.</param>
        /// <param name="viewRootNode">The view root node of the tree.</param>
        /// <param name="view">The view to add to the parent node</param>
        private void AddViewNode(UltraTreeNode parentNode, UltraTreeNode viewRootNode, IView view)
        {
            // The key is the view GUID prefixed with the document GUID, so the same view GUID in
            // two open documents gives two distinct tree keys.
            string s = view.ViewGuid.ToString();

            // Only a parent tagged with a Document gets a view node; any other parent leaves
            // newNode null, and the method returns without adding anything.
            Document doc = parentNode.Tag as Document;
            if (doc != null)
                s = doc.DocumentGuid.ToString() + s;


            UltraTreeNode newNode = null;
            BView viewFoil = view.ViewMap.ViewFoil;

            // Adding a key that already exists in the collection throws. That case is logged, and
            // the view is left out of the tree.
            try
            {
                if (doc != null)
                    newNode = viewRootNode.Nodes.Add(s, viewFoil.ViewName);
            }
            catch (Exception e)
            {
                Logging.Log(null, "GEN_NullTreeNameError", e, LoggingType.Debug);
                return;
            }

            if (newNode == null) return;

            Bitmap image = null;
            if (view.ViewMap.ViewMan is ViewManTopView)
            {
                image = ResourceHelper.LoadBitmap("FormIconXYView.bmp");
                newNode.LeftImages.Add(image);
            }
            else if (view.ViewMap.ViewMan is ViewMan3D)
            {
                image = ResourceHelper.LoadBitmap("FormIcon3DView.bmp");
                newNode.LeftImages.Add(image);
            }
            else if (view.ViewMap.ViewMan is ViewManSection)
            {
                image = ResourceHelper.LoadBitmap("FormIconSectionView.bmp");
                int imageIndex = newNode.LeftImages.Add(image);
            }
            else if (view.ViewMap.ViewMan is ViewManGraphics)
            {
                image = ResourceHelper.LoadBitmap("BITMAP_GRAPHICSEDITOR_SMALL.png");

                int imageIndex = newNode.LeftImages.Add(image);
            }
            else
            {
                // Views of any other kind use the form's icon scaled to 16x16.
                image = new Bitmap(view.ViewMap.ViewForm.Icon.ToBitmap(), 16, 16);
                newNode.LeftImages.Add(image);
            }

            newNode.Override.LabelEdit = DefaultableBoolean.True;

            newNode.Override.NodeStyle = NodeStyle.CheckBox;
            // The checkbox follows the view form's current visibility: checked when shown,
            // unchecked when hidden.
            newNode.CheckedState = CheckState.Checked;
            if (!view.ViewMap.ViewForm.Visible)
                newNode.CheckedState = CheckState.Unchecked;

            // The tag holds the IView itself. GetViewMap relies on this to resolve a view node
            // back to its view map.
            newNode.Tag = view;

        }

	/// <summary>
	/// Adds a single DWG node to the tree underneath the specified group
	/// </summary>
	/// <param name="ftNode"></param>
        /// <param name="groupNode"></param>
        /// <param name="group"></param>
        private void AddFoilNode(UltraTreeNode ftNode, UltraTreeNode groupNode, BFoil group)
        {
            // The document GUID prefix keeps this key apart from the same foil GUID under another
            // document. With no document on ftNode, the bare foil GUID is used.
            string s = group.ObjectGuid.ToString();

            Document doc = ftNode.Tag as Document;
            if (doc != null)
                s = doc.DocumentGuid.ToString() + s;

            UltraTreeNode dwgNode = groupNode.Nodes.Add(s, group.Name);

            AddBaseObject(dwgNode, true, ResourceHelper.LoadBitmap("GroupObjectPlus.png"), group, DefaultableBoolean.True);
            // Layer nodes are still built when the toolbar setting is off, only hidden, so turning
            // it on needs no rebuild.
            if (this.m_newViewSetting != Settings.eToolBarSetting.visible)
                dwgNode.Visible = false;
            else dwgNode.Visible = true;
            dwgNode.CheckedState = CheckState.Checked;

            // The box starts checked and is cleared only if the foil is in the active view's
            // ExcludedFoils. With no active view map, IsGroupChecked returns false, so the box
            // ends up unchecked.
            if (!IsGroupChecked(null, group))
            {
                dwgNode.CheckedState = CheckState.Unchecked;
            }
        }

        /// <summary>
        /// Add a story node to the tree below the specified node.
        /// </summary>
        /// <param name="ftNode"></param>
        /// <param name="envNode"></param>
        /// <param name="story"></param>
        private void AddAecStory(UltraTreeNode ftNode, UltraTreeNode envNode, BStory story)
        {
            string s = story.ObjectGuid.ToString();
            Document doc = ftNode.Tag as Document;
            if (doc != null)
                s = doc.DocumentGuid.ToString() + s;

            UltraTreeNode storyNode;

            // If a node with this key exists, it is removed and a new one is inserted at the same
            // index. This keeps the story's position among its siblings and drops its old foil
            // children before they are re-added below.
            int index = envNode.Nodes.IndexOf(s);
            if (index >= 0)
            {
                envNode.Nodes.RemoveAt(index);
                storyNode = envNode.Nodes.Insert(index, s, story.Props.ObjectName);
            }
            else
                storyNode = envNode.Nodes.Add(s, story.Props.ObjectName);

            AddBaseObject(storyNode, true, ResourceHelper.LoadBitmap("StoryPlus.png"), story, DefaultableBoolean.True);

            // Null entries in the foil list are skipped rather than producing empty nodes.
            foreach (BFoil foil in story.Foils.BaseObjectList)
            {
                if (foil != null)
                    this.AddFoilNode(ftNode, storyNode, foil);
            }
        }

        private void AddAecRoom(UltraTreeNode ftNode, UltraTreeNode envNode, BApartment room)
        {
            string s = room.ObjectGuid.ToString();
            Document doc = ftNode.Tag as Document;
            if (doc != null)
                s = doc.DocumentGuid.ToString() + s;

            UltraTreeNode roomNode;

            // Same replace-in-place as for stories, so a rebuilt apartment keeps its position.
            int index = envNode.Nodes.IndexOf(s);
            if (index >= 0)
            {
                envNode.Nodes.RemoveAt(index);
                roomNode = envNode.Nodes.Insert(index, s, room.Props.ObjectName);
            }
            else
                roomNode = envNode.Nodes.Add(s, room.Props.ObjectName);

            AddBaseObject(roomNode, true, ResourceHelper.LoadBitmap("RoomPlus.png"), room, DefaultableBoolean.True);
        }

        /// <summary>
        /// Add a building node to the tree below the specified node.
        /// </summary>
        /// <param name="ftNode"></param>
        /// <param name="building"></param>
        private void AddAecBuilding(UltraTreeNode ftNode, BBuilding building)
        {
            string s = building.ObjectGuid.ToString();
            Document doc = ftNode.Tag as Document;
            if (doc != null)
                s = doc.DocumentGuid.ToString() + s;

            
            UltraTreeNode envNode;
            // Replacing an existing building node at its old index keeps building order stable
            // across rebuilds. Removing it also discards its stories and apartments, which are
            // re-added below.
            int index = ftNode.Nodes.IndexOf(s);
            if (index >= 0)
            {
                ftNode.Nodes.RemoveAt(index);
                envNode = ftNode.Nodes.Insert(index, s, building.Props.ObjectName);
            }
            else
                envNode = ftNode.Nodes.Add(s, building.Props.ObjectName);

            AddBaseObject(envNode, true, ResourceHelper.LoadBitmap("BuildingPlus.png"), building, DefaultableBoolean.True);
            if (m_newViewSetting != Settings.eToolBarSetting.visible)
                envNode.Visible = false;
            else envNode.Visible = true;

            foreach (BStory storey in building.Stories)
                AddAecStory(ftNode, envNode, storey);
            foreach (BApartment room in building.Apartments)
                AddAecRoom(ftNode, envNode, room);
            
        }
        /// <summary>
        /// Add a Document as a Root Node of the DocumentViewer
        /// </summary>
        /// <param name="doc">The document to add</param>
        private void AddDocument(Document doc)
        {
            // When this test is true the document is not filled; its root node, if already added,
            // stays empty.
            if (m_omitAddDocument == true)
                return;            

            if (doc == null) return;

            UltraTreeNode dwgRootNode = this.GetViewRootNode(doc);
            if (dwgRootNode == null) return;
            BEnvironment env = AECManager.GetEnvironment(doc);
            if (env == null) return;

            ultraTree.BeginUpdate();

            // The document's subtree is rebuilt from scratch each time. Without this, a second
            // call would add duplicate keys.
            dwgRootNode.Nodes.Clear();

            // Set the dirty flag so that we don't react to the AfterCheck events trying to make the
            // Document active.
            m_addingDocument = true;

            // Buildings are added first so they appear above the foil shell and the view nodes.
            foreach (BBuilding building in env.Buildings)
            {
                // Add the BBuilding node BEFORE the other FT nodes
                AddAecBuilding(dwgRootNode, building);
            }

            // A document's own FoilShell takes precedence. Otherwise the environment terrain foil
            // is shown in its place.
            if (doc.FoilShell != null)
                this.AddFoilNode(dwgRootNode, dwgRootNode, doc.FoilShell);
            else
                this.AddFoilNode(dwgRootNode, dwgRootNode, env.Terrain.Foil);

            dwgRootNode.Expanded = true;

            // Add the view root node
            UltraTreeNode viewRootNode = dwgRootNode.Nodes.Add(doc.DocumentGuid.ToString() + "VIEWS", ResourceHelper.GetString("DV_Views"));
            // Tagged with the views collection rather than a BaseObject, so GetTreeNode lookups by
            // element never match this node.
            viewRootNode.Tag = doc.Views;

            foreach (IView view in doc.Views)
            {
                AddViewNode(dwgRootNode, viewRootNode, view);
            }
            viewRootNode.Expanded = true;

            // Selection and expansion run only after all child nodes exist, because they walk the
            // finished subtree.
            SelectActiveBObject(null, dwgRootNode);

            FillDocumentFoils(doc, dwgRootNode);

            SelectActiveFoil(null, dwgRootNode);

            // Set the dirty bit back to false
            m_addingDocument = false;
            // The argument passed with EndUpdate must stay matched with the BeginUpdate above. An
            // early return between the two would leave the tree in update mode.
            ultraTree.EndUpdate(true);
        }

        /// <summary>
        /// Add the root node of a document to the tree and fill it.
        /// </summary>
        /// <param name="doc">The document to add</param>
        private void AddDocumentNode(Document doc)
        {
            m_addingDocument = true;
            UltraTreeNode docNode = ultraTree.Nodes.Add(doc.DocumentGuid.ToString(), doc.DocumentName);
            docNode.Override.LabelEdit = DefaultableBoolean.True;
            // The tag is set before AddDocument runs, because the child builders read the Document
            // back from this node's Tag to prefix their keys.
            docNode.Tag = doc;
            this.AddDocument(doc);
            UpdateViewerState();
            m_addingDocument = false;
        }

        /// <summary>
        /// Remove the document from the FT viewer
        /// </summary>
        /// <param name="doc"></param>
        private void RemoveDocument(Document doc)
        {
            UltraTreeNode dwgRootNode = this.GetViewRootNode(doc);
            if (dwgRootNode == null)
                return;
            ultraTree.Nodes.Remove(dwgRootNode);
        }

        /// <summary>
        /// This handles rebuilding the entire FT viewer and is
        /// necessary to occur whenever files are changed.
        /// </summary>
        private void Refresh()
        {
            // The tree is left untouched when there is no active view or active foil.
            // SelectActiveBuilding and SelectActiveStory dereference Application.ActiveView
            // without checking it.
            if (Application.ActiveView == null || Application.ActiveView.ActiveFoil == null)
                return;

            // Clear the Tree
            ultraTree.Nodes.Clear();

            // Ensure that we do not have these tools visible
            foreach (UltraToolbar utb in ultraToolbarsManager.Toolbars)
            {
                // Every toolbar except "CoreOperations" is hidden on each rebuild.
                if (utb.Key != "CoreOperations")
                    utb.Visible = false;
            }

            // Add all currently open files
            foreach (Document doc in Application.DocList)
            {
                this.AddDocumentNode(doc);
            }
        }

        /// <summary>
        /// Returns the child tree node that is tagged with the given element.
        /// </summary>
        /// <param name="children"></param>
        /// <param name="element"></param>
        /// <returns></returns>
        static private UltraTreeNode GetTreeNode(UltraTreeNode children, BaseObject element)
        {
            // Only direct children are searched, and the tag is matched by reference, not by GUID.
            foreach (UltraTreeNode child in children.Nodes)
            {
                if (child.Tag == element)
                {
                    return child;
                }
            }
            return null;
        }

        static private UltraTreeNode GetViewRootNode(UltraTreeNode rootNode, Document doc)
        {
            // Returns null when either argument is null, or when no child carries the views key.
            if (rootNode == null || doc == null) return null;
            string s = doc.DocumentGuid.ToString() + "VIEWS";
            foreach (UltraTreeNode child in rootNode.Nodes)
            {
                if (child.Key == s)
                {
                    return child;
                }
            }
            return null;
        }

        /// <summary>
        /// This function will properly include or exclude a foil from the
        /// view as specified by the conditions.
        /// </summary>
        /// <param name="foil">The foil to adjust the visibility of</param>
        /// <param name="viewMan">The associated view manager</param>
        /// <param name="includeFoil">True will wind to include the foil
        /// in the view.  False will wind up excluding the foil in the view.</param>
        static private void SetGroupVisibility(BFoil foil, ViewMan viewMan, bool includeFoil)
        {
            // If we include the foil, the foil could be in the ExcludeFoils 
            // collection only.  We'll have to see if it is there and if it is
            // there remove it from the ExcludeFoils collection.
            if (includeFoil)
            {
                // The Contains checks make this idempotent. Including a foil twice is harmless,
                // and excluding it twice never adds a duplicate entry.
                if (viewMan.ViewVisibilities.ExcludedFoils.Contains(foil))
                {
                    viewMan.ViewVisibilities.ExcludedFoils.Remove(foil);
                }
            }
                // If we want to exclude the foil, we'll need to make sure that it is in
                // the ExcludeFoils collection or add it to the collection
            else
            {
                if (!viewMan.ViewVisibilities.ExcludedFoils.Contains(foil))
                {
                    int index = viewMan.ViewVisibilities.ExcludedFoils.Add(foil);
                }
            }
        }

        /// <summary>
        /// Return true if the given foil or group is checked.
        /// </summary>
        /// <param name="viewMan"></param>
        /// <param name="foil"></param>
        /// <returns></returns>
        static private bool IsGroupChecked(ViewMan viewMan, BFoil foil)
        {
            // A null viewMan means the active view map's ViewMan is used.
            ViewMan viewManDefault = viewMan;
            if (viewManDefault == null)
            {
                // By default, we'll want to use the active view man
                IViewMap viewMapDefault = Application.ActiveViewMap;

                // Check to ensure that our views are in order
                if (viewMapDefault == null)
                {
                    return false;
                }
                viewManDefault = viewMapDefault.ViewMan;
            }
            // A foil is treated as checked unless it is explicitly excluded, so foils that are new
            // to a view show as visible.
            if (!viewManDefault.ViewVisibilities.ExcludedFoils.Contains(foil))
            {
                // If the foil is not in the ExcludedFoils collection then
                // we are allowed to include this foil
                return true;
            }

            return false;
        }

        /// <summary>
        /// For a given tree node returns the View Map that it is associated with.
        /// This can be confusing because there are two types of associations.  A 
        /// node can be directly associated with a view and its view map or to 
        /// the foil that is visible in a view that it is associated with.
        /// </summary>
        /// <param name="treeNode"></param>
        /// <returns></returns>
        static private IViewMap GetViewMap(UltraTreeNode treeNode)
        {
            // Precedence runs from foil, to story, to building tag. A node tagged with a building
            // or story always resolves through its building to the document's first view.
            BBuilding aecBuilding = null;
            // A foil that belongs to no story is not an IView, so this method returns null for it.
            BFoil docFoil = treeNode.Tag as BFoil;
            if (docFoil != null)
            {
                BStory story = AECManager.GetStoryFromFoil(docFoil.Document, docFoil);
                if (story != null)
                    aecBuilding = story.Building;
            }

            BStory aecStory = (treeNode.Tag as BStory);
            if (aecStory != null)
                aecBuilding = aecStory.Building;

            if (treeNode.Tag as BBuilding != null)
                aecBuilding = (treeNode.Tag as BBuilding);

            if (aecBuilding != null)
                return aecBuilding.Document.Views[0].ViewMap;

            IView view = treeNode.Tag as IView;
            if (view != null)
                return view.ViewMap;

            return null;
        }

        /// <summary>
        /// Returns the building of the active foil, or the current building of the environment.
        /// </summary>
        /// <param name="env"></param>
        private static BBuilding SelectActiveBuilding(BEnvironment env)
        {
            // If the ActiveFoil is part of the building is so, select the story
            // of this foil as the active story.
            BFoil activeFoil = Application.ActiveView.ActiveFoil;
            // Falls back to env.CurrentBuilding when there is no active foil, or when that foil
            // belongs to no story.
            if (activeFoil != null)
            {
                BStory story = AECManager.GetStoryFromFoil(activeFoil.Document, activeFoil);
                if (story != null)
                    return story.Building;
            }

            // Otherwise, use the environment current building.
            return env.CurrentBuilding;
        }

        /// <summary>
        /// Returns the story of the active foil (if there is one).
        /// </summary>
        private static BStory SelectActiveStory()
        {
            // If the ActiveFoil is part of a story, return that story.
            BFoil activeFoil = Application.ActiveView.ActiveFoil;
            if (activeFoil != null)
            {
                return AECManager.GetStoryFromFoil(activeFoil.Document, activeFoil);
            }
            return null;
        }

        /// <summary>
        /// Disable the node so that its visibility cannot be changed.
        /// </summary>
        /// <param name="node"></param>
        private static void SetParentNodeCheckable(UltraTreeNode node)
        {
            // This only disables the node. Its check state and colour are left as they are.
            node.Enabled = false;
        }

        /// <summary>
        /// Allow changes to the child node visibility.
        /// </summary>
        /// <param name="node"></param>
        private static void SetNodeSelectable(UltraTreeNode node, bool checkState)
        {
            // Set the node to checkable.
            node.Enabled = true;

            // Set the node as visible or not visible.
            if (checkState == true)
            {
                // Display as the active node.
                node.Override.NodeAppearance.ForeColor = clShown;
                
            }
            else
            {
                // Display as a non-active node.
                node.Override.NodeAppearance.ForeColor = clHidden;
            }
        }

        /// <summary>
        /// Expands the building and story nodes that hold the active foil
        /// of the given document.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="docRootNode"></param>
        private static void FillDocumentFoils(Document doc, UltraTreeNode docRootNode)
        {
            // If this view is not part of an environment, do not display anything.
            try
            {
                // Exceptions anywhere in this walk are caught and logged, so a failure only leaves
                // nodes collapsed.
                if (AECManager.GetEnvironment(doc) == null)
                    return;

                // Get our activated top-level FT node.
                BFoil before = null;
                // With no active view, before stays null. Since foil != null is required for a
                // match, nothing is expanded in that case.
                if (Application.ActiveView != null)
                    before = Application.ActiveView.ActiveFoil;

                // Examine all nodes under our document.
                foreach (UltraTreeNode intuitiveNode in docRootNode.Nodes)
                {
                    // Expand any building.
                    if (intuitiveNode.Tag is BBuilding)
                    {
                        foreach (UltraTreeNode storyRoomNode in intuitiveNode.Nodes)
                        {
                            // Expand any story.
                            if ((storyRoomNode.Tag is BStory))
                            
                                foreach (UltraTreeNode foilNode in storyRoomNode.Nodes)
                                {
                                    BFoil foil = foilNode.Tag as BFoil;
                                    // The match is by reference against the active foil. Nodes are
                                    // only ever expanded here, never collapsed, so earlier
                                    // expansions remain.
                                    if (foil != null && foil == before)
                                    {
                                        // Show our building.
                                        intuitiveNode.Expanded = true;

                                        // Show our active storey.
                                        storyRoomNode.Expanded = true;
                                    }
                                }// end of foreach foil
                            
                        }// end of foreach story
                    }// end if tag is building
                }// end of foreach intuitiveNode
            }
            catch (System.Exception exp)
            {
                Logging.Log(null, exp.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Add the BBase object to itself or the viewer tree root node.
        /// </summary>
        static private void AddBaseObject(UltraTreeNode rootNode, bool checkIt, Image image, object obj, DefaultableBoolean defaultableBoolean)
        {
            // When checkIt is false, the node's existing style and check state are left unchanged.
            if (checkIt == true)
            {
                // Set nodes to allow child nodes dependent on node visibility.
                rootNode.Override.NodeStyle = NodeStyle.CheckBox;

                // Set the nodes to visible.
                rootNode.CheckedState = CheckState.Checked;
            }

            // Add the image of the intuitive node to the root node.
            rootNode.LeftImages.Add(image);

            // Store the label edit and tag into the intuitive node.
            rootNode.Override.LabelEdit = defaultableBoolean;
            // LeftImages.Add appends, so calling this twice on one node stacks two icons.
            rootNode.Tag = obj;
        }

        #endregion Private Methods

    }
}
