/*
 * Wraps a single page node for internal event handlers; the node is set once in the constructor
 * and is read-only afterward.
 */
namespace Brivelin.CyGUI.Base {
    using System;
    using Brivelin.PrilaZo;
    using Infragistics.Win.UltraWinTree;

    internal class TreeNodeEventArgs : EventArgs {
        private CyPageNode treeNode;

        public TreeNodeEventArgs(CyPageNode node) {
            treeNode = node;
        }

        public CyPageNode TreeNode {
            get { return treeNode; }
        }
    }
}
