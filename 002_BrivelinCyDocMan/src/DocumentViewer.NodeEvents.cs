/*
 * Keeps the document tree's toolbars, context menus and model selection in step with the tree's
 * nodes. When the active node changes, OnChangedViews hides every toolbar except toolbar 510, then
 * shows the tools and context menu that fit the type of the node's tagged object. When a node's
 * check box changes, OnNodeCheckStateChanged_BView dispatches on the tag's type to the building,
 * story or foil handler, or shows or hides a view's form. These handlers cascade down to child
 * nodes and across to sibling nodes. OnPickedBuilding and OnChangedViews_BStory write the
 * resulting choice into the environment's current building, the building's current story and the
 * active view map's active foil.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolbars;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyDocMan
{
    public partial class DocumentViewer : UserControl, ISupportInitialize
    {
        /// <summary>
        /// Layout for building and story nodes: toolbar 228 goes to docked column 1 with tools 56
        /// and 77 shown, and toolbar 355 goes to column 2 with tool 213 shown.
        /// </summary>
        private void OnChangedViews_BBuilding(BBuilding building)
        {
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].DockedColumn = 1;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(56)].SharedProps.Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(77)].SharedProps.Visible = true;
            // Tool 98 depends on the building's story count: a building with 2 stories shows it,
            // while one with a single story hides it.
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(98)].SharedProps.Visible = building.Stories.Count > 1;
            ultraToolbarsManager.Toolbars[StringTable.Get(355)].DockedColumn = 2;
            ultraToolbarsManager.Toolbars[StringTable.Get(355)].Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(355)].Tools[StringTable.Get(213)].SharedProps.Visible = true;

            // Each handler installs a different context menu key on the tree, so the right-click
            // actions follow the kind of node that was last activated.
            ultraToolbarsManager.SetContextMenuUltra(ultraTree, StringTable.Get(366));
        }

        /// <summary>
        /// Like the building layout for toolbar 228, except that tool 98 is always shown. Toolbar
        /// 355 stays hidden, as OnChangedViews left it.
        /// </summary>
        private void OnChangedViews_BApartment(BBuilding building)
        {
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].DockedColumn = 1;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(56)].SharedProps.Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(77)].SharedProps.Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(98)].SharedProps.Visible = true;

            ultraToolbarsManager.SetContextMenuUltra(ultraTree, StringTable.Get(401));
        }
        /// <summary>
        /// Layout for foil nodes, driven by the foil's parent story rather than by the foil itself.
        /// </summary>
        private void OnChangedViews_BStory(BStory story)
        {
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].DockedColumn = 1;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(56)].SharedProps.Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(77)].SharedProps.Visible = true;

            // Tool 98 shows only when the story has two or more foils. A null story, passed when
            // the foil's parent node isn't a story, hides the tool instead of dereferencing null.
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(98)].SharedProps.Visible = story != null
                ?   story.Foils.BaseObjectList.Count > 1
                :   false;
            ultraToolbarsManager.SetContextMenuUltra(ultraTree, StringTable.Get(444));
        }
        /// <summary>
        /// Tools 77 and 98 are hidden explicitly here because OnChangedViews only hides whole
        /// toolbars, so tool visibility set by an earlier handler would otherwise remain.
        /// </summary>
        private void OnChangedViews_BView()
        {
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].DockedColumn = 1;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(56)].SharedProps.Visible = true;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(77)].SharedProps.Visible = false;
            ultraToolbarsManager.Toolbars[StringTable.Get(228)].Tools[StringTable.Get(98)].SharedProps.Visible = false;

            ultraToolbarsManager.SetContextMenuUltra(ultraTree, StringTable.Get(477));
        }
        /// <summary>
        /// Rebuilds toolbar visibility for the tree's active node. The type tests below are
        /// separate ifs rather than else-ifs. A tag that matches more than one type therefore runs
        /// each matching handler in turn, and the last one sets the context menu.
        /// </summary>
        private void OnChangedViews()
        {
            // hide all Action part of context menu's
            // except display
            foreach (UltraToolbar tb in ultraToolbarsManager.Toolbars)
                if (tb.Key != StringTable.Get(510))
                    tb.Visible = false;

            // With no active node, only the toolbar hiding above takes effect.
            UltraTreeNode activeNode = ultraTree.ActiveNode;
            if (activeNode != null)
            {
                if (activeNode.Tag is Document)
                {
                    OnChangedViews_Document();
                }
                if (activeNode.Tag is BBuilding)
                {
                    BBuilding building = activeNode.Tag as BBuilding;
                    BEnvironment parentEnv = building.Parent as BEnvironment;
                    OnChangedViews_BBuilding(building);
                }
                // A story node reuses its parent building's layout, so tool 98 depends on how many
                // stories that building has.
                if (activeNode.Tag is BStory)
                {
                    BStory story = activeNode.Tag as BStory;
                    BBuilding parentBuilding = story.Parent as BBuilding;
                    OnChangedViews_BBuilding(parentBuilding);
                }
                if (activeNode.Tag is BApartment)
                {
                    BApartment apartment = activeNode.Tag as BApartment;
                    BBuilding parentBuilding = apartment.Parent as BBuilding;
                    OnChangedViews_BApartment(parentBuilding);
                }
                // The foil's parent node supplies the story. If that node's tag isn't a BStory,
                // null is passed and tool 98 is hidden.
                if (activeNode.Tag is BFoil)
                {
                    BStory parentStory = activeNode.Parent.Tag as BStory;
                    OnChangedViews_BStory(parentStory);
                }
                if (activeNode.Tag is IView)
                {
                    OnChangedViews_BView();
                }
            }
        }

        /// <summary>
        /// Searches only the top-level tree nodes, comparing each tag to document by reference.
        /// Returns null when no root node carries that document.
        /// </summary>
        private UltraTreeNode FindDocument(Document document)
        {
            foreach (UltraTreeNode node in ultraTree.Nodes)
                if (node.Tag == document)
                    return node;
            return null;
        }

        /// <summary>
        /// Handles a foil node whose box changed, with objInSet as the new state. Unchecking may
        /// move the story's current foil to a checked sibling, uncheck a building parent with no
        /// checked child, or bring back a checked building beside a disabled-looking shell.
        /// Checking a shell or a plain foil may hand the foil to the two-argument overload. Every
        /// path past the type check ends in OnNodeCheckStateChanged.
        /// </summary>
        private void OnNodeCheckStateChanged_BFoil(
            ViewMan viewMan, UltraTreeNode node, bool objInSet)
        {
            BFoil foil = node.Tag as BFoil;
            if (foil == null)
                return;

            if (objInSet == false)
            {
                // node.Parent is dereferenced here and below, so a foil node must have a parent
                // node.
                BStory bStory = node.Parent.Tag as BStory;
                if (bStory != null)
                {
                    // if this node was the current BFoil, select another one
                    if (foil == bStory.CurrentFoil)
                        foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                            if (brotherNode.CheckedState == CheckState.Checked)
                            {
                                // The first checked sibling in tree order becomes the candidate,
                                // and the loop stops there.
                                BFoil brotherFoil = brotherNode.Tag as BFoil;
                                // The checked sibling's foil goes to the two-argument overload
                                // with false. This is the same call used in the other branches
                                // after a foil change.
                                OnNodeCheckStateChanged_BFoil(brotherFoil, false);
                                break;
                            }
                }

                // When a building node is the parent, it is unchecked once none of its other
                // children is checked, so it doesn't stay checked with every child off.
                if (node.Parent.Tag is BBuilding)
                {
                    bool find = false;
                    foreach (UltraTreeNode parentsNode in node.Parent.Nodes)
                        if (parentsNode != node
                            && parentsNode.CheckedState == CheckState.Checked)
                        {
                            find = true;
                            break;
                        }
                    if (find == false)
                        node.Parent.CheckedState = CheckState.Unchecked;
                }
                else
                    // but if the showFoilShell were on then a BBuilding foil
                    // have to on again
                    if (node.Tag is BFoilShell)
                        if ((node.Override.NodeAppearance.ForeColor == clDisabled))
                        {
                            // A shell drawn in clDisabled was standing in while buildings were
                            // shown. The first checked building sibling is picked again, and
                            // ChangeFont is called with false for the shell and true for that
                            // building.
                            foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                            {
                                BBuilding building = brotherNode.Tag as BBuilding;
                                if (building != null)
                                    if (brotherNode.CheckedState == CheckState.Checked)
                                    {
                                        OnPickedBuilding(building);
                                        ChangeFont(node, false);
                                        ChangeFont(brotherNode, true);
                                        break;
                                    }
                            }
                        }
            }
            else if (node.Tag is BFoilShell)
            {
                // Checking a shell has an effect only when no building sibling is checked.
                // Otherwise the checked building keeps priority and this branch does nothing.
                bool find = false;
                foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                {
                    if (brotherNode.Tag is BBuilding)
                        if (brotherNode.CheckedState == CheckState.Checked)
                        {
                            find = true;
                            break;
                        }
                }
                if (find == false)
                {
                    BFoilShell foilShell = node.Tag as BFoilShell;
                    // With no checked building, the shell gets ChangeFont true and is handed to
                    // the two-argument overload.
                    ChangeFont(node, true);
                    OnNodeCheckStateChanged_BFoil(foilShell, false);
                }
            }
            else
            {
                // A plain foil was checked. close becomes true when another child of the same
                // story is that story's current foil and its box is unchecked. Example: story
                // foils A (current, unchecked) and B; checking B sets close, so B is handed to the
                // overload.
                bool close = false;

                BStory story = node.Parent.Tag as BStory;
                // if it's me story
                if (story != null)
                {
                    // check if it is not closed
                    foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                        if (brotherNode != node)
                        {
                            BFoil brotherFoil = brotherNode.Tag as BFoil;
                            if (brotherFoil != null)
                                if (brotherFoil == story.CurrentFoil)
                                    if (brotherNode.CheckedState == CheckState.Unchecked)
                                    {
                                        close = true;
                                        break;
                                    }
                        }
                }

                // if it was closed
                if (close)
                {
                    OnNodeCheckStateChanged_BFoil(foil, false);
                }
            }

            // Reached after all three branches above, including those that already made nested
            // calls.
            OnNodeCheckStateChanged(foil, viewMan, objInSet);
        }

        /// <summary>
        /// Handles a story node. On check, it makes sure one child foil is on by checking the
        /// current foil, and takes over as current story if the active story's node is unchecked.
        /// On uncheck, it may pick another checked building and move the current story to a checked
        /// sibling. Both states finish by reporting each child foil.
        /// </summary>
        private void OnNodeCheckStateChanged_BStory(
            ViewMan viewMan, UltraTreeNode node, bool objInSet)
        {
            BStory story = node.Tag as BStory;
            if (story == null)
                return;
            // Stories whose document has no environment are ignored entirely.
            BEnvironment environment = AECManager.GetEnvironment(story.Document);
            if (environment == null)
                return;

            if (objInSet == true)
            {
                // check if any of my childs is on - if not turn on my main foil
                bool find = false;
                foreach (UltraTreeNode storyNode in node.Nodes)
                {
                    if (storyNode.CheckedState == CheckState.Checked)
                    {
                        find = true;
                        break;
                    }
                }
                if (find == false)
                {
                    foreach (UltraTreeNode storyNode in node.Nodes)
                    {
                        BFoil foil = storyNode.Tag as BFoil;
                        if (foil != null && foil == story.CurrentFoil)
                        {
                            // The box is set in code. The child-foil loop at the end then reports
                            // this foil using the new checked state.
                            storyNode.CheckedState = CheckState.Checked;
                            break;
                        }
                    }
                }
                
                // if the active story is switched off, make me the current story
                bool singleStory = false;
                // Looks for the sibling that SelectActiveStory returns. If that sibling is
                // unchecked, this story becomes current and the old story's child nodes get
                // ChangeFont false. A sibling whose tag isn't a BStory returns from the whole
                // method, which also skips the child-foil pass.
                foreach (UltraTreeNode siblingNode in node.Parent.Nodes)
                    if (siblingNode != node)
                    {
                        BStory siblingStory = siblingNode.Tag as BStory;
                        if (siblingStory == null)
                            return;
                        if (siblingStory == SelectActiveStory())
                            if (siblingNode.CheckedState == CheckState.Unchecked)
                            {
                                singleStory = true;
                                foreach (UltraTreeNode icklingNode in siblingNode.Nodes)
                                    ChangeFont(icklingNode, false);
                                break;
                            }
                    }
                if (singleStory)
                {
                    OnChangedViews_BStory(story, false);
                }
            }
            else
            {
                // check if any of my brothers is on - if not turn on my parent
                bool find = false;
                // If no story under the same building node is checked, the building shows nothing,
                // so the current building may need to move.
                foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                    if (brotherNode.CheckedState == CheckState.Checked)
                    {
                        find = true;
                        break;
                    }
                if (find == false)
                {
                    // if it was current building - deselect it end select another one
                    if (story.Building == environment.CurrentBuilding)
                    {
                        BBuilding building = null;
                        // node.Parent.Parent is the level that holds the buildings. This takes the
                        // first checked building other than this story's own. When there is none,
                        // the current building is left unchanged.
                        foreach (UltraTreeNode brotherNode in node.Parent.Parent.Nodes)
                        {
                            BBuilding brotherBuilding = brotherNode.Tag as BBuilding;
                            if (brotherBuilding != null)
                                if (brotherBuilding != story.Building)
                                    if (brotherNode.CheckedState == CheckState.Checked)
                                    {
                                        building = brotherBuilding;
                                        break;
                                    }
                        }
                        // turn on building instead of whole environment
                        if (building != null)
                            OnPickedBuilding(building);
                    }
                }

                // if this visible story was current
                if (story == SelectActiveStory())
                {
                    // set foil
                    foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                        if (brotherNode.CheckedState == CheckState.Checked)
                        {
                            // Takes the first checked sibling node. If its tag isn't a story, null
                            // is passed and OnChangedViews_BStory returns without changes.
                            BStory brotherStory = brotherNode.Tag as BStory;
                            OnChangedViews_BStory(brotherStory, false);
                            break;
                        }
                }
            }

            // for all child foils
            foreach (UltraTreeNode foilNode in node.Nodes)
            {
                // On check, each foil reports its own box, so only checked foils are turned on. On
                // uncheck, every foil is reported off whatever its box shows.
                BFoil foil = foilNode.Tag as BFoil;
                if (foil != null)
                    if (objInSet == true)
                        OnNodeCheckStateChanged(foil, viewMan, foilNode.CheckedState == CheckState.Checked);
                    else
                        OnNodeCheckStateChanged(foil, viewMan, objInSet);
            }
        }

        /// <summary>
        /// Handles a building node. On check, it picks this building if no sibling building or
        /// shell is checked, and checks the current story's node if no story is on. Each story then
        /// goes to the story handler. On uncheck, another checked building is picked, or failing
        /// that the first checked shell is shown.
        /// </summary>
        private void OnNodeCheckStateChanged_BBuilding(
            ViewMan viewMan, UltraTreeNode node, bool objInSet)
        {
            BBuilding building = node.Tag as BBuilding;
            if (building == null)
                return;
            BEnvironment environment = AECManager.GetEnvironment(building.Document);
            if (environment == null)
                return;

            if (objInSet == true)
            {
                // if no other building is on, pick this one
                bool siblingFind = false;
                foreach (UltraTreeNode siblingNode in node.Parent.Nodes)
                    if (siblingNode != node
                        && (siblingNode.Tag is BBuilding || siblingNode.Tag is BFoilShell)
                        && siblingNode.CheckedState == CheckState.Checked)
                    {
                        siblingFind = true;
                        break;
                    }
                // Example: with building B1 already checked, checking B2 leaves B1 current.
                // Checking B2 when nothing else is checked makes B2 current.
                if (siblingFind == false)
                    OnPickedBuilding(building);

                // check if any of my childs is on - if not turn on my current story
                bool find = false;
                foreach (UltraTreeNode storyNode in node.Nodes)
                    if (storyNode.CheckedState == CheckState.Checked)
                    {
                        find = true;
                        break;
                    }
                if (find == false)
                {
                    foreach (UltraTreeNode storyNode in node.Nodes)
                    {
                        BStory story = storyNode.Tag as BStory;
                        if (story != null)
                            if (story == building.CurrentStory)
                            {
                                storyNode.CheckedState = CheckState.Checked;
                                break;
                            }
                    }
                }
            }

            // Runs after the current story's node may have been checked above, so on check that
            // story is reported as on. On uncheck, every story is reported off.
            foreach (UltraTreeNode storyNode in node.Nodes)
            {
                if (objInSet == true)
                    OnNodeCheckStateChanged_BStory(
                        viewMan, storyNode, storyNode.CheckedState == CheckState.Checked);
                else
                    OnNodeCheckStateChanged_BStory(viewMan, storyNode, objInSet);
            }

            if (objInSet == false)
            {
                // pick another building that is on
                bool find = false;
                // Only nodes tagged with a building can be picked here. Shells are left to the
                // fallback below.
                foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                    if (brotherNode.CheckedState == CheckState.Checked)
                    {
                        BBuilding brotherBuilding = brotherNode.Tag as BBuilding;
                        if (brotherBuilding != null)
                        {
                            find = true;
                            OnPickedBuilding(brotherBuilding);
                            break;
                        }
                    }
                // if there is none, show content of the BFoilShell
                if (find == false)
                {
                    foreach (UltraTreeNode brotherNode in node.Parent.Nodes)
                    {
                        BFoilShell foilShell = brotherNode.Tag as BFoilShell;
                        if (foilShell != null
                            && brotherNode.CheckedState == CheckState.Checked)
                        {
                            // The shell goes to the two-argument overload and gets ChangeFont
                            // true.
                            OnNodeCheckStateChanged_BFoil(foilShell, false);
                            ChangeFont(brotherNode, true);
                            // Returns at the first checked shell, so at most one shell is handed
                            // on.
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Entry point for check-state changes. It dispatches on the tag in the order building,
        /// story, foil, view, and the first match wins. Any other tag is ignored.
        /// </summary>
        private void OnNodeCheckStateChanged_BView(
            ViewMan viewMan, UltraTreeNode node, bool objInSet)
        {
            if (node.Tag as BBuilding != null)
                OnNodeCheckStateChanged_BBuilding(viewMan, node, objInSet);
            else
                if (node.Tag as BStory != null)
                    OnNodeCheckStateChanged_BStory(viewMan, node, objInSet);
                else
                    if (node.Tag as BFoil != null)
                        OnNodeCheckStateChanged_BFoil(viewMan, node, objInSet);
                    else
                        if (node.Tag as IView != null)
                        {
                            // find and onNode record the first other checked view among the
                            // sibling nodes. The find guard keeps later matches from replacing it.
                            bool find = false;
                            UltraTreeNode onNode = null;
                            foreach (UltraTreeNode sibling in node.Parent.Nodes)
                                if (find == false
                                    && sibling.Tag as IView != null
                                    && sibling != node)
                                {
                                    if (sibling.CheckedState == CheckState.Checked)
                                    {
                                        find = true;
                                        onNode = sibling;
                                    }
                                }
                            IView view = node.Tag as IView;
                            if (view != null)
                            {
                                // Checking shows the view's form and gives this node ChangeFont
                                // true. The previously checked view node, if it holds a different
                                // view, gets false.
                                if (objInSet == true)
                                {
                                    view.ViewMap.ViewForm.Show();
                                    ChangeFont(node, true);
                                    if (onNode != null
                                        && view != onNode.Tag as IView)
                                    {
                                        ChangeFont(onNode, false);
                                    }
                                }
                                else
                                {
                                    // If the unchecked view is the active one and another view is
                                    // checked, that other view is activated before this form is
                                    // hidden. With no other checked view, the active view stays as
                                    // it is while its form hides.
                                    if (view == Application.ActiveView && find)
                                    {
                                        ChangeFont(onNode, true);
                                        Application.ActivateView(
                                            onNode.Tag as IView);
                                    }
                                    view.ViewMap.ViewForm.Visible = false;
                                    view.ViewMap.ViewForm.Hide();
                                    ChangeFont(node, false);
                                }
                            }
                        }
        }

        /// <summary>
        /// Makes the building current in its environment and points the active view map at its
        /// current story's current foil. Returns early for a null building or a document without an
        /// environment.
        /// </summary>
        private void OnPickedBuilding(BBuilding building)
        {
            if (building == null)
                return;
            BEnvironment enviroment = AECManager.GetEnvironment(building.Document);
            if (enviroment == null)
                return;

            enviroment.CurrentBuilding = building;
            if (building.CurrentStory == null)
            {
                // A building with no current story takes the story that owns the active view's
                // active foil. That lookup must yield a story, because CurrentStory is
                // dereferenced next.
                building.CurrentStory = AECManager.GetStoryFromFoil(
                    building.Document, Application.ActiveView.ActiveFoil);
            }
            Application.ActiveViewMap.ActiveFoil = building.CurrentStory.CurrentFoil;

            // CurrentBuilding was assigned building just above, so the second test is false here.
            // Only a change of document activates that document's first view.
            if ((Application.ActiveDocument != building.Document)
                ||(enviroment.CurrentBuilding != building))
            {
                Application.ActivateView(building.Document.Views[0]);
            }
        }

        /// <summary>
        /// Makes story current in its building and that building current in its environment, then
        /// points the active view map at the story's current foil. Returns without changes if story
        /// is null or its parents aren't a building inside an environment.
        /// </summary>
        private void OnChangedViews_BStory(BStory story, bool checkStory)
        {
            if (story == null)
                return;
            BBuilding building = story.Parent as BBuilding;
            if (building == null)
                return;
            BEnvironment environment = building.Parent as BEnvironment;
            if (environment == null)
                return;
            
            // set current Document
            if (Application.ActiveDocument != story.Document)
            {
                // The document switch comes before the assignments, so ActiveViewMap below refers
                // to the view map that is active after the switch.
                Application.ActivateView(story.CurrentFoil.Document.Views[0]);
            }
            building.CurrentStory = story;
            environment.CurrentBuilding = building;
            Application.ActiveViewMap.ActiveFoil = story.CurrentFoil;
        }
    }
}
