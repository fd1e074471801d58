/*
 * Draws live cursor feedback for a ToolMulti3D along two parallel paths. Draw clears the base line
 * buffer and runs Draw2DPrimitives for plain views. Draw3D clears three geometry nodes and the
 * group node's line list, runs Draw3DPrimitives and hands the group node to the 3D view. The
 * cursorFlags bit set picks which helpers run; each reads tool state such as P1, P2, P3,
 * TargetPoint, AxisList, RefEdge, Referenceplane, CurrRoofSurface and Poly. Beams and end arrows
 * are clones of a unit box solid, scaled and placed with the tool's GetBeamMatrix. Every frame
 * starts by clearing, so the helpers only append.
 */
using System;
using System.Collections.Generic;
 
using GarmeZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements;

using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.Tools
{
    /// <summary>
    /// Owns one group node with three child geometry nodes and rebuilds their contents on every
    /// draw call. The tool must be a ToolMulti3D for any of this class's primitives to appear,
    /// because both dispatchers return early otherwise.
    /// </summary>
    public class CursorMulti3D : Cursor
    {
        #region Public constructors

        /// <summary>
        /// Builds the scene nodes once. Later draws only clear and refill them, so the node objects
        /// and their materials live as long as the cursor.
        /// </summary>
        public CursorMulti3D(Tool tool)
            : base(tool)
        {
            // User visu objects
            visuObject = SceneManager.CreateGroupNode();
            visuObject.LockDispose = true;

            // The three geometry nodes split the filled output. visuObjLine receives beam faces
            // and polygon or rectangle fills, visuObjFront the end-arrow boxes, and
            // visuObjHitPoint the highlighted surface or roof triangles.
            visuObjLine = SceneManager.CreateGeometryNode();
            visuObjFront = SceneManager.CreateGeometryNode();
            visuObjHitPoint = SceneManager.CreateGeometryNode();
        
            // Parent of geometry nodes
            visuObjLine.Parent = visuObject;
            visuObjFront.Parent = visuObject;
            visuObjHitPoint.Parent = visuObject;
        
            // Material for geometry nodes
            visuObjLine.Material = SceneManager.CreateBaseMaterial();
            visuObjFront.Material = SceneManager.CreateBaseMaterial();
            visuObjHitPoint.Material = SceneManager.CreateBaseMaterial();
 
            // Beam faces and polygon fills are red at half transparency, so geometry behind them
            // still shows through.
            visuObjLine.Material.BaseColor = new Color4(1.0, 0.0, 0.0);
            visuObjLine.Material.Transparency = 0.5;
 
            // Arrow boxes are yellow and hit surfaces green; no transparency is set for either.
            visuObjFront.Material.BaseColor = new Color4(1.0, 1.0, 0.0);
            visuObjHitPoint.Material.BaseColor = new Color4(0.0, 1.0, 0.0);

            // This box is the template for all beams and arrows: each draw clones it and scales
            // the clone to the needed length, width and height. It therefore has to stay a 1×1×1
            // box. A solid of another size passed through TheUnitBox would change every drawn
            // beam.
            unitSolidBox.Box(new Vector3(1, 1, 1));
        }

        #endregion

        #region Public methods

        #endregion

        #region Private methods


        /// <summary>
        /// 2D beam drawing. It adds the rubber band from P1 to TargetPoint and the outline of a
        /// beam along each axis segment.
        /// </summary>
        private void DrawRubberband(ToolMulti3D multi3DTool, Vector3 point)
        {
            // Nothing is drawn until the tool holds at least one point or has prepared axes,
            // because P1 and the axis list are the only sources for the band and the beams.
            if (multi3DTool.Count > 0 || multi3DTool.AxisList.Count > 0)
            {
                // The tool's cursor colour and width are copied into lineColor and lineWidth
                // before any line is added in this method.
                lineColor = multi3DTool.CursorLineColor;
                lineWidth = multi3DTool.CursorLineWidth;

                // draw line from first point
                Line3 rubberBand = null;

                // noRubberBand suppresses only the P1-to-TargetPoint line; the beam outlines below
                // are still drawn.
                if (!cursorFlags.AnyFlagsSet(CursorMulti3DFlags.noRubberBand))
                {
                    rubberBand = new Line3();
                    rubberBand.p1.CopyValuesFrom(multi3DTool.P1);
                    rubberBand.p2.CopyValuesFrom(multi3DTool.TargetPoint);
                    Lines3DAddLine(rubberBand);
                }

                // With no prepared axes, a single temporary segment from P1 to TargetPoint stands
                // in, so the beam follows the cursor. Once the tool has axes, they are drawn as
                // they are.
                if (multi3DTool.AxisList.Count < 1)
                {
                    Line3List axisList = new Line3List();
                    axisList.Add(new Line3(multi3DTool.P1, multi3DTool.TargetPoint));

                    DrawPrimitivesIntoLine3(multi3DTool, axisList);
                }
                else
                {
                    DrawPrimitivesIntoLine3(multi3DTool, multi3DTool.AxisList);
                }
            }
        }

        /// <summary>
        /// Outlines the current roof surface polygon as a closed loop. When CurrRoofSurface is
        /// null, nothing is drawn.
        /// </summary>
        private void DrawSurfaceUnderCursor(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.CurrRoofSurface != null) {
                lineColor = multi3DTool.CursorLineColor;
                lineWidth = multi3DTool.CursorLineWidth;

                // j wraps to 0 on the last vertex, which closes the loop. With 4 points the edges
                // are 0-1, 1-2, 2-3 and 3-0. A surface with one point yields a single zero-length
                // line from point 0 to itself.
                for (int i = 0; i < multi3DTool.CurrRoofSurface.PointCount; i++)
                {
                    int j = 0;
                    if(i + 1 < multi3DTool.CurrRoofSurface.PointCount){
                        j = i + 1;
                    }
                    Line3 line;
                    line = new Line3();
                    line.p1.CopyValuesFrom(multi3DTool.CurrRoofSurface.Points[i]);
                    line.p2.CopyValuesFrom(multi3DTool.CurrRoofSurface.Points[j]);
                    Lines3DAddLine(line);
                }
            }
        }

        /// <summary>
        /// Outlines every surface of the roof shape that owns the current surface, not just the
        /// surface itself. The chain runs CurrRoofSurface.Tag → BaseRoofSurface → parent
        /// BaseRoofShape → child surfaces. A break anywhere, such as a Tag of another type or no
        /// roof-shape parent, draws nothing.
        /// </summary>
        private void DrawRoofUnderCursor(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.CurrRoofSurface != null)
            {
                lineColor = multi3DTool.CursorLineColor;
                lineWidth = multi3DTool.CursorLineWidth;
                BaseRoofSurface baseRoofSurface = multi3DTool.CurrRoofSurface.Tag as BaseRoofSurface;
                if (baseRoofSurface != null) {
                    BaseRoofShape baseRoofShape = 
                        baseRoofSurface.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                    if (baseRoofShape != null) {
                        foreach (BaseRoofSurface element in
                            baseRoofShape.FindChildren(typeof(BaseRoofSurface), true, typeof(BaseDormerShape))){
                            if (element.RoofSurface != null)
                            {
                                for (int i = 0; i < element.RoofSurface.PointCount; i++)
                                {
                                    // Same wrap-around indexing as DrawSurfaceUnderCursor, giving
                                    // each roof surface a closed outline.
                                    int j = 0;
                                    if (i + 1 < element.RoofSurface.PointCount)
                                    {
                                        j = i + 1;
                                    }
                                    Line3 line;
                                    line = new Line3();
                                    line.p1.CopyValuesFrom(element.RoofSurface.Points[i]);
                                    line.p2.CopyValuesFrom(element.RoofSurface.Points[j]);
                                    Lines3DAddLine(line);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 2D overload of the edge-and-plumb construction. It computes the same points as the
        /// one-argument overload but passes only each line's geometry to Lines3DAddLine, whereas
        /// the 3D overload adds the whole ColoredLine3 to the group node.
        /// </summary>
        private void DrawEdgeAndPlumbEdge(ToolMulti3D multi3DTool, Vector3 point)
        {
            try
            {
                if (multi3DTool.Referenceplane != null)
                {
                    // Every line in this method is shifted by 1e-3 along the reference plane
                    // normal (the offset computed next), so the lines sit just off the plane
                    // instead of inside it.
                    ColoredLine3 coloredLine = new ColoredLine3();
                
                    // plane
                    Vector3 offset = multi3DTool.Referenceplane.Normal * 1e-3;

                    // edge
                    if (multi3DTool.RefEdge.Length > 1e-3)
                    {
                        // The reference edge is drawn only when it is longer than 1e-3. The plumb
                        // construction below runs even for a shorter edge.
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(multi3DTool.RefEdge.p1 + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.RefEdge.p2 + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }

                    // plumb to P3
                    Vector3 alpha1 = ToolMulti3D.PerpendicularPoint(multi3DTool.RefEdge.p1, multi3DTool.RefEdge.p2, multi3DTool.P3);
                    // A null perpendicular point ends the method here; the reference edge may
                    // already have been added by then.
                    if (alpha1 == (Vector3)null)
                    {
                        return;
                    }

                    // When P3 lies on the edge line, within 1e-3, there is no plumb to show. The
                    // target plumb and the green line are then skipped as well.
                    if (alpha1.GetDistanceTo(multi3DTool.P3) < 1e-3)
                        return;

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(alpha1 + offset);
                    coloredLine.Line.p2.CopyValuesFrom(multi3DTool.P3 + offset);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    Lines3DAddLine(coloredLine.Line);

                    // plumb to target point
                    Vector3 alpha2 = ToolMulti3D.PerpendicularPoint(multi3DTool.RefEdge.p1, multi3DTool.RefEdge.p2, multi3DTool.TargetPoint);

                    if (alpha2 == (Vector3)null)
                    {
                        return;
                    }

                    // targetPlumb moves the P3 plumb vector so it starts at alpha2. Example:
                    // alpha1 (0,0,0), P3 (0,2,0) and alpha2 (3,0,0) give targetPlumb (3,2,0). The
                    // green line then runs from (3,2,0) to (0,2,0).
                    Vector3 targetPlumb = alpha2 + (multi3DTool.P3 - alpha1);

                    // The red target plumb is drawn only when the target lies more than 1e-3 off
                    // the edge line.
                    if (alpha2.GetDistanceTo(multi3DTool.TargetPoint) > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(alpha2 + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.TargetPoint + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }

                    // targetPlumb minus P3 equals alpha2 minus alpha1. The green line therefore
                    // appears only when the target's foot point lies more than 1e-3 from P3's foot
                    // point along the edge.
                    if (targetPlumb.GetDistanceTo(multi3DTool.P3) > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(targetPlumb + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.P3 + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }
                }
            }
            catch (Exception e)
            {
                // An exception ends this helper after logging. Lines added before it stay in the
                // buffer and are still drawn.
                Logging.Log(this, "CursorMulti3D.DrawEdgeAndPlumbEdge()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Dispatches the 2D helpers by flag. Each test is independent, so several flags add their
        /// outputs together in this fixed order. A tool that is not a ToolMulti3D yields no
        /// primitives.
        /// </summary>
        protected virtual void Draw2DPrimitives(IViewMapGeo viewMap, Vector3 point)
        {
            ToolMulti3D multi3DTool = Tool as ToolMulti3D;
            if (multi3DTool == null){
                return;
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beam)
                || cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamWireframe)) {
                // beam and beamWireframe lead to the same 2D outline. Only the 3D path
                // distinguishes filled faces from wireframe.
                DrawRubberband(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamTwoPoints)){
                // If beam or beamWireframe is also set, DrawRubberband runs twice in one frame.
                DrawRubberband(multi3DTool, multi3DTool.P2);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.surfaceUnderCursor)) {
                DrawSurfaceUnderCursor(multi3DTool, point);
            }

            // The surface and roof flags only outline here. The 2D path makes no IsElementTypOK
            // check, unlike Draw3DPrimitives.
            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.roofUnderCursor)){
                DrawRoofUnderCursor(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.edgeAndPlumbEdge)){
                DrawEdgeAndPlumbEdge(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.polygon)){
                // The polygon and rect helpers build their outlines from 2D copies (Poly2,
                // Vector2) of the tool points.
                DrawPolyline(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.rect)){
                DrawRubberRect(multi3DTool, point);
            }
        }

        /// <summary>
        /// Draws cursor and various geometric primitives.
        /// </summary>
        public override void Draw(System.Drawing.Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            // Clearing first makes every call a full redraw, because the helpers below only append
            // lines.
            Lines3DClear();

            Draw2DPrimitives(viewMap, point);

            base.Draw(graphics, viewMap, new Vector3());
        }

        /// <summary>
        /// Draws a three-axis cross centred on pos, with arms reaching size to each side. The lines
        /// go straight into visuObject.Lines3D with the given colour. Example: pos (1,2,3) and size
        /// 0.1 give the x arm (0.9,2,3)-(1.1,2,3) and matching y and z arms. A null pos draws
        /// nothing.
        /// </summary>
        private void DrawPrimitivesIntoPinWhithColor(Vector3 pos, double size, Color4 color)
        {
            if (pos == (Vector3)null)
            {
                return;
            }

            ColoredLine3 coloredLine;

            // x
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.CopyValuesFrom(pos);

            // p1 is copied and moved down by size, and p2 copied and moved up, so each arm is
            // 2·size long.
            coloredLine.Line.p1.x -= size;
            coloredLine.Line.p2.CopyValuesFrom(pos);
            coloredLine.Line.p2.x += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int prop = visuObject.Lines3D.Add(coloredLine);

            // y
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.CopyValuesFrom(pos);
            coloredLine.Line.p1.y -= size;
            coloredLine.Line.p2.CopyValuesFrom(pos);
            coloredLine.Line.p2.y += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            visuObject.Lines3D.Add(coloredLine);

            // z
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.CopyValuesFrom(pos);
            coloredLine.Line.p1.z -= size;
            coloredLine.Line.p2.CopyValuesFrom(pos);
            coloredLine.Line.p2.z += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int rop = visuObject.Lines3D.Add(coloredLine);
        }

        /// <summary>
        /// Draws the twelve edges of an axis-aligned cube of half-edge size around pos. These are a
        /// closed square at y = pos.y − size, the same square at y = pos.y + size, and four edges
        /// joining matching corners. With pos at the origin and size 0.1, the cube spans −0.1 to
        /// 0.1 on every axis. A null pos draws nothing.
        /// </summary>
        private void DrawPrimitivesIntoCrossWithBox(Vector3 pos, double size, Color4 color)
        {
            if (pos == (Vector3)null)
            {
                return;
            }

            ColoredLine3 coloredLine;

            // bottom
            // left line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            // The bottom square at y = pos.y − size is walked (x−,z−) → (x+,z−) → (x+,z+) →
            // (x−,z+) → back to the start.
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y - size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int prop = visuObject.Lines3D.Add(coloredLine);

            // back line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y - size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int rop = visuObject.Lines3D.Add(coloredLine);

            // right line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y - size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            visuObject.Lines3D.Add(coloredLine);

            // front line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y - size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            visuObject.Lines3D.Add(coloredLine);

            // top
            // left line
            coloredLine = new ColoredLine3();
            // The top square repeats the bottom walk at y = pos.y + size.
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y + size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            visuObject.Lines3D.Add(coloredLine);

            // back line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y + size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int top = visuObject.Lines3D.Add(coloredLine);

            // right line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y + size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int kop = visuObject.Lines3D.Add(coloredLine);

            // front line
            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y + size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int kos = visuObject.Lines3D.Add(coloredLine);

            // sides
            coloredLine = new ColoredLine3();
            // The four side edges join each bottom corner to the top corner with the same x and z.
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int sop = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z - size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int soi = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x + size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x + size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int sop2 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = color;
            coloredLine.Line.p1.x = pos.x - size;
            coloredLine.Line.p1.y = pos.y - size;
            coloredLine.Line.p1.z = pos.z + size;
            coloredLine.Line.p2.x = pos.x - size;
            coloredLine.Line.p2.y = pos.y + size;
            coloredLine.Line.p2.z = pos.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int soy = visuObject.Lines3D.Add(coloredLine);
        }

        /// <summary>
        /// Marks the snapped TargetPoint with a red pin. When a reference plane exists, it also
        /// links TargetPoint to the raw cursor point.
        /// </summary>
        private void DrawCrossWire(ToolMulti3D multi3DTool, Vector3 point)
        {
            Vector3 posVector = multi3DTool.TargetPoint;

            // The marker size starts at 0.1 and is replaced by the world snap radius only when
            // that is positive; a radius of 0 or less keeps 0.1. With 0.1, each pin arm is 0.2
            // long.
            double size = 0.1;
            double wrldSnapRad = multi3DTool.GetWourldSnapRadius();
            if (wrldSnapRad > 0.0) size = wrldSnapRad;

            DrawPrimitivesIntoPinWhithColor(posVector, size, new Color4(1, 0, 0));
            // The blue box is centred on the raw cursor point, not on TargetPoint, and uses the
            // same size as the pin.
            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.crossWireBox))
                DrawPrimitivesIntoCrossWithBox(point, size, new Color4(0, 0, 1));

            // The blue pin and the green link appear only with a reference plane, and only when
            // point lies more than 1e-3 from TargetPoint.
            if (multi3DTool.Referenceplane != null)
            {
                if (point.GetDistanceTo(posVector) > 1e-3)
                {
                    DrawPrimitivesIntoPinWhithColor(point, size, new Color4(0, 0, 1));

                    ColoredLine3 coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(0, 1, 0);
                    coloredLine.Line.p1.CopyValuesFrom(posVector);
                    coloredLine.Line.p2.CopyValuesFrom(point);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int gold = visuObject.Lines3D.Add(coloredLine);
                }
            }
        }

        /// <summary>
        /// Builds one beam from a placement matrix and a size vector (x = length, y = width, z =
        /// height). Unlike DrawPrimitivesIntoLine3WithTag, it transforms a cloned solid first and
        /// then tessellates the placed box's faces. It fills faces, wireframe and arrow according
        /// to the beam flags.
        /// </summary>
        private void DrawPrimitivesInto3DFaces(Matrix34 vec, Vector3 scale)
        {
            try
            {
                double length = scale.x;
                // Beams shorter than 0.01 are skipped entirely, arrow included.
                if (length < 0.01)
                     return;
 
                // The template is cloned because Transform changes the solid it is called on, and
                // unitSolidBox itself must stay a unit box.
                Solid tempBox = unitSolidBox.Clone() as Solid;
                Poly3ExList polyList = null;

                double width = scale.y;
                double height = scale.z;

                // Scaling stretches the box to length × width × height. The translation offsets it
                // by half the width and the full height, and vec places the result. Example: width
                // 0.2 and height 0.3 give offsets (0, −0.1, −0.3).
                Matrix34 matrix =
                    Matrix34.Scaling(length, width, height)
                    * Matrix34.Translation(0, -0.5 * width, -1 * height)
                    * vec;

                tempBox.Transform(new Matrix4(matrix));
                polyList = tempBox.FacesPolys();

                if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beam))
                {
                    foreach (Poly3Ex poly in polyList)
                    {
                        Triangle3List triangles = Tesselator.Tesselate(poly);
                        if (triangles != null)
                        {
                            foreach (Triangle3 t3 in triangles)
                            {
                                // Each vertex gets a 2D coordinate equal to its own x and y. Three
                                // AddVertex calls followed by AddFace are made for every triangle.
                                visuObjLine.AddVertex(t3.p1, new Vector2(t3.p1.x, t3.p1.y));
                                visuObjLine.AddVertex(t3.p2, new Vector2(t3.p2.x, t3.p2.y));
                                visuObjLine.AddVertex(t3.p3, new Vector2(t3.p3.x, t3.p3.y));
                                visuObjLine.AddFace();
                            }
                        }
                    }
                }
            
                if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamWireframe))
                {
                    // Wireframe edges are white and go to the group node's line list. Each contour
                    // adds Count − 1 segments, from each point to the next.
                    Color4 wireframeColor = new Color4(1, 1, 1);
                    foreach (Poly3Ex poly in polyList)
                    {
                        foreach (Poly3 tP in poly.Contours)
{
                            for(int i = 0; i < tP.Points.Count - 1; i++){
                            ColoredLine3 coloredLine = new ColoredLine3();
                            coloredLine.Line.p1.CopyValuesFrom(tP.Points[i]);
                            coloredLine.Line.p2.CopyValuesFrom(tP.Points[i+1]);
                            coloredLine.Color = wireframeColor;
                            coloredLine.Endless = false;
                            coloredLine.ParentNode = visuObject;
                            visuObject.Lines3D.Add(coloredLine);
                            }
                        }
                    }
                }

                // The arrow needs a fresh clone, because the first clone was already transformed
                // into the beam.
                tempBox = unitSolidBox.Clone() as Solid;

                if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamArrowOnEnd))
                {
                    double dDelta = 0.005;
                    double arrowLen = 0.2;
                    // The arrow is shortened only for segments shorter than 0.1, to 0.3 × length.
                    // Example: length 0.05 gives 0.015, while length 1 keeps 0.2.
                    if (arrowLen > length + 0.1) arrowLen = 0.3 * length;

                    // The arrow box is 0.005 wider and higher than the beam and shifted back by
                    // half that amount, so its faces lie just outside the beam's. The second
                    // translation moves it onto the last arrowLen of the segment. Example: length
                    // 2 with arrowLen 0.2 covers 1.8 to 2 along the beam.
                    matrix = Matrix34.Scaling(arrowLen, width + dDelta, height + dDelta)
                        * Matrix34.Translation(0, -0.5 * width, -1 * height)
                        * Matrix34.Translation(length - arrowLen, -0.5 * dDelta, -0.5 * dDelta)
                        * vec;


                    tempBox.Transform(new Matrix4(matrix));
                    polyList = tempBox.FacesPolys();

                    foreach (Poly3Ex poly in polyList)
                    {
                        Triangle3List triangles = Tesselator.Tesselate(poly);
                        if (triangles != null)
                        {
                            foreach (Triangle3 t3 in triangles)
                            {
                                visuObjFront.AddVertex(t3.p1, new Vector2(t3.p1.x, t3.p1.y));
                                visuObjFront.AddVertex(t3.p2, new Vector2(t3.p2.x, t3.p2.y));
                                visuObjFront.AddVertex(t3.p3, new Vector2(t3.p3.x, t3.p3.y));
                                visuObjFront.AddFace();
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawPrimitivesInto3DFaces()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Draws filled and/or wireframe beams, with optional end arrows, for every segment of
        /// l3List into the 3D nodes. The unit box is tessellated once into baseCross. Each segment
        /// then transforms those triangles with matrix.MultPoint, so tessellation does not repeat
        /// per segment.
        /// </summary>
        private void DrawPrimitivesIntoLine3WithTag(ToolMulti3D multi3DTool, Line3List l3List)
        {
            try
            {
                Solid tempBox = unitSolidBox.Clone() as Solid; ;
                double length = 0.0;
                double width = multi3DTool.CrossSectionWidth;
                double height = multi3DTool.CrossSectionHeight;
                double dDelta = 0.005;
                double arrowLen = 0.2;

                // polyList holds the faces of the untransformed unit box. Both the one-time
                // tessellation and the per-segment wireframe read from it.
                Poly3ExList polyList = tempBox.FacesPolys();
                Triangle3List baseCross = null;

                // Without beam, beamTwoPoints or beamWireframe, baseCross stays null, and the
                // per-segment block (wireframe and arrow included) draws nothing.
                if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beam) 
                    || cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamTwoPoints)
                    || cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamWireframe))
                {            
                    baseCross = new Triangle3List();
                    foreach (Poly3Ex poly in polyList)
                    {
                        Triangle3List triangles = Tesselator.Tesselate(poly);
                        if (triangles != null)
                            baseCross.AddRange(triangles);
                    }
                }

                foreach (Line3 segment in l3List)
                {
                    length = segment.Length;
                    // Width and height are reset from the tool for every segment, so one tagged
                    // segment's override does not carry into the next.
                    width = multi3DTool.CrossSectionWidth;
                    height = multi3DTool.CrossSectionHeight;

                    // Segments shorter than 1e-3 are skipped, which also avoids scaling the box to
                    // almost zero length.
                    if (Util.Abs(length) < 1e-3)
                        continue;

                    Matrix34 beamVec = multi3DTool.GetBeamMatrix(segment);

                    // A Vector3 stored in the Tag of the segment's start point overrides the
                    // cross-section: its y becomes the width and its z the height. Its x is not
                    // read, because the length comes from the segment. Example: tag (0, 0.12,
                    // 0.24) draws a 0.12 × 0.24 section whatever the tool's defaults are.
                    Vector3 coordinateV3 = segment.p1.Tag as Vector3;
                    if (coordinateV3 != (Vector3)null)
                    {
                        width = coordinateV3.y;
                        height = coordinateV3.z;
                    }

                    #region beam
                    if (baseCross != null)
                    {
                        Matrix34 matrix =
                            Matrix34.Scaling(length, width, height)
                            * Matrix34.Translation(0, -0.5 * width, -1 * height)
                            * beamVec;

                        // This if guards only the foreach that follows. With beamWireframe alone,
                        // no faces are added, only the wireframe below.
                        if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beam)
                            || cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamTwoPoints))
                        foreach (Triangle3 t3 in baseCross)
                        {
                            Triangle3 trian =
                                new Triangle3(
                                    matrix.MultPoint(t3.p1),
                                    matrix.MultPoint(t3.p2),
                                    matrix.MultPoint(t3.p3));
                            visuObjLine.AddVertex(trian.p1, new Vector2(trian.p1.x, trian.p1.y));
                            visuObjLine.AddVertex(trian.p2, new Vector2(trian.p2.x, trian.p2.y));
                            visuObjLine.AddVertex(trian.p3, new Vector2(trian.p3.x, trian.p3.y));
                            visuObjLine.AddFace();
                        }

                        if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamWireframe))
                        {
                            Color4 wireframeColor = new Color4(1, 1, 1);
                            foreach (Poly3Ex poly in polyList)
                            {
                                foreach (Poly3 tP in poly.Contours)
                                {
                                    for (int i = 0; i < tP.Points.Count - 1; i++)
                                    {
                                        ColoredLine3 coloredLine = new ColoredLine3();
                                        // Wireframe points are the unit box contour points passed
                                        // through the same beam matrix, so the edges line up with
                                        // the faces.
                                        coloredLine.Line.p1.CopyValuesFrom(matrix.MultPoint(tP.Points[i]));
                                        coloredLine.Line.p2.CopyValuesFrom(matrix.MultPoint(tP.Points[i + 1]));
                                        coloredLine.Color = wireframeColor;
                                        coloredLine.Endless = false;
                                        coloredLine.ParentNode = visuObject;
                                        visuObject.Lines3D.Add(coloredLine);
                                    }
                                }
                            }
                        }
                    #endregion

                        #region arrow
                        if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamArrowOnEnd))
                        {
                            // arrowLen is reset per segment, so a shortening made here does not
                            // carry over to later segments in the same list.
                            arrowLen = 0.2;
                            if (arrowLen > length + 0.1) arrowLen = 0.3 * length;

                            // The arrow is placed as in DrawPrimitivesInto3DFaces. It reuses the
                            // triangles in baseCross, so it needs no extra tessellation, and its
                            // faces go to visuObjFront.
                            matrix = Matrix34.Scaling(arrowLen, width + dDelta, height + dDelta) 
                                * Matrix34.Translation(0, -0.5 * width, -1 * height)
                                * Matrix34.Translation(length - arrowLen, -0.5 * dDelta, -0.5 * dDelta)
                                * beamVec;

                            foreach (Triangle3 t3 in baseCross)
                            {
                                Triangle3 trian =
                                    new Triangle3(
                                        matrix.MultPoint(t3.p1),
                                        matrix.MultPoint(t3.p2),
                                        matrix.MultPoint(t3.p3));
                                visuObjFront.AddVertex(trian.p1, new Vector2(trian.p1.x, trian.p1.y));
                                visuObjFront.AddVertex(trian.p2, new Vector2(trian.p2.x, trian.p2.y));
                                visuObjFront.AddVertex(trian.p3, new Vector2(trian.p3.x, trian.p3.y));
                                visuObjFront.AddFace();
                            }
                        }
                        #endregion
                    }
                }
            }
            catch (Exception e)
            {
                // An exception stops the remaining segments; geometry already added for earlier
                // segments stays in the nodes.
                Logging.Log(this, "CursorMulti3D.DrawPrimitivesIntoLine3WithTag()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// 2D outline version of the beam drawing. Instead of faces, every contour of every unit
        /// box face is transformed and handed to Lines3DAddPoly, so each beam appears as the
        /// outlines of its faces.
        /// </summary>
        private void DrawPrimitivesIntoLine3(ToolMulti3D multi3DTool, Line3List l3List)
        {
            Solid tempBox = unitSolidBox.Clone() as Solid; ;
            double length = 0.0;
            double width = multi3DTool.CrossSectionWidth;
            double height = multi3DTool.CrossSectionHeight;

            // This early return tests only the tool's own cross-section. A segment Tag carrying a
            // larger size cannot bring beams back when the tool's width or height is below 1e-4.
            if (width < 1e-4 || height < 1e-4)
            {
                return;
            }

            double dDelta = 0.005;
            double arrowLen = 0.2;

            Poly3ExList polyList = tempBox.FacesPolys();

            foreach (Line3 segment in l3List)
            {
                length = segment.Length;
                width = multi3DTool.CrossSectionWidth;
                height = multi3DTool.CrossSectionHeight;

                if (Util.Abs(length) < 1e-3)
                    continue;

                Matrix34 beamVec = multi3DTool.GetBeamMatrix(segment);

                // Same Tag override as in DrawPrimitivesIntoLine3WithTag: y is the width and z the
                // height.
                Vector3 coordinateV3 = segment.p1.Tag as Vector3;
                if (coordinateV3 != (Vector3)null)
                {
                    width = coordinateV3.y;
                    height = coordinateV3.z;
                }

                #region beam
                Matrix34 matrix =
                    Matrix34.Scaling(length, width, height)
                    * Matrix34.Translation(0, -0.5 * width, -1 * height)
                    * beamVec;

                foreach (Poly3Ex poly in polyList)
                {
                    foreach (Poly3 tP in poly.Contours)
                    {
                        // Each contour is copied point by point through the matrix into a new
                        // Poly3, and that Poly3 is what Lines3DAddPoly receives.
                        Poly3 trian = new Poly3();
                        foreach (Vector3 vP in tP.Points)
                        {
                            int qwe = trian.Points.Add(matrix.MultPoint(vP));
                        }
                        Lines3DAddPoly(trian);
                    }
                }

                #region arrow
                if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamArrowOnEnd))
                {
                    // As in the 3D path, arrowLen is reset for each segment.
                    arrowLen = 0.2;
                    // As in the 3D path, the arrow is shortened only for segments below 0.1:
                    // length 0.05 gives 0.015, while length 1 keeps 0.2.
                    if (arrowLen > length + 0.1)
                        arrowLen = 0.3 * length;

                    matrix = Matrix34.Scaling(arrowLen, width + dDelta, height + dDelta)
                        * Matrix34.Translation(0, -0.5 * width, -1 * height)
                        * Matrix34.Translation(length - arrowLen, -0.5 * dDelta, -0.5 * dDelta)
                        * beamVec;

                    foreach (Poly3Ex poly in polyList)
                    {
                        foreach (Poly3 tP in poly.Contours)
                        {
                            Poly3 trian = new Poly3();
                            foreach (Vector3 vP in tP.Points)
                            {
                                int qwe = trian.Points.Add(matrix.MultPoint(vP));
                            }
                            Lines3DAddPoly(trian);
                        }
                    }
                }
                #endregion
            #endregion
            }
        }

        /// <summary>
        /// 3D counterpart of DrawRubberband. It draws the beams into the scene nodes and adds the
        /// P1-to-TargetPoint band as a ColoredLine3 after them.
        /// </summary>
        private void DrawRubberband3D(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.Count > 0 || multi3DTool.AxisList.Count > 0) {
                ColoredLine3 rubberBand = null;
                if (!cursorFlags.AnyFlagsSet(CursorMulti3DFlags.noRubberBand)) {
                    rubberBand = new ColoredLine3();
                    rubberBand.Line.p1.CopyValuesFrom(multi3DTool.P1);
                    rubberBand.Line.p2.CopyValuesFrom(multi3DTool.TargetPoint);
                    rubberBand.Endless = false;
                    rubberBand.ParentNode = visuObject;
                }

                if (multi3DTool.AxisList.Count < 1) {
                    Line3List axisList = new Line3List();
                    // P1 and TargetPoint are cloned, so the temporary segment does not hold the
                    // tool's own vector objects.
                    int id = axisList.Add(new Line3(multi3DTool.P1.Clone() as Vector3, multi3DTool.TargetPoint.Clone() as Vector3));
                    DrawPrimitivesIntoLine3WithTag(multi3DTool, axisList);
                }
                else{
                    DrawPrimitivesIntoLine3WithTag(multi3DTool, multi3DTool.AxisList);                   
                }

                // The band is added after all beam geometry. It stays null when noRubberBand is
                // set.
                if (rubberBand != null)
                {
                    int gold = visuObject.Lines3D.Add(rubberBand);
                }
            }
        }

        /// <summary>
        /// Returns half the length of the cross product of two edge vectors. Example: (0,0,0),
        /// (1,0,0), (0,1,0) give the cross product (0,0,1) of length 1, so the area is 0.5.
        /// </summary>
        private static double TriangleArea(Triangle3 t)
        {
            Vector3 pq3, pr3;

            pq3 = t.p2 - t.p1;
            pr3 = t.p3 - t.p1;
            Vector3 cp = Vector3.CrossProduct(pq3, pr3);
            return Util.Abs(0.5 * cp.Length);
        }
        
        /// <summary>
        /// Fills visuObjHitPoint with the triangles SurfaceUnderCursor finds under the cursor. A
        /// null result draws nothing.
        /// </summary>
        private void DrawSurfaceUnderCursor3D(ToolMulti3D multi3DTool, Vector3 point)
        {
            try
            {
                Triangle3List t = SurfaceUnderCursor(multi3DTool, point);
                if (t == null)
                {
                    return;
                }

                foreach (Triangle3 tri in t)
                {
                    visuObjHitPoint.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
                    visuObjHitPoint.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
                    visuObjHitPoint.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
                    visuObjHitPoint.AddFace();
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawSurfaceUnderCursor()",
                    e, LoggingType.ExceptionCaught);
                // Clearing on failure discards every triangle in visuObjHitPoint, so a half-built
                // highlight is not shown.
                visuObjHitPoint.ClearGeometry();
            }
        }

        /// <summary>
        /// Fills all surfaces of the roof shape that owns the current surface into visuObjHitPoint,
        /// the 3D counterpart of DrawRoofUnderCursor.
        /// </summary>
        private void DrawRoofUnderCursor3D(ToolMulti3D multi3DTool, Vector3 point)
        {
            try
            {
                if (multi3DTool.CurrRoofSurface != null)
                {

                    BaseRoofSurface baseRoofSurface = multi3DTool.CurrRoofSurface.Tag as BaseRoofSurface;
                    if (baseRoofSurface != null) {
                        BaseRoofShape baseRoofShape =
                            baseRoofSurface.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                        if (baseRoofShape != null) {
                            foreach (BaseRoofSurface element in
                                baseRoofShape.FindChildren(typeof(BaseRoofSurface), true)){
                                if (element.RoofSurface != null)
                                {
                                    // Surfaces with two points or fewer enclose no area to
                                    // tessellate and are skipped.
                                    if(element.RoofSurface.PointCount > 2){
                                        Triangle3List t = Tesselator.Tesselate(element.RoofSurface);
                                        // A tessellation that returns null skips only that
                                        // surface; the others are still drawn.
                                        if (t == null)
                                        {
                                            continue;
                                        }

                                        foreach (Triangle3 tri in t)
                                        {
                                            visuObjHitPoint.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
                                            visuObjHitPoint.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
                                            visuObjHitPoint.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
                                            visuObjHitPoint.AddFace();
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Without a roof-shape parent, the snapped face highlight from
                            // DrawSurfaceUnderCursor3D is drawn instead. A Tag that is not a
                            // BaseRoofSurface gets no fallback.
                            DrawSurfaceUnderCursor3D(multi3DTool, point);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawEdgeAndPlumbEdge()",
                    e, LoggingType.ExceptionCaught);
            }
        }
        /// <summary>
        /// SurfaceUnderCursor with the correct normal
        /// </summary>
        public static Triangle3List SurfaceUnderCursor(Tool theTool, Vector3 point)
        {
            try
            {
                // Only the first snap entry is used. With no snap info or an empty list, the
                // result is null.
                SnapInfo snapInfo = theTool.SnapInfo;

                if (snapInfo != null)
                {
                    if (snapInfo.Count > 0)
                    {
                        SnapData snapData = snapInfo[0];

                        // The entry must carry a snapped 3D object and a triangle index of 0 or
                        // more; otherwise the result is null.
                        if (snapData.SnapObject3D == null || snapData.SnapObject3DTriangleID < 0)
                        {
                            return null;
                        }

                        Vector3 faceNormal = new Vector3();
                        Vector3 objPosVec = new Vector3();

                        IDisplayList RNDispList = snapData.SnapObject3D.DisplayList;

                        int a = 0;
                        int b = 0; 
                        int c = 0;

                        Vector3 a3 = new Vector3();
                        Vector3 b3 = new Vector3();
                        Vector3 c3 = new Vector3();
                        Triangle3List triList = new Triangle3List();

                        // get the triangle
                        RNDispList.GetFace(snapData.SnapObject3DTriangleID, ref a, ref b, ref c);
                        // Vertices are read in the object's own coordinates. The world transform
                        // is applied only to triangles that go into the result.
                        RNDispList.GetVertex(a, a3);
                        RNDispList.GetVertex(b, b3);
                        RNDispList.GetVertex(c, c3);

                        Triangle3 tri = new Triangle3(a3, b3, c3);
                        // A snapped triangle with an area below 1e-8 is degenerate and gives no
                        // usable normal, so null is returned.
                        if (TriangleArea(tri) < 1e-8) return null;

                        faceNormal = tri.Normal.Clone() as Vector3;

                        // Above 10000 faces, only the snapped triangle is returned, in world
                        // coordinates, and the full face scan is skipped. At 10000 faces or fewer,
                        // every face is tested.
                        if (RNDispList.FaceCount > 10000)
                        {
                            tri.Transform(snapData.SnapObject3D.WorldTransform.Matrix);
                            int qwe = triList.Add(tri);
                        }
                        else
                        {                            
                            for (int i = 0; i < RNDispList.FaceCount; i++)
                            {
                                // A face joins when its stored normal points the same way as the
                                // snapped one and its plane offset D matches within 1e-8. For unit
                                // normals, the dot product is within 1e-8 of 1 only for
                                // same-facing normals; opposite faces give −1. The result is the
                                // flat face of the hit object, split into triangles.
                                if (Util.Abs(
                                    Vector3.DotProduct(faceNormal, RNDispList.FaceNormals[i]) - 1) < 1e-8)
                                {
                                    RNDispList.GetFace(i, ref a, ref b, ref c);
                                    RNDispList.GetVertex(a, a3);
                                    RNDispList.GetVertex(b, b3);
                                    RNDispList.GetVertex(c, c3);
                                    Plane tp1 = new Plane(RNDispList.FaceNormals[i], a3);
                                    Plane tp2 = new Plane(faceNormal, tri.p1);
                                    if (Util.Abs(tp1.D - tp2.D) < 1e-8)
                                    {
                                        Triangle3 triTemp = new Triangle3(a3, b3, c3);
                                        // Degenerate triangles lying in the matching plane are
                                        // left out.
                                        if (TriangleArea(triTemp) > 1e-8)
                                        {
                                            triTemp.Transform(snapData.SnapObject3D.WorldTransform.Matrix);
                                            triList.Add(triTemp);
                                        }
                                    }
                                }
                            }
                        }

                        return triList;
                    }
                }

                return null;
            }
            catch (Exception e)
            {
                // The method is static, so it logs without an owner object. It returns null on any
                // failure, which the callers treat as nothing to draw.
                Logging.Log(null, "CursorMulti3D.SurfaceUnderCursor()",
                    e, LoggingType.ExceptionCaught);
                return null;
            }
        }

        /// <summary>
        /// Shows the edge the tool reports under the cursor. With a reference plane, the edge is
        /// projected onto the plane, and the original edge is shown as well when it lies off the
        /// plane.
        /// </summary>
        private void DrawEdgeUnderCursor(ToolMulti3D multi3DTool, Vector3 point)
        {
            try
            {
                Line3 edgeUnderCursor = multi3DTool.GetSnapEdge();
                if (edgeUnderCursor != null)
                {
                    ColoredLine3 coloredLine;

                    double dist1 = 0.0;
                    double dist2 = 0.0;
                    // Working copies of the endpoints. Without a reference plane, they are drawn
                    // unchanged.
                    Vector3 p1 = edgeUnderCursor.p1.Clone() as Vector3;
                    Vector3 p2 = edgeUnderCursor.p2.Clone() as Vector3;

                    if (multi3DTool.Referenceplane != null)
                    {
                        dist1 = multi3DTool.Referenceplane.DistanceToPoint(edgeUnderCursor.p1);
                        dist2 = multi3DTool.Referenceplane.DistanceToPoint(edgeUnderCursor.p2);

                        // The projection subtracts normal × distance from each endpoint and lifts
                        // it by 2e-3 along the normal. Example: plane z = 0 with normal (0,0,1)
                        // and edge (0,0,1)-(2,0,1) give distances of 1 and the red line
                        // (0,0,0.002)-(2,0,0.002).
                        Vector3 offset = multi3DTool.Referenceplane.Normal * 2e-3;

                        p1 = p1 - (multi3DTool.Referenceplane.Normal * dist1) + offset;
                        p2 = p2 - (multi3DTool.Referenceplane.Normal * dist2) + offset;
                    }

                    Line3 hfProjection = new Line3(p1, p2);
                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(hfProjection.p1);
                    coloredLine.Line.p2.CopyValuesFrom(hfProjection.p2);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int proj = visuObject.Lines3D.Add(coloredLine);

                    // The blue original edge is added only when an endpoint lies more than 1e-4
                    // from the plane. Without a reference plane, both distances stay 0, so only
                    // the red edge appears.
                    if (Util.Abs(dist1) > 1e-4 || Util.Abs(dist2) > 1e-4)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 0, 1);
                        coloredLine.Line.p1.CopyValuesFrom(edgeUnderCursor.p1);
                        coloredLine.Line.p2.CopyValuesFrom(edgeUnderCursor.p2);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawEdgeAndPlumbEdge()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Draws a parallel to the reference edge through the target, all projected onto the
        /// reference plane, plus the original edge and a connector when they differ. Without a
        /// reference plane, nothing is drawn.
        /// </summary>
        private void DrawEdgeAndParaEdge(ToolMulti3D multi3DTool)
        {
            try
            {
                if (multi3DTool.Referenceplane != null)
                {
                    ColoredLine3 coloredLine;
                    
                    double dist1 = multi3DTool.Referenceplane.DistanceToPoint(multi3DTool.RefEdge.p1);
                    double dist2 = multi3DTool.Referenceplane.DistanceToPoint(multi3DTool.RefEdge.p2);

                    Vector3 offset = multi3DTool.Referenceplane.Normal * 1e-3;

                    // The RefEdge endpoints and TargetPoint are projected onto the reference plane
                    // before any construction, so every line lies in the plane plus the offset.
                    Vector3 p1 = multi3DTool.RefEdge.p1 - (multi3DTool.Referenceplane.Normal * dist1);
                    Vector3 p2 = multi3DTool.RefEdge.p2 - (multi3DTool.Referenceplane.Normal * dist2);
                    Line3 hfProjection = new Line3(p1, p2);

                    double dist3 = multi3DTool.Referenceplane.DistanceToPoint(multi3DTool.TargetPoint);
                    Vector3 p3 = multi3DTool.TargetPoint - (multi3DTool.Referenceplane.Normal * dist3);

                    // lambda scales the unit edge direction, so it is a distance from p1 along the
                    // edge, and alpha is a point on the projected edge line.
                    double lambda = Vector3.GetLambdaPlumb(p1, p2, p3);
                    Vector3 alpha = p1 + Vector3.Normalize(p2 - p1) * lambda;


                    // Shifting both endpoints by transVector gives the parallel through the
                    // projected target. Example: projected edge (0,0,0)-(4,0,0), target (1,3,0)
                    // and lambda 1 give alpha (1,0,0) and transVector (0,3,0). The red parallel is
                    // then (0,3,0)-(4,3,0).
                    Vector3 transVector = p3 - alpha;
                    Vector3 movedLine1 = p1 + transVector;
                    Vector3 movedLine2 = p2 + transVector;

                    // The 1e-3 offset is added only after transVector is computed, so it does not
                    // affect the construction.
                    p1 = p1 + offset;
                    p2 = p2 + offset;
                    movedLine1 = movedLine1 + offset;
                    movedLine2 = movedLine2 + offset;

                    // The parallel is always drawn. When the target lies on the edge, it coincides
                    // with the edge itself.
                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(movedLine1);
                    coloredLine.Line.p2.CopyValuesFrom(movedLine2);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    visuObject.Lines3D.Add(coloredLine);    

                    // draw if not aligned already
                    if (transVector.Length > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(p1);
                        coloredLine.Line.p2.CopyValuesFrom(p2);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        visuObject.Lines3D.Add(coloredLine);

                        // The green connector runs from the foot point alpha to the projected
                        // target, spanning the distance between the edge and its parallel.
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(alpha + offset);
                        coloredLine.Line.p2.CopyValuesFrom(p3 + offset);

                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int aligner = visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawEdgeAndParaEdge()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// 3D overload of the edge-and-plumb construction, with the same points and thresholds as
        /// the two-argument overload. It adds ColoredLine3 objects to visuObject.Lines3D, so each
        /// line keeps its own red or green colour.
        /// </summary>
        private void DrawEdgeAndPlumbEdge(ToolMulti3D multi3DTool)
        {
           
            try
            {
                if (multi3DTool.Referenceplane != null)
                {
                    ColoredLine3 coloredLine = new ColoredLine3();

                    // plane
                    Vector3 offset = multi3DTool.Referenceplane.Normal * 1e-3;

                    // edge
                    if (multi3DTool.RefEdge.Length > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(multi3DTool.RefEdge.p1 + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.RefEdge.p2 + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int rEdge = visuObject.Lines3D.Add(coloredLine);
                    }

                    // plumb to P3
                    Vector3 alpha1 = ToolMulti3D.PerpendicularPoint(multi3DTool.RefEdge.p1, multi3DTool.RefEdge.p2, multi3DTool.P3);
                    if (alpha1 == (Vector3)null)
                    {
                        return;
                    }

                    // If P3 lies on the edge line, within 1e-3, only the reference edge is drawn.
                    if (alpha1.GetDistanceTo(multi3DTool.P3) < 1e-3)
                        return;

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(alpha1 + offset);
                    coloredLine.Line.p2.CopyValuesFrom(multi3DTool.P3 + offset);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    visuObject.Lines3D.Add(coloredLine);

                    // plumb to target point
                    Vector3 alpha2 = ToolMulti3D.PerpendicularPoint(multi3DTool.RefEdge.p1, multi3DTool.RefEdge.p2, multi3DTool.TargetPoint);

                    if (alpha2 == (Vector3)null)
                    {
                        return;
                    }

                    // The P3 plumb vector is moved to start at the target's foot point alpha2, as
                    // in the other overload.
                    Vector3 targetPlumb = alpha2 + (multi3DTool.P3 - alpha1);

                    if (alpha2.GetDistanceTo(multi3DTool.TargetPoint) > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(alpha2 + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.TargetPoint + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        visuObject.Lines3D.Add(coloredLine);
                    }

                    if (targetPlumb.GetDistanceTo(multi3DTool.P3) > 1e-3)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(targetPlumb + offset);
                        coloredLine.Line.p2.CopyValuesFrom(multi3DTool.P3 + offset);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawEdgeAndPlumbEdge()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// 2D rubber polygon: the tool's points are joined in order, and the open ends are closed
        /// through TargetPoint. An empty point list draws nothing.
        /// </summary>
        private void DrawPolyline(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.Poly.Points.Count < 1)
            {
                return;
            }

            Poly2 poly = new Poly2(multi3DTool.Poly);

            // The tool's cursor colour and width are copied into lineColor and lineWidth before
            // any line is added here.
            lineColor = multi3DTool.CursorLineColor;
            lineWidth = multi3DTool.CursorLineWidth;

            for (int i = 0; i < multi3DTool.Poly.Points.Count - 1; i++)
            {
                Line2 myline = new Line2();
                myline.p1.CopyValuesFrom(poly.Points[i]);
                myline.p2.CopyValuesFrom(poly.Points[i + 1]);
                Lines3DAddLine(new Line3(myline));
            }

            // The rubber part closes through the cursor: start → TargetPoint always, and
            // TargetPoint → last point only with two or more points. Example: A, B, C give A-B and
            // B-C, then A-T and T-C. A single point A gives only A-T.
            Vector2 start = poly.Points[0];
            Vector2 current = new Vector2(multi3DTool.TargetPoint);
            Vector2 end = poly.Points[poly.PointCount - 1];

            if (multi3DTool.Poly.PointCount > 0) Lines3DAddLine(new Line3(new Line2(start, current)));
            if (multi3DTool.Poly.PointCount > 1) Lines3DAddLine(new Line3(new Line2(current, end)));
        }

        /// <summary>
        /// 3D rubber polygon: the tool's points plus the cursor point, outlined and filled. An
        /// empty point list draws nothing.
        /// </summary>
        private void DrawPolyline3D(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.Poly.Points.Count < 1)
            {
                return;
            }

            Poly3 poly = new Poly3();

            if (multi3DTool.Referenceplane != null)
            {
                Poly2 refPoly = new Poly2();
                foreach (Vector3 currVec in multi3DTool.Poly.Points)
                {
                    // With a reference plane, points go into plane coordinates through the inverse
                    // matrix, keeping only u and v. They come back through ReferenceplaneMatrix at
                    // depth 1e-3, which flattens the polygon onto the plane just off its surface.
                    refPoly.Points.Add(multi3DTool.ReferenceplaneMatrixInvers.MultPointUV(currVec));
                }
                int fhf = refPoly.Points.Add(multi3DTool.ReferenceplaneMatrixInvers.MultPointUV(point));
                double depth = 1e-3;
                refPoly.Winding = Util.WindingRule.WindingOdd;
                foreach (Vector2 v in refPoly.Points)
                {
                    int qwe = poly.Points.Add(multi3DTool.ReferenceplaneMatrix.MultPoint(v.x, v.y, depth));
                }
            }
            else
            {
                // Without a reference plane, the tool's points and the cursor point are used as
                // they are.
                foreach (Vector3 currVec in multi3DTool.Poly.Points)
                {
                    int vbn = poly.Points.Add(currVec);
                }
                int xcv = poly.Points.Add(point);
            }

            // Three or more points get the first point appended when the last point is not already
            // within 1e-8 of it. This closes the loop for both outline and fill. Two points stay a
            // single open segment with no fill.
            if (poly.Points.Count > 2)
            {
                if(poly.Points[0].GetDistanceTo(poly.Points[poly.Points.Count - 1]) >1e-8){
                    int jhgf = poly.Points.Add(poly.Points[0]);
                }
            }
            // A null colour leaves each ColoredLine3 with its default colour.
            DrawPrimitivesIntoPolyline(poly, null);
        }

        /// <summary>
        /// Adds each consecutive point pair as a line to the group node. With three or more points,
        /// it also fills the tessellated polygon into visuObjLine, so fills share the red
        /// half-transparent beam material.
        /// </summary>
        private void DrawPrimitivesIntoPolyline(Poly3 poly, Color4 poliColor)
        {
            try
            {
                for (int i = 0; i < poly.Points.Count - 1; i++)
                {
                    ColoredLine3 coloredLine = new ColoredLine3();
                    if(poliColor != null){
                        coloredLine.Color = poliColor;
                    }
                    coloredLine.Line.p1.CopyValuesFrom(poly.Points[i]);
                    coloredLine.Line.p2.CopyValuesFrom(poly.Points[i + 1]);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int pol = visuObject.Lines3D.Add(coloredLine);
                }
                if (poly.Points.Count > 2)
                {
                    // A null tessellation result leaves only the outline.
                    Triangle3List triangles = Tesselator.Tesselate(poly);
                    if (triangles != null)
                    {
                        foreach (Triangle3 t3 in triangles)
                        {
                            visuObjLine.AddVertex(t3.p1, new Vector2(t3.p1.x, t3.p1.y));
                            visuObjLine.AddVertex(t3.p2, new Vector2(t3.p2.x, t3.p2.y));
                            visuObjLine.AddVertex(t3.p3, new Vector2(t3.p3.x, t3.p3.y));
                            visuObjLine.AddFace();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "CursorMulti3D.DrawPrimitivesIntoPolyline()",
                    e, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// 2D rubber rectangle spanned by P1 and TargetPoint. It is drawn only once the tool holds
        /// at least one point.
        /// </summary>
        private void DrawRubberRect(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.Count < 1)
            {
                return;
            }

            // The bounding box orders the corners, so dragging in any direction gives the same
            // rectangle. Example: P1 (3,1) and target (0,2) give min (0,1) and max (3,2).
            BBox2 bBox = new BBox2(new Vector2(multi3DTool.P1), new Vector2(multi3DTool.TargetPoint));

            Poly2 rectPolyline = new Poly2();

            int a1 = rectPolyline.Points.Add(new Vector2(bBox.min.x, bBox.min.y));
            int a2 = rectPolyline.Points.Add(new Vector2(bBox.max.x, bBox.min.y));
            int a3 = rectPolyline.Points.Add(new Vector2(bBox.max.x, bBox.max.y));
            int a4 = rectPolyline.Points.Add(new Vector2(bBox.min.x, bBox.max.y));
            // The fifth point repeats the first, so the loop below draws four edges and closes the
            // rectangle.
            int a5 = rectPolyline.Points.Add(new Vector2(bBox.min.x, bBox.min.y));

            lineColor = multi3DTool.CursorLineColor;
            lineWidth = multi3DTool.CursorLineWidth;

            for (int i = 0; i < rectPolyline.Points.Count - 1; i++)
            {
                Line2 myline = new Line2();
                myline.p1.CopyValuesFrom(rectPolyline.Points[i]);
                myline.p2.CopyValuesFrom(rectPolyline.Points[i + 1]);
                Lines3DAddLine(new Line3(myline));
            }
        }

        /// <summary>
        /// 3D rubber rectangle spanned by P1 and TargetPoint, aligned with the reference plane when
        /// one exists, then outlined and filled.
        /// </summary>
        private void DrawRubberRect3D(ToolMulti3D multi3DTool, Vector3 point)
        {
            if (multi3DTool.Count < 1)
            {
                return;
            }

            Vector3 v1 = new Vector3(multi3DTool.P1);
            Vector3 v2 = new Vector3(multi3DTool.TargetPoint);
            if (multi3DTool.Referenceplane != null)
            {
                // With a reference plane, both corners are moved into plane-local coordinates, so
                // the box is aligned with the plane's axes.
                v1 = multi3DTool.ReferenceplaneMatrixInvers.MultPoint(v1);
                v2 = multi3DTool.ReferenceplaneMatrixInvers.MultPoint(v2);
            }
            BBox3 bBox = new BBox3(v1, v2);

            Poly3 rectPolyline = new Poly3();
            double depth = 1e-3;

            // The rectangle lies at the box's minimum z plus 1e-3; without a plane, that is world
            // z. Example: P1 (0,0,0) and target (2,1,5) give corners (0,0), (2,0), (2,1) and (0,1)
            // at z 0.001.
            rectPolyline.Points.Add(new Vector3(bBox.min.x, bBox.min.y, bBox.min.z + depth));
            int a1 = rectPolyline.Points.Add(new Vector3(bBox.max.x, bBox.min.y, bBox.min.z + depth));
            int a2 = rectPolyline.Points.Add(new Vector3(bBox.max.x, bBox.max.y, bBox.min.z + depth));
            int a3 = rectPolyline.Points.Add(new Vector3(bBox.min.x, bBox.max.y, bBox.min.z + depth));
            int a4 = rectPolyline.Points.Add(new Vector3(bBox.min.x, bBox.min.y, bBox.min.z + depth));

            if (multi3DTool.Referenceplane != null)
            {
                Poly3 refRPl = new Poly3();
                foreach (Vector3 currVec in rectPolyline.Points)
                {
                    // The plane-local corners are mapped back to world coordinates.
                    int qwe = refRPl.Points.Add(multi3DTool.ReferenceplaneMatrix.MultPoint(currVec));
                }
                rectPolyline = refRPl;
            }
            // The rectangle has five points, the last equal to the first.
            // DrawPrimitivesIntoPolyline therefore draws four edges and fills the rectangle.
            DrawPrimitivesIntoPolyline(rectPolyline, null);
        }
        #endregion



        /// <summary>
        /// Dispatches the 3D helpers by flag in a fixed order. All output lands in the three
        /// geometry nodes and the group node's line list, which Draw3D cleared.
        /// </summary>
        protected virtual void Draw3DPrimitives(Vector3 point)
        {
            ToolMulti3D multi3DTool = Tool as ToolMulti3D;
            if (multi3DTool == null)
            {
                return;
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.surfaceUnderCursor))
            {
                // With surfaceUnderCursor set and IsElementTypOK false, the method returns before
                // any helper runs, so nothing is drawn that frame, not even the cross wire.
                if (!multi3DTool.IsElementTypOK())
                {
                    return;
                }
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.crosswire))
            {
                DrawCrossWire(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beam)
                || cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamWireframe)) {
                // beam and beamWireframe both call DrawRubberband3D; the helpers inside choose
                // faces or wireframe by flag.
                DrawRubberband3D(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.beamTwoPoints)){
                // If beam or beamWireframe is also set, DrawRubberband3D runs twice in one frame.
                DrawRubberband3D(multi3DTool, multi3DTool.P2);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.surfaceUnderCursor)) {
                DrawSurfaceUnderCursor3D(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.roofUnderCursor))
            {
                // This return leaves the whole method, so the edge, polygon and rect output after
                // it is skipped too. Output already added for earlier flags stays.
                if (!multi3DTool.IsElementTypOK())
                {
                    return;
                }
                DrawRoofUnderCursor3D(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.edgeUnderCursor)){
                DrawEdgeUnderCursor(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.edgeAndParaEdge)){
                DrawEdgeAndParaEdge(multi3DTool);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.edgeAndPlumbEdge)){
                DrawEdgeAndPlumbEdge(multi3DTool);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.polygon))
            {
                DrawPolyline3D(multi3DTool, point);
            }

            if (cursorFlags.AnyFlagsSet(CursorMulti3DFlags.rect)){
                DrawRubberRect3D(multi3DTool, point);
            }
        }

        /// <summary>
        /// Only a ViewMap3D gets output. Other view maps return before the nodes are touched, so
        /// the previous frame's geometry stays in them.
        /// </summary>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {        
            ViewMap3D viewMap3D = viewMap as ViewMap3D;

            if (viewMap3D == null)
            {
                return;
            }

            if (visuObject == null)
                return;

            // Geometry and lines are cleared before drawing because the helpers only append;
            // without this, every frame's output would pile up.
            visuObjLine.ClearGeometry();
            visuObjFront.ClearGeometry();
            visuObjHitPoint.ClearGeometry();

            visuObject.Lines3D.Clear();

            Draw3DPrimitives(point);

            // The group node is handed to the view on every call, after it has been refilled.
            viewMap3D.AddVisuObject(visuObject);
        }

        #region Properties
        /// <summary>
        /// Bit set of CursorMulti3DFlags. Every test checks a single flag with AnyFlagsSet, so any
        /// combination is allowed and the helpers add up rather than exclude each other. The
        /// default is surfaceUnderCursor alone.
        /// </summary>
        public CursorMulti3DFlags cursorFlags
        {
            get { return cursorFlags_; }
            set { cursorFlags_ = value; }
        }

        /// <summary>
        /// Write-only replacement for the template box that every beam and arrow draw clones. The
        /// new solid is used from the next draw on.
        /// </summary>
        public Solid TheUnitBox
        {
            set{
                unitSolidBox = value;
            }
        }
        #endregion

        #region Fields
        /// <summary>
        /// Starts as an empty solid and becomes the 1×1×1 box in the constructor.
        /// </summary>
        private Solid unitSolidBox = new Solid();
        private CursorMulti3DFlags cursorFlags_ = CursorMulti3DFlags.surfaceUnderCursor;
        /// <summary>
        /// readonly because the nodes are created once in the constructor; only their geometry
        /// changes afterwards.
        /// </summary>
        private readonly IGeometryNode visuObjLine;
        private readonly IGeometryNode visuObjFront;
        private readonly IGeometryNode visuObjHitPoint;
        #endregion
    }
}
