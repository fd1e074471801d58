/*
 * Checkbox tree control that shows a document's environment, its buildings, and under each
 * building its stories and apartments. Each tree node is keyed by the model node's ObjectGuid and
 * tagged with that node. When the user checks a node, the check spreads to all descendants. Each
 * ancestor is then set checked when any of its descendants is checked. The checked model nodes are
 * then re-collected, and CheckedItemsChanged fires only when that set differs from before.
 * Assigning CheckedItems goes the other way and sets checks from a list without raising the event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyAEC.Collections;
using Brivelin.CyCore;

namespace Brivelin.CyAEC.Model
{
    [ToolboxItem(true)]
    public class AECModelTree : TreeView
    {
        /// <summary>
        /// Model nodes whose tree nodes are checked. The list is refilled in place from the tree
        /// after every user check and compared with its previous contents.
        /// </summary>
        private readonly AECModelNodeList m_checkedItems = new AECModelNodeList();
        private Document m_document;
        /// <summary>
        /// Reentrancy guard: while it is true, OnAfterCheck returns right after the base call.
        /// Checks set by code, whether from propagation or SetCheckedTreeViewNodes, then neither
        /// cascade further nor rebuild m_checkedItems.
        /// </summary>
        private bool m_raiseAfterCheckEvents;
        private EventHandler m_checkedItemsChanged = null;

        public AECModelTree()
        {
            // Create a checkbox tree structure
            this.CheckBoxes = true;
        }
        
        [Category("AECModelTree")]
        [Description("Occurs when the checked-state of an item changed.")]
        public event EventHandler CheckedItemsChanged
        {
            // Lock-free subscribe: read the current delegate, try to swap in the combined one, and
            // retry if another thread changed the field between the read and the swap.
            add
            {
                EventHandler oldEventHandler;
                EventHandler newEventHandler = this.m_checkedItemsChanged;
                do
                {
                    oldEventHandler = newEventHandler;
                    newEventHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(
                        ref this.m_checkedItemsChanged, oldEventHandler + value, oldEventHandler);
                }
                while ( newEventHandler != oldEventHandler );
            }
            // Same retry loop as add, but removing the handler.
            remove
            {
                EventHandler oldEventHandler;
                EventHandler newEventHandler = this.m_checkedItemsChanged;
                do
                {
                    oldEventHandler = newEventHandler;
                    newEventHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(
                        ref this.m_checkedItemsChanged, oldEventHandler - value, oldEventHandler);
                }
                while ( newEventHandler != oldEventHandler );
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Document Document
        {
            get { return this.m_document; }
            set
            {
                // Only a different document rebuilds the tree. Call UpdateTree to rebuild for the
                // same document.
                if ( this.m_document != value )
                {
                    this.m_document = value;
                    UpdateTreeView();
                }
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AECModelNodeList CheckedItems
        {
            get { return this.m_checkedItems; }
            // Replaces the contents of the existing list rather than the list object. It then
            // checks the matching tree nodes without raising CheckedItemsChanged.
            set
            {
                this.m_checkedItems.Clear();
                if ( value != null )
                {
                    if ( value.Count > 0 )
                        this.m_checkedItems.AddRange( value );
                }
                SetCheckedTreeViewNodes();
            }
        }

        public void UpdateTree()
        {
            UpdateTreeView( );
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck( e );

            if ( this.m_raiseAfterCheckEvents )
                return;

            // Set before propagation because each Checked assignment below re-enters OnAfterCheck.
            // Those nested calls then return early instead of recursing.
            this.m_raiseAfterCheckEvents = true;

            // Select all child nodes
            SetAll( e.Node.Nodes, e.Node.Checked );

            // Select all parent nodes
            FollowParent( e.Node.Parent );

            this.m_raiseAfterCheckEvents = false;

            // Called after the guard is cleared, so the next user click is handled normally.
            AfterNodeChecked( e );
        }
        
        protected virtual void FireCheckedItemsChanged(EventArgs e)
        {
            if ( this.m_checkedItemsChanged != null )
                this.m_checkedItemsChanged( this, e );
        }

        private static TreeNode MakeNode(string name, AECModelNode node)
        {
            TreeNode newNode = new TreeNode(name);
            newNode.Name = node.ObjectGuid.ToString();
            newNode.Tag = node;

            return newNode;
        }

        /// <summary>
        /// Returns true as soon as any node in the collection, or anywhere beneath it, is checked.
        /// An empty collection gives false.
        /// </summary>
        private static bool AllChildNodesChecked(TreeNodeCollection nodes)
        {
            foreach ( TreeNode subNode in nodes )
            {
                if ( subNode.Checked )
                    return true;

                if ( AllChildNodesChecked( subNode.Nodes ) )
                    return true;
            }
            return false;
        }

        private static void SetAll( TreeNodeCollection nodes, bool check )
        {
            foreach ( TreeNode node in nodes )
            {
                node.Checked = check;
                SetAll( node.Nodes, check );
            }
        }

        /// <summary>
        /// Walks up to the root, setting each ancestor checked exactly when some descendant is
        /// checked. For example, checking a story checks its building and the environment root.
        /// Unchecking that story leaves the building checked only if another of its stories or
        /// apartments is still checked.
        /// </summary>
        private static void FollowParent(TreeNode node)
        {
            if ( node == null )
                return;

            node.Checked = AllChildNodesChecked( node.Nodes );
            if ( node.Parent != null )
                FollowParent( node.Parent );
        }

        /// <summary>
        /// Depth-first with parents before children, so checked ancestors such as a building are
        /// listed before their stories.
        /// </summary>
        private static void GetCheckedTreeNodes( TreeNodeCollection nodes, AECModelNodeList checkedNodes )
        {
            if ( nodes == null || checkedNodes == null )
                return;

            foreach ( TreeNode subNode in nodes )
            {
                if ( subNode.Checked )
                {
                    if ( subNode.Tag != null && subNode.Tag is IAECModelNode )
                    {
                        checkedNodes.Add( subNode.Tag as IAECModelNode );
                    }
                }

                GetCheckedTreeNodes( subNode.Nodes, checkedNodes );
            }
        }

        /// <summary>
        /// Order-insensitive comparison: the counts must be equal and every item of first must be
        /// found in second. Either list being null counts as different.
        /// </summary>
        private static bool SameCheckedItems(AECModelNodeList first, AECModelNodeList second)
        {
            if ( first == null || second == null )
                return false;
            
            if ( first.Count != second.Count )
                return false;

            foreach ( IAECModelNode element in first )
            {
                IAECModelNode part = element;
                if ( !second.Contains( part ) )
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Clears first, so a null document or a missing environment leaves an empty tree.
        /// Otherwise it builds the environment root, one node per building, and under each building
        /// its stories followed by its apartments.
        /// </summary>
        private void UpdateTreeView()
        {
            Nodes.Clear();

            if ( this.m_document == null )
                return;

            BEnvironment environment = AECManager.GetEnvironment( this.m_document );
            if ( environment == null )
                return;

            TreeNode rootNode = MakeNode( ResourceHelper.GetString( "Environment" ), environment );
            // Add buildings
            foreach (BBuilding building in environment.Buildings)
            {
                TreeNode buildingNode = MakeNode( building.Props.ObjectName, building );

                int buildingIndex = rootNode.Nodes.Add( buildingNode );

                // Add Stories
                foreach ( BStory story in building.Stories )
                {
                    TreeNode storyNode = MakeNode( story.Props.ObjectName, story );
                    int storyIndex = buildingNode.Nodes.Add( storyNode );
                }

                // Add Apartments
                foreach ( BApartment appartment in building.Apartments )
                {
                    TreeNode apartmentNode = MakeNode( appartment.Props.ObjectName, appartment );
                    int apartmentIndex = buildingNode.Nodes.Add( apartmentNode );
                }
            }
            Nodes.Add( rootNode );
            
            this.ExpandAll();
        }

        private void SetCheckedTreeViewNodes()
        {
            this.m_raiseAfterCheckEvents = true;
            SetAll( Nodes, false );

            // Each item is found by its ObjectGuid string at any depth, and the first match is
            // checked. Items that are not AECModelNodes or have no node are skipped. Nothing
            // spreads to parents or children because the guard is set.
            foreach ( IAECModelNode node in this.m_checkedItems )
            {
                AECModelNode aecModelNode = node as AECModelNode;
                if ( aecModelNode != null )
                {
                    TreeNode[] nodeArray = Nodes.Find( aecModelNode.ObjectGuid.ToString(), true );
                    if ( nodeArray != null && nodeArray.Length > 0 )
                        nodeArray[0].Checked = true;
                }
            }
            this.m_raiseAfterCheckEvents = false;
        }

        private void AfterNodeChecked(TreeViewEventArgs e)
        {
            // The snapshot is taken before clearing, because the tree refill below reuses the same
            // list.
            AECModelNodeList oldCheckedItems = new AECModelNodeList( this.m_checkedItems );
            
            this.m_checkedItems.Clear();

            GetCheckedTreeNodes( Nodes, this.m_checkedItems );

            if ( !SameCheckedItems( this.m_checkedItems, oldCheckedItems ) )
                FireCheckedItemsChanged( e );
        }
    }
}
