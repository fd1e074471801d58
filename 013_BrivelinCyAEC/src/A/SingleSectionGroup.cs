using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// A roof section without an opposite one: it has no facing rafters, so no collar beams.
    /// </summary>
    internal class SingleSectionGroup : RoofSectionGroup
    {
        private RoofSection mSection;

        public SingleSectionGroup(RoofSection section)
        {
            mSection = section;
        }

        public override RafterPairList GetRafterPairs()
        {
            return new RafterPairList();
        }

        public override bool Contains(RoofSection section)
        {
            return section != null && section.Equals(mSection);
        }
    }
}
