/*
 * Cursor classes that add live previews to the universal 3D cursor while a move, copy or rotate
 * tool runs. Cursor3dMoveCopy reads the tool's DeltaTrans, CntToCopy and SelectedObjects and draws
 * the face contours of every solid of each selected construction element once per copy, each copy
 * one more DeltaTrans step away, plus colored X/Y/Z legs for the typed relative movement. The two
 * rotate cursors inherit that preview and add guide lines, which getPaintInfo builds from their
 * tool's current StepCount. Each draw override calls the base first, then catches and logs any
 * exception so a failing preview does not escape the paint call.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;

namespace DortaRo.Elements.MoveAndCopy
{
    /// <summary>
    /// Preview cursor for Tool3DMoveCopyBase; with any other tool, or with CursorShowSolids false,
    /// it draws only what Cursor3dUniversal draws.
    /// </summary>
    class Cursor3dMoveCopy : Cursor3dUniversal
    {
        public Cursor3dMoveCopy(Tool tool)
            : base(tool)
        {
        }

        /// <summary>
        /// The 2D variant hands each transformed face contour to Lines3DAddPoly, while the 3D
        /// variant builds ColoredLine3 edges itself; both use the same copy loop.
        /// </summary>
        protected override void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw2DPrimitives(graphics, viewMap, point);
            try
            {
                Tool3DMoveCopyBase tl = this.Tool as Tool3DMoveCopyBase;
                if (tl != null && tl.CursorShowSolids)
                {
                    // s holds the transform for the current copy. With DeltaTrans a shift of
                    // (1,0,0) and CntToCopy 3, outlines appear at offsets 1, 2 and 3; with
                    // CntToCopy 0 nothing is drawn.
                    Matrix34 s = tl.DeltaTrans;
                    for (int n = 0; n < tl.CntToCopy; n++)
                    {
                        // Objects that are not BConstructionalElement, or that have no Solids, are
                        // skipped.
                        foreach (object obj in tl.SelectedObjects)
                        {
                            BConstructionalElement sel = obj as BConstructionalElement;
                            if (sel != null)
                            {
                                if (sel.Solids != null)
                                {
                                    foreach (Solid sld in sel.Solids)
                                    {
                                        Poly3ExList polyEx = sld.FacesPolys();
                                        if (polyEx != null)
                                        {
                                            foreach (Poly3Ex poly in polyEx)
                                            {
                                                foreach (Poly3 cont in poly.Contours)
                                                {
                                                    // A new polygon is built for each contour, so the
                                                    // element's own face points are not changed; only
                                                    // the transformed points go to the cursor.
                                                    Poly3 p3 = new Poly3();
                                                    foreach (Vector3 p in cont.Points)
                                                    {
                                                        p3.Points.Add(s.MultPoint(p));
                                                    }
                                                    Lines3DAddPoly(p3);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Composes DeltaTrans onto the current transform, so copy n (counting from
                        // 0) uses DeltaTrans applied n+1 times.
                        s = tl.DeltaTrans * s;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, and the rest of this preview is skipped.
                Logging.Log(this, ex.StackTrace);
            }
        }

        protected override void Draw3DPrimitives(Vector3 point)
        {
            base.Draw3DPrimitives(point);
            try
            {
                Tool3DMoveCopyBase tl = this.Tool as Tool3DMoveCopyBase;
                if (tl != null && tl.CursorShowSolids)
                {
                    Matrix34 s = tl.DeltaTrans;
                    // All copy outlines share this red color, width 1 and the StayOnTop flag.
                    Color4 c = new Color4(1.0, 0.0, 0.0);
                    for (int n = 0; n < tl.CntToCopy; n++)
                    {
                        foreach (object obj in tl.SelectedObjects)
                        {
                            BConstructionalElement sel = obj as BConstructionalElement;
                            if (sel != null && sel.Solids != null)
                            {
                                foreach (Solid sld in sel.Solids)
                                {
                                    Poly3ExList polyEx = sld.FacesPolys();
                                    if (polyEx != null)
                                    {
                                        foreach (Poly3Ex poly in polyEx)
                                        {
                                            foreach (Poly3 cont in poly.Contours)
                                            {
                                                // Edges join neighbouring points, and p2 wraps to 0
                                                // so the last point joins the first and each contour
                                                // is closed: a 4-point contour gives edges 0-1, 1-2,
                                                // 2-3 and 3-0. A single-point contour gives one
                                                // zero-length edge.
                                                for (int p = 0; p < cont.Points.Count; p++)
                                                {
                                                    int p2 = p + 1;
                                                    if (p2 >= cont.Points.Count)
                                                        p2 = 0;

                                                    ColoredLine3 cl = new ColoredLine3();
                                                    cl.Line.p1.CopyValuesFrom(s.MultPoint(cont.Points[p]));
                                                    cl.Line.p2.CopyValuesFrom(s.MultPoint(cont.Points[p2]));
                                                    cl.Color = c;
                                                    cl.Endless = false;
                                                    cl.StayOnTop = true;
                                                    cl.Width = 1;
                                                    // ParentNode links the line to the same visual
                                                    // object whose Lines3D list receives it.
                                                    cl.ParentNode = this.visuObject;
                                                    visuObject.Lines3D.Add(cl);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        s = tl.DeltaTrans * s;
                    }
                    // Movement
                    if (tl.RelMovements.Length > 1e-4)
                    {
                        // Movement legs are drawn only when the typed offset is longer than 1e-4,
                        // and they start at DestinationMatrix's origin. From here on s holds that
                        // matrix, not a copy transform.
                        s = tl.DestinationMatrix;
                        Vector3 v = tl.RelMovements;
                        // Each component of RelMovements is mapped through DestinationMatrix as a
                        // direction, so the legs follow that matrix's axes rather than the world
                        // axes.
                        Vector3 movex = s.MultNormalNotNormalize(new Vector3(v.x, 0, 0));
                        Vector3 movey = s.MultNormalNotNormalize(new Vector3(0, v.y, 0));
                        Vector3 movez = s.MultNormalNotNormalize(new Vector3(0, 0, v.z));
                        // startpoint
                        Vector3 p1 = s.Origin;
                        // endpoint
                        Vector3 p2 = s.Origin + movex;

                        // The legs form a staircase: X from the origin, Y from the end of X, Z
                        // from the end of X+Y. With v = (2, 0, 1) the X leg is drawn and Y is
                        // skipped, but the points still advance by a zero vector, so Z starts
                        // where X ended.
                        if (Util.Abs(v.x) > 1e-4)
                        {
                            ColoredLine3 cl = new ColoredLine3();
                            // X is red, Y green and Z blue; only the X leg is flagged StayOnTop.
                            cl.Color = new Color4(1.0, 0.0, 0.0);
                            cl.Line.p1 = p1;
                            cl.Line.p2 = p2;
                            cl.Endless = false;
                            cl.StayOnTop = true;
                            cl.ParentNode = this.visuObject;
                            visuObject.Lines3D.Add(cl);
                        }

                        // Moves the segment on to the Y leg: the start goes to the old end, and
                        // the end moves on by the Y vector.
                        p1 +=  movex;
                        p2 += movey;

                        if (Util.Abs(v.y) > 1e-4)
                        {
                            ColoredLine3 cl = new ColoredLine3();
                            cl.Color = new Color4(0.0, 1.0, 0.0);
                            cl.Line.p1 = p1;
                            cl.Line.p2 = p2;
                            cl.Endless = false;
                            cl.ParentNode = this.visuObject;
                            visuObject.Lines3D.Add(cl);
                        }

                        // Same step for the Z leg: the start is now origin+X+Y and the end adds
                        // the Z vector.
                        p1 += movey;
                        p2 += movez;

                        if (Util.Abs(v.z) > 1e-4)
                        {
                            ColoredLine3 cl = new ColoredLine3();
                            cl.Color = new Color4(0.0, 0.0, 1.0);
                            cl.Line.p1 = p1;
                            cl.Line.p2 = p2;
                            cl.Endless = false;
                            cl.ParentNode = this.visuObject;
                            int clIndex = visuObject.Lines3D.Add(cl);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }
    }

    /// <summary>
    /// Axis-rotation cursor: keeps the inherited copy preview and adds construction lines for
    /// Tool3DRotateAxis.
    /// </summary>
    class Cursor3dRotateAxis : Cursor3dMoveCopy
    {
        public Cursor3dRotateAxis(Tool tool)
            : base(tool)
        {
        }

        /// <summary>
        /// Builds the guide lines for the current rotate-axis step. Step 4 shows the target in
        /// relation to the axis, step 5 shows the handle, the swept angle and helper lines, and any
        /// other StepCount returns an empty list.
        /// </summary>
        List<paintInfo> getPaintInfo(Tool3DRotateAxis axisTool)
        {
            List<paintInfo> pis = new List<paintInfo>();

            if (axisTool.StepCount == 4)
            {
                pis.Add(new paintInfo(axisTool.AxisStart, axisTool.TargetPoint, Color.DarkOrange));

                // p is the foot of the perpendicular from TargetPoint onto the axis line; when it
                // is null, no drop line is drawn.
                Vector3 p = CadTool3dUniversal.PerpendicularPoint(axisTool.AxisStart, axisTool.AxisEnd, axisTool.TargetPoint);
                if (p != null)
                {
                    // If the target already lies on the axis, this distance is about zero and the
                    // drop line is left out.
                    double d = p.GetDistanceTo(axisTool.TargetPoint);
                    if (d > 1e-5)
                        pis.Add(new paintInfo(p, axisTool.TargetPoint, Color.DarkBlue));
                }
            }
            else if (axisTool.StepCount == 5)
            {
                double angleX = axisTool.CalcAngleX(axisTool.TargetPoint);
                double xLen = 0.25;
                Vector3 TUperpTarget = CadTool3dUniversal.PerpendicularPoint(axisTool.AxisStart, axisTool.AxisEnd, axisTool.LastRotationPoint);
                if (TUperpTarget != null)
                {
                    double axisLen = axisTool.LastRotationPoint.GetDistanceTo(TUperpTarget);
                    // The arm length is two thirds of the last rotation point's distance from the
                    // axis, with that distance capped at 0.5: a distance of 0.3 gives 0.1998 and
                    // 2.0 gives 0.333. It stays 0.25 only if no foot is found, and in that case
                    // nothing is drawn.
                    xLen = Util.Min(0.5, axisLen) * 0.666;

                    // n is the unit axis direction. nx is its cross product with the direction
                    // from the last rotation point's foot to the target, and it is near zero when
                    // that direction is parallel to the axis.
                    Vector3 n = Vector3.Normalize(axisTool.AxisEnd - axisTool.AxisStart);
                    Vector3 n2 = Vector3.Normalize(axisTool.TargetPoint - TUperpTarget);
                    Vector3 nx = Vector3.CrossProduct(n2, n);
                    // off is a 0.001 step along the axis. The handle arm and angle arc use m,
                    // which is the handle frame combined with a translation by -off.
                    Vector3 off = n * 0.001;
                    Matrix34 m = axisTool.HandlePointMatrix * Matrix34.Translation(-off.x, -off.y, -off.z);

                    // Reference arm of length xLen along the frame's local Y axis. The arc for
                    // angleX is added only when the angle's magnitude exceeds 1e-4.
                    paintInfo.PlusEquInv(new Line3 { p2 = { y = xLen } }, Color.DarkBlue, m, pis);
                    if (Util.Abs(angleX) > 1e-4)
                        paintInfo.PlusEquInvAngle('X', angleX, xLen, Color.DarkBlue, m, pis);

                    Vector3 nTUp = Vector3.Normalize(axisTool.LastRotationPoint - axisTool.AxisStart);
                    // nx2 is perpendicular to nTUp and lies in the plane spanned by the axis and
                    // nTUp, so planeTU, through AxisStart with normal nx2, contains the line from
                    // AxisStart to LastRotationPoint.
                    Vector3 nx2 = Vector3.CrossProduct(Vector3.CrossProduct(n, nTUp), nTUp);
                    PlanePN planeTU = new PlanePN(axisTool.AxisStart, nx2);

                    // The helper lines need nx longer than 1e-4.
                    if (nx != null && nx.Length > 1e-4)
                    {
                        Matrix34 m1 = new Matrix34();
                        PlanePN planeT = new PlanePN(axisTool.AxisStart, n);
                        // planeT passes through AxisStart perpendicular to the axis. ndir3, when
                        // found, is where the line from TargetPoint along the axis direction meets
                        // it.
                        Brivelin.CyNcStruct.Lib3D.RayXYZ ray = new Brivelin.CyNcStruct.Lib3D.RayXYZ(false, axisTool.TargetPoint, n);
                        Vector3 ndir3 = ray.InterSection(planeT);

                        // If the target lies more than 1e-4 off planeT, three lines are drawn:
                        // target to ndir3, AxisStart to the ray's hit on planeTU (both shifted by
                        // -off), and ndir3 to the handle origin. Otherwise a single line runs from
                        // AxisStart to the target.
                        if (ndir3 != null && axisTool.TargetPoint.GetDistanceTo(ndir3) > 1e-4)
                        {
                            // These lines use a fresh Matrix34 (m1) rather than the handle frame
                            // m.
                            paintInfo.PlusEquInv(new Line3(ndir3, axisTool.TargetPoint), Color.CornflowerBlue, m1, pis);
                            Vector3 x2 = ray.InterSection(planeTU);
                            if (x2 != null)
                                paintInfo.PlusEquInv(new Line3(axisTool.AxisStart - off, x2 - off), Color.CornflowerBlue, m1, pis);

                            paintInfo.PlusEquInv(new Line3(ndir3, axisTool.HandlePointMatrix.Origin), Color.DarkBlue, m1, pis);
                        }
                        else
                            paintInfo.PlusEquInv(new Line3(axisTool.AxisStart, axisTool.TargetPoint), Color.DarkBlue, m1, pis);

                    }
                }
            }
            return pis;
        }

        /// <summary>
        /// No extra 2D guides are drawn for this tool; the 2D output is the inherited move/copy
        /// preview.
        /// </summary>
        protected override void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw2DPrimitives(graphics, viewMap, point);
            try
            {
                Tool3DRotateAxis tl = this.Tool as Tool3DRotateAxis;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }

        protected override void Draw3DPrimitives(Vector3 point)
        {
            base.Draw3DPrimitives(point);
            try
            {
                Tool3DRotateAxis tl = this.Tool as Tool3DRotateAxis;
                if (tl != null)
                {
                    // The inherited copy preview is drawn first, and the guide lines are then
                    // handed to the same visual object.
                    foreach (paintInfo pi in getPaintInfo(tl))
                        pi.PaintLinesTo3DPrims(visuObject);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }


    }

    /// <summary>
    /// Plane-rotation cursor: the inherited copy preview plus guide lines for Tool3DRotatePlane.
    /// </summary>
    class Cursor3dRotatePlane : Cursor3dMoveCopy
    {
        public Cursor3dRotatePlane(Tool tool)
            : base(tool)
        {
        }

        /// <summary>
        /// Step 4 draws one line from the rotation center to the target. Step 5 draws the handle
        /// arm, the swept Z angle, the center-to-target line and, once the cursor has moved off the
        /// target, a target-to-cursor line. Other steps return an empty list.
        /// </summary>
        List<paintInfo> getPaintInfo(Tool3DRotatePlane rotateTool)
        {
            List<paintInfo> pis = new List<paintInfo>();
            if (rotateTool.StepCount == 4)
            {
                pis.Add(new paintInfo(rotateTool.rotationCenter, rotateTool.TargetPoint, Color.DarkRed));
            }
            else if (rotateTool.StepCount == 5)
            {
                double angleZ = rotateTool.CalcAngleZ(rotateTool.TargetPoint);
                double zLen = 0.25;
                double axisLen = rotateTool.directionPoint.GetDistanceTo(rotateTool.rotationCenter);
                // The initial 0.25 is replaced at once by two thirds of the
                // center-to-direction-point distance, capped at 0.5: 0.6 gives 0.333 and 0.3 gives
                // 0.1998.
                zLen = Util.Min(0.5, axisLen) * 0.666;

                // Reference arm along the handle frame's local X axis, in the unshifted frame.
                paintInfo.PlusEquInv(new Line3 { p2 = { x = zLen } }, Color.DarkRed, rotateTool.HandlePointMatrix, pis);
                // off is a 0.002 step along the handle frame's local Z axis mapped to world space.
                // The angle arc is drawn in the frame shifted by it, while the arm uses the
                // unshifted frame.
                Vector3 off = rotateTool.HandlePointMatrix.MultNormalNotNormalize(new Vector3(0, 0, 2e-3));
                Matrix34 m = rotateTool.HandlePointMatrix * Matrix34.Translation(off.x, off.y, off.z);
                if (Util.Abs(angleZ) > 1e-4)
                    paintInfo.PlusEquInvAngle('Z', angleZ, zLen, Color.Black, m, pis);

                // This line and the blue one use a fresh Matrix34 rather than the handle frame.
                paintInfo.PlusEquInv(new Line3(rotateTool.rotationCenter, rotateTool.TargetPoint), Color.Black, new Matrix34(), pis);

                // The blue line appears only when CurrentPoint is more than 1e-3 from TargetPoint.
                if (rotateTool.TargetPoint.GetDistanceTo(rotateTool.CurrentPoint) > 1e-3)
                    paintInfo.PlusEquInv(new Line3(rotateTool.TargetPoint, rotateTool.CurrentPoint), Color.Blue, new Matrix34(), pis);
            }
            return pis;
        }

        protected override void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw2DPrimitives(graphics, viewMap, point);
            try
            {
                Tool3DRotatePlane tl = this.Tool as Tool3DRotatePlane;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }

        protected override void Draw3DPrimitives(Vector3 point)
        {
            base.Draw3DPrimitives(point);
            try
            {
                Tool3DRotatePlane tl = this.Tool as Tool3DRotatePlane;
                // With any other tool type, only the inherited preview is drawn.
                if (tl == null) return;

                foreach (paintInfo pi in getPaintInfo(tl))
                    pi.PaintLinesTo3DPrims(visuObject);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }


    }
}
