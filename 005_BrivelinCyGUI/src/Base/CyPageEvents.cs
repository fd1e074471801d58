/*
 * Carries event data for page changes and tab-out moves in a page container. The selection args
 * hold the current and proposed page nodes plus a cancel flag, and the tab-out args hold a
 * direction and a success flag. Both flags can only go from false to true, so when several
 * handlers run, a single true wins.
 */
namespace Brivelin.CyGUI.Base {
    using System;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Configuration;
    using Infragistics.Win.UltraWinTree;

    /// <summary>
    /// Event Args Class for DialogPageContainers
    /// </summary>
    public class CyPageSelectionEventArgs : EventArgs {
        private CyPageNode curPageNode;
        private CyPageNode newPageNode;
        private bool cancel = false;

        public CyPageSelectionEventArgs(CyPageNode curPageNode, CyPageNode newPageNode) {
            this.curPageNode = curPageNode;
            this.newPageNode = newPageNode;
        }

        public CyPageNode CurPageNode {
            get {
                return curPageNode;
            }
            set {
                curPageNode = value;
            }
        }

        public CyPageNode NewPageNode {
            get {
                return newPageNode;
            }
            set {
                newPageNode = value;
            }
        }

        public bool Cancel {
            get {
                return cancel;
            }
            set {
                // Once any handler sets true, a later false leaves it true: true then false still
                // reads true.
                cancel |= value;
            }
        }
    }

    public class CyPageTabOutEventArgs : EventArgs {
        private bool forward;
        private bool success;

        internal CyPageTabOutEventArgs(bool forward) {
            this.forward = forward;
            this.success = false;
        }

        public bool Forward {
            get {
                return forward;
            }
        }
        public bool Success {
            get {
                return success;
            }
            set {
                // Follows the same one-way rule as Cancel, starting from false in the constructor.
                success |= value;
            }
        }
    }
}
