using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using GarmeZo;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// A group of roof sections registered for collar beams (RoofSectionGroupList): a pair of opposite sections
    /// (OppositeSectionsGroup) or a section alone (SingleSectionGroup).
    /// </summary>
    internal abstract class RoofSectionGroup
    {
        /// <returns>The facing rafter pairs of the group.</returns>
        public abstract RafterPairList GetRafterPairs();

        /// <returns>True if the group holds the section.</returns>
        public abstract bool Contains(RoofSection section);

        /// <summary>
        /// Adds copies of the roof surfaces of all creases of the section, as for one crease.
        /// </summary>
        public static void AddSurfaces(Matrix34 toLocal, RoofSection section, Poly3List surfaces)
        {
            if (section == null)
            {
                return;
            }
            foreach (RoofCrease crease in section.RoofCreases)
            {
                AddSurfaces(toLocal, crease, surfaces);
            }
        }

        /// <summary>
        /// Adds copies of the crease's roof surfaces, taken into crease coordinates (toLocal), to
        /// the list.
        /// </summary>
        public static void AddSurfaces(Matrix34 toLocal, RoofCrease crease, Poly3List surfaces)
        {
            if (crease == null || crease.CreaseReference == null)
            {
                return;
            }
            Matrix4 matrix = new Matrix4(toLocal);
            for (int i = 0; i < crease.CreaseReference.GetSurfaceCount(); i++)
            {
                GarmeZoSurface copy = crease.CreaseReference.GetSurface(i).Clone() as GarmeZoSurface;
                if (copy != null)
                {
                    copy.Transform(matrix);
                    surfaces.Add(copy);
                }
            }
        }
    }
}
