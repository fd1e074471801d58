using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    /// <summary>
    /// Two roof sections whose rafters a tie piece joins: their rafter axes and their outlines.
    /// </summary>
    abstract class SectionUnion
    {
        public BaseRoofSection Section1;
        public BaseRoofSection Section2;

        protected SectionUnion(BaseRoofSection section1, BaseRoofSection section2)
        {
            Section1 = section1;
            Section2 = section2;
        }

        /// <summary>
        /// Adds the axis of each rafter of the section, from its start along its length, tagged
        /// with its placement.
        /// </summary>
        protected void AddRafterAxes(BaseRoofSection section, ref RayXYZArray rays)
        {
            foreach (BeamRafter rafter in section.FindChildren(typeof(BeamRafter), true))
            {
                if (rafter.Bough == null) continue;
                Matrix34 m = rafter.Bough.Matrix;
                double length = rafter.Bough.Parameter[0].mVal.dVal; // the length, read as the structure's GetRafterRays reads it
                RafterPlacement tag = new RafterPlacement();
                tag.Rafter = rafter;
                tag.Node = rafter.Bough;
                tag.Transform = m;
                tag.Crease = rafter.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                rays.Add(new RayXYZ(true, m.Origin, m.MultPointX(length), tag));
            }
        }

        /// <summary>The rafter groups, one a plane across both sections.</summary>
        public abstract TiePieceRegionCollection GetRegions();

        /// <summary>
        /// The chimney openings (the holes tagged ChimneyOpeningTag) in the roof surfaces of both sections: the
        /// structure clips the tie pieces at them and sets trimmers around them.
        /// </summary>
        public Poly3List GetChimneyOpenings()
        {
            Poly3List outlines = new Poly3List();
            foreach (BaseRoofSection section in new BaseRoofSection[] { Section1, Section2 })
            {
                if (section == null) continue;
                foreach (BaseRoofCrease crease in section.FindChildren(typeof(BaseRoofCrease), false))
                {
                    Poly3List surfaces = crease.GetRoofSurfaces();
                    if (surfaces == null) continue;
                    foreach (Poly3 surface in surfaces)
                    {
                        GarmeZo.GarmeZoSurface roofSurface = surface as GarmeZo.GarmeZoSurface;
                        if (roofSurface == null || roofSurface.Holes == null) continue;
                        foreach (Poly3 hole in roofSurface.Holes)
                        {
                            if (hole.Tag is ChimneyOpeningTag) outlines.Add(hole);
                        }
                    }
                }
            }
            return outlines;
        }
    }
}
