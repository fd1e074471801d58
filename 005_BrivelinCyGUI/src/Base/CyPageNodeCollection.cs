namespace Brivelin.CyGUI.Base {
    using System;
    using System.Collections;
    using System.Drawing;
    using Brivelin.PrilaZo;
    using Infragistics.Win.UltraWinTree;

    /// <summary>
    /// Ordered collection of the child PageNodes of a CyPageNode.
    /// </summary>
	public sealed class CyPageNodeCollection : IList {
        private readonly ArrayList pages;
        private readonly CyPageNode parentNode;

        #region Constructors
        internal CyPageNodeCollection(CyPageNode parentNode) {
            this.pages = new ArrayList();
            this.parentNode = parentNode;
        }
        #endregion

        #region Properties
        public CyPageNode Parent {
            get {
                return parentNode;
            }
        }
        #endregion
        #region Private Methods

        /// <summary>
        /// Depth-first search through this collection and all descendants; returns null when no
        /// node owns the given tree node.
        /// </summary>
        internal CyPageNode SearchNode(UltraTreeNode node) {
            foreach (CyPageNode pageNode in pages) {
                if (pageNode != null) {
                    if (pageNode.CTreeNode == node) {
                        return pageNode;
                    }
                    if (pageNode.PageNodes != null) {
                        if (pageNode.PageNodes.Count > 0) {
                            CyPageNode cpn = pageNode.PageNodes.SearchNode(node);
                            if (cpn != null) {
                                return cpn;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Remove the given page and set it's parent to null
        /// as well as readjusting all the PageIndex for the
        /// rest of the pages remaining
        /// </summary>
        /// <param name="page"></param>
        private void RemovePagesImpl(CyPageNode page) {
            // The node is removed before the indices are shifted, so SetIndex only renumbers the
            // remaining siblings.
            pages.Remove(page);
            page.CParent = null;
            SetIndex(page, page.Index, false);
        }

        /// <summary>
        /// Matches by page type, not instance, so any page of the same class counts; a node with no
        /// page is skipped.
        /// </summary>
        public bool IsExist(CyDialogPage pageNode) {
            try {
                Type targetType = pageNode.GetType();
                foreach (CyPageNode cpn in pages) {
                    if (cpn.DialogPage != null && cpn.DialogPage.GetType() == targetType) {
                        return true;
                    }
                }
                return false;
            } catch {
                return false;
            }
        }

        /// <summary>
        /// Add the given page to the collection
        /// as well as updating the index of each of the
        /// child pages after the given page
        /// </summary>
        /// <param name="page"></param>
        private void AddPageImpl(CyPageNode page) {
            int iNewIndex = page.Index;

            // A node may move away only from a virtual placeholder parent; a node already under a
            // real parent is rejected.
            if (page.Parent != null) {
                if (!page.Parent.IsVirtual) {
                    throw new BaseInvalidOperationException("Parent node '" +
                        page.Text + "' is already Dynamically Added, it can't be re-added");
                }
                // remove original parent page manually
                page.CParent = null;
            }

            // Example: with three pages at 0..2, a node with index -1 becomes index 3 and is
            // appended; an explicit index outside 0..Count makes Insert throw.
            if (iNewIndex == -1) {
                // Append new page
                iNewIndex = pages.Count;
                page.CIndex = iNewIndex;
            }

            // Insert the new page
            pages.Insert(iNewIndex, page);

            // Adjust the indicies of all other page nodes
            SetIndex(page, iNewIndex, true);

            // set my parent's derived property
            page.CParent = this.Parent;
        }

        /// <summary>
        /// Adjust the index number of all the child pages of the container
        /// taking into consideration that the index for
        /// our iPageIndex is moving up or down
        /// </summary>
        /// <param name="page">Which page is being added or removed</param>
        /// <param name="iPageIndex">Index that will be or was assigned to the given page</param>
        /// <param name="bAdded">True if adding, false otherwise</param>
        private void SetIndex(CyPageNode page, int iPageIndex, bool bAdded) {
            // Example: inserting at 1 into indices 0,1,2 moves the old 1 and 2 to 2 and 3;
            // removing index 1 moves 2 down to 1.
            foreach (CyPageNode childNode in pages) {
                if (childNode != page) {
                    // Adjust the indicies of all other page nodes
                    if (childNode.Index >= iPageIndex) {
                        // Increment above it by 1
                        // Decrement below it by 1
                        childNode.CIndex += (bAdded ? 1 : -1);
                    }
                }
            }
        }

        /// <summary>
        /// Get or create the shared page instace for the given sharedPageType
        /// </summary>
        /// <param name="sharedPageType"></param>
        /// <returns></returns>
        private CySharedDialogPage GetSharedPage(Type sharedPageType) {
            return Parent.DialogPageContainer.GetSharedDialogPage(sharedPageType);
        }

        /// <summary>
        /// Call the DialogPageContainers CheckForDisposingSP method passing the given
        /// type
        /// </summary>
        /// <param name="lastOwnerType"></param>
        private void CheckForDisposingSP(Type lastOwnerType) {
            Parent.DialogPageContainer.ReleaseSharedDialogPage(lastOwnerType);
        }
        #endregion

        #region IList Members

        /// <remarks>
        /// Pages indexes are auto-adjusted if lower ones are added or removed
        /// </remarks>
        /// <param name="index"></param>
        public void RemoveAt(int index) {
            // An index outside the list throws from the indexer before the null check is reached.
            CyPageNode removingPageNode = this[index];
            if (removingPageNode == null) {
                throw new BaseArgumentOutOfRangeException("index", index, "Page index not found");
            }
            RemovePagesImpl(removingPageNode);
        }

        void IList.Insert(int index, object value) {
            // Don't support custom indexes to simplify and insure no conflicts occur
            // Use CyPageNode.Index = #
            throw new BaseNotSupportedException("Page indices can't be changed via an Insert operation");
        }

        void IList.Remove(object value) {
            if (!(value is CyPageNode)) {
                throw new BaseArgumentException("Can't remove non-CyPageNode instances", "value");
            }

            Remove((CyPageNode)value);
        }

        public void Remove(CyPageNode pageNode) {
            if (!Contains(pageNode)) {
                throw new BaseArgumentException("Can't remove non-existent page", "pageNode");
            }

            RemovePagesImpl(pageNode);
        }

        bool IList.Contains(object value) {
            return Contains((CyPageNode)value);
        }

        /// <summary>
        /// Check if a PageNode exists in this collection
        /// </summary>
        /// <param name="pageNode"></param>
        /// <returns></returns>
        public bool Contains(CyPageNode pageNode) {
            return pages.Contains(pageNode);
        }

        public void Clear() {
            // Removal changes the underlying list, so a copy is enumerated instead.
            CyPageNode[] pageNodes = new CyPageNode[pages.Count];
            pages.CopyTo(pageNodes);
            foreach (CyPageNode pageNode in pageNodes) {
                Remove(pageNode);
            }
        }

        int IList.IndexOf(object value) {
            if (!(value is CyPageNode)) {
                throw new BaseArgumentException("Can't lookup Indexf on non-CyPageNode instances", "value");
            }

            return IndexOf((CyPageNode)value);
        }

        public int IndexOf(CyPageNode pageNode) {
            return pages.IndexOf(pageNode);
        }

        int IList.Add(object value) {
            if (!(value is CyPageNode)) {
                throw new BaseArgumentException("Can't add non-CyPageNode instances", "value");
            }
            return Add((CyPageNode)value).Index;
        }

        public CyPageNode Add(CyPageNode pageNode) {
            AddPageImpl(pageNode);
            return pageNode;
        }

        public CyPageNode Add(CyDialogPage page) {
            return Add(page, -1, null, null);
        }

        public CyPageNode Add(CyDialogPage page, int index, Image listImage, Image treeImage) {
            return Add(page, index, listImage, listImage, treeImage, treeImage);
        }

        public CyPageNode Add(CyDialogPage page, int index, Image listImage, Image listSelectedImage, Image treeImage, Image treeSelectedImage) {
            // Shared pages must be added through the Type overload so that the node gets its
            // shared page type and data.
            if (typeof(CySharedDialogPage).IsAssignableFrom(page.GetType())) {
                throw new BaseArgumentException("Invalid page data type - you have to use the overload that has a sharedPageInstanceType data parameter for shared pages", "page");
            }

            CyPageNode cpn = new CyPageNode(page);
            cpn.CIndex = index;

            if (listImage != null) {
                cpn.ListImage = listImage;
            }
            if (listSelectedImage != null) {
                cpn.ListSelectedImage = listSelectedImage;
            }
            if (treeImage != null) {
                cpn.TreeImage = treeImage;
            }
            if (treeSelectedImage != null) {
                cpn.TreeSelectedImage = treeSelectedImage;
            }

            AddPageImpl(cpn);
            return cpn;
        }

        public CyPageNode Add(Type sharedPageType, string title, int index, Image listImage, Image listSelectedImage, Image treeImage, Image treeSelectedImage, CySharedPageData pageData) {
            if (!sharedPageType.IsSubclassOf(typeof(CySharedDialogPage))) {
                throw new BaseArgumentException("Invalid type Argument " + sharedPageType.FullName + ": CySharedDialogPage derived type expected", "sharedPageType");
            } else {
                CyPageNode cpn = new CyPageNode(sharedPageType, pageData);
                cpn.Text = title;
                cpn.CIndex = index;
                cpn.ListImage = listImage;
                cpn.ListSelectedImage = listSelectedImage;
                cpn.TreeImage = treeImage;
                cpn.TreeSelectedImage = treeSelectedImage;
                AddPageImpl(cpn);
                return cpn;
            }
        }

        public CyPageNode Add(Type sharedPageType, string title, CySharedPageData pageData) {
            return Add(sharedPageType, title, -1, null, null, null, null, pageData);
        }

        public bool IsReadOnly {
            get {
                return false;
            }
        }

        object IList.this[int index] {
            get {
                return pages[index];
            }
            set {
                // Don't support custom indexes to simplify and insure no conflicts occur
                // Use CyPageNode.Index = #
                throw new BaseNotSupportedException("Page indices can't be changed via an Indexer");
            }
        }

        /// <summary>
        /// Return the indexed item as a CyPageNode - use RemoveAt to remove
        /// this value from the collection and automatically update the other
        /// PageNodes that may exist
        /// </summary>
        public CyPageNode this[int index] {
            get {
                return (CyPageNode)pages[index];
            }
        }

        public bool IsFixedSize {
            get {
                return false;
            }
        }

        #endregion

        #region ICollection Members

        void ICollection.CopyTo(Array array, int index) {
            pages.CopyTo(array, index);
        }

        /// <summary>
        /// Adds the same node instances, not copies, to the target; each still passes through
        /// AddPageImpl's parent check.
        /// </summary>
        internal void CloneToImpl(CyPageNodeCollection targetPageCollection) {
            foreach (CyPageNode cpn in this) {
                CyPageNode newPageNode = targetPageCollection.Add(cpn);
            }
        }

        public bool IsSynchronized {
            get {
                return pages.IsSynchronized;
            }
        }

        public int Count {
            get {
                return pages.Count;
            }
        }

        public object SyncRoot {
            get {
                return pages.SyncRoot;
            }
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator() {
            return pages.GetEnumerator();
        }

        #endregion
    }
}
