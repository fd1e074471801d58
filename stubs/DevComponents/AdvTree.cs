// Stand-in for DevComponents.AdvTree: a Windows Forms tree view whose nodes carry cells, images and styles.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.AdvTree
{
    public enum eExpandButtonType { Rectangle, Ellipse, Triangle, Image }
    public enum eView { Tree, Tile }
    public enum eTreeAction { Code, Mouse, Keyboard, Expand, Collapse }

    public class Cell
    {
        public Cell() { }
        public Cell(string text) { Text = text; }
        public Cell(string text, DevComponents.DotNetBar.ElementStyle style) { Text = text; StyleNormal = style; }
        public Cell(string text, CellLayout layout) { Text = text; }
        public string Text { get; set; }
        public Image Image { get; set; }
        public DevComponents.DotNetBar.ElementStyle StyleNormal { get; set; }
    }

    public class CellLayout { }

    public class ColumnHeader { public string Text { get; set; } public string Name { get; set; } }

    public class NodeConnector
    {
        public Color LineColor { get; set; }
        public int LineWidth { get; set; } = 1;
    }

    /// <summary>A tree node with a name, cells and an image.</summary>
    public class Node : TreeNode
    {
        public Node() { }
        public Node(string text) : base(text) { }
        public Node(string text, DevComponents.DotNetBar.ElementStyle style) : base(text) { Style = style; }
        /// <summary>
        /// Unlike the real Node, which holds its own text in Cells[0], Cells here starts empty and
        /// is not linked to Text.
        /// </summary>
        public List<Cell> Cells { get; } = new List<Cell>();
        public new Node Parent { get { return base.Parent as Node; } }
        public Image Image { get; set; }
        public DevComponents.DotNetBar.ElementStyle Style { get; set; }
        public bool Expanded { get { return IsExpanded; } set { if (value) Expand(); else Collapse(); } }
        public object DataKey { get; set; }
    }

    public class TreeNodeMouseEventArgs : EventArgs
    {
        public TreeNodeMouseEventArgs(Node node, MouseButtons button, int clicks, int delta, int x, int y)
        { Node = node; Button = button; Clicks = clicks; X = x; Y = y; }
        public Node Node { get; }
        public MouseButtons Button { get; }
        public int Clicks { get; }
        public int X { get; }
        public int Y { get; }
    }
    public delegate void TreeNodeMouseEventHandler(object sender, TreeNodeMouseEventArgs e);

    /// <summary>A tree: node clicks and double clicks are raised with the node.</summary>
    public class AdvTree : TreeView, System.ComponentModel.ISupportInitialize
    {
        /// <summary>
        /// BeginInit and EndInit do nothing here. The style, view, connector and tile settings
        /// below are only stored, so the control draws as a plain TreeView.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }
        public NodeConnector NodesConnector { get; set; }
        public eExpandButtonType ExpandButtonType { get; set; }
        public eView View { get; set; }
        public DevComponents.DotNetBar.ElementStyle NodeStyle { get; set; }
        public DevComponents.DotNetBar.ElementStyle NodeStyleMouseOver { get; set; }
        public DevComponents.DotNetBar.ElementStyle BackgroundStyle { get; } = new DevComponents.DotNetBar.ElementStyle();
        public string LicenseKey { get; set; }
        public bool DragDropEnabled { get; set; }
        public Size TileSize { get; set; }
        public List<ColumnHeader> Columns { get; } = new List<ColumnHeader>();
        /// <summary>Index of the selected node among the top-level nodes; -1 when none.</summary>
        public int SelectedIndex
        {
            get { return base.SelectedNode == null ? -1 : Nodes.IndexOf(base.SelectedNode); }
            set { base.SelectedNode = value >= 0 && value < Nodes.Count ? Nodes[value] : null; }
        }
        /// <summary>
        /// Only removes the nodes and disposes none of them, unlike the real method.
        /// </summary>
        public void ClearAndDisposeAllNodes() { Nodes.Clear(); }
        public List<DevComponents.DotNetBar.ElementStyle> Styles { get; } = new List<DevComponents.DotNetBar.ElementStyle>();
        public new Node SelectedNode { get { return base.SelectedNode as Node; } set { base.SelectedNode = value; } }
        public event TreeNodeMouseEventHandler NodeClick;
        public event TreeNodeMouseEventHandler NodeDoubleClick;
        public event EventHandler SelectedIndexChanged;
        protected override void OnAfterSelect(TreeViewEventArgs e) { base.OnAfterSelect(e); SelectedIndexChanged?.Invoke(this, EventArgs.Empty); }
        protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
        {
            base.OnNodeMouseClick(e);
            NodeClick?.Invoke(this, new TreeNodeMouseEventArgs(e.Node as Node, e.Button, e.Clicks, 0, e.X, e.Y));
        }
        protected override void OnNodeMouseDoubleClick(TreeNodeMouseClickEventArgs e)
        {
            base.OnNodeMouseDoubleClick(e);
            NodeDoubleClick?.Invoke(this, new TreeNodeMouseEventArgs(e.Node as Node, e.Button, e.Clicks, 0, e.X, e.Y));
        }
    }
}
