/*
 * Typed list of section unions. The two-section Add builds a ParallelSectionUnion, and Find looks
 * up a union by its sections.
 */
using System;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class SectionUnionCollection : System.Collections.CollectionBase
    {
        public SectionUnionCollection() { }

        public int Add(SectionUnion union)
        {
            return List.Add(union);
        }

        public int Add(BaseRoofSection slope1, BaseRoofSection slope2)
        {
            // Passing the same section twice adds nothing and returns -1 instead of a list index.
            if (slope1.Equals(slope2))  return -1;
            return List.Add(new ParallelSectionUnion(slope1, slope2));
        }

        public SectionUnion Find(BaseRoofSection section1, BaseRoofSection section2)
        {
            foreach (SectionUnion union in List)
            {
                // A match needs only one shared section: the first union whose Section1 or
                // Section2 equals either argument is returned.
                if (union.Section1.Equals(section1) || union.Section1.Equals(section2)) return union;
                if (union.Section2 != null)
                {
                    if (union.Section2.Equals(section1) || union.Section2.Equals(section2)) return union;
                }
            }
            return null;
        }


        public SectionUnion this[int index]
        {
            get { return (SectionUnion)List[index]; }
            set { List[index] = value; }
        }
    }
}
