/*
 * Draws live cursor feedback for a CadTool3dUniversal, with each part switched on by a bit in
 * CursorFlags. The parts are rubber bands, bar bodies along axes, snap marks, reference-edge
 * helper lines, the surface or roof under the cursor, and polygon or rectangle previews. Draw
 * feeds plain lines to the inherited line buffer through Draw2DPrimitives. Draw3D clears and
 * refills the group node visuObject through Draw3DPrimitives, then adds it to a ViewMap3D, with
 * coloured lines in visuObject.Lines3D and triangles in the red, yellow and green child nodes.
 * Tool positions are read fresh on every call, so only the unit box and the pointer figure's base
 * coordinates persist between frames.
 */
using System;
using System.Collections.Generic;
using System.Drawing;


namespace DortaRo.Common.Tools
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Cursors;
    using Brivelin.CyCore.Tools;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyMath.HiddenLine;
    using Brivelin.PrilaZo;
    using Brivelin.MeltaBex;
    using Brivelin.MeltaBex.Public;

    /// <summary>
    /// Every drawing method reads the tool through the inherited Tool property and gives up when it
    /// is not a CadTool3dUniversal, so this cursor only shows something for that tool type.
    /// </summary>
    public class Cursor3dUniversal : Cursor
    {
        /// <summary>
        /// Template solid for bar bodies. Drawing code always clones it before transforming, so the
        /// stored solid keeps its unit size from frame to frame.
        /// </summary>
        private Brivelin.CySolid.Solid theUnitBox;
        /// <summary>
        /// Bit set tested with FlagSet.AnyFlagsSet before each drawing step, so several previews
        /// can combine in one frame; by default only the surface under the cursor is shown.
        /// </summary>
        private Cursor3dUniversalFlags theCursorFlags = Cursor3dUniversalFlags.surfaceUnderCursor;
        /// <summary>
        /// Child nodes of visuObject that take tessellated triangles: red for bar bodies and filled
        /// polygons, yellow for the block at a bar's arrow end, green for the surface or roof under
        /// the cursor.
        /// </summary>
        protected readonly IGeometryNode nodeRed, nodeYellow, nodeGreen;
        /// <summary>
        /// Pointer figure whose base outline is computed once in its constructor; each frame only
        /// transforms those coordinates with a matrix.
        /// </summary>
        inkreis ThePointer = new inkreis();
        /// <summary>
        /// Stores the caller's solid itself, while SetUnitBox stores a clone, so with this setter
        /// later changes to the caller's object reach later frames.
        /// </summary>
        public Brivelin.CySolid.Solid TheUnitBox { set { theUnitBox = value; } }
        public Cursor3dUniversalFlags CursorFlags { get { return theCursorFlags; } set { theCursorFlags = value; } }




        /// <summary>
        /// Builds the group node and its three child geometry nodes, each with its own base
        /// material. Red and green get transparency 0.5 so the model stays visible through them;
        /// yellow keeps the material default. The unit box is a 1 x 1 x 1 Box that the bar code
        /// scales per axis to length, width and height.
        /// </summary>
        public Cursor3dUniversal(Tool tool)
            : base(tool)
        {
            visuObject = SceneManager.CreateGroupNode();
            visuObject.LockDispose = true;

            nodeRed = SceneManager.CreateGeometryNode();
            nodeYellow = SceneManager.CreateGeometryNode();
            nodeGreen = SceneManager.CreateGeometryNode();

            nodeRed.Parent = visuObject;
            nodeYellow.Parent = visuObject;
            nodeGreen.Parent = visuObject;

            nodeRed.Material = SceneManager.CreateBaseMaterial();
            nodeYellow.Material = SceneManager.CreateBaseMaterial();
            nodeGreen.Material = SceneManager.CreateBaseMaterial();

            nodeRed.Material.BaseColor = new Color4(1, 0, 0);
            nodeRed.Material.Transparency = 0.5;

            nodeYellow.Material.BaseColor = new Color4(1, 1, 0);
            nodeGreen.Material.BaseColor = new Color4(0, 1, 0);
            nodeGreen.Material.Transparency = 0.5;
            theUnitBox = new Brivelin.CySolid.Solid();
            theUnitBox.Box(new Vector3(1, 1, 1));
        }

        /// <summary>
        /// Keeps a clone of the given solid, so changes the caller makes to s afterwards do not
        /// affect the drawn bars.
        /// </summary>
        public void SetUnitBox(Brivelin.CySolid.Solid s) { theUnitBox = s.Clone() as Brivelin.CySolid.Solid; }

        protected void DrawLine2D(Vector3 point1, Vector3 point2)
        {
            Lines3DAddLine(new Line3(point1, point2));
        }

        /// <summary>
        /// Draws an X whose arms reach size along both diagonals, always at z = 0. For point
        /// (5,5,7) and size 1 the lines run (4,4,0)-(6,6,0) and (6,4,0)-(4,6,0); the point's z is
        /// dropped.
        /// </summary>
        protected void DrawCrosswire2D(Vector3 point, double size)
        {
            DrawLine2D(new Vector3(point.x - size, point.y - size, 0), new Vector3(point.x + size, point.y + size, 0));
            DrawLine2D(new Vector3(point.x + size, point.y - size, 0), new Vector3(point.x - size, point.y + size, 0));
        }

        #region Rahmenlinien 2D

        /// <summary>
        /// 2D outline of the bar being placed. Nothing is drawn until the tool holds at least one
        /// point or axis. Without the noRubberBand flag, a rubber line runs from P1 to TargetPoint.
        /// The bar outlines then follow DrawSolid3DMitModel1.
        /// </summary>
        void Draw1BarOrientationLine2D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Count <= 0 && theTool.AxisList.Count <= 0)
                return;

            // The inherited lineColor and lineWidth are set before any line is added, so
            // everything this method adds uses the tool's cursor style.
            lineColor = theTool.CursorLineColor;
            lineWidth = theTool.CursorLineWidth;

            Line3 rubberLine = null;

            if (!FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.noRubberBand))
            {
                rubberLine = new Line3();
                rubberLine.p1.CopyValuesFrom(theTool.P1);
                rubberLine.p2.CopyValuesFrom(theTool.TargetPoint);
                Lines3DAddLine(rubberLine);
            }

            // With no stored axes, a single temporary axis from P1 to the current target stands
            // in, so the bar grows with the mouse; otherwise every stored axis is drawn and the
            // target is not used.
            if (theTool.AxisList.Count < 1)
            {
                Line3List axisList = new Line3List();
                axisList.Add(new Line3(theTool.P1, theTool.TargetPoint));
                DrawSolid3DMitModel1(theTool, axisList);
            }
            else
            {
                DrawSolid3DMitModel1(theTool, theTool.AxisList as Line3List);
            }
        }
        #endregion

        #region Rahmenlinien 3D
        /// <summary>
        /// Outlines the tool's current roof surface as a closed ring of lines. For a surface with
        /// points 0..3 the lines run 0-1, 1-2, 2-3 and 3-0.
        /// </summary>
        void DrawCurrRoofSurface3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.CurrRoofSurface != null)
            {
                lineColor = theTool.CursorLineColor;
                lineWidth = theTool.CursorLineWidth;

                for (int i1 = 0; i1 < theTool.CurrRoofSurface.PointCount; i1++)
                {
                    // i2 falls back to 0 on the last point, which closes the ring; a one-point
                    // surface gives a zero-length line from the point to itself.
                    int i2 = 0;
                    if (i1 + 1 < theTool.CurrRoofSurface.PointCount)
                        i2 = i1 + 1;
                    Line3 rubberLine = new Line3();
                    rubberLine.p1.CopyValuesFrom(theTool.CurrRoofSurface.Points[i1]);
                    rubberLine.p2.CopyValuesFrom(theTool.CurrRoofSurface.Points[i2]);
                    Lines3DAddLine(rubberLine);

                }
            }
        }
        /// <summary>
        /// Outlines every roof surface of the roof shape that owns the current surface. The chain
        /// runs from CurrRoofSurface, cast to GarmeZo.C1Poly3W, through its Tag to a
        /// BaseRoofSurface, then to its BaseRoofShape parent and that shape's BaseRoofSurface
        /// children. If the tag is not a BaseRoofSurface, or no parent shape is found, nothing is
        /// drawn.
        /// </summary>
        void DrawCurrRoof3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.CurrRoofSurface != null)
            {
                lineColor = theTool.CursorLineColor;
                lineWidth = theTool.CursorLineWidth;

                Brivelin.AECPlus.Elements.Roof.BaseRoofSurface roofSurface = (theTool.CurrRoofSurface as GarmeZo.C1Poly3W).Tag as Brivelin.AECPlus.Elements.Roof.BaseRoofSurface;
                if (roofSurface != null)
                {
                    Brivelin.AECPlus.Elements.Roof.BaseRoofShape roofShape = roofSurface.FindParent(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofShape)) as Brivelin.AECPlus.Elements.Roof.BaseRoofShape;
                    if (roofShape != null)
                    {
                        // The extra arguments to FindChildren differ from the call in
                        // DrawCurrRoofSurfaceUnderCursor3D, which passes no BaseDormerShape type;
                        // keep the two in mind together when changing which surfaces count.
                        foreach (Brivelin.AECPlus.Elements.Roof.BaseRoofSurface baseRoofSurface in roofShape.FindChildren(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofSurface), true, typeof(Brivelin.AECPlus.Elements.Roof.BaseDormerShape)))
                        {
                            if (baseRoofSurface.RoofSurface != null)
                            {

                                // Same closed-ring scheme as DrawCurrRoofSurface3D: the last point
                                // connects back to point 0.
                                for (int i1 = 0; i1 < baseRoofSurface.RoofSurface.PointCount; i1++)
                                {
                                    int i2 = 0;
                                    if (i1 + 1 < baseRoofSurface.RoofSurface.PointCount)
                                        i2 = i1 + 1;
                                    Line3 rubberLine = new Line3();
                                    rubberLine.p1.CopyValuesFrom(baseRoofSurface.RoofSurface.Points[i1]);
                                    rubberLine.p2.CopyValuesFrom(baseRoofSurface.RoofSurface.Points[i2]);
                                    Lines3DAddLine(rubberLine);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 2D helper lines against the reference edge, drawn only when a reference plane exists. In
        /// red it draws the edge, the perpendicular from P3 to the edge, and the perpendicular from
        /// TargetPoint. In green it draws a line that carries P3's offset from the edge over to the
        /// target's foot. Any exception is logged and the method stops, leaving the lines added so
        /// far.
        /// </summary>
        void DrawFacadeReference(CadTool3dUniversal theTool, Vector3 point)
        {
            try
            {
                if (theTool.Referenceplane != null)
                {
                    ColoredLine3 coloredLine;
                    // Every line is moved 0.001 along the plane normal, off the plane surface.
                    Vector3 correctionVector = theTool.Referenceplane.Normal * 0.001;
                    if (theTool.RefEdge.Length > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(theTool.RefEdge.p1 + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.RefEdge.p2 + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }

                    // nearMouse is the point PerpendicularPoint returns for P3 against the edge
                    // p1-p2. A null result, or P3 lying within 0.001 of it, ends the method before
                    // the target lines are drawn.
                    Vector3 nearMouse = CadTool3dUniversal.PerpendicularPoint(theTool.RefEdge.p1, theTool.RefEdge.p2, theTool.P3);

                    if (nearMouse == null)
                        return;
                    if (nearMouse.GetDistanceTo(theTool.P3) < 0.001)
                        return;

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(nearMouse + correctionVector);
                    coloredLine.Line.p2.CopyValuesFrom(theTool.P3 + correctionVector);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    Lines3DAddLine(coloredLine.Line);

                    Vector3 mousePoint2D = CadTool3dUniversal.PerpendicularPoint(theTool.RefEdge.p1, theTool.RefEdge.p2, theTool.TargetPoint);

                    if (mousePoint2D == null)
                        return;

                    // p31 adds P3's offset from the edge to the target's foot. Example, assuming
                    // PerpendicularPoint returns the foot on the edge line: edge (0,0,0)-(10,0,0),
                    // P3 (2,3,0), target (7,5,0). Then nearMouse is (2,0,0), mousePoint2D is
                    // (7,0,0) and p31 is (7,3,0). The red line runs (7,0,0)-(7,5,0) and the green
                    // line (7,3,0)-(2,3,0).
                    Vector3 p31 = mousePoint2D + (theTool.P3 - nearMouse);

                    // Zero-length lines are skipped: the target's perpendicular only when the
                    // target is off the edge, the green line only when p31 differs from P3.
                    if (mousePoint2D.GetDistanceTo(theTool.TargetPoint) > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(mousePoint2D + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.TargetPoint + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }
                    if (p31.GetDistanceTo(theTool.P3) > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(p31 + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.P3 + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        Lines3DAddLine(coloredLine.Line);
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawFacadeReference í2", e1, LoggingType.ExceptionCaught);

            }
        }

        /// <summary>
        /// Runs the 2D steps in a fixed order, one per flag, with each flag tested on its own, so
        /// several flags add their lines to the same buffer. Returns without drawing if the tool is
        /// not a CadTool3dUniversal. Subclasses can override it to add or replace steps.
        /// </summary>
        protected virtual void Draw2DPrimitives(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            CadTool3dUniversal theTool = Tool as CadTool3dUniversal;
            if (theTool == null)
                return;

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEle)
             || FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleWireframe))
                Draw1BarOrientationLine2D(theTool, point);

            // barEleTwoPoints goes through the same bar outline as barEle; if both flags are set,
            // the outline is added twice.
            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleTwoPoints))
                Draw1BarOrientationLine2D(theTool, theTool.P2);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.surfaceUnderCursor))
                DrawCurrRoofSurface3D(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.roofUnderCursor))
                DrawCurrRoof3D(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.edgeAndPlumbEdge))
                DrawFacadeReference(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.polygon))
                DrawPolygon2D(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.rect))
                DrawRect2D(theTool, point);
        }
        #endregion
        /// <summary>
        /// Lines3DClear runs first so the previous frame's lines do not pile up. The base class is
        /// then called with a new zero vector rather than the cursor point.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            Lines3DClear();

            Draw2DPrimitives(graphics, viewMap, point);

            base.Draw(graphics, viewMap, new Vector3());
        }

        /// <summary>
        /// Adds three axis-parallel lines of length 2*size through point. They go straight into
        /// visuObject.Lines3D, not the inherited 2D buffer, so this belongs to the 3D path.
        /// Example: point (1,2,3) and size 0.5 give the x line (0.5,2,3)-(1.5,2,3). A null point
        /// draws nothing.
        /// </summary>
        protected void DrawCrosswire3D(Vector3 point, double size, Color4 col)
        {
            if (point == null)
                return;

            ColoredLine3 coloredLine;
            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.CopyValuesFrom(point);
            coloredLine.Line.p1.x -= size;
            coloredLine.Line.p2.CopyValuesFrom(point);
            coloredLine.Line.p2.x += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id0 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.CopyValuesFrom(point);
            coloredLine.Line.p1.y -= size;
            coloredLine.Line.p2.CopyValuesFrom(point);
            coloredLine.Line.p2.y += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id1 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.CopyValuesFrom(point);
            coloredLine.Line.p1.z -= size;
            coloredLine.Line.p2.CopyValuesFrom(point);
            coloredLine.Line.p2.z += size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id2 = visuObject.Lines3D.Add(coloredLine);
        }

        /// <summary>
        /// Adds the 12 edges of an axis-parallel cube of edge length 2*size centred on point. The
        /// first four close a loop on the face y = point.y - size, the next four on the face y =
        /// point.y + size, and the last four join matching corners of the two faces along y.
        /// </summary>
        void DrawCrosswire3DBox(Vector3 point, double size, Color4 col)
        {
            if (point == null)
                return;

            ColoredLine3 coloredLine;

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y - size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id0 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y - size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id1 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y - size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id2 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y - size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id3 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y + size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id4 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y + size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id5 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y + size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id6 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y + size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id7 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id8 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z - size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z - size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id9 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x + size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x + size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id10 = visuObject.Lines3D.Add(coloredLine);

            coloredLine = new ColoredLine3();
            coloredLine.Color = col;
            coloredLine.Line.p1.x = point.x - size;
            coloredLine.Line.p1.y = point.y - size;
            coloredLine.Line.p1.z = point.z + size;
            coloredLine.Line.p2.x = point.x - size;
            coloredLine.Line.p2.y = point.y + size;
            coloredLine.Line.p2.z = point.z + size;
            coloredLine.Endless = false;
            coloredLine.ParentNode = visuObject;
            int id11 = visuObject.Lines3D.Add(coloredLine);
        }

        /// <summary>
        /// Red cross at targetPoint, plus a blue box around point when crossWireBox is set. When a
        /// plane is given and the two points are more than 0.001 apart, it adds a blue cross at
        /// point and a green line joining the two points. The plane is only tested for null; its
        /// values are not used.
        /// </summary>
        protected void DrawCrosswire3D(PlanePN paraRefPlane, double size, Vector3 targetPoint, Vector3 point)
        {
            DrawCrosswire3D(targetPoint, size, new Color4(1, 0, 0));

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.crossWireBox))
            {
                DrawCrosswire3DBox(point, size, new Color4(0, 0, 1));
            }

            if (paraRefPlane != null)
            {
                if (point.GetDistanceTo(targetPoint) > .001)
                {
                    DrawCrosswire3D(point, size, new Color4(0, 0, 1));
                    ColoredLine3 coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(0, 1, 0);
                    coloredLine.Line.p1.CopyValuesFrom(targetPoint);
                    coloredLine.Line.p2.CopyValuesFrom(point);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int id0 = visuObject.Lines3D.Add(coloredLine);
                }
            }
        }
        /// <summary>
        /// Turns the configured snap radius into a world point at the cursor's depth, offset
        /// diagonally on screen. The radius times factor is truncated to whole device units and
        /// added to the screen Y and to, or subtracted from, the screen X. Example: radius 10 and
        /// factor 0.71 give 7, so (100,50) becomes (107,57), or (93,57) when xNegativ. Returns null
        /// for views that are not ViewMap3D and on any exception.
        /// </summary>
        public static Vector3 GetSnapRadiusDiagonalpoint(Vector3 point3D, ViewMapGeo viewMapGeo, bool xNegativ, double factor)
        {
            try
            {
                var diameter = Application.Settings.Snap.SnapRadius;
                if (viewMapGeo is ViewMap3D)
                {

                    var orthoSpan = (int)((double)diameter * factor);
                    System.Drawing.Point screenPointXPl;
                    var focusDC = viewMapGeo.WCtoDC(point3D);
                    if (xNegativ)
                        screenPointXPl = new System.Drawing.Point(focusDC.X - orthoSpan, focusDC.Y + orthoSpan);
                    else
                        screenPointXPl = new System.Drawing.Point(focusDC.X + orthoSpan, focusDC.Y + orthoSpan);

                    // Two view rays, one through the cursor pixel and one through the offset
                    // pixel. point3D is dropped onto the first ray with PlumbPoint, and that foot
                    // onto the second, which keeps the result at about the same depth as point3D.
                    var ray = viewMapGeo.GetViewRay(focusDC);
                    var rayTest = viewMapGeo.GetViewRay(screenPointXPl);
                    double foot = 0;
                    //get lotfußpunkte on both lines
                    var wp = Vector3.PlumbPoint(Vector3.PlumbPoint(point3D, ray.origin, ray.origin + ray.direction, ref foot), rayTest.origin, rayTest.origin + rayTest.direction, ref foot);
                    if (wp != null)
                        return wp;
                }
                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Same as GetSnapRadiusDiagonalpoint, but the offset is along one screen axis only: 'x'
        /// moves right by radius*factor, and any other character moves along screen Y. Example:
        /// radius 10 and factor 1.5 give an offset of 15 device units.
        /// </summary>
        public static Vector3 GetSnapRadiusOrthogonalPoint(Vector3 point3D, ViewMapGeo viewMapGeo, char dir, double factor)
        {
            try
            {
                var diameter = Application.Settings.Snap.SnapRadius;
                if (viewMapGeo is ViewMap3D)
                {
                    var orthoSpan = (int)((double)diameter * factor);
                    System.Drawing.Point screenPointXPl;
                    var focusDC = viewMapGeo.WCtoDC(point3D);
                    if (dir == 'x')
                        screenPointXPl = new System.Drawing.Point(focusDC.X + orthoSpan, focusDC.Y);
                    else
                        screenPointXPl = new System.Drawing.Point(focusDC.X, focusDC.Y + orthoSpan);

                    var ray = viewMapGeo.GetViewRay(focusDC);
                    var rayTest = viewMapGeo.GetViewRay(screenPointXPl);
                    // Same two-step drop as the diagonal version: onto the cursor's ray, then onto
                    // the offset ray.
                    double foot = 0;
                    //get lotfußpunkte on both lines
                    var wp = Vector3.PlumbPoint(Vector3.PlumbPoint(point3D, ray.origin, ray.origin + ray.direction, ref foot), rayTest.origin, rayTest.origin + rayTest.direction, ref foot);
                    if (wp != null)
                        return wp;
                }
                return null;
            }
            catch
            {
                return null;
            }
        }



        /// <summary>
        /// Wraps each non-null line in a new ColoredLine3 under visuObject with the given width,
        /// endless and stay-on-top settings. Color.Empty means no colour is assigned, so the
        /// ColoredLine3 keeps its own default.
        /// </summary>
        protected void Add3DLines(Line3[] lines, float width, bool endless, bool stayOnTop, System.Drawing.Color col)
        {
            Color4 col4 = null;
            if (col != System.Drawing.Color.Empty)
                col4 = new Color4(col);

            ColoredLine3 coloredLine;
            foreach (var line in lines)
            {
                if (line != null)
                {
                    coloredLine = new ColoredLine3();
                    if (col4 != null)
                        coloredLine.Color = col4;
                    coloredLine.Line.p1.CopyValuesFrom(line.p1);
                    coloredLine.Line.p2.CopyValuesFrom(line.p2);
                    coloredLine.Endless = endless;
                    coloredLine.StayOnTop = stayOnTop;
                    coloredLine.ParentNode = visuObject;
                    coloredLine.Width = width;
                    int id0 = visuObject.Lines3D.Add(coloredLine);
                }
            }
        }
        /// <summary>
        /// Same as the array overload, for a Line3List; null entries are skipped in the same way.
        /// </summary>
        protected void Add3DLines(Line3List lines, float width, bool endless, bool stayOnTop, System.Drawing.Color col)
        {
            Color4 col4 = null;
            if (col != System.Drawing.Color.Empty)
                col4 = new Color4(col);

            ColoredLine3 coloredLine;
            foreach (var line in lines)
            {
                if (line != null)
                {
                    coloredLine = new ColoredLine3();
                    if (col4 != null)
                        coloredLine.Color = col4;
                    coloredLine.Line.p1.CopyValuesFrom(line.p1);
                    coloredLine.Line.p2.CopyValuesFrom(line.p2);
                    coloredLine.Endless = endless;
                    coloredLine.StayOnTop = stayOnTop;
                    coloredLine.ParentNode = visuObject;
                    coloredLine.Width = width;
                    int id0 = visuObject.Lines3D.Add(coloredLine);
                }
            }
        }

        //i-Kreis x,y,z + Scale
        void DrawPointingDevice(Matrix34 matrix0, float width)
        {
            // The two outline shapes of the pointer figure use the given width and the default
            // colour. The arrow marks are then drawn in red, one unit wider. Every part stays on
            // top.
            float colorLineWidth = width;
            Add3DLines(ThePointer.Circle34(matrix0), colorLineWidth, false, true, System.Drawing.Color.Empty);
            Add3DLines(ThePointer.Circle02(matrix0), colorLineWidth, false, true, System.Drawing.Color.Empty);
            colorLineWidth++;
            Add3DLines(ThePointer.Axis1(matrix0), colorLineWidth, false, true, System.Drawing.Color.Red);
            Add3DLines(ThePointer.Axis2(matrix0), colorLineWidth, false, true, System.Drawing.Color.Red);

        }

        /// <summary>
        /// Adds one stay-on-top line with the given width; a null colour keeps the ColoredLine3
        /// default.
        /// </summary>
        protected void Add3DLine(Vector3 p1, Vector3 p2, float width, Color4 col4)
        {
            ColoredLine3 coloredLine;

            coloredLine = new ColoredLine3();
            if (col4 != null)
                coloredLine.Color = col4;
            coloredLine.Line.p1.CopyValuesFrom(p1);
            coloredLine.Line.p2.CopyValuesFrom(p2);
            coloredLine.Endless = false;
            coloredLine.StayOnTop = true;
            coloredLine.ParentNode = visuObject;
            coloredLine.Width = width;
            int id0 = visuObject.Lines3D.Add(coloredLine);
        }
        /// <summary>
        /// Orientation matrix for the pointer figure, taken from the reference edge's direction.
        /// With no RefEdge it returns a default Matrix34.
        /// </summary>
        static Matrix34 Bar(CadTool3dUniversal theTool)
        {
            if (theTool.RefEdge == null)
            {
                return new Matrix34();
            }

            Vector3 ebene = theTool.RefEdge.p2 - theTool.RefEdge.p1;
            // The direction is flipped when its x part is negative, so both orientations of the
            // same edge give the same matrix. Example: RefEdge (5,0,0)-(1,0,0) gives (-4,0,0),
            // which becomes (4,0,0). A direction with x = 0 is kept as it is.
            if (ebene.x < 0)
            {
                ebene = theTool.RefEdge.p1 - theTool.RefEdge.p2;
            }
            Matrix34 theBar = Matrix34.FromTwoPoints(new Vector3(), ebene);
            return theBar;
        }
        /// <summary>
        /// Places the pointer figure at p, scaled to factor*10. When two is set it also adds the
        /// black extension lines from DrawCrossInfoOnly, which are 20 times longer than the figure.
        /// Example: factor 0.05 gives a figure of size 0.5 and extension lines of length 10. Any
        /// exception clears the green node.
        /// </summary>
        void DrawCrossInfo(IViewMapGeo v, Vector3 p, CadTool3dUniversal t, double factor, bool two)
        {
            try
            {
                if (t.Referenceplane == null)
                {
                    double size = factor * 10;
                    Vector3 locationVec = p;
                    Matrix34 matrixBar = Cursor3dUniversal.Bar(t);
                    // The product lists scaling first, then the edge orientation from Bar, then
                    // the move to p; the extension lines use the same matrix without the scaling.
                    Matrix34 m = Matrix34.Scaling(size, size, size) * matrixBar * Matrix34.Translation(locationVec.x, locationVec.y, locationVec.z);
                    DrawPointingDevice(m, 1f);
                    if (two)
                    {
                        m = matrixBar * Matrix34.Translation(locationVec.x, locationVec.y, locationVec.z);
                        DrawCrossInfoOnly(v as ViewMapGeo, m, factor, size, size * 20);
                    }

                }
                else
                {
                    if (t.ReferenceplaneMatrix == null)
                        return;
                    double size = factor * 10;
                    // With a reference plane, p is taken into plane coordinates and its z is
                    // zeroed, which flattens the figure onto the plane. The figure is moved
                    // 0.3*factor along both plane axes, and ReferenceplaneMatrix maps the result
                    // back to world space.
                    Vector3 locationVec = t.ReferenceplaneMatrixInvers.MultPoint(p);
                    locationVec.z = 0;

                    Matrix34 m = Matrix34.Scaling(size, size, size) * Matrix34.Translation(factor * 0.3, factor * 0.3, 0) * Matrix34.Translation(locationVec.x, locationVec.y, 0) * t.ReferenceplaneMatrix;
                    DrawPointingDevice(m, 1f);
                    if (two)
                    {
                        m = Matrix34.Translation(locationVec.x, locationVec.y, 0) * t.ReferenceplaneMatrix;
                        DrawCrossInfoOnly(v as ViewMapGeo, m, factor, size, size * 20);
                    }
                }

            }
            catch (Exception)
            {
                this.nodeGreen.ClearGeometry();
            }
        }

        /// <summary>
        /// Four black line pieces along the local x and y axes of m, leaving a gap around the
        /// origin and over the figure. Example: factor 0.05, size 0.5 and overhead 10 give x pieces
        /// from -10.05 to -0.05 and from 0.5 to 10.5, and the same along y.
        /// </summary>
        void DrawCrossInfoOnly(ViewMapGeo v, Matrix34 m, double factor, double size, double overhead)
        {
            float colorLineWidth = 1;
            Line3[] result = new Line3[]{new Line3(m.MultPoint(-overhead-factor,0,0), m.MultPoint(-factor, 0,0)),
                                         new Line3(m.MultPoint(size, 0,0),            m.MultPoint(size+overhead,0,0)),
                                         new Line3(m.MultPoint(0, -overhead-factor,0),m.MultPoint(0,-factor,0)),
                                         new Line3(m.MultPoint(0, size,0),            m.MultPoint(0,size+overhead,0))};
            Add3DLines(result, colorLineWidth, false, true, System.Drawing.Color.Black);
        }

        /// <summary>
        /// Snap marker chosen by tool.SnapType. Nothing, and any unlisted type, gives a black plus
        /// with arms of 1.5 snap radii on screen. An edge gives a blue octagon. A point or an
        /// intersection with an edge gives a red X of width 2. Unless
        /// crossWireBoxWithoutCoordinateSymbol is set, the pointer figure follows, with extension
        /// lines only when a reference plane exists. Exceptions end the method without logging.
        /// </summary>
        private void DrawSnapEdge(CadTool3dUniversal theTool, Vector3 point)
        {
            try
            {
                double size = theTool.GetWorldSnapRadius();
                ViewMapGeo v = (theTool as Brivelin.CyCore.Tools.Tool).CurrentViewMap as ViewMapGeo;
                if (v == null)
                    return;

                switch (theTool.SnapType)
                {
                    case CadTool3dUniversal.eSnapType.nothing:
                    default:
                        {
                            var vPl = GetSnapRadiusOrthogonalPoint(point, v, 'y', 1.5);
                            var hPl = GetSnapRadiusOrthogonalPoint(point, v, 'x', 1.5);
                            if (vPl == null || hPl == null)
                                return;

                            // Each arm runs from the point mirrored through the cursor to the
                            // point itself, so point - (vPl - point) is the opposite end and both
                            // arms are centred on the cursor.
                            Add3DLines(new Line3[] { new Line3(point - (vPl - point), point + (vPl - point)), new Line3(point - (hPl - point), point + (hPl - point)) }, 1, false, true, System.Drawing.Color.Black);
                        }
                        break;
                    case CadTool3dUniversal.eSnapType.edge: //snap to edge
                        {
                            var hOrthoPl = GetSnapRadiusOrthogonalPoint(point, v, 'x', 1);
                            // The factor 0.71 on a diagonal offset makes its screen distance about
                            // 0.71 * sqrt(2), which is close to 1 radius. The four diagonal points
                            // therefore lie about as far out as the orthogonal ones, and the eight
                            // corners form a near-regular octagon.
                            var xDiag = GetSnapRadiusDiagonalpoint(point, v, false, 0.71);
                            var vOrthoPl = GetSnapRadiusOrthogonalPoint(point, v, 'y', 1);
                            var yDiag = GetSnapRadiusDiagonalpoint(point, v, true, 0.71);
                            var hOrthoMi = point - (hOrthoPl - point);
                            var xDiagMi = point - (xDiag - point);
                            var vOrthoMi = point - (vOrthoPl - point);
                            var yDiagMi = point - (yDiag - point);

                            // The corners are joined in order around the cursor, using the
                            // mirrored points for the far side, and the last line closes back to
                            // hOrthoPl.
                            Add3DLines(new Line3[] { new Line3(hOrthoPl, xDiag), new Line3(xDiag, vOrthoPl), new Line3(vOrthoPl, yDiag), new Line3(yDiag, hOrthoMi),
                                                     new Line3(hOrthoMi, xDiagMi), new Line3(xDiagMi, vOrthoMi), new Line3(vOrthoMi, yDiagMi), new Line3(yDiagMi, hOrthoPl) }, 1, false, true, System.Drawing.Color.Blue);
                        }
                        break;
                    case CadTool3dUniversal.eSnapType.intersectionWithEdge:
                    case CadTool3dUniversal.eSnapType.point:  //snap to grid point
                        {
                            var vPl = GetSnapRadiusDiagonalpoint(point, v, true, 0.71);
                            var hPl = GetSnapRadiusDiagonalpoint(point, v, false, 0.71);

                            Add3DLines(new Line3[] { new Line3(point - (vPl - point), point + (vPl - point)), new Line3(point - (hPl - point), point + (hPl - point)) }, 2, false, true, System.Drawing.Color.Red);
                        }
                        break;
                }

                // The size used here is the world snap radius measured on the reference plane,
                // which replaces the screen-based size read at the start.
                if (!FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol))
                {
                    if (theTool.Referenceplane != null)
                    {
                        size = theTool.GetWorldSnapRadiusOnPlane(theTool.Referenceplane);
                        DrawCrossInfo(v, point, theTool, size, true);
                    }
                    else
                    {
                        size = theTool.GetWorldSnapRadiusOnPlane(theTool.Referenceplane);
                        DrawCrossInfo(v, point, theTool, size, false);
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Bar body for one axis given by matrix0, with size.x as length, size.y as width and
        /// size.z as height. Lengths under 0.01 draw nothing. barEle fills the scaled box as red
        /// triangles. barEleWireframe draws its face contours as white lines. barEleArrowOnEnd adds
        /// a yellow block at the far end. Exceptions are logged.
        /// </summary>
        void DrawSolid3D(Matrix34 matrix0, Vector3 size)
        {
            try
            {
                double tt = size.x;
                if (tt < 0.01)
                    return;
                Brivelin.CySolid.Solid sSize = theUnitBox.Clone() as Brivelin.CySolid.Solid;

                double px = size.y;
                double py = size.z;
                // The product lists scaling to (length, width, height) first, then a shift of
                // -width/2 in y and -height in z, then matrix0. Example: width 0.2 and height 0.3
                // give a shift of (0, -0.1, -0.3).
                Matrix34 me = Matrix34.Scaling(tt, px, py) * Matrix34.Translation(0, -0.5 * px, -1 * py) * matrix0;
                sSize.Transform(new Matrix4(me));
                var facePolys = sSize.FacesPolys();

                if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEle))
                {
                    foreach (Brivelin.CyMath.Geo3D.Poly3Ex polys in facePolys)
                    {
                        var trianglesR = Tesselator.Tesselate(polys);
                        if (trianglesR != null)
                            foreach (var tr in trianglesR)
                            {
                                nodeRed.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                                nodeRed.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                                nodeRed.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                                nodeRed.AddFace();
                            }
                    }
                }

                if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleWireframe))
                {
                    var wc = new Color4(1, 1, 1);
                    foreach (Poly3Ex polys3 in facePolys)
                    {
                        // draw contours as wireframe
                        foreach (var ct in polys3.Contours)
                        {
                            // Consecutive contour points become lines; no line is added from the
                            // last point back to the first.
                            for (int j = 0; j < ct.Points.Count - 1; ++j)
                            {
                                var wl = new ColoredLine3();
                                wl.Line.p1.CopyValuesFrom(ct.Points[j]);
                                wl.Line.p2.CopyValuesFrom(ct.Points[j + 1]);
                                wl.Color = wc;
                                wl.Endless = false;
                                wl.ParentNode = visuObject;
                                int id0 = visuObject.Lines3D.Add(wl);
                            }
                        }

                    }
                }

                // start 2nd object
                sSize = theUnitBox.Clone() as Brivelin.CySolid.Solid;
                // The arrow block is 0.005 wider and higher than the bar and shifted back by half
                // of that, so it wraps the bar's end. Its faces do not coincide with the bar's
                // faces, which would otherwise overlap in the tessellation.
                if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleArrowOnEnd))
                {
                    double t3 = 0.005; // correction to avoid overlapping surfaces for tesselator
                    double tArrow = 0.2;
                    // The block is 0.2 long unless the bar is shorter than 0.1, in which case it
                    // takes 30% of the bar. Examples: length 2 gives 0.2 placed from 1.8; length
                    // 0.05 gives 0.015 placed from 0.035.
                    if (tArrow > tt + .1)
                        tArrow = 0.3 * tt;
                    me = Matrix34.Scaling(tArrow, px + t3, py + t3) * Matrix34.Translation(0, -0.5 * px, -1 * py) * Matrix34.Translation(tt - tArrow, -0.5 * t3, -0.5 * t3) * matrix0;
                    sSize.Transform(new Matrix4(me));
                    facePolys = sSize.FacesPolys();

                    foreach (Brivelin.CyMath.Geo3D.Poly3Ex polys in facePolys)
                    {
                        var trianglesY = Tesselator.Tesselate(polys);
                        if (trianglesY != null)
                            foreach (var tr in trianglesY)
                            {

                                nodeYellow.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                                nodeYellow.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                                nodeYellow.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                                nodeYellow.AddFace();
                            }
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawSolid3D", e1, LoggingType.ExceptionCaught);

            }
        }

        /// <summary>
        /// Bar bodies for every axis in axisList, used by the 3D rubber band. The unit box is
        /// tessellated once and the same triangles are transformed for each axis, instead of
        /// tessellating again per axis. Exceptions are logged; geometry added before the failure
        /// stays in the nodes.
        /// </summary>
        void DrawSolid3DMitModel(CadTool3dUniversal theTool, Line3List axisList)
        {
            try
            {

                var sModel = theUnitBox.Clone() as Brivelin.CySolid.Solid;
                double tt = 0;
                //default
                double t1 = theTool.CrossSectionWidth;
                double t2 = theTool.CrossSectionHeight;
                double t3 = 0.005;    //Correction to avoid overlapping surfaces for tesselator

                var facePolys = sModel.FacesPolys();
                Triangle3List triangles = null;

                // Triangles are built only for barEle or barEleTwoPoints. Wireframe and arrow
                // drawing sit inside the triangles != null block, so with barEleWireframe alone
                // this method adds no geometry.
                if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEle) || FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleTwoPoints))
                {
                    triangles = new Triangle3List();
                    foreach (Brivelin.CyMath.Geo3D.Poly3Ex polys in facePolys)
                    {
                        var trianglesR = Tesselator.Tesselate(polys);
                        if (trianglesR != null)
                            triangles.AddRange(trianglesR);
                    }
                }

                // Each axis starts from the tool's default cross-section. A Vector3 in the axis
                // start point's Tag overrides it with its y as width and z as height; axes shorter
                // than 0.001 are skipped.
                foreach (var axisLine in axisList)
                {// for all in axisList
                    tt = axisLine.Length;
                    t1 = theTool.CrossSectionWidth;
                    t2 = theTool.CrossSectionHeight;

                    if (Brivelin.CyMath.Util.Abs(tt) < 0.001)
                        continue;

                    //lokale Matrix pro Achseinstellung
                    Matrix34 axisModelMatrix = theTool.GetBarMatrix(axisLine);
                    Vector3 crossSection = axisLine.p1.Tag as Vector3;
                    if (crossSection != null)
                    {
                        t1 = crossSection.y;
                        t2 = crossSection.z;
                    }

                    if (triangles != null)
                    {
                        // Same placement as DrawSolid3D: scale to (length, width, height), shift
                        // by -width/2 in y and -height in z, then apply the axis matrix from
                        // GetBarMatrix.
                        Matrix34 me1 = Matrix34.Scaling(tt, t1, t2) * Matrix34.Translation(0, -0.5 * t1, -1 * t2) * axisModelMatrix;

                        foreach (var tr in triangles)
                        {
                            Triangle3 fw = new Triangle3(me1.MultPoint(tr.p1), me1.MultPoint(tr.p2), me1.MultPoint(tr.p3));
                            nodeRed.AddVertex(fw.p1, new Vector2(fw.p1.x, fw.p1.y));
                            nodeRed.AddVertex(fw.p2, new Vector2(fw.p2.x, fw.p2.y));
                            nodeRed.AddVertex(fw.p3, new Vector2(fw.p3.x, fw.p3.y));
                            nodeRed.AddFace();
                        }

                        // The wireframe uses the untessellated face contours under the same
                        // matrix, in black here rather than the white of DrawSolid3D.
                        if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleWireframe))
                        {
                            var wc1 = new Color4(System.Drawing.Color.Black);
                            foreach (Poly3Ex polys3 in facePolys)
                            {
                                // draw contours as wireframe
                                foreach (var ct1 in polys3.Contours)
                                {
                                    for (int j = 0; j < ct1.Points.Count - 1; ++j)
                                    {
                                        var wl1 = new ColoredLine3();
                                        wl1.Line.p1.CopyValuesFrom(me1.MultPoint(ct1.Points[j]));
                                        wl1.Line.p2.CopyValuesFrom(me1.MultPoint(ct1.Points[j + 1]));
                                        wl1.Color = wc1;
                                        wl1.Endless = false;
                                        wl1.ParentNode = visuObject;
                                        int id01 = visuObject.Lines3D.Add(wl1);
                                    }
                                }

                            }

                        }



                        if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleArrowOnEnd))
                        {
                            // Arrow block sizing as in DrawSolid3D: 0.2 long, or 30% of the axis
                            // when the axis is shorter than 0.1, placed at the axis end and 0.005
                            // wider and higher.
                            double tArrow = 0.2;
                            if (tArrow > tt + .1)
                                tArrow = 0.3 * tt;
                            me1 = Matrix34.Scaling(tArrow, t1 + t3, t2 + t3) * Matrix34.Translation(0, -0.5 * t1, -1 * t2) *
                                Matrix34.Translation(tt - tArrow, -0.5 * t3, -0.5 * t3) * axisModelMatrix;

                            foreach (var tr in triangles)
                            {
                                Triangle3 fw1 = new Triangle3(me1.MultPoint(tr.p1), me1.MultPoint(tr.p2), me1.MultPoint(tr.p3));

                                nodeYellow.AddVertex(fw1.p1, new Vector2(fw1.p1.x, fw1.p1.y));
                                nodeYellow.AddVertex(fw1.p2, new Vector2(fw1.p2.x, fw1.p2.y));
                                nodeYellow.AddVertex(fw1.p3, new Vector2(fw1.p3.x, fw1.p3.y));
                                nodeYellow.AddFace();
                            }
                        }

                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawSolidrot3DMitModel", e1, LoggingType.ExceptionCaught);

            }
        }
        /// <summary>
        /// Outline-only counterpart of DrawSolid3DMitModel for the 2D path. Each face contour of
        /// the placed box becomes a Poly3 passed to the inherited Lines3DAddPoly; no triangles are
        /// built.
        /// </summary>
        void DrawSolid3DMitModel1(CadTool3dUniversal theTool, Line3List axisList)
        {
            Brivelin.CySolid.Solid sModel = theUnitBox.Clone() as Brivelin.CySolid.Solid;
            double tt = 0;
            //default
            double t1 = theTool.CrossSectionWidth;
            double t2 = theTool.CrossSectionHeight;
            // The check uses the tool's default cross-section, so a zero default width or height
            // stops all drawing, even for axes that carry their own cross-section in the Tag.
            if (t1 < 0.0001 || t2 < 0.0001)
                return;

            double t3 = 0.005;    //Correction to avoid overlapping surfaces for tesselator

            var facePolys = sModel.FacesPolys();

            foreach (var axisLine in axisList)
            {// for all in axisList
                tt = axisLine.Length;
                t1 = theTool.CrossSectionWidth;
                t2 = theTool.CrossSectionHeight;
                if (Brivelin.CyMath.Util.Abs(tt) < 0.001)
                    continue;

                //lokale Matrix pro Achseinstellung
                Matrix34 axisModelMatrix = theTool.GetBarMatrix(axisLine);
                Vector3 crossSection = axisLine.p1.Tag as Vector3;
                if (crossSection != null)
                {
                    t1 = crossSection.y;
                    t2 = crossSection.z;
                }

                // Same scale, shift and axis matrix as the 3D bar, so the 2D outline matches the
                // 3D body of the same axis.
                Matrix34 me1 = Matrix34.Scaling(tt, t1, t2) * Matrix34.Translation(0, -0.5 * t1, -1 * t2) * axisModelMatrix;

                foreach (Brivelin.CyMath.Geo3D.Poly3Ex polys in facePolys)
                {
                    foreach (var ct1 in polys.Contours)
                    {
                        Poly3 poly = new Poly3();
                        foreach (Vector3 vec in ct1.Points)
                        {
                            int id0 = poly.Points.Add(me1.MultPoint(vec));
                        }
                        Lines3DAddPoly(poly);
                    }
                }

                // Outline of the arrow block, sized and placed exactly as in the 3D methods.
                if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleArrowOnEnd))
                {
                    double tArrow = 0.2;
                    if (tArrow > tt + .1)
                        tArrow = 0.3 * tt;
                    me1 = Matrix34.Scaling(tArrow, t1 + t3, t2 + t3) * Matrix34.Translation(0, -0.5 * t1, -1 * t2) *
                        Matrix34.Translation(tt - tArrow, -0.5 * t3, -0.5 * t3) * axisModelMatrix;

                    foreach (Brivelin.CyMath.Geo3D.Poly3Ex polys in facePolys)
                    {
                        foreach (var ct1 in polys.Contours)
                        {
                            Poly3 poly = new Poly3();
                            foreach (Vector3 vec in ct1.Points)
                            {
                                int id0 = poly.Points.Add(me1.MultPoint(vec));
                            }
                            Lines3DAddPoly(poly);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 3D rubber band plus bar bodies. The bar goes from P1 to point when no axes are stored,
        /// and otherwise covers all stored axes. The rubber line is added to Lines3D after the
        /// bars, and only without the noRubberBand flag.
        /// </summary>
        void DrawRubberBand3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Count <= 0 && theTool.AxisList.Count <= 0)
                return;

            ColoredLine3 rubberLine = null;

            if (!FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.noRubberBand))
            {
                rubberLine = new ColoredLine3();
                rubberLine.Line.p1.CopyValuesFrom(theTool.P1);
                rubberLine.Line.p2.CopyValuesFrom(point);
                rubberLine.Endless = false;
                rubberLine.ParentNode = visuObject;
            }

            if (theTool.AxisList.Count < 1)
            {
                Line3List axisList = new Line3List();
                // The temporary axis is built from clones of P1 and the cursor point.
                axisList.Add(new Line3(theTool.P1.Clone() as Vector3, point.Clone() as Vector3));
                DrawSolid3DMitModel(theTool, axisList);
            }
            else
            {
                DrawSolid3DMitModel(theTool, theTool.AxisList as Line3List);
            }

            if (rubberLine != null)
                visuObject.Lines3D.Add(rubberLine);
        }
        /// <summary>
        /// Area as half the length of the cross product of two edge vectors. Example: (0,0,0),
        /// (2,0,0), (0,3,0) give the cross product (0,0,6) and an area of 3.
        /// </summary>
        private static double TriangleArea(Brivelin.CyMath.Geo3D.Triangle3 triangle)
        {
            var a = triangle.p2 - triangle.p1;
            var b = triangle.p3 - triangle.p1;
            var nrm = Vector3.CrossProduct(a, b);
            return Brivelin.CyMath.Util.Abs(.5 * nrm.Length);
        }
        /// <summary>
        /// Finds the planar surface under the cursor as world-space triangles, starting from the
        /// first snap entry's object and triangle ID. It returns null when there is no snap entry,
        /// no 3D object, a negative triangle ID, a picked triangle with area under 1e-8, or any
        /// exception. The point argument is not read.
        /// </summary>
        public static Triangle3List SurfaceUnderCursor(Tool theTool, Vector3 point)
        {
            try
            {

                SnapInfo snapInfo = theTool.SnapInfo;
                if (snapInfo != null && snapInfo.Count > 0)
                {
                    SnapData data = snapInfo[0];
                    if (data.SnapObject3D == null || data.SnapObject3DTriangleID < 0)
                        return null;

                    Vector3 p1 = new Vector3();
                    Vector3 p2 = new Vector3();

                    IDisplayList dispList = data.SnapObject3D.DisplayList;
                    int v1 = 0, v2 = 0, v3 = 0;
                    Vector3 sp1 = new Vector3(), sp2 = new Vector3(), sp3 = new Vector3();
                    var ret = new Triangle3List();
                    dispList.GetFace(data.SnapObject3DTriangleID, ref v1, ref v2, ref v3);
                    dispList.GetVertex(v1, sp1);
                    dispList.GetVertex(v2, sp2);
                    dispList.GetVertex(v3, sp3);

                    var tri = new Brivelin.CyMath.Geo3D.Triangle3(sp1, sp2, sp3);
                    // A near-zero-area picked triangle has no usable normal, so the search stops
                    // here.
                    if (TriangleArea(tri) < 1e-08)
                        return null;

                    p1 = (Vector3)tri.Normal.Clone();
                    int id = 0;
                    // Display lists with more than 10000 faces skip the coplanar scan and return
                    // only the picked triangle, which limits the work per frame.
                    if (dispList.FaceCount > 10000)
                    {

                        tri.Transform(data.SnapObject3D.WorldTransform.Matrix);
                        int idx = ret.Add(tri);
                    }
                    else
                        while (id < dispList.FaceCount)
                        {

                            // A face counts as coplanar when its normal's dot product with the
                            // picked normal lies within 1e-8 of 1, meaning the same direction, and
                            // its plane D lies within 1e-8 of the picked plane's D. The test runs
                            // in the object's local coordinates, before WorldTransform. Example:
                            // the two triangles of one flat box face, both with normal (0,0,1) and
                            // the same D, are both returned.
                            if (Brivelin.CyMath.Util.Abs(Vector3.DotProduct(p1, dispList.FaceNormals[id]) - 1.0) < 1e-08)
                            {
                                dispList.GetFace(id, ref v1, ref v2, ref v3);
                                dispList.GetVertex(v1, sp1);
                                dispList.GetVertex(v2, sp2);
                                dispList.GetVertex(v3, sp3);

                                Plane pla = new Plane(dispList.FaceNormals[id], sp1);
                                Plane pl = new Plane(p1, tri.p1);
                                if (Brivelin.CyMath.Util.Abs(pla.D - pl.D) < 1e-08)
                                {
                                    var facePoly = new Brivelin.CyMath.Geo3D.Triangle3(sp1, sp2, sp3);
                                    if (TriangleArea(facePoly) > 1e-08)
                                    {
                                        // Only faces that pass the test and have area above 1e-8
                                        // are moved to world space and returned.
                                        facePoly.Transform(data.SnapObject3D.WorldTransform.Matrix);
                                        ret.Add(facePoly);
                                    }
                                }
                            }
                            id++;
                        }

                    return ret;
                }
                return null;
            }
            catch (Exception e1)
            {
                Logging.Log(null, "SurfaceUnderCursor1", e1, LoggingType.ExceptionCaught);
                return null;
            }
        }

        /// <summary>
        /// Fills the surface under the cursor as green triangles. White lines of width 3 are drawn
        /// on each triangle edge whose TriangleNeighbours flag is false. Flags 0, 1 and 2 stand for
        /// the edges p1-p2, p2-p3 and p3-p1. On an exception the green node is cleared, so no
        /// part-built surface is shown.
        /// </summary>
        void DrawSurfaceUnderCursor(CadTool3dUniversal theTool, Vector3 point)
        {
            try
            {
                var triangles1 = SurfaceUnderCursor(theTool, point);
                if (triangles1 == null)
                    return;

                var borderColor = new Color4(System.Drawing.Color.White);
                // FindNeighbours has to run before the loop, because the flags read below come
                // from it.
                TriangleNeighbours.FindNeighbours(triangles1);
                foreach (var tr in triangles1)
                {
                    nodeGreen.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                    nodeGreen.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                    nodeGreen.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                    nodeGreen.AddFace();

                    if (TriangleNeighbours.TriangleGetFlag(tr, 0) == false)
                        Add3DLine(tr.p1, tr.p2, 3, borderColor);

                    if (TriangleNeighbours.TriangleGetFlag(tr, 1) == false)
                        Add3DLine(tr.p2, tr.p3, 3, borderColor);

                    if (TriangleNeighbours.TriangleGetFlag(tr, 2) == false)
                        Add3DLine(tr.p3, tr.p1, 3, borderColor);
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawSurfaceUnderCursor", e1, LoggingType.ExceptionCaught);
                nodeGreen.ClearGeometry();
            }
        }
        /// <summary>
        /// Fills every surface of the roof shape that owns the current roof surface as green
        /// triangles. It uses the same Tag and FindParent chain as DrawCurrRoof3D. When the tag
        /// gives a surface but no parent shape is found, it falls back to the plain surface under
        /// the cursor. Exceptions are logged.
        /// </summary>
        void DrawCurrRoofSurfaceUnderCursor3D(CadTool3dUniversal theTool, Vector3 point)
        {
            try
            {
                if (theTool.CurrRoofSurface != null)
                {
                    Brivelin.AECPlus.Elements.Roof.BaseRoofSurface roofSurface = (theTool.CurrRoofSurface as GarmeZo.C1Poly3W).Tag as Brivelin.AECPlus.Elements.Roof.BaseRoofSurface;
                    if (roofSurface != null)
                    {
                        Brivelin.AECPlus.Elements.Roof.BaseRoofShape roofShape = roofSurface.FindParent(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofShape)) as Brivelin.AECPlus.Elements.Roof.BaseRoofShape;
                        if (roofShape != null)
                        {
                            foreach (Brivelin.AECPlus.Elements.Roof.BaseRoofSurface baseRoofSurface in roofShape.FindChildren(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofSurface), true))
                            {
                                if (baseRoofSurface.RoofSurface != null)
                                {
                                    // Surfaces with fewer than 3 points cannot be tessellated and
                                    // are skipped.
                                    if (baseRoofSurface.RoofSurface.PointCount > 2)
                                    {
                                        var tesselated = Tesselator.Tesselate(baseRoofSurface.RoofSurface);
                                        if (tesselated != null)
                                            foreach (var tr in tesselated)
                                            {
                                                nodeGreen.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                                                nodeGreen.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                                                nodeGreen.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                                                nodeGreen.AddFace();
                                            }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // for the rest
                            DrawSurfaceUnderCursor(theTool, point);
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawCurrRoofSurfaceUnderCursor3D", e1, LoggingType.ExceptionCaught);

            }
        }

        /// <summary>
        /// Highlights the snapped edge. With a reference plane, the edge is projected onto it and
        /// lifted 0.002 off it, and drawn in red. When either end lay more than 0.0001 off the
        /// plane, the edge in its real position is also drawn in blue.
        /// </summary>
        void DrawEdgeUnderCursor3D(CadTool3dUniversal theTool, Vector3 point)
        {
            try
            {
                Line3 edge = theTool.GetSnapEdge();
                if (edge != null)
                {
                    ColoredLine3 coloredLine;
                    double locationZ = 0;
                    double endZ = 0;
                    Vector3 P1 = edge.p1.Clone() as Vector3;
                    Vector3 P2 = edge.p2.Clone() as Vector3;
                    if (theTool.Referenceplane != null)
                    {
                        locationZ = theTool.Referenceplane.DistanceToPoint(edge.p1);
                        endZ = theTool.Referenceplane.DistanceToPoint(edge.p2);
                        Vector3 correctionVector = theTool.Referenceplane.Normal * 0.002;
                        // Each end moves back along the normal by its own DistanceToPoint, which
                        // lands it on the plane. Example: plane z = 0 with normal (0,0,1) and edge
                        // (0,0,2)-(4,0,2) give distances of 2 and a red line
                        // (0,0,0.002)-(4,0,0.002), with the blue line staying at z = 2.
                        P1 = P1 - theTool.Referenceplane.Normal * locationZ + correctionVector;
                        P2 = P2 - theTool.Referenceplane.Normal * endZ + correctionVector;
                    }
                    Line3 projectedLine3 = new Line3(P1, P2);

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(projectedLine3.p1);
                    coloredLine.Line.p2.CopyValuesFrom(projectedLine3.p2);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int id0 = visuObject.Lines3D.Add(coloredLine);

                    if (Brivelin.CyMath.Util.Abs(locationZ) > 0.0001 || Brivelin.CyMath.Util.Abs(endZ) > 0.0001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 0, 1);
                        coloredLine.Line.p1.CopyValuesFrom(edge.p1);
                        coloredLine.Line.p2.CopyValuesFrom(edge.p2);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id1 = visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawEdgeUnderCursor3D", e1, LoggingType.ExceptionCaught);
            }
        }
        /// <summary>
        /// Parallel-edge helper on the reference plane. RefEdge and TargetPoint are projected onto
        /// the plane, and the target's foot on the edge line is found. The edge shifted by the
        /// target's offset is drawn in red, so it passes through the target. When the offset
        /// exceeds 0.001, the projected edge is also drawn in red and the offset itself in green.
        /// </summary>
        void DrawOrthoPlane3D(CadTool3dUniversal theTool)
        {
            try
            {
                if (theTool.Referenceplane != null)
                {
                    double locationZ = theTool.Referenceplane.DistanceToPoint(theTool.RefEdge.p1);
                    double endZ = theTool.Referenceplane.DistanceToPoint(theTool.RefEdge.p2);
                    Vector3 correctionVector = theTool.Referenceplane.Normal * 0.001;

                    Vector3 P1 = theTool.RefEdge.p1 - theTool.Referenceplane.Normal * locationZ;
                    Vector3 P2 = theTool.RefEdge.p2 - theTool.Referenceplane.Normal * endZ;
                    new Line3(P1, P2);

                    double locationZ2 = theTool.Referenceplane.DistanceToPoint(theTool.TargetPoint);
                    Vector3 MP2 = theTool.TargetPoint - theTool.Referenceplane.Normal * locationZ2;


                    // factor is multiplied by the unit direction, so it acts as a distance from P1
                    // along the edge. Example: edge (0,0,0)-(10,0,0) and target (4,3,0): if factor
                    // is 4, P3 is (4,0,0) and vecErr is (0,3,0).
                    double factor = Vector3.GetLambdaPlumb(P1, P2, MP2);
                    Vector3 P3 = P1 + Vector3.Normalize(P2 - P1) * factor;
                    Vector3 vecErr = MP2 - P3;
                    // The edge ends plus the target's offset give the parallel line; in the
                    // example above that is (0,3,0)-(10,3,0).
                    Vector3 vecOK = P1 + vecErr;
                    Vector3 two2OK = P2 + vecErr;

                    ColoredLine3 coloredLine;

                    P1 = P1 + correctionVector;
                    P2 = P2 + correctionVector;
                    vecOK = vecOK + correctionVector;
                    two2OK = two2OK + correctionVector;

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(vecOK);
                    coloredLine.Line.p2.CopyValuesFrom(two2OK);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    visuObject.Lines3D.Add(coloredLine);

                    // With the target on the edge within 0.001, only the parallel line is drawn,
                    // since it then lies on the edge.
                    if (vecErr.Length > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(P1);
                        coloredLine.Line.p2.CopyValuesFrom(P2);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id0 = visuObject.Lines3D.Add(coloredLine);

                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(P3 + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(MP2 + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id01 = visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawFacadeReference í7", e1, LoggingType.ExceptionCaught);

            }
        }

        /// <summary>
        /// Same geometry and skip rules as DrawFacadeReference: the reference edge, the
        /// perpendiculars from P3 and from the target, and the green line carrying P3's offset. The
        /// lines go straight into visuObject.Lines3D for the 3D view instead of the inherited 2D
        /// buffer.
        /// </summary>
        void DrawOrthoPlumbPlane3D(CadTool3dUniversal theTool)
        {
            try
            {
                if (theTool.Referenceplane != null)
                {
                    ColoredLine3 coloredLine;
                    Vector3 correctionVector = theTool.Referenceplane.Normal * 0.001;
                    if (theTool.RefEdge.Length > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(theTool.RefEdge.p1 + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.RefEdge.p2 + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id0 = visuObject.Lines3D.Add(coloredLine);
                    }

                    Vector3 nearMouse = CadTool3dUniversal.PerpendicularPoint(theTool.RefEdge.p1, theTool.RefEdge.p2, theTool.P3);

                    if (nearMouse == null)
                        return;
                    if (nearMouse.GetDistanceTo(theTool.P3) < 0.001)
                        return;

                    coloredLine = new ColoredLine3();
                    coloredLine.Color = new Color4(1, 0, 0);
                    coloredLine.Line.p1.CopyValuesFrom(nearMouse + correctionVector);
                    coloredLine.Line.p2.CopyValuesFrom(theTool.P3 + correctionVector);
                    coloredLine.Endless = false;
                    coloredLine.ParentNode = visuObject;
                    int id1 = visuObject.Lines3D.Add(coloredLine);

                    Vector3 mousePoint2D = CadTool3dUniversal.PerpendicularPoint(theTool.RefEdge.p1, theTool.RefEdge.p2, theTool.TargetPoint);

                    if (mousePoint2D == null)
                        return;

                    Vector3 p31 = mousePoint2D + (theTool.P3 - nearMouse);

                    if (mousePoint2D.GetDistanceTo(theTool.TargetPoint) > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(1, 0, 0);
                        coloredLine.Line.p1.CopyValuesFrom(mousePoint2D + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.TargetPoint + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id2 = visuObject.Lines3D.Add(coloredLine);
                    }
                    if (p31.GetDistanceTo(theTool.P3) > 0.001)
                    {
                        coloredLine = new ColoredLine3();
                        coloredLine.Color = new Color4(0, 1, 0);
                        coloredLine.Line.p1.CopyValuesFrom(p31 + correctionVector);
                        coloredLine.Line.p2.CopyValuesFrom(theTool.P3 + correctionVector);
                        coloredLine.Endless = false;
                        coloredLine.ParentNode = visuObject;
                        int id3 = visuObject.Lines3D.Add(coloredLine);
                    }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "DrawFacadeReference í7", e1, LoggingType.ExceptionCaught);

            }
        }


        /// <summary>
        /// 2D preview of the polygon being drawn. The tool's points are joined in order, then
        /// closing lines are added from the first point to the target and from the target to the
        /// last point. Example: points A, B, C and target T give A-B, B-C, A-T and T-C. Every point
        /// goes through Vector2, so z is dropped.
        /// </summary>
        protected virtual void DrawPolygon2D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Poly.Points.Count < 1)
                return;

            // construct actual Polypoint Array including cursor coordinates
            Poly2 tempPoly = new Poly2(theTool.Poly);

            lineColor = theTool.CursorLineColor;
            lineWidth = theTool.CursorLineWidth;

            // The loop stops one short of the count, drawing one line fewer than there are points;
            // the closing lines come from the target below.
            for (int i = 0; i < theTool.Poly.Points.Count - 1; i++)
            {
                Line2 rubberLine = new Line2();
                rubberLine.p1.CopyValuesFrom(tempPoly.Points[i]);
                rubberLine.p2.CopyValuesFrom(tempPoly.Points[i + 1]);
                Lines3DAddLine(new Line3(rubberLine));
            }
            Vector2 start = tempPoly.Points[0];
            Vector2 spointer = new Vector2(theTool.TargetPoint);
            Vector2 end = tempPoly.Points[tempPoly.PointCount - 1];

            // With only one point, start and end coincide, so only the line to the target is
            // drawn.
            if (theTool.Poly.PointCount > 0)
                Lines3DAddLine(new Line3(new Line2(start, spointer)));
            if (theTool.Poly.PointCount > 1)
                Lines3DAddLine(new Line3(new Line2(spointer, end)));
        }

        /// <summary>
        /// 3D polygon preview: builds the closed polygon including the cursor, lifted 0.001 above
        /// the reference plane when there is one. It is drawn with the default line colour and
        /// filled in the red node.
        /// </summary>
        protected virtual void DrawPolygon3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Poly.Points.Count < 1)
                return;

            Poly3 tempPoly = CalcCursorPoly3(theTool, point, 0.001);

            LocalDrawPolygon3D(tempPoly, null); // Color red
        }

        /// <summary>
        /// Returns the tool's points plus the cursor point, closed back to the first point. With a
        /// reference plane, every point goes into plane UV coordinates and comes back at height
        /// deltaZ, which flattens the polygon onto the plane at a small lift. Without a plane, the
        /// points are copied unchanged and no lift is applied.
        /// </summary>
        protected Poly3 CalcCursorPoly3(CadTool3dUniversal theTool, Vector3 point, double deltaZ)
        {
            Poly3 tempPoly = new Poly3();
            if (theTool.Referenceplane != null)
            {
                // project from 3d to tool 2d referenceplane
                Poly2 project = new Poly2();
                // MultPointUV keeps only the two in-plane coordinates, so any height above or
                // below the plane is lost here.
                foreach (Vector3 pnt3 in theTool.Poly.Points)
                    project.Points.Add(theTool.ReferenceplaneMatrixInvers.MultPointUV(pnt3));
                project.Points.Add(theTool.ReferenceplaneMatrixInvers.MultPointUV(point));
                // The winding rule is set only on the temporary 2D polygon, and only when the tool
                // already holds three or more points.
                if (theTool.Poly.Points.Count > 2)
                    project.Winding = Brivelin.CyMath.Util.WindingRule.Positive;

                // project back from 2d to 3d
                foreach (Vector2 pnt2 in project.Points)
                    tempPoly.Points.Add(theTool.ReferenceplaneMatrix.MultPoint(pnt2.x, pnt2.y, deltaZ));
            }
            else
            {
                foreach (Vector3 pnt in theTool.Poly.Points)
                    tempPoly.Points.Add(pnt);
                tempPoly.Points.Add(point);
            }
            // The closing point is added only for three or more points and only when the first and
            // last differ by more than 1e-8. Example: A, B plus cursor C gives A, B, C, A; a
            // polygon already closed at A is left as it is.
            if (tempPoly.Points.Count > 2)
                if (tempPoly.Points[0].GetDistanceTo(tempPoly.Points[tempPoly.Points.Count - 1]) > 1e-08)
                    tempPoly.Points.Add(tempPoly.Points[0]);

            return tempPoly;
        }


        /// <summary>
        /// Draws the polygon's edges with the given colour, width and stay-on-top setting. When
        /// fill is set and there are three or more points, it adds the tessellated interior to the
        /// red node. Null col keeps the default line colour. Exceptions are logged.
        /// </summary>
        protected void LocalDrawPolygon3D(Poly3 poly, Color4 col, float lineWidth, bool stayOnTop, bool bothsides, bool fill)
        {
            try
            {
                for (int i = 0; i < poly.Points.Count - 1; i++)
                {
                    var xx = new ColoredLine3();
                    if (col != null)
                    {
                        xx.Color = col;
                    }
                    xx.Line.p1.CopyValuesFrom(poly.Points[i]);
                    xx.Line.p2.CopyValuesFrom(poly.Points[i + 1]);
                    xx.Endless = false;
                    xx.StayOnTop = stayOnTop;
                    xx.Width = lineWidth;
                    xx.ParentNode = visuObject;
                    int id0 = visuObject.Lines3D.Add(xx);
                }
                if (fill)
                {
                    if (poly.Points.Count > 2)
                    {
                        var triangles = Tesselator.Tesselate(poly);
                        if (triangles != null)
                            foreach (var tr in triangles)
                            {
                                nodeRed.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                                nodeRed.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                                nodeRed.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                                nodeRed.AddFace();

                                // bothsides adds each triangle a second time with p2 and p3
                                // swapped, so the reversed copy faces the other way and the fill
                                // shows from both sides.
                                if (bothsides)
                                {
                                    nodeRed.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                                    nodeRed.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                                    nodeRed.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                                    nodeRed.AddFace();
                                }
                            }
                    }

                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "LocalDrawPolygon3D ­1", e1, LoggingType.ExceptionCaught);

            }

        }
        /// <summary>
        /// Short form that always fills with red triangles, one side only, with default line width
        /// and no stay-on-top.
        /// </summary>
        protected void LocalDrawPolygon3D(Poly3 poly, Color4 col)
        {
            try
            {
                for (int i = 0; i < poly.Points.Count - 1; i++)
                {
                    var xx = new ColoredLine3();
                    if (col != null)
                    {
                        xx.Color = col;
                    }
                    xx.Line.p1.CopyValuesFrom(poly.Points[i]);
                    xx.Line.p2.CopyValuesFrom(poly.Points[i + 1]);
                    xx.Endless = false;
                    xx.ParentNode = visuObject;
                    visuObject.Lines3D.Add(xx);
                }
                if (poly.Points.Count > 2)
                {
                    var triangles = Tesselator.Tesselate(poly);
                    if (triangles != null)
                        foreach (var tr in triangles)
                        {
                            nodeRed.AddVertex(tr.p1, new Vector2(tr.p1.x, tr.p1.y));
                            nodeRed.AddVertex(tr.p2, new Vector2(tr.p2.x, tr.p2.y));
                            nodeRed.AddVertex(tr.p3, new Vector2(tr.p3.x, tr.p3.y));
                            nodeRed.AddFace();
                        }
                }
            }
            catch (Exception e1)
            {
                Logging.Log(this, "LocalDrawPolygon3D ­1", e1, LoggingType.ExceptionCaught);

            }

        }

        /// <summary>
        /// 2D rectangle rubber band between P1 and TargetPoint, built from their XY bounding box as
        /// five points with the first repeated. Example: P1 (3,1) and target (0,4) give min (0,1)
        /// and max (3,4). Nothing is drawn before the tool has a point.
        /// </summary>
        void DrawRect2D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Count < 1)
                return;


            var bbox = new BBox2(new Vector2(theTool.P1), new Vector2(theTool.TargetPoint));
            var tempPoly = new Poly2();
            // The box min and max, not P1 and the target, give the corner order, so the loop is
            // the same whichever way the mouse is dragged.
            tempPoly.Points.Add(new Vector2(bbox.min.x, bbox.min.y)); ;
            tempPoly.Points.Add(new Vector2(bbox.max.x, bbox.min.y));
            tempPoly.Points.Add(new Vector2(bbox.max.x, bbox.max.y));
            tempPoly.Points.Add(new Vector2(bbox.min.x, bbox.max.y));
            tempPoly.Points.Add(new Vector2(bbox.min.x, bbox.min.y));

            lineColor = theTool.CursorLineColor;
            lineWidth = theTool.CursorLineWidth;


            for (int i = 0; i < tempPoly.Points.Count - 1; i++)
            {
                Line2 rubberLine = new Line2();
                rubberLine.p1.CopyValuesFrom(tempPoly.Points[i]);
                rubberLine.p2.CopyValuesFrom(tempPoly.Points[i + 1]);
                Lines3DAddLine(new Line3(rubberLine));
            }

        }
        /// <summary>
        /// 3D rectangle rubber band. With a reference plane, both corners go into plane
        /// coordinates, the rectangle is built there and mapped back, so it lies flat on the plane.
        /// Without a plane it lies in world XY. It is drawn through the short LocalDrawPolygon3D,
        /// so it is filled in red.
        /// </summary>
        protected virtual void DrawRect3D(CadTool3dUniversal theTool, Vector3 point)
        {
            if (theTool.Count < 1)
                return;


            Vector3 P1 = new Vector3(theTool.P1);
            Vector3 P2 = new Vector3(theTool.TargetPoint);
            if (theTool.Referenceplane != null)
            {
                P1 = theTool.ReferenceplaneMatrixInvers.MultPoint(P1);
                P2 = theTool.ReferenceplaneMatrixInvers.MultPoint(P2);
            }

            var bbox = new BBox3(P1, P2);
            var tempPoly = new Poly3();
            // All corners take the lower z of the two points plus 0.001. Example: z values of 2
            // and 5 put the rectangle at z 2.001.
            double deltaZ = 0.001;

            int id0 = tempPoly.Points.Add(new Vector3(bbox.min.x, bbox.min.y, bbox.min.z + deltaZ)); ;
            tempPoly.Points.Add(new Vector3(bbox.max.x, bbox.min.y, bbox.min.z + deltaZ));
            int id1 = tempPoly.Points.Add(new Vector3(bbox.max.x, bbox.max.y, bbox.min.z + deltaZ));
            tempPoly.Points.Add(new Vector3(bbox.min.x, bbox.max.y, bbox.min.z + deltaZ));
            int id2 = tempPoly.Points.Add(new Vector3(bbox.min.x, bbox.min.y, bbox.min.z + deltaZ));

            if (theTool.Referenceplane != null)
            {
                Poly3 temp = new Poly3();
                foreach (Vector3 p in tempPoly.Points)
                {
                    int id3 = temp.Points.Add(theTool.ReferenceplaneMatrix.MultPoint(p));
                }
                tempPoly = temp;
            }

            LocalDrawPolygon3D(tempPoly, null); // Color red
        }

        /// <summary>
        /// Runs the 3D steps in a fixed order, one per flag. If surfaceUnderCursor is set and the
        /// tool's element check fails, nothing at all is drawn, including the snap marker. If
        /// roofUnderCursor is set and the check fails, the steps after it are skipped. Subclasses
        /// can override this to change the steps.
        /// </summary>
        protected virtual void Draw3DPrimitives(Vector3 point)
        {
            CadTool3dUniversal theTool = Tool as CadTool3dUniversal;
            if (theTool == null)
                return;

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.surfaceUnderCursor))
            {
                if (!theTool.IsElementTypOK())
                    return;
            }
            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.crosswire))
                DrawSnapEdge(theTool, point);

            // barEle or barEleWireframe, and barEleTwoPoints, each run DrawRubberBand3D with the
            // target; when both are set, the bar and rubber line are added twice.
            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEle) || FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleWireframe))
                DrawRubberBand3D(theTool, theTool.TargetPoint);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.barEleTwoPoints))
                DrawRubberBand3D(theTool, theTool.TargetPoint);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.surfaceUnderCursor))
                DrawSurfaceUnderCursor(theTool, point);


            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.roofUnderCursor))
            {
                if (!theTool.IsElementTypOK())
                    return;
                DrawCurrRoofSurfaceUnderCursor3D(theTool, point);
            }

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.edgeUnderCursor))
                DrawEdgeUnderCursor3D(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.edgeAndParaEdge))
                DrawOrthoPlane3D(theTool);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.edgeAndPlumbEdge))
                DrawOrthoPlumbPlane3D(theTool);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.polygon))
                DrawPolygon3D(theTool, point);

            if (FlagSet.AnyFlagsSet(theCursorFlags, Cursor3dUniversalFlags.rect))
                DrawRect3D(theTool, point);
        }

        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            ViewMap3D viewMap3D = viewMap as ViewMap3D;
            if (viewMap3D == null)
                return;

            if (visuObject == null)
                return;


            // The three triangle nodes and the line list are emptied before drawing, so each call
            // rebuilds the whole preview from the tool's current state.
            nodeRed.ClearGeometry();
            nodeYellow.ClearGeometry();
            nodeGreen.ClearGeometry();
            visuObject.Lines3D.Clear();

            Draw3DPrimitives(point);

            // The group node is handed to the view on every call after it has been refilled.
            viewMap3D.AddVisuObject(visuObject);
        }

        /// <summary>
        /// Pointer figure made of two arrow-like outlines, one along +x and one along +y, each
        /// followed by two short marker lines beyond its tip. The base coordinates are built once
        /// at size 1 and span 0.25, and callers position and scale them with a Matrix34.
        /// </summary>
        internal class inkreis
        {
            /// <summary>
            /// Outline points; TransformCoordinates joins them into a closed loop, so the last
            /// point connects back to the first.
            /// </summary>
            List<Vector3> _coordinatesAchse1;
            List<Vector3> _coordinatesAchse2;
            /// <summary>
            /// Marker lines stored as finished segments, transformed end by end and not closed.
            /// </summary>
            List<Line3> _arrowHeadsAchse1;
            List<Line3> _arrowHeadsAchse2;
            /// <summary>
            /// _size and _span are read only while the coordinates are built, so a change must come
            /// before ObtainCoordinatesPointingDevice runs.
            /// </summary>
            double _size;
            double _span;

            public inkreis()
            {
                _coordinatesAchse1 = new List<Vector3>();
                _coordinatesAchse2 = new List<Vector3>();
                _arrowHeadsAchse1 = new List<Line3>();
                _arrowHeadsAchse2 = new List<Line3>();
                _size = 1;
                _span = 0.25;
                // Must run after _size and _span are set, since the coordinates are computed from
                // them.
                ObtainCoordinatesPointingDevice();
            }
            public double Size { get { return _size; } }
            public double Span { get { return _span; } }

            void ObtainCoordinatesPointingDevice()
            {


                var size = _size;
                var span = _span;
                double z0 = 0;
                double x0 = 0;
                double y0 = 0;
                // The x outline runs from the origin along y = 0 to size - span/2, comes to a tip
                // at (size, span/2), and returns along y = span. With size 1 and span 0.25, the
                // points are (0,0), (0.875,0), (1,0.125), (0.875,0.25) and (0,0.25).
                _coordinatesAchse1.Add(new Vector3(x0, y0, z0));
                _coordinatesAchse1.Add(new Vector3(size - 0.5 * span, y0, z0));
                _coordinatesAchse1.Add(new Vector3(size, 0.5 * span, z0));
                _coordinatesAchse1.Add(new Vector3(size - 0.5 * span, span, z0));
                _coordinatesAchse1.Add(new Vector3(x0, span, z0));

                //Kreis 0,2
                _coordinatesAchse2.Add(new Vector3(0, x0, z0));
                _coordinatesAchse2.Add(new Vector3(span, x0, z0));
                _coordinatesAchse2.Add(new Vector3(span, size - 0.5 * span, z0));
                _coordinatesAchse2.Add(new Vector3(0.5 * span, size, z0));
                _coordinatesAchse2.Add(new Vector3(0, size - 0.5 * span, z0));

                // span25 is 0.1 for span 0.25, which puts the x markers around (1.25, 0.15): the
                // lines (1.15,0.05)-(1.35,0.25) and (1.15,0.25)-(1.35,0.05).
                double span25 = 0.4 * span;
                double x1 = size + 2.5 * span25;
                double y1 = span - span25;
                _arrowHeadsAchse1.Add(new Line3(x1 - span25, y1 - span25, z0,
                                                  x1 + span25, y1 + span25, z0));
                _arrowHeadsAchse1.Add(new Line3(x1 - span25, y1 + span25, z0,
                                                  x1 + span25, y1 - span25, z0));

                // The y markers sit around (0.15, 1.25): the first line runs
                // (0.05,1.15)-(0.25,1.35), and the second runs from (0.05,1.35) to the centre
                // point (0.15,1.25).
                x1 = span - span25;
                y1 = size + 2.5 * span25;
                _arrowHeadsAchse2.Add(new Line3(x1 - span25, y1 - span25, z0,
                                                  x1 + span25, y1 + span25, z0));
                _arrowHeadsAchse2.Add(new Line3(x1 - span25, y1 + span25, z0,
                                                  x1, y1, z0));
            }


            /// <summary>
            /// Returns one segment per point, with the last joined back to the first through the
            /// modulo. Five points give five lines, the last running from index 4 to index 0.
            /// </summary>
            static Line3[] TransformCoordinates(Matrix34 matrixNull, List<Vector3> coordinates)
            {
                Line3[] result = new Line3[coordinates.Count];
                for (int i = 0; i < coordinates.Count; i++)
                {
                    result[i] = new Line3(matrixNull.MultPoint(coordinates[i]), matrixNull.MultPoint(coordinates[(i + 1) % coordinates.Count]));


                }
                return result;
            }

            /// <summary>
            /// Transformed closed outline of the x-direction shape.
            /// </summary>
            public Line3[] Circle34(Matrix34 matrixNull)
            {
                return TransformCoordinates(matrixNull, _coordinatesAchse1);
            }
            /// <summary>
            /// Transformed closed outline of the y-direction shape.
            /// </summary>
            public Line3[] Circle02(Matrix34 matrixNull)
            {
                return TransformCoordinates(matrixNull, _coordinatesAchse2);
            }

            /// <summary>
            /// Transforms both ends of each stored segment and adds no closing line, so the output
            /// has as many lines as the input.
            /// </summary>
            static Line3[] TransformCoordinates(Matrix34 matrixNull, List<Line3> coordinates)
            {
                Line3[] result = new Line3[coordinates.Count];
                for (int i = 0; i < coordinates.Count; i++)
                {
                    result[i] = new Line3(matrixNull.MultPoint(coordinates[i].p1), matrixNull.MultPoint(coordinates[i].p2));

                }
                return result;
            }

            /// <summary>
            /// Transformed marker lines beyond the x tip.
            /// </summary>
            public Line3[] Axis1(Matrix34 matrixNull)
            {
                return TransformCoordinates(matrixNull, _arrowHeadsAchse1);
            }
            /// <summary>
            /// Transformed marker lines beyond the y tip.
            /// </summary>
            public Line3[] Axis2(Matrix34 matrixNull)
            {
                return TransformCoordinates(matrixNull, _arrowHeadsAchse2);
            }


            /// <summary>
            /// visualize the orientation with pointer cross, optionally scaled.
            /// </summary>
            public Line3List OrientationFigure(Matrix34 matrixNull, double scaleFactor)
            {
                // A null matrix becomes a default Matrix34.
                if (matrixNull == null)
                    matrixNull = new Matrix34();
                // Scaling is applied only above 1e-8, so a zero or negative scaleFactor leaves the
                // figure at its base size of 1.
                if (scaleFactor > 1e-08)
                {
                    matrixNull = Matrix34.Scaling(scaleFactor, scaleFactor, scaleFactor) * matrixNull;
                }

                // The list holds 14 lines in this order: 5 for the x outline, 5 for the y outline,
                // then 2 markers each for x and y.
                Line3List axisList = new Line3List();

                Line3[] lines1 = Circle34(matrixNull);
                Line3[] lines2 = Axis1(matrixNull);
                Line3[] liness = Circle02(matrixNull);
                Line3[] liness1 = Axis2(matrixNull);

                foreach (Line3 line1 in lines1)
                {
                    var index = axisList.Add(line1);

                }
                foreach (Line3 line1 in liness)
                {
                    var index = axisList.Add(line1);

                }
                foreach (Line3 line1 in lines2)
                    axisList.Add(line1);

                foreach (Line3 line1 in liness1)
                {
                    var index = axisList.Add(line1);

                }

                return axisList;
            }
        }
    }
}
