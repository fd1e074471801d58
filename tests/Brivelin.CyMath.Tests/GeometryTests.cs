using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.HiddenLine;
using Xunit;

namespace Brivelin.CyMath.Tests
{
    public class GeometryTests
    {
        [Fact]
        public void VectorArithmeticAndZeroNormalise()
        {
            Vector2 a = new Vector2(3, 4);
            Assert.Equal(5.0, a.Length, 12);
            Assert.Equal(new Vector2(4, 6), a + new Vector2(1, 2));
            Assert.Equal(2.0, a.CrossProduct(new Vector2(1, 2)), 12);
            Vector3 c = Vector3.CrossProduct(new Vector3(1, 0, 0), new Vector3(0, 1, 0));
            Assert.True(c.NearEqual(new Vector3(0, 0, 1)));
            Assert.Equal(11.0, Vector3.DotProduct(new Vector3(1, 2, 3), new Vector3(3, 1, 2)), 12);
            // A zero vector stays zero (no NaN) and reports length 0.
            Vector3 zero = new Vector3(0, 0, 0);
            Assert.Equal(0.0, zero.Normalize());
            Assert.True(zero.NearEqual(new Vector3(0, 0, 0)));
            Vector2 zero2 = new Vector2(0, 0);
            Assert.Equal(0.0, zero2.Normalize());
            Assert.False(double.IsNaN(zero2.x));
        }

        [Fact]
        public void PolygonAreaOrientationAndInside()
        {
            // An L shape of area 3, counter-clockwise.
            Vector2List pts = new Vector2List();
            foreach (double[] p in new[] { new[] { 0.0, 0 }, new[] { 2.0, 0 }, new[] { 2.0, 1 }, new[] { 1.0, 1 }, new[] { 1.0, 2 }, new[] { 0.0, 2 } })
                pts.Add(new Vector2(p[0], p[1]));
            Poly2 poly = new Poly2(pts, true);
            Assert.Equal(3.0, poly.SignedArea, 12);
            Assert.Equal(Util.WindingRule.CounterClockwise, poly.Winding);
            Assert.True(poly.IsPointInside(new Vector2(0.5, 1.5)));
            Assert.False(poly.IsPointInside(new Vector2(1.5, 1.5)));   // the cut-out corner
            poly.Winding = Util.WindingRule.Clockwise;
            Assert.Equal(-3.0, poly.SignedArea, 12);
            Assert.Equal(3.0, poly.Area, 12);
        }

        [Fact]
        public void LineIntersections()
        {
            Intersection2.LineIntersectionResult r = Intersection2.IntersectionTwoLines(new Line2(0, 0, 2, 2), new Line2(0, 2, 2, 0));
            Assert.True(r.Hit);
            Assert.Equal(Intersection2.LineIntersectionType.InsideBoth, r.Type);
            Assert.True(r.IntersectionPoint.NearEqual(new Vector2(1, 1)));
            // Crossing of the lines beyond the second segment's end.
            r = Intersection2.IntersectionTwoLines(new Line2(0, 0, 4, 0), new Line2(1, 1, 1, 3));
            Assert.Equal(Intersection2.LineIntersectionType.InsideLine1, r.Type);
            Assert.True(r.IntersectionPoint.NearEqual(new Vector2(1, 0)));
            // Parallel and collinear (overlapping) segments report no hit.
            Assert.False(Intersection2.IntersectionTwoLines(new Line2(0, 0, 2, 0), new Line2(0, 1, 2, 1)).Hit);
            Assert.False(Intersection2.IntersectionTwoLines(new Line2(0, 0, 2, 0), new Line2(1, 0, 3, 0)).Hit);
        }

