using System;
using System.Collections.Generic;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// One category of the custom hatch database: its child categories and the hatch category
    /// (table of hatches) that belongs to it. A node below the user root category belongs to the
    /// user store, all others to the standard store.
    /// </summary>
    internal class CHatchCategoryTreeNode
    {
        private string name;
        private bool expanded;
        private bool isUser;
        private readonly List<CHatchCategoryTreeNode> nodes = new List<CHatchCategoryTreeNode>();
        private readonly CustomHatchCategory cHatchCategory;
        private readonly CHatchCategoryTreeNode parent;

        public CHatchCategoryTreeNode(string name)
            : this(name, null)
        {
        }

        /// <summary>
        /// A child takes over the user flag of its parent; a first-level node is a user node when
        /// it carries the name the database gives the user root category.
        /// </summary>
        public CHatchCategoryTreeNode(string name, CHatchCategoryTreeNode parent)
        {
            this.name = name;
            this.parent = parent;
            this.cHatchCategory = new CustomHatchCategory(name, this);
            if (parent != null)
            {
                this.isUser = parent.isUser
                    || (parent.parent == null && name == ResourceHelper.GetString("CustomHatch.User.RootName"));
            }
        }

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        public List<CHatchCategoryTreeNode> Nodes
        {
            get { return nodes; }
        }

        public bool Expanded
        {
            get { return expanded; }
            set { expanded = value; }
        }

        public bool IsUser
        {
            get { return isUser; }
            set { isUser = value; }
        }

        public CustomHatchCategory CHatchCategory
        {
            get { return cHatchCategory; }
        }
    }
}
