namespace Brivelin.CyGUI.Base {
    using System;
    using System.Drawing;
    using Brivelin.PrilaZo;
    using Infragistics.Win.UltraWinTree;

    /// <summary>
    /// A node in the page tree of a dialog page container.
    /// </summary>
	public class CyPageNode : IComparable {
        private CySharedPageData sharedPageData;
        private Type sharedPageType;
        private bool isSharedPage;
	    private int pageIndex;

        private Image listImage;
        private Image listSelectedImage;
        private Image treeImage;
        private Image treeSelectedImage;
        private bool expanded;
        private string text;
        private bool virtNode = false;

        private UltraTreeNode treeNode;
        private CyListBarItem listNode;
        private CyDialogPage dialogPage;
        private CyDialogPageContainer pageContainer;
        private CyPageNode parentNode;
        private CyPageNodeCollection pageNodes;

        #region Page Node Constructors
        /// <summary>
        /// Create new CyPageNode for this container
        /// </summary>
        /// <param name="container"></param>
        internal CyPageNode(CyDialogPageContainer container) {
            this.pageContainer = container;
            dialogPage = null;
            isSharedPage = false;
            text = string.Empty;
            pageNodes = new CyPageNodeCollection(this);
        }

        /// <summary>
        /// Create new virtual CyPageNode without a container
        /// </summary>
        internal CyPageNode() {
            this.pageContainer = null;
            dialogPage = null;
            isSharedPage = false;
            text = string.Empty;
            pageNodes = new CyPageNodeCollection(this);
            virtNode = true;
        }

        /// <summary>
        /// Create new CyPageNode attached to this dialog page instance
        /// </summary>
        /// <param name="page"></param>
        internal CyPageNode(CyDialogPage page) {
            dialogPage = page;

            // A pre-initialized page supplies its title without its own Text being read, so the
            // node takes PreInitText in that case.
            ISupportPreInitialize iSupport = page as ISupportPreInitialize;
            if (iSupport != null && iSupport.PreInitialized) {
                text = iSupport.PreInitText;
            } else {
                text = page.Text;
            }
            sharedPageData = null;
            isSharedPage = false;

            pageNodes = new CyPageNodeCollection(this);
            // The page keeps a back reference to its node, so a page instance belongs to at most
            // one node at a time.
            dialogPage.AssignedPageNode = this;
        }

        /// <summary>
        /// Create new CyPageNode with the given sharedPageType
        /// </summary>
        /// <param name="sharedPageType"></param>
        /// <param name="sharedPageData"></param>
        internal CyPageNode(Type sharedPageType, CySharedPageData sharedPageData) {
            dialogPage = null;
            isSharedPage = true;
            this.sharedPageType = sharedPageType;
            this.sharedPageData = sharedPageData;
            // An index of -1 means "append": AddPageImpl replaces it with the current count when
            // the node is inserted.
            pageIndex = -1;
            pageNodes = new CyPageNodeCollection(this);
        }
        #endregion

        #region CyPageNode Properties

        /// <summary>
        /// If this is a shared page, then return true;
        /// </summary>
        /// <exclude/>
        public bool IsShared {
            get {
                return isSharedPage;
            }
        }
        /// <summary>
        /// Accesses the underlying CyDialogPage or CySharedDialogPage. Null if not
        /// created yet!
        /// </summary>
        public CyDialogPage DialogPage {
            get {
                return dialogPage;
            }
        }

        internal CyDialogPage CDialogPage {
            get {
                return dialogPage;
            }
            set {
                dialogPage = value;
            }
        }

        /// <summary>
        /// If this is a shared CyPageNode, return the sharedPageData association object.
        /// </summary>
        public CySharedPageData PageData {
            get {
                return sharedPageData;
            }
        }

        /// <summary>
        /// Return the Data object model for this page.
        /// If the CyDialogPage has not been created yet
        /// and this is a regular CyPageNode, then null will be returned.
        /// </summary>
        public CyDialogData DataObject {
            // Shared nodes take their data from the shared association object, regular nodes from
            // their page; a regular node whose page is not created yet yields null.
            get {
                if (isSharedPage && sharedPageData != null) {
                    return sharedPageData.Data;
                }
                if (!isSharedPage && dialogPage != null) {
                    return dialogPage.Data;
                }

                return null;
            }
        }

