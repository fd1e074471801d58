using System;
using System.Collections;
using System.Collections.Generic;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// The hatch table of one database category. Enumerating it gives the hatch categories of the
    /// child categories, so the whole database can be walked from the root category.
    /// </summary>
    internal class CustomHatchCategory : CustomHatchTable, IEnumerable<CustomHatchCategory>
    {
        private readonly CHatchCategoryTreeNode owner;

        public CustomHatchCategory(string name, CHatchCategoryTreeNode owner)
            : base(name)
        {
            this.owner = owner;
        }

        public IEnumerator<CustomHatchCategory> GetEnumerator()
        {
            foreach (CHatchCategoryTreeNode child in owner.Nodes)
            {
                yield return child.CHatchCategory;
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
