/*
 * Groups one roof section with the sections facing it and pairs rafters across that gap. Pairs are
 * searched only outward from Section: each rafter of each of its creases is checked against the
 * rafters of every crease of every opposite section. Two rafters match when their plan directions
 * are nearly opposite, the other one starts ahead, and it lies within half the larger rafter
 * dimension of the same plan line.
 */
using System;
using System.Collections;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// A roof section (Section) and the sections opposite it. Facing rafters are rafter axes of a
    /// crease of each side whose plan lines run against each other on one line.
    /// </summary>
    internal class OppositeSectionsGroup : RoofSectionGroup
    {
        public RoofSection Section;

        /// <summary>
        /// Holds only sections that differ from Section, with no duplicates, since AddOpposite
        /// checks both with Equals.
        /// </summary>
        private ArrayList mOpposite = new ArrayList();

        public OppositeSectionsGroup(RoofSection section, RoofSection opposite)
        {
            Section = section;
            // A null opposite is skipped, which leaves the group with no opposite sections and no
            // rafter pairs.
            AddOpposite(opposite);
        }

        /// <summary>
        /// Adds a section to the opposite side (once).
        /// </summary>
        public void AddOpposite(RoofSection section)
        {
            if (section != null && !section.Equals(Section) && !mOpposite.Contains(section))
            {
                mOpposite.Add(section);
            }
        }

        public override bool Contains(RoofSection section)
        {
            return section != null && (section.Equals(Section) || mOpposite.Contains(section));
        }

        public override RafterPairList GetRafterPairs()
        {
            RafterPairList pairs = new RafterPairList();
            foreach (RoofCrease crease in Section.RoofCreases)
            {
                if (crease.RafterAxisField == null)
                {
                    continue;
                }
                foreach (RoofSection opposite in mOpposite)
                {
                    foreach (RoofCrease crease2 in opposite.RoofCreases)
                    {
                        if (crease2.RafterAxisField == null)
                        {
                            continue;
                        }
                        // Half the larger rafter dimension of the two creases; for example, 80 and
                        // 100 give a tolerance of 50.
                        double tolerance = 0.5 * Math.Max(crease.GetWoodDimension(RoofComponentType.Rafter, false), crease2.GetWoodDimension(RoofComponentType.Rafter, false));
                        foreach (RayXYZ rafter in crease.RafterAxisField.Rays)
                        {
                            // Only the first facing rafter is taken, so one opposite rafter can
                            // end up in several pairs.
                            RayXYZ facing = Facing(rafter, crease2.RafterAxisField, tolerance);
                            if (facing != null)
                            {
                                pairs.Add(new RafterPair(crease, rafter, crease2, facing));
                            }
                        }
                    }
                }
            }
            return pairs;
        }

        // The rafter of the list whose plan line runs against the given one, within the tolerance
        // across it; null if none.
        private static RayXYZ Facing(RayXYZ rafter, RayXYZArray rafters, double tolerance)
        {
            // The z part is dropped so the comparison happens in plan; a vertical rafter has no
            // plan direction and gets no partner.
            Vector3 dir = new Vector3(rafter.Dir.x, rafter.Dir.y, 0.0);
            if (dir.Length < 1E-06)
            {
                return null;
            }
            dir = Vector3.Normalize(dir);
            Vector3 across = new Vector3(-dir.y, dir.x, 0.0);
            foreach (RayXYZ other in rafters.Rays)
            {
                Vector3 dir2 = new Vector3(other.Dir.x, other.Dir.y, 0.0);
                // A dot product of -0.999 or lower lets through only directions within about 2.6
                // degrees of exactly opposite.
                if (dir2.Length < 1E-06 || Vector3.DotProduct(Vector3.Normalize(dir2), dir) > -0.999)
                {
                    continue;
                }
                Vector3 offset = other.Org - rafter.Org;
                // For example, a rafter at (0,0) pointing along +x and another at (5, 0.03)
                // pointing along -x, with tolerance 0.05: the offset across is 0.03, within
                // tolerance, and the offset ahead is 5, so they match.
                if (Math.Abs(Vector3.DotProduct(new Vector3(offset.x, offset.y, 0.0), across)) <= tolerance && Vector3.DotProduct(offset, dir) > 0.0)
                {
                    return other;
                }
            }
            return null;
        }
    }
}