        /// <summary>
        /// Return the Index of this PageNode in the collection of PageNodes
        /// in this container's pages collection.
        /// </summary>
        public int Index {
            get {
                return pageIndex;
            }
        }

        internal int CIndex {
            get {
                return pageIndex;
            }
            set {
                pageIndex = value;
            }
        }

        /// <summary>
        /// Image used for the listbar item when in icon (apps) mode
        /// normal image
        /// </summary>
        public Image ListImage {
            get {
                return listImage;
            }
            set {
                listImage = value;

                if (listNode != null) {
                    listNode.Images.NormalImage = listImage;
                }
            }
        }
        /// <summary>
        /// Image used for the listbar item when in icon (apps) mode
        /// selected image
        /// </summary>
        public Image ListSelectedImage {
            get {
                return listSelectedImage;
            }
            set {
                listSelectedImage = value;
                if (listNode != null) {
                    listNode.Images.SelectedImage = listSelectedImage;
                }
            }
        }
        /// <summary>
        /// Image used for the treeview item when in outlookbar mode
        /// normal image
        /// </summary>
        public Image TreeImage {
            get {
                return treeImage;
            }
            set {
                treeImage = value;
                if (treeNode != null) {
                    treeNode.Override.NodeAppearance.Image = treeImage;
                }
            }
        }
        /// <summary>
        /// Image used for the treeview item when in outlookbar mode
        /// selected image
        /// </summary>
        public Image TreeSelectedImage {
            get {
                return treeSelectedImage;
            }
            set {
                treeSelectedImage = value;
                if (treeNode != null) {
                    treeNode.Override.SelectedNodeAppearance.Image = treeSelectedImage;
                }
            }
        }
        /// <summary>
        /// Expanded if visible in container's tree
        /// </summary>
        public bool Expanded {
            get {
                return expanded;
            }
            set {
                expanded = value;
                SyncTreeExpanded();
            }
        }

        internal bool CExpanded {
            get {
                return expanded;
            }
            set {
                expanded = value;
            }
        }
        /// <summary>
        /// Title of this dialog page node
        /// </summary>
        public string Text {
            get {
                return text;
            }
            set {
                text = value;
                SyncListText();
                SyncTreeText();
            }
        }

        /// <summary>
        /// control the treeNode associated with this page node
        /// </summary>
        internal UltraTreeNode CTreeNode {
            get {
                return treeNode;
            }
            // Only the transitions null-to-node and node-to-null do work; swapping one tree node
            // for another leaves children untouched.
            set {
                UltraTreeNode prevNode = treeNode;
                treeNode = value;

                // Children are attached after this node has its tree node, so each child finds a
                // parent tree node to hang under; expanded state and text are synced afterwards.
                if (prevNode == null && treeNode != null) {
                    // make sure it's added to the container's tree
                    foreach (CyPageNode childNode in pageNodes) {
                        DialogPageContainer.CreateTreeNodeImpl(this, childNode);
                    }

                    // Sync the tree Expanded state to match this PageNode
                    SyncTreeExpanded();
                    
                    // Sync the tree text for this node (child instances already synced)
                    SyncTreeText();
                } else if (prevNode != null && treeNode == null) {
                    // Release the child nodes
                    foreach (CyPageNode childNode in pageNodes) {
                        DialogPageContainer.ReleaseChildNode(childNode);
                    }
                }
            }
        }

        /// <summary>
        /// control the listboxnode associated with this dialog page node
        /// </summary>
        internal CyListBarItem CListNode {
            get {
                return listNode;
            }
            // Mirrors CTreeNode for the list bar: children are created only on first attach and
            // released when the list item is cleared.
            set {
                CyListBarItem prevNode = listNode;
                listNode = value;

                if (prevNode == null && listNode != null) {
                    // make sure it's added to the container's list
                    foreach (CyPageNode childNode in pageNodes) {
                        DialogPageContainer.CreateListNodeImpl(this, childNode);
                    }

                    // Sync the list text for this node (child instances already synced)
                    SyncListText();
                } else if (prevNode != null && listNode == null) {
                    // Release the child nodes
                    foreach (CyPageNode childNode in pageNodes) {
                        DialogPageContainer.ReleaseChildNode(childNode);
                    }
                }
            }
        }

