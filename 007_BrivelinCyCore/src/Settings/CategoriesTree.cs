/*
 * Shows a two-level checkbox tree, with categories on top and types beneath, and keeps a list of
 * the checked types in step with it, raising TypeListChanged when that list is rebuilt. Initialize
 * builds the nodes from Application.CategoryDict and marks the types found in the given list. A
 * user click passes through OnAfterCheck, which spreads the state down to children or up to the
 * parent and then rebuilds the list from the tree. CheckAll, InvertAll and UpdateCheckedState all
 * go through Bulk. The inProcessBulkOperation and checkType fields keep these paths from
 * re-entering one another while node states are set.
 */
using System;

using Infragistics.Win.UltraWinTree;

using Brivelin.CyCore.Collections;
using System.Windows.Forms;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Tree widget with pseudo-checkboxes used for hiding/displaying various types.
    /// </summary>
    public class CategoriesTree : UltraTree
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CategoriesTree"/> class.
        /// </summary>
        public CategoriesTree()
        {
            // Gives the tree an empty list, so calls made before Initialize still have a list to
            // read and clear.
            metaTypeNodeList = new TypeList();
        }

        /// <summary>
        /// Occurs when the number and/or type of types has changed.
        /// </summary>
        public event EventHandler TypeListChanged;

        /// <summary>
        /// Releases the unmanaged resources used by the tree and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
                if (components != null)
                    components.Dispose();

            base.Dispose(disposing);
        }

        /// <summary>
        /// Initializes this instance with data supplied.
        /// </summary>
        /// <param name="checkedTypes">The types that are to be displayed initially.</param>
        public void Initialize(TypeList checkedTypes)
        {
            // From here on, every rebuild clears and refills the list passed in by the caller.
            metaTypeNodeList = checkedTypes;

            // clear all the nodes
            this.Nodes.Clear();

            // initialize checking state
            inProcessBulkOperation = true;

            // Keys or values that are null are skipped, so a category appears only when it has
            // both a name and a value.
            IStringObjectEnumerator metaTypeIter = Application.CategoryDict.GetEnumerator();
            while (metaTypeIter.MoveNext())
            {
                StringObjectPair metaTypeStore = metaTypeIter.Current;
                if (metaTypeStore.Key == null)
                    continue;
                if (metaTypeStore.Value == null)
                    continue;

                // Category nodes carry no Tag, and CheckAllTagged relies on that to leave them out
                // of the list.
                UltraTreeNode metaTypeNode = new UltraTreeNode(metaTypeStore.Key);
                metaTypeNode.Text = metaTypeNode.Key;
                metaTypeNode.Tag = null;
                metaTypeNode.Override.NodeStyle = NodeStyle.CheckBox;

                int metaTypeIdx = this.Nodes.Add(metaTypeNode);

                TypeStringDictionary typeStringDict = metaTypeStore.Value as TypeStringDictionary;
                if (typeStringDict != null)
                {
                    // allFlasnotChecked stays true only while no child is checked. isAnyChecked
                    // stays true only while no child is unchecked, so in practice it means that
                    // every child is checked.
                    bool allFlasnotChecked = true;
                    bool isAnyChecked = true;

                    ITypeStringEnumerator typeIter = typeStringDict.GetEnumerator();
                    while (typeIter.MoveNext())
                    {
                        TypeStringPair typeStore = typeIter.Current;
                        if (typeStore.Key == null)
                            continue;
                        if (typeStore.Value == null)
                            continue;

                        // The node key and text come from the dictionary value, and the Tag holds
                        // the Type that is later collected into the list.
                        UltraTreeNode typeNode = new UltraTreeNode(typeStore.Value);
                        typeNode.Text = typeNode.Key;
                        typeNode.Tag = typeStore.Key;
                        typeNode.Override.NodeStyle = NodeStyle.CheckBox;
                        typeNode.Nodes.Clear();

                        if (!checkedTypes.Contains(typeStore.Key))
                        {
                            isAnyChecked = false;
                            typeNode.CheckedState = CheckState.Unchecked;
                        }
                        else
                        {
                            allFlasnotChecked = false;
                            typeNode.CheckedState = CheckState.Checked;
                        }

                        int typeIdx = metaTypeNode.Nodes.Add(typeNode);
                    }

                    // Example: children marked Checked, Unchecked, Checked clear both flags, which
                    // gives Indeterminate. A category with no children keeps isAnyChecked true and
                    // ends up Checked.
                    if (isAnyChecked)
                        metaTypeNode.CheckedState = CheckState.Checked;
                    else if (allFlasnotChecked)
                        metaTypeNode.CheckedState = CheckState.Unchecked;
                    else
                        metaTypeNode.CheckedState = CheckState.Indeterminate;
                }
            }

            inProcessBulkOperation = false;
        }

        /// <summary>
        /// Checks or unchecks all types.
        /// </summary>
        /// <param name="selected">If <c>true</c>, all types are checked; otherwise unchecked.</param>
        public void CheckAll(bool selected)
        {
            Bulk(selected ? CheckType.SELECT : CheckType.DESELECT);
        }

        /// <summary>
        /// Inverts all types' checked state.
        /// </summary>
        public void InvertAll()
        {
            Bulk(CheckType.INVERT);
        }

        /// <summary>
        /// Updates the checked state.
        /// </summary>
        public void UpdateCheckedState()
        {
            Bulk(CheckType.UPDATE);
        }

        /// <summary>
        /// Raises the <see cref="Infragistics.Win.UltraWinTree.UltraTree.AfterCheck"/> event.
        /// </summary>
        /// <param name="e">Data related to this event.</param>
        protected override void OnAfterCheck(NodeEventArgs e)
        {
            // Whenever Bulk runs UPDATE and an AfterCheck fires, this returns at once. Otherwise
            // the list that Bulk is reading would be cleared and rebuilt halfway through.
            if (inProcessBulkOperation || checkType == CheckType.UPDATE)
                return;

            if (e.TreeNode == null)
                return;

            // Blocks the AfterCheck calls raised by the propagation below, so one click is handled
            // once.
            inProcessBulkOperation = true;

            if (e.TreeNode.Nodes.Count > 0)
            {
                // propagate check state to all children nodes
                foreach (UltraTreeNode currNode in e.TreeNode.Nodes)
                    if (currNode.CheckedState != e.TreeNode.CheckedState)
                        currNode.CheckedState = e.TreeNode.CheckedState;
            }
            else
            {
                // propagate check state to parent
                UltraTreeNode parentNode = e.TreeNode.Parent;

                // Indeterminate siblings clear neither flag. A parent whose children are all
                // Indeterminate therefore becomes Checked.
                bool allSiblingsAreChecked = true;
                bool allSiblingsAreNotChecked = true;

                if (parentNode != null)
                {
                    if (parentNode.Nodes.Count > 0)
                    {
                        foreach (UltraTreeNode currNode in parentNode.Nodes)
                            if (currNode.CheckedState == CheckState.Checked)
                                allSiblingsAreNotChecked = false;
                            else if (currNode.CheckedState == CheckState.Unchecked)
                                allSiblingsAreChecked = false;

                        if (allSiblingsAreChecked)
                            parentNode.CheckedState = CheckState.Checked;
                        else if (allSiblingsAreNotChecked)
                            parentNode.CheckedState = CheckState.Unchecked;
                        else
                            parentNode.CheckedState = CheckState.Indeterminate;
                    }
                }
            }

            // actual desired behaviour

            metaTypeNodeList.Clear();
            // Rebuilds the whole list from the tree instead of adding or removing a single type,
            // so the list always matches every checked type node.
            CheckAllTagged(this.Nodes);

            base.OnAfterCheck(e);

            inProcessBulkOperation = false;

            // During Bulk with any mode other than UPDATE, checkType is not NONE, so the event is
            // held back here. Bulk raises it once at the end.
            if (checkType == CheckType.NONE && this.TypeListChanged != null)
                this.TypeListChanged(this, null);
        }

        // helper methods
        private void CheckAllTagged(TreeNodesCollection nodes)
        {
            // Recurses through every level and adds the Tag of each checked node whose Tag is a
            // Type.
            foreach (UltraTreeNode currNode in nodes)
            {
                if (currNode.Tag as System.Type != null)
                    if (currNode.CheckedState == CheckState.Checked)
                        metaTypeNodeList.Add(currNode.Tag as System.Type);

                CheckAllTagged(currNode.Nodes);
            }
        }

        // helper methods

        private enum CheckType
        {
            /// <summary>
            /// NONE is the default and stands for a change made by the user rather than by Bulk.
            /// </summary>
            NONE,
            SELECT,
            INVERT,
            DESELECT,
            UPDATE
        }

        /// <summary>
        /// Applies one operation to every type node, then sets each category's state from its
        /// children. If the mode is not UPDATE, it rebuilds the list from the tree. It raises
        /// TypeListChanged in every mode and finally resets checkType to NONE.
        /// </summary>
        private void Bulk(CheckType ct)
        {
            checkType = ct;

            foreach (UltraTreeNode metaTypeNode in this.Nodes)
            {
                bool allChildrenAreChecked = true;
                bool allChildrenAreNotChecked = true;

                foreach (UltraTreeNode typeNode in metaTypeNode.Nodes)
                {
                    switch (checkType)
                    {
                        // Example of INVERT: the states Checked, Unchecked, Checked become
                        // Unchecked, Checked, Unchecked. The category is Indeterminate, and the
                        // list ends up holding only the middle type.
                        case CheckType.INVERT:
                            typeNode.CheckedState =
                                (typeNode.CheckedState == CheckState.Checked) ?
                                    CheckState.Unchecked :
                                    CheckState.Checked;
                            break;
                        case CheckType.SELECT:
                            typeNode.CheckedState = CheckState.Checked;
                            break;
                        case CheckType.DESELECT:
                            typeNode.CheckedState = CheckState.Unchecked;
                            break;
                        // In UPDATE mode the tree follows the list. Types in the list become
                        // Checked and all others Unchecked.
                        case CheckType.UPDATE:
                            {
                                System.Type metaType = typeNode.Tag as System.Type;
                                if (metaTypeNodeList.Contains(metaType))
                                {
                                    typeNode.CheckedState = CheckState.Checked;
                                }
                                else
                                {
                                    typeNode.CheckedState = CheckState.Unchecked;
                                }
                            }
                            break;
                    }

                    // Here an Indeterminate child counts as not checked. A category with no
                    // children leaves both flags true and becomes Checked.
                    if (typeNode.CheckedState == CheckState.Checked)
                        allChildrenAreNotChecked = false;
                    else
                        allChildrenAreChecked = false;
                }

                metaTypeNode.CheckedState =
                    allChildrenAreChecked ?
                        CheckState.Checked :
                        (allChildrenAreNotChecked ? CheckState.Unchecked : CheckState.Indeterminate);
            }

            // UPDATE leaves the list alone because the tree was just copied from it. Every other
            // mode changed the tree, so the list is rebuilt to match.
            if (checkType != CheckType.UPDATE)
            {
                metaTypeNodeList.Clear();
                CheckAllTagged(this.Nodes);
            }

            if (this.TypeListChanged != null)
                this.TypeListChanged(this, null);

            checkType = CheckType.NONE;
        }

        // data
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// True while Initialize builds the nodes or OnAfterCheck spreads a state, so that nested
        /// AfterCheck calls return early.
        /// </summary>
        private bool inProcessBulkOperation;
        /// <summary>
        /// Serves as both the output of check changes and the input of UPDATE mode.
        /// </summary>
        private TypeList metaTypeNodeList;
        /// <summary>
        /// Holds the operation Bulk is running, which OnAfterCheck reads to choose whether to
        /// rebuild the list and raise TypeListChanged.
        /// </summary>
        private CheckType checkType;
    }
}
