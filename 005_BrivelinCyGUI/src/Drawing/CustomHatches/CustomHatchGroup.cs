/*
 * Builds a tree of named groups. Each node owns a CustomHatchTable created with the group's name,
 * keeps a reference to its parent and a list of child groups, and carries an internal Marked flag.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// CustomHatchGroup: named node holding a CustomHatchTable, its parent group and its child groups
    /// </summary>
    internal class CustomHatchGroup : ICloneable
    {
        private CustomHatchTable table;
        private CustomHatchGroup parent;
        private BaseList<CustomHatchGroup> children;
        private bool marked;
        private string name = string.Empty;

        #region Constructors

        /// <summary>
        /// Parent can be set only here, because the property has no setter; the one-argument
        /// constructor passes null.
        /// </summary>
        public CustomHatchGroup(string name, CustomHatchGroup parent)
        {
            this.name = name;
            this.parent = parent;
            this.table = new CustomHatchTable(name);
            this.children = new BaseList<CustomHatchGroup>();
        }

        public CustomHatchGroup(string name)
            : this(name, null)
        {
        }

        /// <summary>
        /// Copies the name and reuses the same parent reference; the table and child list are new
        /// objects filled by CopyValuesFrom. Fields have no initializers, so both null checks
        /// always create them here. Errors are logged, which can leave a partly built group.
        /// </summary>
        public CustomHatchGroup(CustomHatchGroup source)
        {
            try
            {
                this.name = source.name;
                this.parent = source.parent;

                if (table == null)
                {
                    table = new CustomHatchTable();
                }
                table.CopyValuesFrom(source.table);

                if (children == null)
                {
                    children = new BaseList<CustomHatchGroup>();
                }
                children.CopyValuesFrom(source.children);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Uses the copy constructor, so the clone has the same parent as the source.
        /// </summary>
        public object Clone()
        {
            return new CustomHatchGroup(this);
        }

        #endregion

        #region Public Properties

        public string Name
        {
            get { return this.name; }
            set { this.name = value; }
        }

        public CustomHatchTable Table
        {
            get { return this.table; }
            set { this.table = value; }
        }

        public CustomHatchGroup Parent
        {
            get { return this.parent; }
        }

        public BaseList<CustomHatchGroup> Children
        {
            get { return this.children; }
        }

        internal bool Marked
        {
            get { return this.marked; }
            set { this.marked = value; }
        }

        #endregion
    }
}