        /// <summary>
        /// Parent PageNode is one level closer to root of tree
        /// </summary>
        public CyPageNode Parent {
            get {
                return parentNode;
            }
        }

        internal CyPageNode CParent {
            get {
                return parentNode;
            }
            // A node may have only one parent; clearing the parent removes the page from the
            // container only when it already has a tree or list item.
            set {
                CyPageNode curParentNode = parentNode;
                CyPageNode newParentNode = value;

                if (newParentNode == null) {
                    // Remove from old Parent
                    if (curParentNode != null) {
                        // Verify that this is dynamically added
                        if (isDynamicallyAdded) {
                            curParentNode.DialogPageContainer.RemovePage(this);
                        }
                        // When there was no old parent, clearing falls through and leaves
                        // parentNode unchanged, which is already null.
                        parentNode = value;
                        return;
                    }
                } else {
                    if (curParentNode != null) {
                        throw new BaseInvalidOperationException("Can't add a PageNode as a child of more than 1 parent PageNode");
                    }
                    parentNode = value;
                    // Add to new parent, if not dynamically added and not initializing
                    if (isDynamicallyAdded == false) {
                        if (DialogPageContainer != null) {
                            if (!DialogPageContainer.Initializing) {
                                newParentNode.DialogPageContainer.AddNewPage(newParentNode, this);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Collection of PageNodes that are children of this PageNode
        /// </summary>
        public CyPageNodeCollection PageNodes {
            get {
                return pageNodes;
            }
        }

        /// <summary>
        /// The container we were created for or the container our parent was created for.
        /// This property will be null if we've not been added to a DialogPageContainer!
        /// </summary>
        public CyDialogPageContainer DialogPageContainer {
            // A node created without a container inherits it from the nearest ancestor that has
            // one, so it is null until the node is attached under such an ancestor.
            get {
                if (pageContainer != null) {
                    return pageContainer;
                }
                if (Parent != null) {
                    return Parent.DialogPageContainer;
                }

                return null;
            }
        }

        /// <summary>
        /// sharePageType defined during CyPageNode ctor
        /// </summary>
        public Type SharedPageType {
            get {
                return sharedPageType;
            }
        }

        /// <summary>
        /// True only when a UI item exists and the node resolves to a container, meaning the page
        /// is already shown rather than merely declared.
        /// </summary>
        internal bool isDynamicallyAdded {
            get {
                if (treeNode != null || listNode != null) {
                    return DialogPageContainer != null;
                }
                return false;
            }
        }

        /// <summary>
        /// True if this page is the active (current) page in an
        /// owner DialogPageContainer
        /// </summary>
        public bool Selected {
            get {
                if (DialogPageContainer != null) {
                    return (DialogPageContainer.SelectedPageNode == this);
                }
                return false;
            }
        }

        /// <summary>
        /// Return true if this is an empty virtual placeholder for the non-virtual container
        /// </summary>
        internal bool IsVirtual {
            get {
                return virtNode;
            }
        }
        #endregion

        #region Private and Protected Methods

        private void SyncListText() {
            if (listNode != null) {
                listNode.Text = Text;
            }
        }

        private void SyncTreeText() {
            if (treeNode != null) {
                treeNode.Text = Text;
            }
        }

        /// <summary>
        /// Only this tree node is changed; descendant tree nodes keep their own expanded state.
        /// </summary>
        protected void SyncTreeExpanded() {
            if (treeNode != null) {
                treeNode.Expanded = Expanded;
            }
        }        
        #endregion

        #region IComparable Members

        /// <summary>
        /// Orders nodes by Index; other must be a CyPageNode or the cast throws.
        /// </summary>
        public int CompareTo(object other) {
            CyPageNode otherNode = (CyPageNode)other;
            return Index - otherNode.Index;
        }

        #endregion
	}
}
