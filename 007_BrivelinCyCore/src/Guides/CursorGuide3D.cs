/*
 * Draws the live guide feedback for a 3D guide tool into one reusable scene group on every Draw3D
 * call. Draw3D clears the group's lines and its child triangle node, checks that the view is a
 * ViewMap3D of the tool's start view manager, then picks one per-mode Draw method from the tool's
 * EnterMode. Those methods combine shared helpers: a snap marker built from the tool's SnapInfo, a
 * highlighted snapped face, a snapped edge with its projection onto the reference plane, and guide
 * lines through the cursor or through a point on the reference plane. The drawing helpers add
 * ColoredLine3 items to visuObject.Lines3D or triangles to geometryNode, and Draw3D finally hands
 * visuObject to the view. edgePoints is the one piece of drawing state carried from one call to
 * the next.
 */
using System;


using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;

using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Guides
{
    /// <summary>
    /// CursorGuide3D
    /// </summary>
    public class CursorGuide3D : Cursor
    {
        private readonly Vector3[] helperPoints;

        /// <summary>
        /// end points of the snapped edge
        /// </summary>
        private readonly Vector3[] edgePoints;

        /// <summary>
        /// geometry node
        /// </summary>
        private readonly IGeometryNode geometryNode;

        /// <summary>
        /// builds the cross lines
        /// </summary>
        private A.CrossLines crossLines = new A.CrossLines();

        /// <summary>
        /// ctor
        /// </summary>
        /// <param name="tool">Tool</param>
        public CursorGuide3D(Tool tool)
            :
            base(tool)
        {
            // The group node is made once and reused: Draw3D empties its Lines3D and adds it to
            // the view again on each call, and every line helper parents its lines to it.
            visuObject = SceneManager.CreateGroupNode();
            visuObject.LockDispose = true;

            helperPoints = new Vector3[3];
            // edgePoints holds the snapped edge found by DrawPlaneEdge; it is reset only while the
            // tool has no reference line, so once a reference line is set the last edge found
            // keeps being drawn on later calls.
            edgePoints = new Vector3[2];

            // Child node that receives the filled triangles of the snapped face from DrawSnapFace;
            // it is emptied at the start of each Draw3D and whenever a drawing helper catches an
            // exception.
            geometryNode = SceneManager.CreateGeometryNode();
            geometryNode.Parent = visuObject;
            // The face fill is green at half transparency; the outline of the same face is drawn
            // separately as white lines.
            geometryNode.Material.BaseColor = new Color4(0, 1, 0);
            geometryNode.Material.Transparency = 0.5;
        }

        /// <summary>
        /// AddLine
        /// </summary>
        /// <param name="p1">start point</param>
        /// <param name="p2">end point</param>
        /// <param name="endLess">end less</param>
        /// <param name="stayOnTop">stay on top</param>
        /// <param name="selected">selected</param>
        private void AddLine(Vector3 p1, Vector3 p2, bool endLess, bool stayOnTop, bool selected)
        {
            // Builds one line of width 1 and assigns no color, so the ColoredLine3 default color
            // applies.
            ColoredLine3 coloredLine3 = new ColoredLine3();
            coloredLine3.Line.p1.CopyValuesFrom(p1);
            coloredLine3.Line.p2.CopyValuesFrom(p2);
            coloredLine3.Endless = endLess;
            coloredLine3.ParentNode = visuObject;
            coloredLine3.StayOnTop = stayOnTop;
            coloredLine3.Selected = selected;
            coloredLine3.Width = 1;
            visuObject.Lines3D.Add(coloredLine3);
        }

        /// <summary>
        /// Shorthand used by the axis, two-point, auto-edge and plane-guide modes: an Endless,
        /// stay-on-top black line of width 2 through p1 and p2.
        /// </summary>
        private void AddLine(Vector3 p1, Vector3 p2)
        {
            AddLine(p1, p2, true, true, false, 2, System.Drawing.Color.Black);
        }

        private void AddLine(Vector3 p1, Vector3 p2, bool endLess, bool stayOnTop, bool selected, float width, System.Drawing.Color color)
        {
            // Full form used for the snapped edge and its projection in DrawPlaneEdge; the
            // System.Drawing color is turned into a Color4 and the line is appended to
            // visuObject.Lines3D.
            ColoredLine3 coloredLine3 = new ColoredLine3();
            coloredLine3.Line.p1.CopyValuesFrom(p1);
            coloredLine3.Line.p2.CopyValuesFrom(p2);
            coloredLine3.Endless = endLess;
            coloredLine3.ParentNode = visuObject;
            coloredLine3.StayOnTop = stayOnTop;
            coloredLine3.Selected = selected;
            coloredLine3.Width = width;
            coloredLine3.Color = new Color4(color);
            coloredLine3.Selected = false;
            int val = visuObject.Lines3D.Add(coloredLine3);
        }

        /// <summary>
        /// GetReferenceLineMatrix
        /// </summary>
        /// <param name="tool">GuideTool3D</param>
        /// <returns>
        /// matrix34
        /// </returns>
        private static Matrix34 GetReferenceLineMatrix(GuideTool3D tool)
        {
            // Without a reference line a default Matrix34 is returned, and callers combine it with
            // scaling and translation as usual.
            if (tool.ReferenceLine == null)
            {
                return new Matrix34();
            }

            // The direction is flipped when its x component is negative, so both orders of the
            // same line give one matrix. Example: p1 = (5,0,0), p2 = (1,2,0) gives (-4,2,0), so p1
            // - p2 = (4,-2,0) is used. A direction with x exactly 0 is kept as it is.
            Vector3 vector3 = tool.ReferenceLine.p2 - tool.ReferenceLine.p1;
            if (vector3.x < 0.0)
            {
                vector3 = tool.ReferenceLine.p1 - tool.ReferenceLine.p2;
            }

            // The matrix is built from the origin, so it carries only orientation;
            // DrawReferenceCross adds the translation to the cursor point afterwards.
            return Matrix34.FromTwoPoints(new Vector3(), vector3);
        }

        /// <summary>
        /// IntersectPlane
        /// </summary>
        /// <param name="ray">Ray</param>
        /// <param name="plane">Plane</param>
        /// <returns>
        /// IntersectResult
        /// </returns>
        private IntersectResult IntersectPlane(Ray ray, Plane plane)
        {
            // Ray-plane test in which points p on the plane satisfy Normal·p = D; a zero
            // denominator means the ray runs parallel to the plane.
            double num = plane.Normal.DotProduct(ray.direction);
            // double.Epsilon is the smallest positive double, so only a dot product of zero or a
            // subnormal value counts as parallel; the miss is reported as (false, -1).
            if (Math.Abs(num) < double.Epsilon)
            {
                return new IntersectResult(false, -1.0);
            }

            // Solves Normal·(origin + t·direction) = D for t. Example: Normal (0,0,1), D = 2,
            // origin (0,0,0), direction (0,0,1): num = 1 and distance = -((0 - 2) / 1) = 2. A
            // negative result means the plane lies behind the origin along the direction.
            double distance = -((plane.Normal.DotProduct(ray.origin) - plane.D) / num);
            return new IntersectResult(true, distance);
        }

        /// <summary>
        /// DrawMatrixLines
        /// </summary>
        /// <param name="viewMap">view map</param>
        /// <param name="matrix34">matrix</param>
        /// <param name="first">distance first</param>
        /// <param name="second">distance second</param>
        /// <param name="length">length</param>
        private void DrawMatrixLines(ViewMapGeo viewMap, Matrix34 matrix34, double first, double second, double length)
        {
            // Draws four finite guide segments along the matrix's local x and y axes, leaving a
            // gap around the origin so the cross stays clear: the negative arm spans -first-length
            // to -first, the positive arm second to second+length. From the plane branch of
            // DrawReferenceCross with wcLengthOneDC = 0.5, first = 0.5, second = 4 and length =
            // 80, so the x arm covers -80.5 to -0.5 and 4 to 84.
            float width = 1.0f;
            Line3[] geo3DLine = new Line3[4];
            geo3DLine[0] = new Line3(matrix34.MultPoint(-length - first, 0.0, 0.0), matrix34.MultPoint(-first, 0.0, 0.0));
            geo3DLine[1] = new Line3(matrix34.MultPoint(second, 0.0, 0.0), matrix34.MultPoint(second + length, 0.0, 0.0));
            geo3DLine[2] = new Line3(matrix34.MultPoint(0.0, -length - first, 0.0), matrix34.MultPoint(0.0, -first, 0.0));
            geo3DLine[3] = new Line3(matrix34.MultPoint(0.0, second, 0.0), matrix34.MultPoint(0.0, second + length, 0.0));
            this.AddLines(geo3DLine, width, false, true, System.Drawing.Color.DarkKhaki);
        }

        /// <summary>
        /// DrawSnapPlaneCrosses
        /// </summary>
        /// <param name="viewMap">view map</param>
        /// <param name="point">point</param>
        /// <param name="tool">tool</param>
        /// <param name="drawMatrix">drawMatrix</param>
        /// <param name="wcLengthOneDC">world length of one device unit</param>
        /// <param name="length">length</param>
        /// <param name="lineWidth">line width</param>
        private void DrawSnapPlaneCrosses(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool, bool drawMatrix, double wcLengthOneDC, double length, float lineWidth)
        {
            // Acts only while the tool has no reference plane and the snap info holds at least one
            // entry; a cross is drawn for each entry that carries a SnapPlane, and the method
            // returns after the loop.
            if (tool.ReferencePlane == null)
            {
                SnapInfo si = tool.SnapInfo;
                if (si != null)
                {
                    if (si.Count > 0)
                    {
                        for (int i = 0; i < si.Count; i++)
                        {
                            if (si[i].SnapPlane != null)
                            {
                                // m1 is the inverse matrix of a plane through the origin with the
                                // snap normal; inverting it again gives the plane orientation,
                                // which is chained after an offset of length along local z and
                                // before the translation to point.
                                Matrix34 m1 = new PlanePN(new Vector3(), si[i].SnapPlane.Normal).CreateInverseMatrix();
                                Matrix34 m2 = Matrix34.Translation(0, 0, length) * Matrix34.Invert(m1) * Matrix34.Translation(point.x, point.y, point.z);
                                DrawCross(m2, lineWidth);
                            }
                        }
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// DrawCross
        /// </summary>
        /// <param name="m">matrix34</param>
        /// <param name="lineWidth">line width</param>
        private void DrawCross(Matrix34 m, float lineWidth)
        {
            // m is passed unchanged to each arm builder, so scale, orientation and position of the
            // whole cross all come from the caller's matrix.
            float width = 1.0f;
            // Color.Empty leaves the line's own default color in place (see AddLines); only the XHalfArm
            // and YHalfArm parts get an explicit red.
            AddLines(crossLines.XArm(m), width, false, true, System.Drawing.Color.Empty);
            AddLines(crossLines.YArm(m), width, false, true, System.Drawing.Color.Empty);
            width = 2.0f;
            AddLines(crossLines.XHalfArm(m), width, false, true, System.Drawing.Color.Red);
            AddLines(crossLines.YHalfArm(m), width, false, true, System.Drawing.Color.Red);
        }


        /// <summary>
        /// DrawReferenceCross
        /// </summary>
        /// <param name="viewMap">view map</param>
        /// <param name="point">point</param>
        /// <param name="tool">tool</param>
        /// <param name="wcLengthOneDC">world length of one device unit</param>
        /// <param name="drawMatrix">drawMatrix</param>
        private void DrawReferenceCross(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool, double wcLengthOneDC, bool drawMatrix)
        {
            // Any failure while placing the cross is logged and the face geometry cleared; lines
            // added before the failure stay in Lines3D.
            try
            {
                if (tool.ReferencePlane == null)
                {
                    // Without a reference plane the cross is sized at 12 device units in world
                    // terms; the matrix chains Scaling, the reference line orientation and
                    // Translation to the cursor point.
                    double length = wcLengthOneDC * 12;
                    Vector3 p = point;
                    Matrix34 m34 = CursorGuide3D.GetReferenceLineMatrix(tool);
                    Matrix34 matrix34 = Matrix34.Scaling(length, length, length) * m34 * Matrix34.Translation(p.x, p.y, p.z);
                    DrawCross(matrix34, 2.0f);
                    if (drawMatrix)
                    {
                        // The guide lines reuse the matrix without scaling, so DrawMatrixLines
                        // gets world distances: a gap of one device unit on one side, length on
                        // the other, and arms of 20 × length.
                        matrix34 = m34 * Matrix34.Translation(p.x, p.y, p.z);
                        DrawMatrixLines(viewMap as ViewMapGeo, matrix34, wcLengthOneDC, length, length * 20.0);
                    }
                }
                else
                {
                    // The plane branch needs ReferencePlaneMatrix to map plane coordinates back to
                    // world coordinates; without it nothing is drawn.
                    if (tool.ReferencePlaneMatrix == null)
                    {
                        return;
                    }

                    double length = wcLengthOneDC * 8;
                    // The cursor is taken into plane coordinates and z is set to 0, which drops it
                    // onto the plane; translating there and applying ReferencePlaneMatrix puts the
                    // 8-unit cross in the reference plane under the cursor. Example: a plane-local
                    // point (3,4,2.5) becomes (3,4,0).
                    Vector3 p = tool.ReferencePlaneMatrixInvers.MultPoint(point);
                    p.z = 0.0;
                    Matrix34 matrix34 = Matrix34.Scaling(length, length, length) * Matrix34.Translation(p.x, p.y, 0.0) * tool.ReferencePlaneMatrix;
                    DrawCross(matrix34, 2.0f);
                    if (drawMatrix)
                    {
                        matrix34 = Matrix34.Translation(p.x, p.y, 0.0) * tool.ReferencePlaneMatrix;
                        DrawMatrixLines(viewMap as ViewMapGeo, matrix34, wcLengthOneDC, length, length * 20.0);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.Message, ex, LoggingType.Error);
                geometryNode.ClearGeometry();
            }
        }

        /// <summary>
        /// AddLines
        /// </summary>
        /// <param name="lines">Line3[]</param>
        /// <param name="width">width</param>
        /// <param name="endless">endless</param>
        /// <param name="stayOnTop">stay on top</param>
        /// <param name="color">color</param>
        private void AddLines(Line3[] lines, float width, bool endless, bool stayOnTop, System.Drawing.Color color)
        {
            // Color.Empty means no explicit color: color4 stays null and each line keeps the
            // ColoredLine3 default. One Color4 instance is assigned to all lines of the call.
            Color4 color4 = null;
            if (color != System.Drawing.Color.Empty)
            {
                color4 = new Color4(color);
            }
            foreach (Line3 line in lines)
            {
                // Null entries are skipped, so callers may pass arrays with unset slots.
                if (line != null)
                {
                    ColoredLine3 coloredLine3 = new ColoredLine3();
                    if (color4 != null)
                    {
                        coloredLine3.Color = color4;
                    }
                    coloredLine3.Line.p1.CopyValuesFrom(line.p1);
                    coloredLine3.Line.p2.CopyValuesFrom(line.p2);
                    coloredLine3.Endless = endless;
                    coloredLine3.StayOnTop = stayOnTop;
                    coloredLine3.ParentNode = visuObject;
                    coloredLine3.Width = width;
                    int val = visuObject.Lines3D.Add(coloredLine3);
                }
            }
        }

        /// <summary>
        /// AddLines
        /// </summary>
        /// <param name="line3s">line3List</param>
        /// <param name="width">width</param>
        /// <param name="endless">endless</param>
        /// <param name="stayOnTop">stay on top</param>
        /// <param name="color">color</param>
        private void AddLines(Line3List line3s, float width, bool endless, bool stayOnTop, System.Drawing.Color color)
        {
            // Same as the array overload, for a Line3List: Color.Empty keeps the default color and
            // null items are skipped.
            Color4 color4 = null;
            if (color != System.Drawing.Color.Empty)
            {
                color4 = new Color4(color);
            }
            foreach (Line3 current in line3s)
            {
                if (current != null)
                {
                    ColoredLine3 coloredLine3 = new ColoredLine3();
                    if (color4 != null)
                    {
                        coloredLine3.Color = color4;
                    }
                    coloredLine3.Line.p1.CopyValuesFrom(current.p1);
                    coloredLine3.Line.p2.CopyValuesFrom(current.p2);
                    coloredLine3.Endless = endless;
                    coloredLine3.StayOnTop = stayOnTop;
                    coloredLine3.ParentNode = visuObject;
                    coloredLine3.Width = width;
                    int val = visuObject.Lines3D.Add(coloredLine3);
                }
            }
        }

        /// <summary>
        /// GetDiagonalSnapPoint
        /// </summary>
        /// <param name="point">point</param>
        /// <param name="viewMap">viewMap3D</param>
        /// <param name="right">right</param>
        /// <param name="factor">factor</param>
        /// <returns>
        /// point on the diagonal, or null
        /// </returns>
        private Vector3 GetDiagonalSnapPoint(Vector3 point, ViewMapGeo viewMap, bool right, double factor)
        {
            try
            {
                // The offset is SnapRadius pixels times factor, truncated to int; only ViewMap3D
                // views are handled, and other views or any exception give null.
                int radius = Application.Settings.Snap.SnapRadius;
                if (viewMap is ViewMap3D)
                {
                    // Example: SnapRadius 10 and factor 0.71 give d = 7, an offset of (±7, +7)
                    // pixels whose length of about 9.9 is close to the radius, so diagonal and
                    // axis points end up at about the same screen distance.
                    int d = (int)(radius * factor);
                    System.Drawing.Point wc = viewMap.WCtoDC(point);
                    System.Drawing.Point point2;
                    if (right)
                    {
                        // right moves the second pixel by (-d, +d), otherwise by (+d, +d).
                        point2 = new System.Drawing.Point(wc.X - d, wc.Y + d);
                    }
                    else
                    {
                        point2 = new System.Drawing.Point(wc.X + d, wc.Y + d);
                    }

                    // The world point is first dropped onto the view ray of its own pixel, then
                    // onto the ray through the offset pixel; the result is a world point near
                    // point that projects to the offset pixel.
                    Ray ray = viewMap.GetViewRay(wc);
                    Ray ray2 = viewMap.GetViewRay(point2);
                    double w = 0.0;
                    Vector3 on = ray.origin + ray.direction;
                    return Vector3.PlumbPoint(Vector3.PlumbPoint(point, ray.origin, on, ref w), ray2.origin, ray2.origin + ray2.direction, ref w);

                }

                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Axis version of GetDiagonalSnapPoint: the second pixel is offset by d along screen x for
        /// 'x' and along screen y for any other character; the same two plumb steps turn that pixel
        /// into a world point, and null comes back for non-3D views or on any exception.
        /// </summary>
        private static Vector3 GetAxisSnapPoint(Vector3 point, ViewMapGeo viewMap, char axis, double factor)
        {
            try
            {
                int radius = Application.Settings.Snap.SnapRadius;
                if (!(viewMap is ViewMap3D))
                {
                    return null;
                }
                int d = (int)(radius * factor);
                System.Drawing.Point wc = viewMap.WCtoDC(point);
                System.Drawing.Point point2;
                if (axis == 'x')
                {
                    point2 = new System.Drawing.Point(wc.X + d, wc.Y);
                }
                else
                {
                    point2 = new System.Drawing.Point(wc.X, wc.Y + d);
                }
                Ray ray = viewMap.GetViewRay(wc);
                Ray ray2 = viewMap.GetViewRay(point2);
                double w = 0.0;
                Vector3 on = ray.origin + ray.direction;
                Vector3 val = Vector3.PlumbPoint(Vector3.PlumbPoint(point, ray.origin, on, ref w), ray2.origin, ray2.origin + ray2.direction, ref w); 
                if (val == null)
                {
                    return null;
                }
                return val;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Draws the snap feedback around the cursor: an eight-sided blue ring for an edge snap, or
        /// two crossing lines for a point (blue) or intersection (red) snap. Nothing is drawn for
        /// plane snaps, for views that are not ViewMapGeo, or when the snap info does not hold
        /// exactly one entry from this view.
        /// </summary>
        private void DrawSnapMarker(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            ViewMapGeo viewMap3 = viewMap as ViewMapGeo;
            if (viewMap3 == null)
            {
                return;
            }
            // 0 = none or plane, 1 = line, 2 = point, 3 = intersection; an exception while reading
            // the snap info falls back to 0.
            int snapSituation = 0;
            try
            {
                if (tool.SnapInfo != null)
                {
                    if (tool.SnapInfo.Count == 1 && tool.SnapInfo.ViewMap == viewMap3)
                    {
                        foreach (SnapData current in tool.SnapInfo)
                        {
                            switch (current.Type)
                            {
                                case SnapData.SnapType.Line:
                                    snapSituation = 1;
                                    break;
                                case SnapData.SnapType.Intersection:
                                    snapSituation = 3;
                                    break;
                                case SnapData.SnapType.Point:
                                    snapSituation = 2;
                                    break;
                                case SnapData.SnapType.Plane:
                                    snapSituation = 0;
                                    break;
                            }
                        }

                    }
                }
            }
            catch
            {
                snapSituation = 0;
            }

            if (snapSituation == 1)
            {

                // p to p4 sit at pixel offsets (r,0), (d,d), (0,r), (-d,d), and p5 to p8 mirror
                // them through point, so joining them in order walks once around the cursor. With
                // radius 10 the offsets are (10,0), (7,7), (0,10), (-7,7), (-10,0), (-7,-7),
                // (0,-10), (7,-7).
                Vector3 p = GetAxisSnapPoint(point, viewMap3, 'x', 1);
                Vector3 p2 = GetDiagonalSnapPoint(point, viewMap3, false, 0.71);
                Vector3 p3 = GetAxisSnapPoint(point, viewMap3, 'y', 1);
                Vector3 p4 = GetDiagonalSnapPoint(point, viewMap3, true, 0.71);
                Vector3 p5 = point - (p - point);
                Vector3 p6 = point - (p2 - point);
                Vector3 p7 = point - (p3 - point);
                Vector3 p8 = point - (p4 - point);
                Line3[] lines = new Line3[8]
                {
                    new Line3(p, p2),
                    new Line3(p2, p3),
                    new Line3(p3, p4),
                    new Line3(p4, p5),
                    new Line3(p5, p6),
                    new Line3(p6, p7),
                    new Line3(p7, p8),
                    new Line3(p8, p)
                };
                AddLines(lines, 1f, false, true, System.Drawing.Color.Blue);
                return;
            }

            if (snapSituation == 2 || snapSituation == 3)
            {
                // Each diagonal point is mirrored through point to form a full line, giving an X
                // of width 2; the marker is skipped if either diagonal point is null.
                Vector3 snapRadiusDiagonalpoint = Tool.GetSnapRadiusDiagonalpoint(point, viewMap3, true);
                Vector3 snapRadiusDiagonalpoint2 = Tool.GetSnapRadiusDiagonalpoint(point, viewMap3, false);
                if (!(snapRadiusDiagonalpoint == null) && !(snapRadiusDiagonalpoint2 == null))
                {
                    Line3[] lines2 = new Line3[2];
                    Vector3 p3 = snapRadiusDiagonalpoint - point;
                    lines2[0] = new Line3(point - p3, point + p3);
                    p3 = snapRadiusDiagonalpoint2 - point;
                    lines2[1] = new Line3(point - p3, point + p3);
                    if (snapSituation == 2)
                    {
                        AddLines(lines2, 2f, false, true, System.Drawing.Color.Blue);
                    }
                    else
                    {
                        AddLines(lines2, 2f, false, true, System.Drawing.Color.Red);
                    }
                    return;
                }
            }
        }

        /// <summary>
        /// Half the length of the cross product of two edge vectors. Example: (0,0,0), (2,0,0),
        /// (0,3,0) give U = (2,0,0), V = (0,3,0), Q = (0,0,6) and area 3.
        /// </summary>
        private static double GetTriangleArea(Triangle3 t3)
        {
            Vector3 U = t3.p2 - t3.p1;
            Vector3 V = t3.p3 - t3.p1;
            Vector3 Q = Vector3.CrossProduct(U, V);
            return Util.Abs(0.5 * Q.Length);
        }

        /// <summary>
        /// Collects the world-space triangles of the face under the cursor, using only the first
        /// snap entry. Null comes back when there is no snap object, the triangle id is negative,
        /// the snapped triangle's area is below 1E-08, or anything throws. Otherwise the list holds
        /// the triangles coplanar with the snapped one, or only the snapped one for meshes above
        /// 10000 faces.
        /// </summary>
        internal static Triangle3List GetSnapFaceTriangles(GuideTool3D tool, Vector3 point)
        {
            try
            {
                SnapInfo si = tool.SnapInfo;
                if (si != null)
                {
                    if (si.Count > 0)
                    {
                        SnapData data = si[0];
                        if (data.SnapObject3D != null)
                        {
                            if (data.SnapObject3DTriangleID < 0)
                            {
                                return null;
                            }

                            Vector3 renderingNormal = new Vector3();
                            IDisplayList idl = data.SnapObject3D.DisplayList;
                            int v1 = 0;
                            int v2 = 0;
                            int v3 = 0;
                            Vector3 p1 = new Vector3();
                            Vector3 p2 = new Vector3();
                            Vector3 p3 = new Vector3();
                            Triangle3List tl3 = new Triangle3List();
                            idl.GetFace(data.SnapObject3DTriangleID, ref v1, ref v2, ref v3);
                            idl.GetVertex(v1, p1);
                            idl.GetVertex(v2, p2);
                            idl.GetVertex(v3, p3);
                            Triangle3 t3 = new Triangle3(p1, p2, p3);
                            if (GetTriangleArea(t3) < 1E-08)
                            {
                                return null;
                            }

                            // renderingNormal is a clone of the snapped triangle's normal taken
                            // before any transform, so it stays in display-list coordinates like
                            // FaceNormals.
                            renderingNormal = t3.Normal.Clone() as Vector3;
                            // Above 10000 faces the per-face scan is skipped and only the snapped
                            // triangle, moved into world space by the object's WorldTransform, is
                            // returned.
                            if (idl.FaceCount > 10000)
                            {
                                t3.Transform(data.SnapObject3D.WorldTransform.Matrix);
                                int index = tl3.Add(t3);
                            }
                            else
                            {
                                for (int i = 0; i < idl.FaceCount; i++)
                                {
                                    // A face joins when its normal's dot product with
                                    // renderingNormal is within 1E-08 of 1 and its plane offset D
                                    // matches within 1E-08; coplanar triangles facing the other
                                    // way give a dot product near -1 and are left out.
                                    double cosinus1 = Vector3.DotProduct(renderingNormal, idl.FaceNormals[i]);
                                    if (Util.Abs((cosinus1) - 1) < 1E-08)
                                    {
                                        idl.GetFace(i, ref v1, ref v2, ref v3);
                                        idl.GetVertex(v1, p1);
                                        idl.GetVertex(v2, p2);
                                        idl.GetVertex(v3, p3);
                                        // Both planes are built from display-list points, so the D
                                        // values are compared before the world transform; only
                                        // matching triangles with area above 1E-08 are transformed
                                        // and added.
                                        Plane p4 = new Plane(idl.FaceNormals[i], p1);
                                        Plane p5 = new Plane(renderingNormal, t3.p1);
                                        double d = Util.Abs(p4.D - p5.D);
                                        if (d < 1E-08)
                                        {
                                            Triangle3 t2 = new Triangle3(p1, p2, p3);

                                            if (GetTriangleArea(t2) > 1E-08)
                                            {
                                                t2.Transform(data.SnapObject3D.WorldTransform.Matrix);
                                                int index = tl3.Add(t2);
                                            }
                                        }
                                    }
                                }
                            }
                            return tl3;
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(null, A.UA.L(22548), ex, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Finite, stay-on-top line with a given width; a null color4 leaves the ColoredLine3
        /// default color. Used for the gold triangle shapes and the white face outlines.
        /// </summary>
        private void AddLine(Vector3 p1, Vector3 p2, float lineWidth, Color4 color4)
        {
            ColoredLine3 coloredLine3 = new ColoredLine3();
            if (color4 != null)
            {
                coloredLine3.Color = color4;
            }
            coloredLine3.Line.p1.CopyValuesFrom(p1);
            coloredLine3.Line.p2.CopyValuesFrom(p2);
            coloredLine3.Endless = false;
            coloredLine3.StayOnTop = true;
            coloredLine3.ParentNode = visuObject;
            coloredLine3.Width = lineWidth;
            int val = visuObject.Lines3D.Add(coloredLine3);
        }

        /// <summary>
        /// Draws the tool's TriangleShapes as gold lines of width 2 and, when a reference plane
        /// exists, a cross on that plane under the cursor. The snap radius in world units is passed
        /// as the one-device-unit length, so the cross is scaled by 8 times that radius and its
        /// guide arms run 160 times it. Errors are logged and the face geometry is cleared.
        /// </summary>
        private void DrawTriangleShapes(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            try
            {
                if (tool.TriangleShapes != null)
                {
                    Color4 color4 = new Color4(System.Drawing.Color.Gold);
                    foreach (Line3 li in tool.TriangleShapes)
                    {
                        AddLine(li.p1, li.p2, 2, color4);
                    }

                    if (tool.ReferencePlane != null)
                    {
                        double length = Tool .GetSnapRadiusWC(point, viewMap as ViewMapGeo);
                        DrawReferenceCross(viewMap, point, tool, length, true);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, A.UA.L(22585), ex, LoggingType.Error);
                geometryNode.ClearGeometry();
            }
        }

        /// <summary>
        /// Fills and outlines the face under the cursor, but only while no reference plane is set.
        /// </summary>
        private void DrawSnapFace(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            try
            {
                if (tool.ReferencePlane != null)
                {
                    return;
                }
                Triangle3List triangleIntersectedList = GetSnapFaceTriangles(tool, point);
                if (triangleIntersectedList == null)
                {
                    return;
                }

                Color4 color4 = new Color4(System.Drawing.Color.White);
                // FindNeighbours sets per-edge flags on the triangles; afterwards an edge is
                // outlined only when its flag is clear, with flag 0 for p1-p2, 1 for p2-p3 and 2
                // for p3-p1.
                Brivelin.CyMath.HiddenLine.TriangleNeighbours.FindNeighbours(triangleIntersectedList);
                foreach (Triangle3 tri in triangleIntersectedList)
                {
                    // Each triangle becomes three vertices and one face in geometryNode, with the
                    // world x and y of each vertex passed as its Vector2.
                    geometryNode.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
                    geometryNode.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
                    geometryNode.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
                    geometryNode.AddFace();
                    if (!Brivelin.CyMath.HiddenLine.TriangleNeighbours.TriangleGetFlag(tri, 0))
                    {
                        AddLine(tri.p1, tri.p2, 3, color4);
                    }
                    if (!Brivelin.CyMath.HiddenLine.TriangleNeighbours.TriangleGetFlag(tri, 1))
                    {
                        AddLine(tri.p2, tri.p3, 3, color4);
                    }
                    if (!Brivelin.CyMath.HiddenLine.TriangleNeighbours.TriangleGetFlag(tri, 2))
                    {
                        AddLine(tri.p3, tri.p1, 3, color4);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, A.UA.L(22638), ex, LoggingType.Error);
                geometryNode.ClearGeometry();
            }
        }

        /// <summary>
        /// Shows the snapped edge and its projection onto the reference plane; both callers here
        /// reach it only after checking that ReferencePlane is set, which the distance test below
        /// relies on.
        /// </summary>
        private void DrawPlaneEdge(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            Vector3 val = null;
            Vector3 val2 = null;
            // With no reference line the stored edge is cleared and searched anew; with a
            // reference line edgePoints is left as it is, so the edge from an earlier call is
            // drawn again in red.
            if (tool.ReferenceLine == null)
            {
                edgePoints[0] = null;
                edgePoints[1] = null;

                // An edge is looked for only while the cursor is within 10 units of the reference
                // plane, measured as the absolute plane distance.
                if (Math.Abs(tool.ReferencePlane.GetDistance(point)) < 10)
                {
                    SnapInfo soi = tool.LastSnapInfo;
                    if (soi != null)
                    {
                        if (soi.Count > 0)
                        {
                            for (int i = 0; i < soi.Count; i++)
                            {
                                if (soi[i].Type == SnapData.SnapType.Line)
                                {
                                    if (soi[i].SnapLineWC != null)
                                    {
                                        // Each edge end is cast along the plane normal to find its
                                        // foot on the plane. If both hits exist and either lies
                                        // more than 0.001 from the edge's line, the edge is off
                                        // the plane and the segment val-val2 is kept; an edge
                                        // lying in the plane leaves val null.
                                        Ray r1 = new Ray(soi[i].SnapLineWC.p1, tool.ReferencePlane.Normal);
                                        Ray r2 = new Ray(soi[i].SnapLineWC.p2, tool.ReferencePlane.Normal);
                                        IntersectionResult ir1 = tool.ReferencePlane.Intersection(r1);
                                        IntersectionResult ir2 = tool.ReferencePlane.Intersection(r2);
                                        if (ir1.Intersection3 != null)
                                        {
                                            if (ir2.Intersection3 != null)
                                            {
                                                Line3 line3 = new Line3(soi[i].SnapLineWC.p1, soi[i].SnapLineWC.p2);
                                                double d1 = Math.Abs(line3.GetDistanceTo(ir1.Intersection3));
                                                double d2 = Math.Abs(line3.GetDistanceTo(ir2.Intersection3));
                                                if (d1 > 0.001 || d2 > 0.001)
                                                {
                                                    val = ir1.Intersection3;
                                                    val2 = ir2.Intersection3;
                                                }
                                            }
                                        }

                                        // The first Line entry with a world line is stored as the
                                        // edge whether or not its projection was kept, and the
                                        // search stops there.
                                        edgePoints[0] = soi[i].SnapLineWC.p1;
                                        edgePoints[1] = soi[i].SnapLineWC.p2;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            bool drawPoint = false;
            if (edgePoints[0] != null)
            {
                if (edgePoints[1] != null)
                {
                    // An edge lying in the plane is drawn red at width 2; an edge with a
                    // projection is drawn thinner in blue, and the projection itself red at width
                    // 2.
                    if (val == null)
                    {
                        AddLine(edgePoints[0], edgePoints[1], true, true, false, 2, System.Drawing.Color.Red);
                    }
                    else
                    {
                        AddLine(edgePoints[0], edgePoints[1], true, true, false, 1.0f, System.Drawing.Color.Blue);
                    }
                    drawPoint = true;
                }
            }

            if (val != null)
            {
                AddLine(val, val2, true, true, false, 2, System.Drawing.Color.Red);
                drawPoint = true;
            }

            // When neither an edge nor a projection was drawn, the triangle shapes are drawn
            // instead.
            if (!drawPoint)
            {
                DrawTriangleShapes(viewMap, point, tool);
            }
        }

        /// <summary>
        /// Returns a point on the reference plane for the cursor. With snap entries present the
        /// point is dropped straight onto the plane by removing the normal times its plane
        /// distance; for the plane z = 0 with normal (0,0,1), a distance of 5 for (3,4,5) gives
        /// (3,4,0).
        /// </summary>
        private Vector3 GetPlanePoint(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            Vector3 interceptPoint = null;
            SnapInfo soi = tool.LastSnapInfo;
            if (soi != null)
            {
                if (soi.Count > 0)
                {
                    interceptPoint = new Vector3(point);
                    double t = tool.ReferencePlane.GetDistance(interceptPoint);
                    interceptPoint = interceptPoint - (tool.ReferencePlane.Normal * t);
                }
            }
            if (interceptPoint == null)
            {
                // Without snap entries the view ray through the cursor pixel is intersected with
                // the plane, and the point is placed 0.01 times the direction's length before the
                // hit, toward the ray origin; a miss returns null.
                System.Drawing.Point dc = viewMap.WCtoDC(point);
                Ray r = (viewMap as ViewMapGeo).GetViewRay(dc);
                IntersectResult ir = r.IntersectsPlane(tool.ReferencePlane);
                if (ir.Hit)
                {
                    interceptPoint = r.origin + (r.direction * (ir.Distance - 0.01));
                }
            }

            return interceptPoint;
        }

        /// <summary>
        /// Endless black line through the cursor parallel to world X: the two points differ only in
        /// x (0 and 1). Example: cursor (3,4,5) gives (0,4,5) and (1,4,5).
        /// </summary>
        private void DrawAxisX(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            Vector3 p1 = new Vector3(point);
            Vector3 p2 = new Vector3(point);
            p1.x = 0;
            p2.x = 1;
            AddLine(p1, p2);
        }

        /// <summary>
        /// Same as DrawAxisX along world Y: the two points differ only in y.
        /// </summary>
        private void DrawAxisY(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            Vector3 p1 = new Vector3(point);
            Vector3 p2 = new Vector3(point);
            p1.y = 0;
            p2.y = 1;
            AddLine(p1, p2);
        }

        /// <summary>
        /// Same as DrawAxisX along world Z: the two points differ only in z.
        /// </summary>
        private void DrawAxisZ(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            Vector3 p1 = new Vector3(point);
            Vector3 p2 = new Vector3(point);
            p1.z = 0;
            p2.z = 1;
            AddLine(p1, p2);
        }

        /// <summary>
        /// Once the first point is entered (Count &gt; 0), an endless line runs from P1 through the
        /// cursor.
        /// </summary>
        private void DrawTwoPoints(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            if (tool.Count > 0)
            {
                AddLine(tool.P1, point);
            }
        }

        /// <summary>
        /// Draws the same endless P1-to-cursor line as DrawTwoPoints.
        /// </summary>
        private void DrawTwoPointsEndless(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            if (tool.Count > 0)
            {
                AddLine(tool.P1, point);
            }
        }

        /// <summary>
        /// After the snap marker, draws the first Line snap entry that has a world line as an
        /// endless guide; nothing more is drawn when there is none.
        /// </summary>
        private void DrawAutoEdge(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            SnapInfo soi = tool.LastSnapInfo;
            if (soi != null)
            {
                if (soi.Count > 0)
                {
                    for (int i = 0; i < soi.Count; i++)
                    {
                        if (soi[i].Type == SnapData.SnapType.Line)
                        {
                            if (soi[i].SnapLineWC != null)
                            {
                                AddLine(soi[i].SnapLineWC.p1, soi[i].SnapLineWC.p2);
                                return;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each step needs the state before it: without a reference plane only the marker and face
        /// are shown, and without a reference line only the plane edge is added. With both, a guide
        /// through the cursor's plane point runs parallel to the reference line.
        /// </summary>
        private void DrawParallelEdgePlane(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            DrawSnapFace(viewMap, point, tool);
            if (tool.ReferencePlane == null)
            {
                return;
            }
            DrawPlaneEdge(viewMap, point, tool);
            if (tool.ReferenceLine == null)
            {
                return;
            }

            Vector3 interceptPoint = GetPlanePoint(viewMap, point, tool);
            if (interceptPoint == null)
            {
                return;
            }
            // The reference direction is normalized, so p1 and p2 lie one unit either side of the
            // plane point and the endless line carries the direction.
            Vector3 v = (tool.ReferenceLine.p2 - tool.ReferenceLine.p1);
            double f = v.Normalize();
            Vector3 p1 = (interceptPoint + v);
            Vector3 p2 = (interceptPoint - v);
            AddLine(p1, p2);
        }

        /// <summary>
        /// Without a reference plane only the marker and snapped face are drawn; with one, the
        /// triangle shapes and, once a first point exists, an endless line from P1 to the cursor's
        /// point on the plane.
        /// </summary>
        private void DrawTwoPointsEndlessPlane(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {

            DrawSnapMarker(viewMap, point, tool);
            DrawSnapFace(viewMap, point, tool);
            if (tool.ReferencePlane == null)
            {
                return;
            }
            DrawTriangleShapes(viewMap, point, tool);
            if (tool.Count > 0)
            {
                Vector3 interceptPoint = GetPlanePoint(viewMap, point, tool);
                if (interceptPoint == null)
                {
                    return;
                }
                AddLine(tool.P1, interceptPoint);
            }
        }

        /// <summary>
        /// Guide from the cursor's point on the plane to the point ReferenceLine.Project gives for
        /// it, drawn endless through both; requires both a reference plane and a reference line.
        /// </summary>
        private void DrawOrthogonalPlane(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            DrawSnapFace(viewMap, point, tool);
            if (tool.ReferencePlane == null)
            {
                return;
            }
            DrawTriangleShapes(viewMap, point, tool);
            DrawPlaneEdge(viewMap, point, tool);
            if (tool.ReferenceLine == null)
            {
                return;
            }
            Vector3 interceptPoint = GetPlanePoint(viewMap, point, tool);
            if (interceptPoint == null)
            {
                return;
            }
            Vector3 intpt2 = tool.ReferenceLine.Project(interceptPoint);
            AddLine(interceptPoint, intpt2);
        }

        private void DrawVerticalPlane(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            DrawSnapFace(viewMap, point, tool);
            if (tool.ReferencePlane == null)
            {
                return;
            }
            DrawTriangleShapes(viewMap, point, tool);
            Vector3 interceptPoint = GetPlanePoint(viewMap, point, tool);
            if (interceptPoint == null)
            {
                return;
            }
            // The direction is the plane normal crossed with world X, so it lies in the plane and
            // across X; the value Normalize returns is treated as the length. Example: normal
            // (0,0,1) gives (0,1,0). A normal parallel to X gives zero, so world Y is tried, and
            // if that is zero too no line is drawn.
            Vector3 v = Vector3.CrossProduct(tool.ReferencePlane.Normal, Vector3.unitX);
            if (v.Normalize() < double.Epsilon)
            {
                v = Vector3.CrossProduct(tool.ReferencePlane.Normal, Vector3.unitY);
                if (v.Normalize() < double.Epsilon)
                {
                    return;
                }
            }

            Vector3 p = interceptPoint + v;
            AddLine(interceptPoint, p);
        }

        private void DrawHorizontalPlane(IViewMapGeo viewMap, Vector3 point, GuideTool3D tool)
        {
            DrawSnapMarker(viewMap, point, tool);
            DrawSnapFace(viewMap, point, tool);
            if (tool.ReferencePlane == null)
            {
                return;
            }
            DrawTriangleShapes(viewMap, point, tool);
            Vector3 interceptPoint = GetPlanePoint(viewMap, point, tool);
            if (interceptPoint == null)
            {
                return;
            }
            // Same scheme with world Z first, so the first choice has no z component and the line
            // keeps a constant height. Example: normal (1,0,0) gives (0,-1,0). A normal parallel
            // to Z, such as (0,0,1), gives zero and falls back to world X, giving (0,1,0).
            Vector3 v = Vector3.CrossProduct(tool.ReferencePlane.Normal, Vector3.unitZ);
            if (v.Normalize() < double.Epsilon)
            {
                v = Vector3.CrossProduct(tool.ReferencePlane.Normal, Vector3.unitX);
                if (v.Normalize() < double.Epsilon)
                {
                    return;
                }
            }

            Vector3 p = interceptPoint + v;
            AddLine(interceptPoint, p);
        }

        /// <summary>
        /// Draw3D
        /// </summary>
        /// <param name="viewMap">IViewMapGeo</param>
        /// <param name="point">Vector3</param>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            // Face geometry is cleared before any check, so a rejected call leaves no old face
            // behind.
            if (geometryNode != null)
            {
                geometryNode.ClearGeometry();
            }

            ViewMap3D viewMap3 = viewMap as ViewMap3D;
            if (viewMap3 == null)
            {
                return;
            }
            GuideTool3D tool = Tool as GuideTool3D;
            if (tool == null)
            {
                return;
            }
            // Only the view manager the tool started in shows the guide feedback.
            if (viewMap.ViewMan != tool.StartViewMan)
            {
                return;
            }
            if (visuObject == null)
            {
                return;
            }
            // Lines are cleared only after all checks pass; every mode below appends to the
            // emptied list.
            visuObject.Lines3D.Clear();
            switch (tool.EnterMode)
            {
                case BGuide3D.EnterMode.AxisX:
                    DrawAxisX(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.AxisY:
                    DrawAxisY(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.AxisZ:
                    DrawAxisZ(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.TwoPoints:
                    DrawTwoPoints(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.TwoPointsEndless:
                    DrawTwoPointsEndless(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.AutoEdge:
                    DrawAutoEdge(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.ParallelEdgePlane:
                // Both parallel-edge modes draw the same feedback.
                case BGuide3D.EnterMode.ParallelEdgePlaneDistance:
                    DrawParallelEdgePlane(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.TwoPointsEndlessPlane:
                    DrawTwoPointsEndlessPlane(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.OrthogonalPlane:
                    DrawOrthogonalPlane(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.VerticalPlane:
                    DrawVerticalPlane(viewMap, point, tool);
                    break;
                case BGuide3D.EnterMode.HorizontalPlane:
                    DrawHorizontalPlane(viewMap, point, tool);
                    break;
            }
            // The group is handed to the view after every call that gets this far, including an
            // EnterMode with no case here, which leaves it with no lines.
            viewMap3.AddVisuObject(visuObject);
        }
	}
}
