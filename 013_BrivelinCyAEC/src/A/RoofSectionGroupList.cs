using System.Collections;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// The section groups (RoofSectionGroup) of a roof, each section pair registered once.
    /// </summary>
    internal class RoofSectionGroupList : ArrayList
    {
        /// <returns>The group holding both sections, or null.</returns>
        public RoofSectionGroup Find(RoofSection section, RoofSection opposite)
        {
            foreach (RoofSectionGroup group in this)
            {
                if (group.Contains(section) && group.Contains(opposite))
                {
                    return group;
                }
            }
            return null;
        }

        /// <summary>
        /// Registers the pair of opposite sections.
        /// </summary>
        public int Register(RoofSection section, RoofSection opposite)
        {
            return Add(new OppositeSectionsGroup(section, opposite));
        }

        public int Register(RoofSectionGroup group)
        {
            return Add(group);
        }
    }
}
