/*
 * Previews the rotation of the selected objects while the pointer moves. In a 2D view, Draw builds
 * an edge list from the objects once and keeps it. On each call it rotates every edge about the
 * tool's start point by the angle the tool works out from the pointer. It then projects the edges
 * to pixels, drops pixel-identical duplicates and draws them with a cross wire, a radius line, a
 * reference line and an angle arc. In a 3D view, Draw3D builds a scene group once, then on each
 * call reverses the rotation it applied last time and applies the new one, keeping the angle and
 * pivot in two fields.
 */
#region USING_DIRECTIVES

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.MeltaBex.Public;

#endregion // USING_DIRECTIVES


namespace Brivelin.CyCore.Cursors
{
    #region CLASS CursorRotate

    public class CursorRotate : CursorBaseObject
    {
        public CursorRotate(Tool tool, BaseObject baseObject, Vector3 refPoint)
            : base(tool, baseObject, refPoint)
        {
        }

        public CursorRotate(Tool tool, BaseObjectCollList baseObjects, Vector3 refPoint)
            : base(tool, baseObjects, refPoint)
        {
        }

        /// <summary>
        /// Nothing is drawn when the tool is not a ToolRotate, when it has no start point yet, or
        /// while the centre of rotation is still being chosen.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, lineWidth, lineColor))
            {
                // Pointer position in device pixels, used for the cross wire, the radius line and
                // as one end of the angle arc.
                Point lp = viewMap.WCtoDC(point);
                ToolRotate tool = this.tool as ToolRotate;
                if (tool != null)
                {
                    switch (tool.State)
                    {
                        default:
                            if (tool.StartPoint == null)
                                return;

                            Vector3 baseRefPoint = (Vector3)tool.StartPoint.Clone();
                            // The angle comes from the tool for this pointer position and is
                            // negated when the matrix is built, the same sign Draw3D uses.
                            double angle = tool.CalculateAngle(point);
                            // The rotation about the tool's axis sits between a translation by the
                            // negated start point and a translation back by the start point, so
                            // the edges turn around the start point rather than the world origin.
                            Matrix4 matrix = new Matrix4();
                            matrix.InitAxisRotated(tool.Axis, -angle);
                            matrix.PreTranslate(baseRefPoint.Inverted());
                            matrix.PostTranslate(baseRefPoint);

                            // Create all baseObject edges, otherwise cursor drawing lag
                            if (Lines3D.Count == 0) 
                            {
                                // Draw only fills the list while it is empty, so later pointer
                                // moves reuse the edges built on the first draw.
                                foreach (BaseObject baseObject in baseObjects)
                                {
                                    if (baseObject is BConstructionalElement)
                                    {
                                        ISceneNode visuObject = (baseObject as BConstructionalElement).GetVisualizationObject();
                                        if (visuObject != null)
                                        {
                                            // A constructional element adds the twelve edges of
                                            // its world bounding box: four around the BoxMin z
                                            // face, four around the BoxMax z face and four joining
                                            // edges between them.
                                            IBounds bounds = visuObject.WorldBounds;
                                            Vector3 v1 = bounds.BoxMin;
                                            Vector3 v2 = bounds.BoxMax;
                                            Lines3D.Add(new Line3(v1.x, v1.y, v1.z, v2.x, v1.y, v1.z));
                                            int n1 = Lines3D.Add(new Line3(v2.x, v1.y, v1.z, v2.x, v2.y, v1.z));
                                            int n2 = Lines3D.Add(new Line3(v2.x, v2.y, v1.z, v1.x, v2.y, v1.z));
                                            int n3 = Lines3D.Add(new Line3(v1.x, v2.y, v1.z, v1.x, v1.y, v1.z));
                                            int n4 = Lines3D.Add(new Line3(v1.x, v1.y, v2.z, v2.x, v1.y, v2.z));
                                            int n5 = Lines3D.Add(new Line3(v2.x, v1.y, v2.z, v2.x, v2.y, v2.z));
                                            int n6 = Lines3D.Add(new Line3(v2.x, v2.y, v2.z, v1.x, v2.y, v2.z));
                                            int n7 = Lines3D.Add(new Line3(v1.x, v2.y, v2.z, v1.x, v1.y, v2.z));
                                            int n8 = Lines3D.Add(new Line3(v1.x, v1.y, v2.z, v1.x, v1.y, v1.z));
                                            int n9 = Lines3D.Add(new Line3(v2.x, v2.y, v2.z, v2.x, v2.y, v1.z));
                                            int n10 = Lines3D.Add(new Line3(v2.x, v1.y, v2.z, v2.x, v1.y, v1.z));
                                            int n11 = Lines3D.Add(new Line3(v1.x, v2.y, v2.z, v1.x, v2.y, v1.z));
                                        }
                                    }
                                    else
                                    {
                                        // Other objects add edges only in a 2D view. The edges
                                        // come from their outline polygon and are converted back
                                        // to world coordinates so they go through the same 3D
                                        // transform. In any other view these objects add nothing.
                                        if (viewMap is ViewMap2D)
                                        {
                                            Poly2 poly = baseObject.GetPoly2D((ViewMan2D)viewMap.ViewMan);
                                            for (int i = 0; i < poly.PointCount; i++)
                                            {
                                                // Wrapping to 0 closes the outline: four points give
                                                // the segments 0-1, 1-2, 2-3 and 3-0.
                                                int inext = i + 1;
                                                if (inext >= poly.PointCount)
                                                    inext = 0;
                                                Vector3 c0 = ((ViewMap2D)viewMap).ViewManCtoWorldC(poly.Points[i]);
                                                Vector3 c1 = ((ViewMap2D)viewMap).ViewManCtoWorldC(poly.Points[inext]);
                                                int n1 = Lines3D.Add(new Line3(c0.x, c0.y, c0.z, c1.x, c1.y, c1.z));
                                            }
                                        }
                                    }
                                }
                            }

                            // Segments are collected first so that each pixel segment is drawn
                            // only once; with XOR drawing, a segment drawn twice would cancel
                            // itself out. In a plan view, for example, a box's top and bottom face
                            // edges project onto the same pixels.
                            LinePixList linePixList = new LinePixList();
                            foreach (Line3 line3 in Lines3D)
                            {
                                Vector3 p1 = line3.p1.Transformed(matrix);
                                Vector3 p2 = line3.p2.Transformed(matrix);
                                Point pix1 = viewMap.WCtoDC(p1);
                                Point pix2 = viewMap.WCtoDC(p2);
                                LinePix linePix = new LinePix(pix1.X, pix1.Y, pix2.X, pix2.Y);

                                bool equals = false;
                                // Linear search over every kept segment, so the cost grows with
                                // the square of the edge count; equality is whatever
                                // LinePix.Equals defines.
                                foreach (LinePix existingLinePix in linePixList)
                                {
                                    equals = (existingLinePix.Equals(linePix));
                                    if (equals)
                                        break;
                                }
                                if (!equals)
                                    linePixList.Add(linePix);
                            }

                            foreach (LinePix linePix in linePixList)
                                xdraw.DrawLine(linePix.p1, linePix.p2);

                            // Cross wire of 20 pixels each way, centred on the pointer. The same
                            // Point variables are reused for the horizontal stroke.
                            Point p11 = new Point(lp.X, lp.Y - 10);
                            Point p21 = new Point(lp.X, lp.Y + 10);
                            xdraw.DrawLine(p11, p21);

                            p11.X = lp.X - 10;
                            p11.Y = lp.Y;
                            p21.X = lp.X + 10;
                            p21.Y = lp.Y;
                            xdraw.DrawLine(p11, p21);

                            Point rp = viewMap.WCtoDC(baseRefPoint);
                            xdraw.DrawLine(rp, lp);

                            // The reference line runs from the pivot along the tool's base axis,
                            // scaled by the pivot-to-pointer distance. With the pivot at (0,0,0),
                            // the pointer at (3,4,0) and a base axis of (1,0,0), the radius is 5
                            // and the line ends at (5,0,0).
                            double cradius = baseRefPoint.GetDistanceTo(point);
                            Point startPoint = viewMap.WCtoDC(baseRefPoint + tool.BaseAxis * cradius);
                            xdraw.DrawLine(startPoint, rp);

                            // The arc circle uses only the pivot's x and y and three quarters of
                            // the radius (3.75 in the example above). Its corners, converted to
                            // pixels, bound the arc drawn between the pointer and the
                            // reference-line end.
                            Circle2 o1 = new Circle2(new Vector2(baseRefPoint.x, baseRefPoint.y), cradius * 0.75);
                            Vector2 v21, v22;
                            o1.GetCorners(out v21, out v22);
                            Point cp1 = viewMap.WCtoDC(new Vector3(v21));
                            Point cp2 = viewMap.WCtoDC(new Vector3(v22));
                            Point tp1 = startPoint;
                            Point tp2 = lp;

                            // Draw the arc representing the angle being drawn.
                            xdraw.DrawArc(cp1, cp2, tp2, tp1);
                            break;
                        // While the centre is being chosen, only the drawing helper is created and
                        // nothing is drawn.
                        case ToolRotate.RotateState.SelectingCenterOfRotation:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the preview group on first use, then turns it for the current pointer. It returns
        /// without drawing if no child node could be made or the tool has no start point.
        /// </summary>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            if (this.visuObject == null)
            {
                IGroupNode groupNode = SceneManager.CreateGroupNode();
                ViewMan3D vm3D = viewMap.ViewMan as ViewMan3D;

                // Prefers the node the 3D view manager supplies for cursoring. Otherwise it takes
                // a clone of a constructional element's visualization node, so the rotations below
                // act on the clone and not on the element's own node. Objects that give neither
                // are left out.
                foreach (BaseObject baseObject in baseObjects)
                {
                    ISceneNode node = vm3D.GetCursoringObject(baseObject);
                    if (node != null)
                    {
                        int n = groupNode.AddChild(node);
                    }
                    else
                    {
                        BConstructionalElement bElement = baseObject as BConstructionalElement;
                        if (bElement != null)
                        {
                            ISceneNode visu = bElement.GetVisualizationObject();
                            if (visu != null)
                            {
                                node = ((ISceneNode)visu.Clone());
                                int n = groupNode.AddChild(node);
                            }
                        }
                    }
                }

                // If the group node contains childs, the visualization object is created
                if (groupNode.ChildCount > 0)
                {
                    this.visuObject = groupNode;
                }
            }

            // If no visuObject was created
            if (this.visuObject == null)
                return;

            ViewMap3D viewMap3D = viewMap as ViewMap3D;
            if (viewMap3D != null)
            {
                ToolRotate tool = this.tool as ToolRotate;
                if (tool != null)
                {
                    if (tool.StartPoint == null)
                        return;

                    Vector3 baseRefPoint = (Vector3)tool.StartPoint.Clone();
                    double angle = tool.CalculateAngle(point);

                    // The node keeps its transform between calls, so last call's rotation is
                    // undone first. lastAngle holds the negated previous angle, so rotating by
                    // -lastAngle about lastPoint turns it back. On the first call both are zero
                    // and this step does nothing.
                    visuObject.TransformControl.Rotate(lastPoint, tool.Axis, -lastAngle);
                    visuObject.TransformControl.Rotate(baseRefPoint, tool.Axis, -angle);
                    
                    viewMap3D.AddVisuObject(visuObject);

                    // Recorded for the next call's undo step; the pivot is written into the
                    // existing lastPoint vector.
                    lastAngle = -angle;
                    lastPoint.CopyValuesFrom(baseRefPoint);
                }
            }
        }

        // ***************************************************************************************
        // Member variables
        // ***************************************************************************************
        #region MEMBER_VARIABLES
        double lastAngle;
        /// <summary>
        /// Pivot of the last rotation applied to the preview node. It starts at the origin, which
        /// together with a zero lastAngle makes the first undo a zero rotation.
        /// </summary>
        Vector3 lastPoint = new Vector3(0.0, 0.0, 0.0);
        #endregion // MEMBER_VARIABLES
    }
    #endregion // CLASS CursorRotate
}
