using System;
using System.Collections.Generic;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.Edit;
using Xunit;

namespace DortaRo.Tests
{
    /// <summary>
    /// The edit jobs of the bar tools on bars built as the bar tool builds them (an axis, 0.1 wide,
    /// 0.2 high): trim against another bar's face, free cut with a plane.
    /// </summary>
    public class EditTests
    {
        static BarBaseElement Bar(Vector3 p1, Vector3 p2)
        {
            BarBaseProperties props = new BarBaseProperties(typeof(BarBaseElement), 0, false);
            props.Width = 0.1;
            props.Height = 0.2;
            BarBaseElement bar = new BarBaseElement(null, new Line3(p1, p2), 0.0, props);
            bar.ConstructSolidGeometry();
            return bar;
        }

        static Vector3List Points(BarBaseElement bar)
        {
            Vector3List points = new Vector3List();
            foreach (Solid s in bar.Solids)
                foreach (Poly3Ex face in s.FacesPolys())
                    points.AddRange(face.Points);
            return points;
        }

        static double Min(BarBaseElement bar) { double m = double.MaxValue; foreach (Vector3 v in Points(bar)) m = Math.Min(m, v.x); return m; }
        static double Max(BarBaseElement bar) { double m = double.MinValue; foreach (Vector3 v in Points(bar)) m = Math.Max(m, v.x); return m; }

        // The face of the bar's solid that lies in x = at (as the plane selection picks a face).
        static PlanePN Face(BarBaseElement bar, double at)
        {
            foreach (Solid s in bar.Solids)
                foreach (Poly3Ex face in s.FacesPolys())
                    if (face.Points.Count > 2 && face.Points.TrueForAll(v => Math.Abs(v.x - at) < 1e-9))
                        return new PlanePN(face.Points[0], face.GetPolygonPlane().Normal);
            return null;
        }

        static BarBaseElement Cut(BarBaseElement bar, Vector3 pick, PlanePN plane, bool free, bool changeSide)
        {
            TrimCutProperties props = new TrimCutProperties(new BaseObjectCollList { bar }, new Vector3List { pick },
                new List<PlanePN> { plane }, free, free);
            props.ChangeCutingSide = changeSide;
            if (free)
                props.CutElements(0.0);
            else
                props.CutBars(0.0, true);
            BarBaseElement copy = (BarBaseElement)props.ObjectsBuffer[0];
            copy.ConstructSolidGeometry();
            return copy;
        }

        // Bar A runs from x 0 to 2; bar B crosses it at x 1.5 (its faces at 1.45 and 1.55). A is
        // picked beyond B and trimmed at B's near face: A's copy ends there, A itself is unchanged.
        [Fact]
        public void BarTrimmedAgainstAnotherEndsOnItsFace()
        {
            BarBaseElement a = Bar(new Vector3(0, 0, 0), new Vector3(2, 0, 0));
            BarBaseElement b = Bar(new Vector3(1.5, -1, 0), new Vector3(1.5, 1, 0));
            PlanePN face = Face(b, 1.45);
            Assert.NotNull(face);

            BarBaseElement trimmed = Cut(a, new Vector3(1.8, 0, 0), face, false, false);

            Assert.Equal(0.0, Min(trimmed), 6);
            Assert.Equal(1.45, Max(trimmed), 6);
            Assert.Equal(2.0, Max(a), 6);
        }

        // A free cut at x 0.5: the side of the pick point falls away; with the side changed the
        // other side falls away.
        [Theory]
        [InlineData(false, 0.5, 2.0)]
        [InlineData(true, 0.0, 0.5)]
        public void ElementCutByAPlaneKeepsTheKeptSide(bool changeSide, double min, double max)
        {
            BarBaseElement bar = Bar(new Vector3(0, 0, 0), new Vector3(2, 0, 0));

            BarBaseElement cut = Cut(bar, new Vector3(0.2, 0, 0), new PlanePN(new Vector3(0.5, 0, 0), new Vector3(1, 0, 0)), true, changeSide);

            Assert.Equal(min, Min(cut), 6);
            Assert.Equal(max, Max(cut), 6);
        }

        // The cut's properties cloned (as for undo or copy) keep the cut copies and the cut side.
        [Fact]
        public void CutPropertiesClonedKeepTheCutCopiesAndSide()
        {
            BarBaseElement bar = Bar(new Vector3(0, 0, 0), new Vector3(2, 0, 0));
            TrimCutProperties props = new TrimCutProperties(new BaseObjectCollList { bar }, new Vector3List { new Vector3(0.2, 0, 0) },
                new List<PlanePN> { new PlanePN(new Vector3(0.5, 0, 0), new Vector3(1, 0, 0)) }, true, true);
            props.ChangeCutingSide = true;
            props.CutElements(0.0);

            TrimCutProperties clone = (TrimCutProperties)props.Clone();

            Assert.Equal(1, clone.ObjectsBuffer.Count);
            Assert.True(clone.ChangeCutingSide);
        }
    }
}
