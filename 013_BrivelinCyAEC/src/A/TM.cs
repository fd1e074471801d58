using System.Collections;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// The section groups (JM) of a roof, each section pair registered once.
    /// </summary>
    internal class TM : ArrayList
    {
        /// <returns>The group holding both sections, or null.</returns>
        public JM acn(RoofSection section, RoofSection opposite)
        {
            foreach (JM group in this)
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
        public int L(RoofSection section, RoofSection opposite)
        {
            return Add(new PM(section, opposite));
        }

        public int L(JM group)
        {
            return Add(group);
        }
    }
}