        [Fact]
        public void TransformsComposeAndInvert()
        {
            // Translation first, then the frame rotation about z by 90 degrees: (x, y) -> (y, -x).
            Matrix34 m = Matrix34.Translation(10, 0, 0) * Matrix34.RotationZ(Math.PI / 2);
            Vector3 p = m.MultPoint(new Vector3(1, 0, 0));
            Assert.True(p.NearEqual(new Vector3(0, -11, 0)), p.ToString());
            Assert.True(Matrix34.Invert(m).MultPoint(p).NearEqual(new Vector3(1, 0, 0)));

            // Matrix4 works on row vectors: the left factor applies first, with the same result.
            Matrix4 m4 = Matrix4.Translation(10, 0, 0) * Matrix4.RotationZ(Math.PI / 2);
            Vector3 q = new Vector3(1, 0, 0).Transformed(m4);
            Assert.True(q.NearEqual(new Vector3(0, -11, 0)), q.ToString());
            Assert.True(q.Transformed(m4.Inverse()).NearEqual(new Vector3(1, 0, 0)));
        }

        [Fact]
        public void HiddenLineHidesTheBackSquareBehindTheFrontOne()
        {
            // Front square (0,0)-(2,2) at z 0, back square (1,1)-(3,3) at z 1; each of two
            // triangles whose diagonal is not drawn. Of the back square's outline (8) the two
            // unit pieces inside the front square are hidden: 8 + 6 = 14 stays visible.
            HiddenLine.HiddenLine hl = new HiddenLine.HiddenLine(eUnitOfMeasurement.cm);
            AddSquare(hl, 0, 0, 0, "front");
            AddSquare(hl, 1, 1, 1, "back");
            Poly2List lines = hl.Compute();
            Assert.NotNull(lines);
            double length = 0;
            foreach (Poly2 line in lines)
            {
                for (int i = 0; i + 1 < line.PointCount; i++)
                {
                    Vector2 a = line.Points[i], b = line.Points[i + 1];
                    length += a.GetDistanceTo(b);
                    // No visible piece runs inside the front square.
                    Vector2 mid = a.MidPoint(b);
                    Assert.False(mid.x > 0.01 && mid.x < 1.99 && mid.y > 0.01 && mid.y < 1.99, mid.ToString());
                }
            }
            Assert.Equal(14.0, length, 6);
        }

        [Fact]
        public void MovingAnEndEdgeOfAnOpenPolylineKeepsTheOtherEnd()
        {
            // Open polyline (0,0)-(10,0)-(10,10): edge 0 moves by 1 and is cut only by edge 1;
            // its free start stays at x 0 and the far end point does not move.
            Vector2List pts = new Vector2List();
            pts.Add(new Vector2(0, 0));
            pts.Add(new Vector2(10, 0));
            pts.Add(new Vector2(10, 10));
            Poly2 poly = new Poly2(pts, false);
            Assert.True(poly.MoveEdgeParallel(0, 1));
            Assert.Equal(0.0, poly.Points[0].x, 9);
            Assert.Equal(1.0, Math.Abs(poly.Points[0].y), 9);
            Assert.True(poly.Points[1].NearEqual(new Vector2(10, poly.Points[0].y)), poly.Points[1].ToString());
            Assert.True(poly.Points[2].NearEqual(new Vector2(10, 10)), poly.Points[2].ToString());
        }

        [Fact]
        public void EllipticalArcStartsAtTheCurrentPoint()
        {
            // Radii 2 and 1, half a turn from 0 in two segments, starting at (5,1): the center is
            // (3,1), so the arc runs through (3,2) to (1,1).
            Vector2List points = new Vector2List();
            points.Add(new Vector2(5, 1));
            Assert.True(new PathArc(2, 1, 0, 0, Math.PI, 2).AddPoints(points));
            Assert.Equal(3, points.Count);
            Assert.True(points[1].NearEqual(new Vector2(3, 2)), points[1].ToString());
            Assert.True(points[2].NearEqual(new Vector2(1, 1)), points[2].ToString());
        }

