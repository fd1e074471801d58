/*
 * Draws a 3D cursor for the section view tool that adds a preview of the section plane on top of
 * the base cursor while points are collected. The nested HF class holds a small triangular arrow
 * in local coordinates and returns its edges under a given transform. Draw3D reads the tool's
 * point count, points and reference plane, then calls drawPlane. drawPlane maps the points into
 * the reference plane and draws an arrow at each end, a line between them and a blue rectangle.
 * When a thickness is given, it also draws an offset rectangle joined to the first by edges.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;

using DortaRo.Common.Tools;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Views;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;


namespace Brivelin.PlugIns.PsiTherm3D.Views
{
    public class SectionViewCursor3D : Cursor3dUniversal
    {
        internal class HF
        {

            List<Vector3> arrows = new List<Vector3>();

            double l = 1;

            double width = 0.5;

            public HF()
            {
                Init();


            }

            /// <summary>
            /// Builds a triangle at local z = 0 with corners (0, 0.1), (1, 0.1) and (0.5, 0.6): a
            /// base of length l along x with its apex raised by width at mid-length.
            /// </summary>
            void Init()
            {
                l = 1;
                width = 0.5;
                double x1 = l;

                double w = width;
                double x = 0;
                double y = 0.1;
                arrows.Add(new Vector3(0, y, x));

                arrows.Add(new Vector3(x1, y, x));
                arrows.Add(new Vector3(x1 * 0.5, y + w, x));
            }

            /// <summary>
            /// Produces a closed outline in which edge i joins point i to point (i+1) mod count, so
            /// for the three arrow points the last edge runs from point 2 back to point 0.
            /// </summary>
            static Line3[] makelinesFromPoints(Matrix34 xform, List<Vector3> list)
            {
                Line3[] res = new Line3[list.Count];
                for (int i = 0; i < list.Count; i++)
                {
                    res[i] = new Line3(xform.MultPoint(list[i]), xform.MultPoint(list[(i + 1) % list.Count]));
                }
                return res;
            }

            public Line3[] GetLinesXFormed(Matrix34 xform)
            {
                return makelinesFromPoints(xform, arrows);
            }
            /// <summary>
            /// Marks the polygon closed and also repeats the first point at the end, so it holds
            /// arrows.Count + 1 points.
            /// </summary>
            public Poly3 GetPolyXFormed(Matrix34 xform)
            {
                Poly3 p = new Poly3();
                p.Closed = true;
                for (int i = 0; i < arrows.Count; i++)
                {
                    int index = p.Points.Add(xform.MultPoint(arrows[i]));
                }
                int index0 = p.Points.Add(xform.MultPoint(arrows[0]));
                return p;
            }

            /// <summary>
            /// A null transform is replaced by a default-constructed Matrix34, and the uniform
            /// scale is prepended only when dimOfThings exceeds 1e-8, so zero or negative sizes
            /// leave the shape unscaled.
            /// </summary>
            public Line3List GetXFormed(Matrix34 xform0, double dimOfThings)
            {
                Matrix34 xform = xform0;
                if (xform == null) xform = new Matrix34();
                if (dimOfThings > 1e-8)
                {
                    xform = Matrix34.Scaling(dimOfThings, dimOfThings, dimOfThings) * xform;
                }

                Line3List res = new Line3List();
                Line3[] ls = this.GetLinesXFormed(xform);
                foreach (Line3 l in ls)
                {
                    int index = res.Add(l);
                }
                return res;
            }
        }
        HF hf = new HF();
        public SectionViewCursor3D(Tool tool)
            : base(tool)
        {
        }
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw(graphics, viewMap, point);
        }
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {

            base.Draw3D(viewMap, point);

            // The plane preview needs a 3D view, a visual object and a SectionViewTool3D;
            // otherwise only the base cursor is drawn.
            if (!(viewMap is ViewMap3D)) return;

            if (this.visuObject == null)
                return;


            SectionViewTool3D tool = this.Tool as SectionViewTool3D;
            if (tool == null) return;

            // With one point placed, the preview spans StartPoint to TargetPoint with zero
            // thickness.
            if (tool.Count == 1)
            {
                double disTojoin = tool.GetWorldSnapRadiusOnPlane(tool.Referenceplane);
                drawPlane(tool, viewMap, tool.StartPoint, tool.TargetPoint, disTojoin, 0);
                return;
            }

            // With two points, the span is fixed by the first two polygon points. The thickness is
            // the distance of the current point from the plane through p1 whose normal g is
            // perpendicular to both the reference normal and the span. Spans of 1e-4 or less draw
            // no preview.
            if (tool.Count == 2)
            {
                double r = tool.GetWorldSnapRadiusOnPlane(tool.Referenceplane);
                Vector3 norm = tool.ReferenceplaneMatrix.MultNormal(new Vector3(0, 0, 1));
                Vector3 p1 = tool.Poly.Points[0];
                Vector3 p2 = tool.Poly.Points[1];
                double len = p1.GetDistanceTo(p2);
                if (len > 1e-4)
                {
                    Vector3 dir = (p2 - p1) / len;
                    Vector3 g = Vector3.CrossProduct(norm, dir);
                    double wide = new PlanePN(p1, g).DistanceToPoint(tool.CurrentPoint);

                    this.drawPlane(tool, viewMap, p1, p2, r, wide);
                    return;
                }
            }
        }
        void drawPlane(SectionViewTool3D tool, IViewMapGeo viewMap, Vector3 start, Vector3 end, double r, double wide)
        {

            // Any exception while building the preview is ignored, so the base cursor is still
            // drawn.
            try
            {

                // Both ends are mapped into the reference plane's local coordinates and flattened
                // to z = 0, and spans shorter than 0.1 there are skipped.
                Vector3 s = tool.ReferenceplaneMatrixInvers.MultPoint(start);
                Vector3 e = tool.ReferenceplaneMatrixInvers.MultPoint(end);
                s.z = e.z = 0;
                Vector3 dir = e - s;

                if (dir.Length < 0.1)
                {
                    return;
                }
                double width = 2;
                // The arrow size d is ten times the snap radius, capped at 0.5; for example, r =
                // 0.02 gives d = 0.2.
                double d = Math.Min(0.5, r * 10);

                Matrix34 xform = Matrix34.FromTwoPoints(s, e);

                // Scales the arrow to d and shifts it back by d/2 so its base is centred on the
                // point. It is then oriented along the span, moved to the start point and returned
                // to world space.
                Matrix34 x = Matrix34.Scaling(d, d, d) * Matrix34.Translation(-d * 0.5, 0, 0) * xform * Matrix34.Translation(s.x, s.y, s.z) * tool.ReferenceplaneMatrix;
                this.Add3DLines(hf.GetLinesXFormed(x), (float)width, false, true, Color.Black);

                // The end arrow is added only when the span exceeds a tenth of d.
                if (dir.Length > 0.1 * d)
                {
                    x = Matrix34.Scaling(d, d, d) * Matrix34.Translation(-d * 0.5, 0, 0) * xform * Matrix34.Translation(e.x, e.y, e.z) * tool.ReferenceplaneMatrix;
                    this.Add3DLines(hf.GetLinesXFormed(x), (float)width, false, true, Color.Black);
                }

                Vector3 ss = tool.ReferenceplaneMatrix.MultPoint(s);
                Vector3 ee = tool.ReferenceplaneMatrix.MultPoint(e);

                // Extends the centre line by d/2 beyond each end so that it reaches the outer tips
                // of the centred arrow bases.
                Vector3 dv = Vector3.Normalize(ee - ss) * (0.5 * d);
                this.Add3DLine(ss - dv, ee + dv, (float)width, new Brivelin.MeltaBex.Color4(Color.Black));

                // The rectangle runs from d/2 before the start to d/2 past the end and is equally
                // wide across local z. For example, a span of 2 with d = 0.2 gives x from -0.1 to
                // 2.1 and z from -1.1 to 1.1.
                double wideTemp = dir.Length + d;

                x = xform * Matrix34.Translation(s.x, s.y, s.z) * tool.ReferenceplaneMatrix;
                double z = 0;
                Poly3 temp3Dplane = new Poly3();
                int index1 = temp3Dplane.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, -0.5 * wideTemp)));
                int index2 = temp3Dplane.Points.Add(x.MultPoint(new Vector3(-0.5 * d + wideTemp, z, -0.5 * wideTemp)));
                int index3 = temp3Dplane.Points.Add(x.MultPoint(new Vector3(-0.5 * d + wideTemp, z, 0.5 * wideTemp)));
                int index4 = temp3Dplane.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, 0.5 * wideTemp)));
                int index0 = temp3Dplane.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, -0.5 * wideTemp)));
                this.LocalDrawPolygon3D(temp3Dplane, new Brivelin.MeltaBex.Color4(Color.Blue), (float)width, true, true, true);

                // When the thickness exceeds 0.001 in magnitude, the same rectangle is repeated at
                // local y = wide, and each matching corner pair, including the repeated closing
                // point, is joined to form a box outline.
                if (Math.Abs(wide) > 0.001)
                {
                    z = wide;
                    Poly3 temp3Dplane1 = new Poly3();
                    int _index0 = temp3Dplane1.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, -0.5 * wideTemp)));
                    int _index1 = temp3Dplane1.Points.Add(x.MultPoint(new Vector3(-0.5 * d + wideTemp, z, -0.5 * wideTemp)));
                    int _index2 = temp3Dplane1.Points.Add(x.MultPoint(new Vector3(-0.5 * d + wideTemp, z, 0.5 * wideTemp)));
                    int _index3 = temp3Dplane1.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, 0.5 * wideTemp)));
                    int _index4 = temp3Dplane1.Points.Add(x.MultPoint(new Vector3(-0.5 * d, z, -0.5 * wideTemp)));
                    Brivelin.MeltaBex.Color4 color = new Brivelin.MeltaBex.Color4(Color.Blue);
                    this.LocalDrawPolygon3D(temp3Dplane1, color, (float)width, true, true, false);

                    for (int i = 0; i < temp3Dplane.Points.Count; i++)
                    {
                        Add3DLine(temp3Dplane.Points[i], temp3Dplane1.Points[i], (float)width, color);
                    }
                }
            }
            catch
            {
                
            }
        }

    }
}
