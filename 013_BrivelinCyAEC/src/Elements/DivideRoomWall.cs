/*
 * Models a room-dividing wall whose footprint is just its center line. The top-view outline
 * collapses to four points on that line, only sides 0 and 2 keep segments, and those two sides are
 * linked into a two-element ring. BuildTopViewEdges must run before BuildWallSides, which returns
 * early when there are no edges. ConstructSolidGeometry reads the side segments to build a closed
 * solid offset half the thickness to each side. The 2D top view draws the center line plus the
 * side segments, volume and area queries report zero or null, and HullSolid builds the solid on
 * demand.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
    [Serializable()]
    public class DivideRoomWall : BaseWall
    {

        public DivideRoomWall(Document doc, IAECModelNode parentNode, Vector3 p1, Vector3 p2, double ll, double ul, IList propsList)
            : base(doc, parentNode, p1, p2 ,ll, ul, propsList)
        {
        }

        public DivideRoomWall(DivideRoomWall source)
            : base(source)
        {
        }

        #region SERIALIZATION

        protected DivideRoomWall(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion

        #region open library interface

        public override void BuildTopViewEdges()
        {
            // The outline is p1, p2, p2, p1 of the center line, so it has no width. For p1 (0,0)
            // and p2 (4,0) it is (0,0), (4,0), (4,0), (0,0).
            if (topViewEdges == null) topViewEdges = new Poly2();
            topViewEdges.Points.Clear();
            int i1 = topViewEdges.Points.Add(new Vector2(centerLine.p1.x, centerLine.p1.y));
            int i2 = topViewEdges.Points.Add(new Vector2(centerLine.p2.x, centerLine.p2.y));
            int i3 = topViewEdges.Points.Add(new Vector2(centerLine.p2.x, centerLine.p2.y));
            int i4 = topViewEdges.Points.Add(new Vector2(centerLine.p1.x, centerLine.p1.y));
            // innerPoly receives the values of the same zero-width outline and is marked closed.
            if (innerPoly == null) innerPoly = new Poly2();
            innerPoly.CopyValuesFrom(topViewEdges);
            innerPoly.Closed = true;
        }

        public override void BuildWallSides()
        {
            // Needs the edges from BuildTopViewEdges; without them no sides are built.
            if (topViewEdges == null) return;
            // build sides along topview edges
            if (wallSides == null)
                wallSides = new WallSideArray();
            wallSides.Update(this);
            // After Update, the end sides 1 and 3 are emptied. The first segments of sides 0 and 2
            // are then made each other's Next and Previous, so traversal alternates between the
            // two long sides.
            wallSides[1].Segments.Clear();
            wallSides[3].Segments.Clear();
            wallSides[0].Segments[0].Next = wallSides[2].Segments[0];
            wallSides[2].Segments[0].Previous = wallSides[0].Segments[0];
            wallSides[2].Segments[0].Next = wallSides[0].Segments[0];
            wallSides[0].Segments[0].Previous = wallSides[2].Segments[0];
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // A wall whose end points nearly coincide draws nothing, and only the top view gets
            // any lines.
            if (Util.NearZero(centerLine.p1.GetDistanceTo(centerLine.p2))) return;
            if (viewMan is ViewManTopView)
            {
                // The center line uses default line properties, and both sides use the first wall
                // face line props. Only side 0 skips segments of near-zero length.
                viewMan.InsertLineSegment(this, centerLine.p1, centerLine.p2, new LineProperties(), V2DObjectBehaviorFlags.FASTER_TRIM);

                foreach (WallSegment current in wallSides[0].Segments)
                {
                    if (Util.NearZero(current.Length)) continue;
                    viewMan.InsertLineSegment(this, new Vector3(current.p1), new Vector3(current.p2), Props.WallFaceLineProps[0], V2DObjectBehaviorFlags.ALWAYS_INSERTING | V2DObjectBehaviorFlags.RECENTER);
                }

                foreach (WallSegment current in wallSides[2].Segments)
                {
                    viewMan.InsertLineSegment(this, new Vector3(current.p1), new Vector3(current.p2), Props.WallFaceLineProps[0], V2DObjectBehaviorFlags.ALWAYS_INSERTING | V2DObjectBehaviorFlags.RECENTER);
                }
            }
        }

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // In top view the outline is the convex hull of the single center line. If building
            // the hull throws, the error is logged and null is returned rather than the base
            // outline.
            if (viewMan is ViewManTopView)
            {
                Line2List list = new Line2List();
                int i = list.Add(new Line2(centerLine));
                Poly2 poly = null;
                try
                {
                    poly = Poly2.ConvexHull(list);
                }
                catch (Exception ex)
                {
                    Logging.Log(this, "Error creating Poly2 from DivideRoom", ex.ToString(), LoggingType.Error);
                }
                return poly;
            }

            return base.GetPoly2D(viewMan);
        }

        public override ISceneNode GetVisualizationObject()
        {
            // TransparentVisualization is set after the base node is fetched, on every call.
            ISceneNode visualizationObject = base.GetVisualizationObject();
            TransparentVisualization = true;
            return visualizationObject;
        }

        public override void ConstructSolidGeometry()
        {
            // Any existing visualization node is disposed and old solids are cleared before
            // rebuilding.
            if (this.visualizationObject != null) this.DisposeVisualizationObject(false);
            ClearSolidGeometry();

            // With coincident end points no solid is built, and Solids is left empty.
            if (Util.NearZero(centerLine.p1.GetDistanceTo(centerLine.p2))) return;
            // lists holds the face polygons and arraylist the material index for each one. They
            // are added in lockstep, so entry i of matIds belongs to polygon i.
            Poly3List lists = new Poly3List();
            System.Collections.ArrayList arraylist = new System.Collections.ArrayList();
            Poly2 poly = new Poly2(); // For hull poly

            // The base elevation comes from the z of the transformation origin, and every face
            // runs from there up by Height.
            double height = transformation.Matrix.Origin.z;
            Vector2 dir = new Vector2(direction);

            #region right device
            Vector2 point1 = null;
            Vector2 point2 = null;
            WallSegment preWallSeg = null;
            WallSegment wallSeg = null;
            // Each side 0 segment becomes a vertical quad offset Thickness / 2 along the right
            // perpendicular of the wall direction. For a segment (0,0)-(4,0) with Thickness 0.2,
            // base 0 and Height 2.5, the quad's corners lie 0.1 to the side at z 0 and z 2.5.
            for (int i = 0; i < wallSides[0].Segments.Count; i++)
            {
                wallSeg = wallSides[0].Segments[i];
                if (preWallSeg != null)
                {
                    // When consecutive segments do not touch, the gap is closed by an extra quad
                    // that carries material -1 instead of the lateral material.
                    if (!preWallSeg.p2.NearEqual(wallSeg.p1))
                    {
                        point1 = preWallSeg.p2.AddedToPoint(Thickness / 2, dir.PerpendicularedRight());
                        point2 = wallSeg.p1.AddedToPoint(Thickness / 2, dir.PerpendicularedRight());
                        Poly3 extraPolygon = new Poly3();
                        extraPolygon.Points.Add(new Vector3(point1, height));
                        extraPolygon.Points.Add(new Vector3(point2, height));
                        extraPolygon.Points.Add(new Vector3(point2, height + Height));
                        extraPolygon.Points.Add(new Vector3(point1, height + Height));
                        extraPolygon.Closed = true;
                        lists.Add(extraPolygon);
                        arraylist.Add(-1);
                        poly.Points.Add(point1);
                    }
                }
                point1 = wallSeg.p1.AddedToPoint(Thickness / 2, dir.PerpendicularedRight());
                point2 = wallSeg.p2.AddedToPoint(Thickness / 2, dir.PerpendicularedRight());
                Poly3 polygon = new Poly3();
                polygon.Points.Add(new Vector3(point1, height));
                polygon.Points.Add(new Vector3(point2, height));
                polygon.Points.Add(new Vector3(point2, height + Height));
                polygon.Points.Add(new Vector3(point1, height + Height));
                polygon.Closed = true;
                lists.Add(polygon);
                arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
                // Only each face's start point goes into the outline, so the outline follows the
                // faces in the order they are built.
                poly.Points.Add(point1);
                preWallSeg = wallSeg;
            }
            // end of right device
            point1 = point2;
            // The end face joins the last side 0 point to the first point of side 2's first
            // segment, which is offset along the other perpendicular.
            point2 = wallSides[2].Segments[0].p1.AddedToPoint(Thickness / 2, dir.Perpendiculared());
            Poly3 polyRightSeg = new Poly3();
            polyRightSeg.Points.Add(new Vector3(point1, height));
            polyRightSeg.Points.Add(new Vector3(point2, height));
            polyRightSeg.Points.Add(new Vector3(point2, height + Height));
            polyRightSeg.Points.Add(new Vector3(point1, height + Height));
            polyRightSeg.Closed = true;
            lists.Add(polyRightSeg);
            arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
            poly.Points.Add(point1);
            #endregion

            point1 = null;
            point2 = null;
            preWallSeg = null;
            wallSeg = null;
            #region left device
            // Side 2 repeats the same pattern using the opposite perpendicular.
            for (int i = 0; i < wallSides[2].Segments.Count; i++)
            {
                wallSeg = wallSides[2].Segments[i];
                if (preWallSeg != null)
                {
                    if (!preWallSeg.p2.NearEqual(wallSeg.p1))
                    {
                        point1 = preWallSeg.p2.AddedToPoint(Thickness / 2, dir.Perpendiculared());
                        point2 = wallSeg.p1.AddedToPoint(Thickness / 2, dir.Perpendiculared());
                        Poly3 extraPolygon = new Poly3();
                        extraPolygon.Points.Add(new Vector3(point1, height));
                        extraPolygon.Points.Add(new Vector3(point2, height));
                        extraPolygon.Points.Add(new Vector3(point2, height + Height));
                        extraPolygon.Points.Add(new Vector3(point1, height + Height));
                        extraPolygon.Closed = true;
                        lists.Add(extraPolygon);
                        arraylist.Add(-1);
                        poly.Points.Add(point1);
                    }
                }
                point1 = wallSeg.p1.AddedToPoint(Thickness / 2, dir.Perpendiculared());
                point2 = wallSeg.p2.AddedToPoint(Thickness / 2, dir.Perpendiculared());
                Poly3 polygon = new Poly3();
                polygon.Points.Add(new Vector3(point1, height));
                polygon.Points.Add(new Vector3(point2, height));
                polygon.Points.Add(new Vector3(point2, height + Height));
                polygon.Points.Add(new Vector3(point1, height + Height));
                polygon.Closed = true;
                lists.Add(polygon);
                arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
                poly.Points.Add(point1);
                preWallSeg = wallSeg;
            }
            // end of left device
            point1 = point2;
            // The closing face runs from side 2's last point back to the first side 0 point,
            // completing the loop.
            point2 = wallSides[0].Segments[0].p1.AddedToPoint(Thickness / 2, dir.PerpendicularedRight());
            Poly3 polyLeftSeg = new Poly3();
            polyLeftSeg.Points.Add(new Vector3(point1, height));
            polyLeftSeg.Points.Add(new Vector3(point2, height));
            polyLeftSeg.Points.Add(new Vector3(point2, height + Height));
            polyLeftSeg.Points.Add(new Vector3(point1, height + Height));
            polyLeftSeg.Closed = true;
            lists.Add(polyLeftSeg);
            arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
            int firstHight = poly.Points.Add(point1);
            #endregion
            // The collected outline becomes the top cap at height + Height. Its winding is then
            // set counterclockwise before it is used again for the bottom cap at the base height.
            poly.Closed = true;
            lists.Add(new Poly3(poly, height + Height));
            arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
            poly.Winding = Util.WindingRule.CounterClockwise;
            lists.Add(new Poly3(poly, height));
            arraylist.Add(Props.Materials[lateralMatID].VisuMaterialIndex);

            // Construct receives one material id per polygon, in the same order as lists.
            int[] matIds = new int[arraylist.Count];
            arraylist.CopyTo(matIds);
            Solid passSolid = new Solid();
            passSolid.Construct(lists, matIds);
            this.Solids.Add(passSolid);
        }
        #endregion

        public override object Clone()
        {
            // Clone gets a fresh guid and its own visualization materials, whereas CloneUndo only
            // uses the copy constructor.
            DivideRoomWall clone = new DivideRoomWall(this);
            clone.objectGuid = Guid.NewGuid();
            clone.Props.Materials.CloneOrInstantiateVisuMaterials();
            clone.Props.Materials.UpdateVisuMaterials(clone.visualizationMaterials);
            return clone;
        }

        public override object CloneUndo()
        {
            return new DivideRoomWall(this);
        }

        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // Adds the vector from p2 to p1, so p1 (0,0,0) and p2 (4,0,0) give (-4,0,0). The
            // method always returns true.
            int index = toggleOffsets.Add(centerLine.p1 - centerLine.p2);
            return true;
        }

        public override double GetVolume(params object[] options)
        {
            // A divide wall reports zero volume and area, and null for the detailed results.
            return 0;
        }

        public override VolumeResult GetVolumeResult(params object[] options)
        {
            return null;
        }

        public override double GetArea(params object[] options)
        {
            return 0;
        }

        public override AreaResult GetAreaResult(params object[] options)
        {
            return null;
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                // Three name cases come from resources; any other case falls through to the base
                // name.
                case TypeNameCase.UPPERCASESINGULAR: return ResourceHelper.GetString("DivideWallType_S");
                case TypeNameCase.UPPERCASEPLURAL: return ResourceHelper.GetString("prompt.DivideWallType");
                case TypeNameCase.LOWERCASESINGULAR: return ResourceHelper.GetString("DivideWallType_s");
            }
            return base.GetTypeName(nameCase);
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Without args no dialog is prepared. Otherwise the title is set and the pages are
            // added, then data events are processed for all pages, defaults for none and previews
            // only for the current page.
            if (args == null) return null;
            args.PageDialog.Text = ResourceHelper.GetString("DivideWallType_S");
            IList pages = AddDialogPages(args);
            args.PageDialog.DataEventHandling = PageEventHandlingType.PROCESS_ALL;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.PROCESS_NONE;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.PROCESS_ONLY_CURRENT_PAGE;
            return pages;
        }

        public override Solid HullSolid
        {
            get
            {
                // The solid is built on demand. If the wall has no length, Solids stays empty and
                // null is returned.
                if (Solids == null || Solids.Count == 0) ConstructSolidGeometry();
                return Solids.Count > 0 ? Solids[0] : null;
            }
        }
    }
}
