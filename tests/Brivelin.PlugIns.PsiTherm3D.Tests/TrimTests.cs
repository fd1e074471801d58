using System;
using System.Collections.Generic;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.Edit;
using Xunit;

namespace Brivelin.PlugIns.PsiTherm3D.Tests
{
    /// <summary>
    /// The bar trim of the plug-in (021's BarToolTrim, mode 1: the picked bars, their pick points, the
    /// picked plane) on a super bar and a super slab built as the plug-in's tools build them.
    /// </summary>
    public class TrimTests
    {
        static List<Vector3> Points(SolidCollList solids)
        {
            List<Vector3> points = new List<Vector3>();
            foreach (Solid s in solids)
                foreach (Poly3Ex face in s.FacesPolys())
                    points.AddRange(face.Points);
            return points;
        }

        // A slab 0.3 thick on z = 0 (2 x 2 around the axis); a bar 0.1 x 0.2 runs up from z -1 to 2
        // through it. The bar is picked above the slab and trimmed at the slab's bottom face: its
        // copy ends at z = 0, the bar itself is unchanged.
        [Fact]
        public void BarTrimmedAgainstSlabEndsAtItsFace()
        {
            SuperSlabProperties slabProps = new SuperSlabProperties(typeof(SuperSlabElement), 0, false);
            slabProps.Thickness = 0.3;
            Poly2 rect = new Poly2();
            rect.Points.Add(new Vector2(-1, -1));
            rect.Points.Add(new Vector2(1, -1));
            rect.Points.Add(new Vector2(1, 1));
            rect.Points.Add(new Vector2(-1, 1));
            SuperSlabElement slab = new SuperSlabElement(null, new Matrix34(Matrix34.identityMatrix), rect, slabProps);
            slab.ConstructSolidGeometry();

            BarBaseProperties barProps = new BarBaseProperties(typeof(SuperBarElement), 0, false);
            barProps.Width = 0.1;
            barProps.Height = 0.2;
            SuperBarElement bar = new SuperBarElement(null, new Line3(new Vector3(0, 0, -1), new Vector3(0, 0, 2)), 0.0, barProps);
            bar.ConstructSolidGeometry();

            PlanePN bottom = null;
            foreach (Solid s in slab.Solids)
                foreach (Poly3Ex face in s.FacesPolys())
                    if (face.Points.Count > 2 && face.Points.TrueForAll(v => Math.Abs(v.z) < 1e-9))
                        bottom = new PlanePN(face.Points[0], face.GetPolygonPlane().Normal);
            Assert.NotNull(bottom);

            TrimCutProperties props = new TrimCutProperties(new BaseObjectCollList { bar }, new Vector3List { new Vector3(0, 0, 1.5) },
                new List<PlanePN> { bottom }, false, false);
            props.CutBars(0.0, true);
            SuperBarElement trimmed = (SuperBarElement)props.ObjectsBuffer[0];
            trimmed.ConstructSolidGeometry();

            List<Vector3> points = Points(trimmed.Solids);
            Assert.Equal(-1.0, MinZ(points), 6);
            Assert.Equal(0.0, MaxZ(points), 6);
            Assert.Equal(2.0, MaxZ(Points(bar.Solids)), 6);
        }

        static double MinZ(List<Vector3> p) { double m = double.MaxValue; foreach (Vector3 v in p) m = Math.Min(m, v.z); return m; }
        static double MaxZ(List<Vector3> p) { double m = double.MinValue; foreach (Vector3 v in p) m = Math.Max(m, v.z); return m; }
    }
}
