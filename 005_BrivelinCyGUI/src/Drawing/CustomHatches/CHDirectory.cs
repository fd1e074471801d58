using System;
using System.Collections.Generic;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// A folder of the custom hatch database as the manager dialog edits it: a view on one
    /// database category, so every change lands in the database and is written with it.
    /// </summary>
    internal class CHDirectory
    {
        private readonly CHatchCategoryTreeNode node;

        /// <summary>
        /// A new folder, not yet in the database until it is added to another folder's Directories.
        /// </summary>
        public CHDirectory(string name)
            : this(new CHatchCategoryTreeNode(name))
        {
        }

        internal CHDirectory(CHatchCategoryTreeNode node)
        {
            this.node = node;
        }

        /// <summary>
        /// Renaming renames the category and its hatch table alike.
        /// </summary>
        public string Name
        {
            get { return node.Name; }
            set
            {
                node.Name = value;
                node.CHatchCategory.Name = value;
            }
        }

        /// <summary>
        /// User folders are editable; standard ones only in admin mode.
        /// </summary>
        public bool IsEditable
        {
            get { return node.IsUser; }
            set { node.IsUser = value; }
        }

        public DirectoryList Directories
        {
            get { return new DirectoryList(node); }
        }

        public CustomHatchTable Hatches
        {
            get { return node.CHatchCategory; }
        }

        /// <summary>
        /// The sub folders of a folder, read and changed straight in the category's child list.
        /// </summary>
        internal sealed class DirectoryList : IEnumerable<CHDirectory>
        {
            private readonly CHatchCategoryTreeNode owner;

            public DirectoryList(CHatchCategoryTreeNode owner)
            {
                this.owner = owner;
            }

            public CHDirectory this[int index]
            {
                get { return new CHDirectory(owner.Nodes[index]); }
            }

            public void Add(CHDirectory directory)
            {
                owner.Nodes.Add(directory.node);
            }

            public int IndexOf(CHDirectory directory)
            {
                return directory == null ? -1 : owner.Nodes.IndexOf(directory.node);
            }

            public bool Remove(CHDirectory directory)
            {
                return directory != null && owner.Nodes.Remove(directory.node);
            }

            public IEnumerator<CHDirectory> GetEnumerator()
            {
                foreach (CHatchCategoryTreeNode child in owner.Nodes)
                {
                    yield return new CHDirectory(child);
                }
            }

            System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
            {
                return GetEnumerator();
            }
        }
    }
}
