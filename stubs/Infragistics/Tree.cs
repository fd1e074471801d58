// Stand-in for Infragistics.Win.UltraWinTree: a Windows Forms tree view whose nodes carry a key, per-node
// appearances (the node image goes through the tree's image list) and a check-box style; only the members the
// callers use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Imitates the Infragistics tree with a plain Windows Forms TreeView: images, check-box style
    /// and bold text from node appearances are copied onto the underlying TreeNodes in a deferred
    /// pass. Any node shown with the CheckBox style turns check boxes on for the whole tree, and
    /// selection holds at most one node.
    /// </summary>
    public enum NodeStyle { Default, Standard, CheckBox, CheckBoxTriState, OptionButton, Synchronized }
    public enum NodeDoubleClickAction { Default, None, ToggleExpansion, ToggleCheckbox }
    public enum ExpandAllType { Always, OnlyNodesWithChildren }
    public enum NodeConnectorStyle { Default, None, Dotted, Solid, Dashed, Inset }

    /// <summary>Walks the nodes of a collection as UltraTreeNode.</summary>
    public class NodeEnumerator : IEnumerator
    {
        private readonly IEnumerator inner;
        internal NodeEnumerator(IEnumerator inner) { this.inner = inner; }
        public UltraTreeNode Current { get { return (UltraTreeNode)inner.Current; } }
        object IEnumerator.Current { get { return inner.Current; } }
        public bool MoveNext() { return inner.MoveNext(); }
        public void Reset() { inner.Reset(); }
    }

    /// <summary>Appearances of a node or of all nodes of a tree.</summary>
    public class Override
    {
        internal Action Changed;
        private readonly Appearance node = new Appearance();
        private readonly Appearance selected = new Appearance();
        private NodeStyle style;
        public Appearance NodeAppearance { get { Changed?.Invoke(); return node; } }
        public Appearance SelectedNodeAppearance { get { Changed?.Invoke(); return selected; } }
        public NodeStyle NodeStyle { get { return style; } set { style = value; Changed?.Invoke(); } }
        /// <summary>Whether the node's text may be edited (Default: as the tree says).</summary>
        public DefaultableBoolean LabelEdit { get; set; }
        /// <summary>What a double click on a node does (the tree view toggles expansion itself).</summary>
        public NodeDoubleClickAction NodeDoubleClickAction { get; set; }
        internal object NodeImage { get { return node.Image; } }
        internal Appearance NodeAppearanceOrNull { get { return node; } }
        internal object SelectedImage { get { return selected.Image; } }
    }

    public enum AllowCellEdit { Default, FullRowSelect }

    /// <summary>Column settings of a set of nodes.</summary>
    public class UltraTreeColumnSet
    {
        public AllowCellEdit AllowCellEdit { get; set; }
    }

    /// <summary>The tree's column settings; FullRowSelect selects whole rows.</summary>
    public class ColumnSettings
    {
        internal Action<bool> FullRowChanged;
        private AllowCellEdit allowCellEdit;
        public AllowCellEdit AllowCellEdit
        {
            get { return allowCellEdit; }
            set { allowCellEdit = value; FullRowChanged?.Invoke(value == AllowCellEdit.FullRowSelect); }
        }
        public UltraTreeColumnSet RootColumnSet { get; set; }
    }

    /// <summary>A node: key, text, tag, child nodes, check state.</summary>
    public class UltraTreeNode : TreeNode
    {
        private TreeNodesCollection nodes;
        private Override nodeOverride;
        public UltraTreeNode() { }
        public UltraTreeNode(string key) : this(key, key) { }
        public UltraTreeNode(string key, string text) : base(text) { Key = key; Name = key ?? ""; }
        public string Key { get; set; }
        public new TreeNodesCollection Nodes { get { return nodes ?? (nodes = new TreeNodesCollection(base.Nodes)); } }
        public new UltraTreeNode Parent { get { return base.Parent as UltraTreeNode; } }
        public UltraTree Control { get { return TreeView as UltraTree; } }
        public bool HasNodes { get { return base.Nodes.Count > 0; } }
        public bool Selected
        {
            get { return TreeView != null && TreeView.SelectedNode == this; }
            set { if (value && TreeView != null) TreeView.SelectedNode = this; }
        }
        public bool Expanded { get { return IsExpanded; } set { if (value) Expand(); else Collapse(); } }
        public void CollapseAll() { Collapse(false); }
        /// <summary>Expands the node and its descendants (OnlyNodesWithChildren: those that have child nodes).</summary>
        public void ExpandAll(ExpandAllType type)
        {
            if (type == ExpandAllType.Always || HasNodes) Expand();
            foreach (UltraTreeNode child in Nodes) child.ExpandAll(type);
        }
        public void BringIntoView() { EnsureVisible(); }
        public bool Enabled { get; set; } = true;
        /// <summary>
        /// CheckedState only ever reads Checked or Unchecked, and setting Indeterminate unchecks
        /// the node, unlike Infragistics, where a tri-state node keeps Indeterminate.
        /// </summary>
        public CheckState CheckedState { get { return Checked ? CheckState.Checked : CheckState.Unchecked; } set { Checked = value == CheckState.Checked; } }
        public Override Override
        {
            get
            {
                if (nodeOverride == null) { nodeOverride = new Override(); nodeOverride.Changed = () => Control?.RequestImages(); }
                return nodeOverride;
            }
        }
        internal Override OverrideOrNull { get { return nodeOverride; } }
        /// <summary>Images shown left of the text; the first one is the node's image where its own appearance has none.</summary>
        public NodeImagesCollection LeftImages { get { return leftImages ?? (leftImages = new NodeImagesCollection(() => Control?.RequestImages())); } }
        internal NodeImagesCollection LeftImagesOrNull { get { return leftImages; } }
        private NodeImagesCollection leftImages;
        private TreeNodeCollection hiddenFrom;
        private int hiddenIndex;
        /// <summary>A hidden node leaves its collection and comes back at its place when shown again.</summary>
        public bool Visible
        {
            get { return hiddenFrom == null; }
            set
            {
                if (value == Visible) return;
                if (!value)
                {
                    TreeNodeCollection owner = base.Parent != null ? base.Parent.Nodes : TreeView?.Nodes;
                    if (owner == null) return;
                    hiddenIndex = Index;
                    // Hiding removes the node from its collection, so Count, indexes, key lookups
                    // and enumeration all skip it while it is hidden, unlike Infragistics, where a
                    // hidden node stays in Nodes.
                    Remove();
                    hiddenFrom = owner;
                }
                else
                {
                    hiddenFrom.Insert(Math.Min(hiddenIndex, hiddenFrom.Count), this);
                    hiddenFrom = null;
                }
            }
        }
    }

    /// <summary>The left images of a tree node.</summary>
    public class NodeImagesCollection
    {
        private readonly List<object> images = new List<object>();
        private readonly Action changed;
        internal NodeImagesCollection(Action changed) { this.changed = changed; }
        public int Add(object image) { images.Add(image); changed?.Invoke(); return images.Count - 1; }
        internal object First { get { return images.Count > 0 ? images[0] : null; } }
    }

    /// <summary>The child nodes of a tree or a node, as UltraTreeNode.</summary>
    public class TreeNodesCollection : IEnumerable
    {
        private readonly TreeNodeCollection inner;
        internal TreeNodesCollection(TreeNodeCollection inner) { this.inner = inner; }
        public int Count { get { return inner.Count; } }
        public UltraTreeNode this[int index] { get { return (UltraTreeNode)inner[index]; } }
        public UltraTreeNode this[string key] { get { foreach (UltraTreeNode n in inner) if (n.Key == key) return n; return null; } }
        public UltraTreeNode Add(string key, string text) { var n = new UltraTreeNode(key, text); inner.Add(n); return n; }
        public UltraTreeNode Add(string text) { return Add(null, text); }
        public bool Exists(string key) { return this[key] != null; }
        public int Add(UltraTreeNode node) { inner.Add(node); return inner.Count - 1; }
        public void AddRange(UltraTreeNode[] nodes) { inner.AddRange(nodes); }
        public void Insert(int index, UltraTreeNode node) { inner.Insert(index, node); }
        public UltraTreeNode Insert(int index, string key, string text) { var n = new UltraTreeNode(key, text); inner.Insert(index, n); return n; }
        public int IndexOf(string key) { for (int i = 0; i < inner.Count; i++) if (((UltraTreeNode)inner[i]).Key == key) return i; return -1; }
        public void Remove(UltraTreeNode node) { inner.Remove(node); }
        public void RemoveAt(int index) { inner.RemoveAt(index); }
        public void Clear() { inner.Clear(); }
        public bool Contains(UltraTreeNode node) { return inner.Contains(node); }
        public int IndexOf(UltraTreeNode node) { return inner.IndexOf(node); }
        public NodeEnumerator GetEnumerator() { return new NodeEnumerator(inner.GetEnumerator()); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The selected nodes (one at most here).</summary>
    public class SelectedNodesCollection : IEnumerable
    {
        private readonly List<UltraTreeNode> list = new List<UltraTreeNode>();
        internal SelectedNodesCollection() { }
        internal SelectedNodesCollection(UltraTreeNode node) { if (node != null) list.Add(node); }
        public int Count { get { return list.Count; } }
        public UltraTreeNode this[int index] { get { return list[index]; } }
        public void Clear() { list.Clear(); }
        internal void Set(UltraTreeNode node) { list.Clear(); if (node != null) list.Add(node); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }
    public class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }
    public class BeforeSelectEventArgs : System.ComponentModel.CancelEventArgs
    {
        public BeforeSelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }
    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);
    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void BeforeNodeSelectEventHandler(object sender, BeforeSelectEventArgs e);

    /// <summary>A tree view. Node images are those of the node's appearances, else the tree's.</summary>
    public class UltraTree : TreeView, System.ComponentModel.ISupportInitialize
    {
        /// <summary>The tree's elements for hit tests: a node's expansion indicator or its client area.</summary>
        public Infragistics.Win.UIElement UIElement { get { return new TreeUIElement(this); } }
        private TreeNodesCollection nodes;
        private Override treeOverride = new Override();
        private readonly SelectedNodesCollection selected = new SelectedNodesCollection();
        private readonly ImageList images = new ImageList();
        private readonly Dictionary<Image, string> imageKeys = new Dictionary<Image, string>();
        private bool imagesPending;

        private readonly ColumnSettings columnSettings = new ColumnSettings();

        public UltraTree() { treeOverride.Changed = RequestImages; CheckBoxes = false; columnSettings.FullRowChanged = v => FullRowSelect = v; LabelEdit = true; }
        public ColumnSettings ColumnSettings { get { return columnSettings; } }
        public Appearance Appearance { get; set; } = new Appearance();
        /// <summary>None hides the lines between the nodes.</summary>
        public NodeConnectorStyle NodeConnectorStyle { get { return ShowLines ? NodeConnectorStyle.Default : NodeConnectorStyle.None; } set { ShowLines = value != NodeConnectorStyle.None; } }
        /// <summary>Raised when a node becomes the active node.</summary>
        public event AfterNodeChangedEventHandler AfterActivate;

        /// <summary>A label is editable only where the node's (or else the tree's) Override allows it.</summary>
        protected override void OnBeforeLabelEdit(NodeLabelEditEventArgs e)
        {
            DefaultableBoolean allowed = (e.Node as UltraTreeNode)?.OverrideOrNull?.LabelEdit ?? DefaultableBoolean.Default;
            if (allowed == DefaultableBoolean.Default)
                allowed = treeOverride.LabelEdit;
            if (allowed != DefaultableBoolean.True)
                e.CancelEdit = true;
            base.OnBeforeLabelEdit(e);
        }
        public void BeginInit() { }
        public void EndInit() { RequestImages(); }
        public new TreeNodesCollection Nodes { get { return nodes ?? (nodes = new TreeNodesCollection(base.Nodes)); } }
        /// <summary>Ends an update; the tree is redrawn at once when asked.</summary>
        public void EndUpdate(bool immediateRefresh) { EndUpdate(); if (immediateRefresh) Refresh(); }
        public Override Override { get { return treeOverride; } set { treeOverride = value ?? new Override(); treeOverride.Changed = RequestImages; RequestImages(); } }
        public UltraTreeNode ActiveNode { get { return SelectedNode as UltraTreeNode; } set { SelectedNode = value; } }
        public SelectedNodesCollection SelectedNodes { get { selected.Set(SelectedNode as UltraTreeNode); return selected; } }
        public new event AfterNodeChangedEventHandler AfterCheck;
        public new event AfterNodeChangedEventHandler AfterExpand;
        public new event AfterNodeChangedEventHandler AfterCollapse;
        public new event AfterNodeChangedEventHandler AfterLabelEdit;
        /// <summary>A finished edit gives the node its new text, then AfterLabelEdit is raised for the node.</summary>
        protected override void OnAfterLabelEdit(NodeLabelEditEventArgs e)
        {
            base.OnAfterLabelEdit(e);
            if (e.CancelEdit || e.Label == null) return;
            e.Node.Text = e.Label;
            AfterLabelEdit?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode));
        }
        public new event AfterNodeSelectEventHandler AfterSelect;
        public new event BeforeNodeSelectEventHandler BeforeSelect;

        public UltraTreeNode GetNodeFromPoint(Point point) { return GetNodeAt(point) as UltraTreeNode; }
        public UltraTreeNode GetNodeFromPoint(int x, int y) { return GetNodeAt(x, y) as UltraTreeNode; }
        public UltraTreeNode GetNodeByKey(string key) { return Find(base.Nodes, key); }
        private static UltraTreeNode Find(TreeNodeCollection list, string key)
        {
            foreach (TreeNode t in list)
            {
                if (t is UltraTreeNode u && u.Key == key) return u;
                var f = Find(t.Nodes, key);
                if (f != null) return f;
            }
            return null;
        }

        protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            base.OnBeforeSelect(e);
            var be = new BeforeSelectEventArgs(new SelectedNodesCollection(e.Node as UltraTreeNode));
            BeforeSelect?.Invoke(this, be);
            if (be.Cancel || (e.Node is UltraTreeNode n && !n.Enabled)) e.Cancel = true;
        }
        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            AfterSelect?.Invoke(this, new SelectEventArgs(new SelectedNodesCollection(e.Node as UltraTreeNode)));
            AfterActivate?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode));
            RequestImages();
        }
        protected override void OnAfterCheck(TreeViewEventArgs e) { base.OnAfterCheck(e); OnAfterCheck(new NodeEventArgs(e.Node as UltraTreeNode)); }
        protected virtual void OnAfterCheck(NodeEventArgs e) { AfterCheck?.Invoke(this, e); }
        protected override void OnAfterExpand(TreeViewEventArgs e) { base.OnAfterExpand(e); AfterExpand?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode)); RequestImages(); }
        protected override void OnAfterCollapse(TreeViewEventArgs e) { base.OnAfterCollapse(e); AfterCollapse?.Invoke(this, new NodeEventArgs(e.Node as UltraTreeNode)); RequestImages(); }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); ApplyImages(); }

        internal void RequestImages()
        {
            if (imagesPending || !IsHandleCreated) return;
            imagesPending = true;
            BeginInvoke((MethodInvoker)ApplyImages);
        }

        /// <summary>Puts each node's image (own appearance first, then the tree's) into the image list;
        /// nodes of check-box style show a check box.</summary>
        private void ApplyImages()
        {
            imagesPending = false;
            bool anyCheck = false;
            Walk(base.Nodes, ref anyCheck);
            if (anyCheck != CheckBoxes) CheckBoxes = anyCheck;
            if (images.Images.Count > 0 && ImageList != images) ImageList = images;
        }

        private void Walk(TreeNodeCollection list, ref bool anyCheck)
        {
            foreach (TreeNode t in list)
            {
                var u = t as UltraTreeNode;
                var o = u?.OverrideOrNull;
                // Only a node's own Override with NodeStyle.CheckBox counts. The tree's
                // Override.NodeStyle and CheckBoxTriState are ignored. Because TreeView.CheckBoxes
                // is tree-wide, one such node gives every node a check box, unlike Infragistics,
                // where the style applies per node and a tree-level style reaches all nodes.
                if (o != null && o.NodeStyle == NodeStyle.CheckBox) anyCheck = true;
                var img = (o?.NodeImage ?? u?.LeftImagesOrNull?.First ?? treeOverride.NodeImage) as Image;
                var sel = (o?.SelectedImage ?? treeOverride.SelectedImage) as Image ?? img;
                t.ImageKey = KeyOf(img);
                t.SelectedImageKey = KeyOf(sel);
                if (o != null) ApplyText(t, o.NodeAppearanceOrNull);
                Walk(t.Nodes, ref anyCheck);
            }
        }

        /// <summary>A node's own appearance: its fore colour and bold font.</summary>
        private void ApplyText(TreeNode t, Appearance a)
        {
            if (a == null) return;
            if (!a.ForeColor.IsEmpty && t.ForeColor != a.ForeColor) t.ForeColor = a.ForeColor;
            FontStyle style = a.FontData.Bold == DefaultableBoolean.True ? FontStyle.Bold : FontStyle.Regular;
            if ((t.NodeFont ?? Font).Style != style) t.NodeFont = new Font(Font, style);
        }

        private string KeyOf(Image img)
        {
            if (img == null) return "";
            if (!imageKeys.TryGetValue(img, out var key))
            {
                key = "i" + imageKeys.Count;
                imageKeys[img] = key;
                images.Images.Add(key, img);
            }
            return key;
        }
    }

    /// <summary>The whole tree; ElementFromPoint tells the expansion indicator from the node's client area.</summary>
    internal class TreeUIElement : Infragistics.Win.UIElement
    {
        private readonly TreeView tree;
        internal TreeUIElement(TreeView tree) : base(null) { this.tree = tree; }
        public override Infragistics.Win.UIElement ElementFromPoint(Point point)
        {
            TreeViewHitTestInfo hit = tree.HitTest(point);
            if (hit.Node == null) return this;
            if (hit.Location == TreeViewHitTestLocations.PlusMinus) return new ExpansionIndicatorUIElement(this);
            if ((hit.Location & (TreeViewHitTestLocations.Label | TreeViewHitTestLocations.Image | TreeViewHitTestLocations.StateImage)) != 0)
                return new NodeClientAreaUIElement(this);
            return this;
        }
    }

    public class ExpansionIndicatorUIElement : Infragistics.Win.UIElement
    {
        public ExpansionIndicatorUIElement(Infragistics.Win.UIElement parent) : base(parent) { }
    }

    public class NodeClientAreaUIElement : Infragistics.Win.UIElement
    {
        public NodeClientAreaUIElement(Infragistics.Win.UIElement parent) : base(parent) { }
    }
}