        [Fact]
        public void MovingACloneLeavesTheOriginalInPlace()
        {
            Circle2 circle = new Circle2(new Vector2(1, 2), 3);
            ((Circle2)circle.Clone()).Translate(10, 0);
            Assert.True(circle.Center.NearEqual(new Vector2(1, 2)), circle.Center.ToString());
            Ellipse2 ellipse = new Ellipse2(new Vector2(1, 2), 3, 1);
            ((Ellipse2)ellipse.Clone()).Translate(10, 0);
            Assert.True(ellipse.Center.NearEqual(new Vector2(1, 2)), ellipse.Center.ToString());
        }

        [Fact]
        public void TriangleWindingFollowsThePointOrder()
        {
            Triangle2 ccw = new Triangle2(new Vector2(0, 0), new Vector2(2, 0), new Vector2(0, 2));
            Assert.Equal(2.0, ccw.SignedArea, 12);
            Assert.Equal(Util.WindingRule.CounterClockwise, ccw.Winding);
            // The same points with the second and third swapped run clockwise.
            Triangle2 cw = new Triangle2(new Vector2(0, 0), new Vector2(0, 2), new Vector2(2, 0));
            Assert.Equal(-2.0, cw.SignedArea, 12);
            Assert.Equal(Util.WindingRule.Clockwise, cw.Winding);
            Assert.Equal(2.0, cw.Area, 12);
        }

        [Fact]
        public void CirclesEllipsesAndArcsAreDiscretizedAtTheirCentresHeight()
        {
            // All three lie in the horizontal plane through (1, 2, 5).
            Vector3 c = new Vector3(1, 2, 5), n = new Vector3(0, 0, 1);
            Geo3D.Poly3[] polys = { new Geo3D.Circle3(c, 1, n).Discretize(8), new Geo3D.Ellipse3(c, 2, 1, n, 0).Discretize(8),
                new Geo3D.Arc3(c, 1, 1, new Vector3(2, 2, 5), new Vector3(1, 3, 5), n).Discretize(false, 8) };
            foreach (Geo3D.Poly3 poly in polys)
                foreach (Vector3 q in poly.Points)
                    Assert.Equal(5.0, q.z, 9);
            Assert.True(polys[0].GetBBox().max.NearEqual(new Vector3(2, 3, 5)), polys[0].GetBBox().max.ToString());
        }

        [Fact]
        public void ResetScaleKeepsThePosition()
        {
            // Scaled by 2, then moved to (10, 0, 0): without the scale the origin still lands at
            // (10, 0, 0) and (1, 0, 0) one unit further.
            Transform3D t = new Transform3D();
            t.Scale(2, 2, 2);
            t.Move(10, 0, 0);
            t.ResetScale();
            Assert.True(new Vector3(0, 0, 0).Transformed(t.Matrix).NearEqual(new Vector3(10, 0, 0)));
            Assert.True(new Vector3(1, 0, 0).Transformed(t.Matrix).NearEqual(new Vector3(11, 0, 0)));
        }

        [Fact]
        public void TheNotEqualComparisonGivesOneForDifferentValues()
        {
            TextCalculatorResult result;
            Assert.Equal(1.0, TextCalculator.Calculate("2/*/3", out result));
            Assert.Equal(TextCalculatorResult.Ok, result);
            Assert.Equal(0.0, TextCalculator.Calculate("3/*/3", out result));
            Assert.Equal(TextCalculatorResult.Ok, result);
            Assert.Equal(2.0, TextCalculator.Calculate("6/3", out result));
        }

        static void AddSquare(HiddenLine.HiddenLine hl, double x, double y, double z, string tag)
        {
            Vector3 a = new Vector3(x, y, z), b = new Vector3(x + 2, y, z), c = new Vector3(x + 2, y + 2, z), d = new Vector3(x, y + 2, z);
            Assert.True(hl.AddTriangle(a, b, c, true, true, false, false, tag));
            Assert.True(hl.AddTriangle(a, c, d, false, true, true, false, tag));
        }
    }
}
