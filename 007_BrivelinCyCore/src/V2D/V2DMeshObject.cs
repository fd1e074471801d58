/*
 * Turns a scene node's triangle mesh, together with its child nodes, into a flat list of 2D line
 * segments in view coordinates, then draws, snaps to, selects, transforms, serializes and exports
 * those segments. The constructor picks one of two paths from the representation flags. One is a
 * quick pass that keeps front-facing triangles and outputs only the edges not cancelled by a
 * second face. The other feeds front-facing triangles to a HiddenLine calculation and splits its
 * polylines into segments. If neither path yields a line, the view-transformed world bounds become
 * a rectangle outline instead. meshLines and boundingBox are filled together during construction
 * and rebuilt together by Transform, and the drawing, snapping and export methods all read
 * meshLines.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Graphics2D;
using HiddenLine = Brivelin.CyMath.HiddenLine;

namespace Brivelin.CyCore.V2D
{
    [Serializable()]
    public class V2DMeshObject : V2DObject
    {
        public const int MaxMeshLinesPermit = 50;

        /// <summary>
        /// Never null after construction: the constructor substitutes a default LineProperties when
        /// none is passed.
        /// </summary>
        protected LineProperties lineProperties;
        /// <summary>
        /// Segments in view coordinates; the decomposition methods append to it, so it must start
        /// empty before they run.
        /// </summary>
        protected Line2List meshLines = new Line2List();
        /// <summary>
        /// Grown point by point alongside meshLines during construction; later edits made through
        /// MeshLines do not update it, only Transform recomputes it.
        /// </summary>
        protected V2DBoundingBox boundingBox = new V2DBoundingBox();
        /// <summary>
        /// Read only by the hidden-line decomposition during construction, so it is neither copied
        /// by the copy constructor nor serialized.
        /// </summary>
        private readonly bool removeAdjacentEdges = true;

        public V2DMeshObject(ISceneNode meshObject, Vector3 meshPosition, Matrix4 viewTrans, 
            LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags,
            ViewMan2D.Representation2D reprFlags)
            : base(behaviorFlags)
        {
            if (meshObject == null)
            {
                throw new BaseArgumentNullException("meshObject is null.");
            }
            if (meshPosition == null)
            {
                throw new BaseArgumentNullException("meshPosition is null.");
            }
            if (viewTrans == null)
            {
                throw new BaseArgumentNullException("viewTrans is null.");
            }
            this.lineProperties = lineProperties ?? new LineProperties();
            // removeAdjacentEdges is true only when MeshObjectsContour is set; the non-occluded path
            // ignores it.
            this.removeAdjacentEdges = (ViewMan2D.Representation2D.MeshObjectsContour == (reprFlags & ViewMan2D.Representation2D.MeshObjectsContour));

            // removeAdjacentEdges is set above before either decomposition runs, because the
            // hidden-line path reads it while collecting triangles.
            if (ViewMan2D.Representation2D.MeshObjectsExact == (reprFlags & ViewMan2D.Representation2D.MeshObjectsExact))
            {
                DecomposeSceneNodeOccluded(meshObject, meshPosition, viewTrans);
            }
            else
            {
                DecomposeSceneNode(meshObject, meshPosition, viewTrans);
            }
            // Fallback when decomposition produced nothing, for example when every face was culled
            // or skipped. The outline is built from the view-transformed world bounds corners,
            // which must not be empty.
            if (meshLines.Count == 0)
            {
                // Starts from an empty box so it holds only the outline points added below.
                boundingBox = new V2DBoundingBox();
                IBounds wbounds = meshObject.WorldBounds;
                if (wbounds.Empty)
                {
                    throw new BaseInvalidOperationException("The mesh bounds are not correct.");
                }
                Vector3 wbmin = wbounds.BoxMin;
                Vector3 wbmax = wbounds.BoxMax;
                // Only the two opposite corners are transformed, so the outline spans their x and
                // y values rather than the projection of all eight box corners.
                wbmin.Transform(viewTrans);
                wbmax.Transform(viewTrans);
                Vector2 p1 = new Vector2();
                Vector2 p2 = new Vector2();
                p1.x = wbmin.x;
                p1.y = wbmin.y;
                p2.x = wbmax.x;
                p2.y = wbmin.y;
                // Each of the four sides is added only if its ends differ, so a box that is flat
                // in x or y drops its zero-length sides.
                if (!Vector2.NearEqual(p1, p2))
                {
                    int result = this.meshLines.Add(
                        new Line2(wbmin.x, wbmin.y, wbmax.x, wbmin.y));
                }

                p1.x = wbmax.x;
                p1.y = wbmin.y;
                p2.x = wbmax.x;
                p2.y = wbmax.y;
                if (!Vector2.NearEqual(p1, p2))
                {
                    int result = this.meshLines.Add(
                        new Line2(wbmax.x, wbmin.y, wbmax.x, wbmax.y));
                }

                p1.x = wbmax.x;
                p1.y = wbmax.y;
                p2.x = wbmin.x;
                p2.y = wbmax.y;
                if (!Vector2.NearEqual(p1, p2))
                {
                    int result = this.meshLines.Add(
                        new Line2(wbmax.x, wbmax.y, wbmin.x, wbmax.y));
                }

                p1.x = wbmin.x;
                p1.y = wbmax.y;
                p2.x = wbmin.x;
                p2.y = wbmin.y;
                if (!Vector2.NearEqual(p1, p2))
                {
                    int result = this.meshLines.Add(
                        new Line2(wbmin.x, wbmax.y, wbmin.x, wbmin.y));
                }
                // After duplicates go, a flat box can still leave two reversed copies of one side.
                // Example: wbmin (0,5), wbmax (10,5) gives (0,5)-(10,5) and (10,5)-(0,5) while the
                // vertical sides are skipped. The check below then removes the second, leaving one
                // line.
                this.meshLines.RemoveDuplicates();
                if (this.meshLines.Count == 2)
                {
                    Line2 l1 = this.meshLines[0];
                    Line2 l2 = this.meshLines[1];
                    if (Vector2.NearEqual(l1.p1, l2.p2) && Vector2.NearEqual(l1.p2, l2.p1))
                        this.meshLines.Remove(l2);
                }

                // The box is grown from the final outline so it matches what is drawn.
                foreach (Line2 mline in this.meshLines)
                {
                    this.boundingBox.Add(mline.p1);
                    this.boundingBox.Add(mline.p2);
                }
            }
        }

        public V2DMeshObject(ISceneNode meshObject, Vector3 meshPosition, Matrix4 viewTrans, 
            LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags,
            ViewMan2D.Representation2D reprFlags, int priority) : this(meshObject, meshPosition, viewTrans, lineProperties, behaviorFlags, reprFlags)
        {
            // Runs after the main constructor has decomposed the mesh, so priority only overrides
            // the drawingPriority set by the base.
            this.drawingPriority = priority;
        }

        /// <summary>
        /// Builds its own line list, line properties and bounding box from the source's through
        /// their copy methods and constructors rather than reusing the source's fields.
        /// </summary>
        public V2DMeshObject(V2DMeshObject source) : base(source)
        {
            meshLines = source.meshLines.Copy();
            lineProperties = new LineProperties(source.lineProperties);
            boundingBox = new V2DBoundingBox(source.boundingBox);
        }

        /// <summary>
        /// The keys must match those written in GetObjectData.
        /// </summary>
        protected V2DMeshObject(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            meshLines = (Line2List)info.GetValue("meshLines", typeof(Line2List));
            boundingBox = (V2DBoundingBox)info.GetValue("boundingBox", typeof(V2DBoundingBox));
            lineProperties = (LineProperties)info.GetValue("lineProperties", typeof(LineProperties));
        }

        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            return this.boundingBox;
        }

        public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            V2DBoundingBox bounds = new V2DBoundingBox(GetBoundingBox(viewMan, viewMap));
            // The pen width is added in drawing units divided by 1000. GetBoundingBox returns the
            // stored box itself, so a copy is inflated and the stored bounds stay as they are.
            bounds.Inflate(this.lineProperties.Width / 1000.0);
            return bounds;
        }

        public override Line2List GetLines()
        {
            // Callers must handle null: lines are returned only when the object is visible or
            // drawn as selected-only.
            if (this.Visible || this.DrawSelectedOnly)
            {
                return this.meshLines.Copy();
            }
            return null;
        }

        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            if (viewMan2D == null)
            {
                throw new BaseArgumentNullException("viewMan2D is null.");
            }
            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan2D.ViewManDoc in null.");
            }
            // Objects flagged DontSaveToSymbol produce no BaseObject, and callers get null.
            if (this.DontSaveToSymbol)
            {
                return null;
            }
            
            Line2DProperties lineProps = new Line2DProperties(typeof(BaseMultiLines), 0, this.lineProperties);

            Line3List line3List = new Line3List();
            // Each 2D segment is lifted to a Line3 and converted from view coordinates to world
            // coordinates before it goes into one BaseMultiLines.
            foreach (Line2 line in this.meshLines)
            {
                int result = line3List.Add(
                    viewMan2D.ViewManCtoWC(new Line3(line)));
            }

            return new BaseMultiLines(viewMan2D.ViewManDoc, true, line3List, lineProps);
        }

        /// <summary>
        /// Maps each endpoint from view coordinates to device pixels and draws one GDI+ line per
        /// segment with the caller's pen, which the caller owns and disposes.
        /// </summary>
        private void DrawLineList(ViewMap2D viewMap, Graphics graphics, Pen pen)
        {
            foreach (Line2 line in this.meshLines)
            {
                Point tl = viewMap.ViewManCtoDC(line.p1);
                Point br = viewMap.ViewManCtoDC(line.p2);
                graphics.DrawLine(pen, tl, br);
            }
        }

        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
        {
            if (Visible == false)
            {
                return;
            }
            // In selected-only mode the object is drawn here only when it is also highlighted-only
            // and has a highlighted owner. Otherwise it is left to DrawSelected.
            if (this.DrawSelectedOnly)
            {
                if (this.DrawHighlightedOnly)
                {
                    if (this.owner == null || !this.owner.IsHighlighted)
                    {
                        return;
                    }
                }
                else
                {
                    return;
                }
            }
            // A highlighted-only object with no owner is still drawn; only a non-highlighted owner
            // suppresses it.
            if (this.DrawHighlightedOnly && this.owner != null && !this.owner.IsHighlighted)
            {
                return;
            }
            Color color = this.lineProperties.LineColor;
            // Pale is applied after Highlighted, so with both flags set the highlight color is
            // faded rather than the line color.
            if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted))
            {
                color = DrawUtil.HighlightColor;
            }
            if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale))
            {
                color = DrawUtil.PaleColorFrom(color);
            }
            // A GDI+ pen of width 0 draws the thinnest line regardless of scale, so the stored
            // line width affects only GetDrawingRect.
            using (Pen pen = new Pen(color, 0f))
            {
                this.DrawLineList(viewMap, graphics, pen);
            }
        }

        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
        {
            // Skipped only when the object is neither visible nor in selected-only mode.
            if (!this.Visible && !this.DrawSelectedOnly)
            {
                return;
            }
            // DrawAlwaysNormal keeps the object's own color even when it is selected; otherwise
            // the selection color from the application settings is used.
            if (!this.DrawAlwaysNormal)
            {
                using (Pen pen = new Pen(Application.Settings.Selection.SelectionColor, 0f))
                {
                    this.DrawLineList(viewMap, graphics, pen);
                }
            }
            else
            {
                using (Pen pen = new Pen(this.lineProperties.LineColor, 0f))
                {
                    this.DrawLineList(viewMap, graphics, pen);
                }
            }
        }

        /// <summary>
        /// Finds the segment endpoint nearest to point within distance, inclusive, and copies it
        /// into snapPoint when one is given. invalid turns true at the first candidate found. Ties
        /// keep the earlier endpoint. Example: point (0,0), distance 2, endpoints (1,0) and then
        /// (0,1.5) gives (1,0), because 1.5 is not less than 1.
        /// </summary>
        public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
        {
            bool invalid = false;
            double d = 0.0;
            Vector2 vResult = null;
            // Shared endpoints of adjacent segments are tested once per segment, which cannot
            // change the result since only strictly closer points replace the current one.
            foreach (Line2 line in this.meshLines)
            {
                Vector2 vector = line.p1;
                double dist = point.GetDistanceTo(vector);
                if (distance >= dist)
                {
                    if (!invalid)
                    {
                        d = dist;
                        vResult = vector;
                        invalid = true;
                    }
                    else if (dist < d)
                    {
                        d = dist;
                        vResult = vector;
                    }
                }
                vector = line.p2;
                dist = point.GetDistanceTo(vector);
                if (distance >= dist)
                {
                    if (!invalid)
                    {
                        d = dist;
                        vResult = vector;
                        invalid = true;
                    }
                    else if (dist < d)
                    {
                        d = dist;
                        vResult = vector;
                    }
                }
            }
            if (invalid)
            {
                if (snapPoint != null)
                {
                    snapPoint.CopyValuesFrom(vResult);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Snaps to the nearest perpendicular foot that lies within a segment's extent and within
        /// distance. The winning segment is copied into snapLine and the foot into snapPoint when
        /// they are non-null.
        /// </summary>
        public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
        {
            bool invalid = false;
            double d = 0.0;
            Vector2 vResult = null;
            Line2 lResult = null;

            foreach (Line2 line in this.meshLines)
            {
                Vector2 vector = line.PerpendicularPoint(point);
                // Points whose foot falls outside a segment never snap to that segment, even when
                // they are near one of its endpoints.
                if (line.OnLineSegment(vector))
                {
                    double dist = point.GetDistanceTo(vector);
                    if (distance >= dist)
                    {
                        if (!invalid)
                        {
                            d = dist;
                            vResult = vector;
                            lResult = line;
                            invalid = true;
                        }
                        else if (d > dist)
                        {
                            d = dist;
                            vResult = vector;
                            lResult = line;
                        }
                    }
                }
            }
            if (invalid)
            {
                if (snapPoint != null)
                {
                    snapPoint.CopyValuesFrom(vResult);
                }
                if (snapLine != null)
                {
                    lResult.CopyValuesTo(snapLine);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// distance works both ways: it is the search radius on entry and, on a hit, it is replaced
        /// by the actual distance to the nearest segment so callers can compare objects. The
        /// scratch hit line is discarded.
        /// </summary>
        public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
        {
            Line2 hit = new Line2();
            Vector2 snapPoint = new Vector2();
            double distTemp = distance;

            if (this.SnapToLine(viewMap, point, hit, snapPoint, distTemp))
            {
                distance = point.GetDistanceTo(snapPoint);
                return true;
            }
            return false;
        }

        public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
        {
            return false;
        }

        public override Object Clone()
        {
            return new V2DMeshObject(this);
        }

        /// <summary>
        /// Transforms the segments in place and rebuilds the box from them so the two stay
        /// consistent. The stored line width is left as it is.
        /// </summary>
        public override void Transform(Matrix4 matrix)
        {
            this.meshLines.Transform(matrix);
            this.boundingBox = new V2DBoundingBox(this.meshLines.GetBBox());
        }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("meshLines", this.meshLines);
            info.AddValue("boundingBox", this.boundingBox);
            info.AddValue("lineProperties", this.lineProperties);
        }

        /// <summary>
        /// Returns the stored instance, so changes made through it affect this object's drawing and
        /// export directly.
        /// </summary>
        public LineProperties LineProps
        {
            get
            {
                return this.lineProperties;
            }
        }

        /// <summary>
        /// Returns the live list. Adding or moving lines through it leaves boundingBox stale until
        /// Transform is called.
        /// </summary>
        public Line2List MeshLines
        {
            get
            {
                return this.meshLines;
            }
        }

        #region Decompose SceneNodeP1

        /// <summary>
        /// Undirected edge between two display-list vertex indices, used as a Hashtable key.
        /// </summary>
        private struct EdgeKey
        {
            public int V1;
            public int V2;

            public override int GetHashCode()
            {
                // XOR is symmetric, so reversed keys that Equals treats as equal also hash equal.
                // Example: (3,7) and (7,3) both hash to 4.
                return (this.V1 ^ this.V2);
            }

            public override bool Equals(Object obj)
            {
                if (obj == null)
                {
                    return false;
                }
                if (this.GetType() != obj.GetType())
                {
                    return false;
                }
                EdgeKey mt = (EdgeKey)obj;
                // Equality ignores direction, so the same edge walked the other way by a
                // neighbouring face matches.
                return (this.V1 == mt.V1 && this.V2 == mt.V2) ||
                    (this.V1 == mt.V2 && this.V2 == mt.V1);
            }
        }

        /// <summary>
        /// Quick path: keeps edges used an odd number of times by front-facing faces of one node,
        /// then recurses into children with the same view transform. Each node composes its own
        /// world transform with the view transform.
        /// </summary>
        private void DecomposeSceneNode(ISceneNode meshObject, Vector3 meshPosition, Matrix4 viewTransform)
        {
            if (meshObject == null || meshPosition == null || viewTransform == null)
            {
                return;
            }

            IDisplayList displayList = meshObject.DisplayList;

            if (displayList != null)
            {
                Matrix4 meshTransform = meshObject.WorldTransform.Matrix * viewTransform;
                // Edge set for this node only, so edges shared across different child nodes do not
                // cancel each other.
                Hashtable adjEdg = new Hashtable();
                int[] face = new int[3];
                Vector3 v1 = new Vector3();
                Vector3 v2 = new Vector3();
                Vector3 v3 = new Vector3();

                for (int i = 0; i < displayList.FaceCount; ++i)
                {
                    displayList.GetFace(i, ref face[0], ref face[1], ref face[2]);
                    // Faces with a negative vertex index are skipped entirely.
                    if (face[0] < 0 || face[1] < 0 || face[2] < 0)
                    {
                        continue;
                    }
                    displayList.GetVertex(face[0], v1);
                    displayList.GetVertex(face[1], v2);
                    displayList.GetVertex(face[2], v3);
                    v1.Transform(meshTransform);
                    v2.Transform(meshTransform);
                    v3.Transform(meshTransform);

                    // Back-face culling: only triangles whose transformed normal has positive z
                    // contribute edges.
                    if (new Triangle3(v1, v2, v3).Normal.z <= 0)
                    {
                        continue;
                    }

                    for (int j = 0; j < 3; ++j)
                    {
                        EdgeKey mt = new EdgeKey();
                        mt.V1 = face[j];
                        mt.V2 = face[(j + 1) % 3];
                        // Toggle: an edge seen once is added and a second sighting removes it.
                        // Example: faces (0,1,2) and (2,1,3) share edge 1-2, so it cancels, and
                        // four outline edges remain. An edge used by three faces reappears.
                        if (adjEdg.Contains(mt))
                        {
                            adjEdg.Remove(mt);
                        }
                        else
                        {
                            adjEdg.Add(mt, mt);
                        }
                    }
                }

                // The surviving edges are read back from the display list and transformed again,
                // since only indices were stored.
                foreach (DictionaryEntry de in adjEdg)
                {
                    EdgeKey mt = (EdgeKey)de.Value;
                    displayList.GetVertex(mt.V1, v1);
                    displayList.GetVertex(mt.V2, v2);
                    v1.Transform(meshTransform);
                    v2.Transform(meshTransform);
                    double dx = v2.x - v1.x;
                    double dy = v2.y - v1.y;
                    // Drops edges whose projected squared length is at most about 1e-10, for
                    // example edges seen end-on, so no zero-length lines are stored.
                    if (((dx * dx) + (dy * dy)) > 1.0000000000000002e-10)
                    {
                        this.boundingBox.Add(v1.x, v1.y);
                        this.boundingBox.Add(v2.x, v2.y);
                        int result = this.meshLines.Add(
                            new Line2(v1.x, v1.y, v2.x, v2.y));
                    }
                }
            }

            for (int i = 0; i < meshObject.ChildCount; ++i)
            {
                ISceneNode child = meshObject.GetChild(i);
                this.DecomposeSceneNode(child, meshPosition, viewTransform);
            }
        }

        /// <summary>
        /// Hidden-line path: gathers the front-facing triangles of this node into triList, marks
        /// edge visibility and hands every triangle to hiddenlineCalc, then recurses into children
        /// with the same calculator.
        /// </summary>
        private void DecomposeSceneNode(ISceneNode meshObject, Matrix4 viewTransform, HiddenLine.HiddenLine hiddenlineCalc)
        {
            if (meshObject == null || viewTransform == null)
            {
                return;
            }

            IDisplayList displayList = meshObject.DisplayList;

            if (displayList != null)
            {
                Matrix4 meshTransform = meshObject.WorldTransform.Matrix * viewTransform;
                bool isIdentityTransform = viewTransform.Equals(Matrix4.identityMatrix);
                int[] face = new int[3];
                Vector3 v1 = new Vector3();
                Vector3 v2 = new Vector3();
                Vector3 v3 = new Vector3();
                Triangle3List triList = new Triangle3List();

                for (int i = 0; i < displayList.FaceCount; ++i)
                {
                    displayList.GetFace(i, ref face[0], ref face[1], ref face[2]);
                    if (face[0] < 0 || face[1] < 0 || face[2] < 0)
                    {
                        continue;
                    }
                    displayList.GetVertex(face[0], v1);
                    displayList.GetVertex(face[1], v2);
                    displayList.GetVertex(face[2], v3);
                    v1.Transform(meshTransform);
                    v2.Transform(meshTransform);
                    v3.Transform(meshTransform);

                    // When the view transform equals the identity, every vertex has z negated
                    // before the triangle is built; x and y are untouched, so the z values given
                    // to the hidden-line calculation are mirrored in that case.
                    if (isIdentityTransform)
                    {
                        v1.z *= -1;
                        v2.z *= -1;
                        v3.z *= -1;
                    }

                    Triangle3 triangle = new Triangle3(v1, v2, v3);
                    if (triangle.Normal.z <= 0)
                    {
                        continue;
                    }
                    triList.Add(triangle);
                }
                // Find neighbours and examine.
                if (this.removeAdjacentEdges)
                {
                    HiddenLine.TriangleNeighbours.FindNeighbours(triList);
                }

                foreach (Triangle3 actTri in triList)
                {
                    // A set flag on edge 0, 1 or 2 means the edge is not shown, which is how
                    // shared interior edges are kept out of the contour drawing.
                    bool showEdge1 = !HiddenLine.TriangleNeighbours.TriangleGetFlag(actTri, 0);
                    bool showEdge2 = !HiddenLine.TriangleNeighbours.TriangleGetFlag(actTri, 1);
                    bool showEdge3 = !HiddenLine.TriangleNeighbours.TriangleGetFlag(actTri, 2);

                    bool hiddenLineStatus = hiddenlineCalc.AddTriangle(
                        actTri.p1, actTri.p2, actTri.p3, showEdge1, showEdge2, showEdge3, false, null);
                }
            }

            for (int i = 0; i < meshObject.ChildCount; ++i)
            {
                ISceneNode child = meshObject.GetChild(i);
                DecomposeSceneNode(child, viewTransform, hiddenlineCalc);
            }
        }

        #endregion

        #region Decompose SceneNodeP2

        /// <summary>
        /// Runs the hidden-line path for the whole node tree with one calculator in millimetre
        /// units, then splits each resulting polyline into consecutive segments.
        /// </summary>
        private void DecomposeSceneNodeOccluded(ISceneNode meshObject, Vector3 meshPosition, Matrix4 viewTransform)
        {
            if (meshObject == null || meshPosition == null || viewTransform == null)
            {
                return;
            }

            // One calculator is shared by the whole recursion so triangles from different child
            // nodes can occlude one another.
            HiddenLine.HiddenLine hiddenLineCalc = new HiddenLine.HiddenLine(HiddenLine.eUnitOfMeasurement.mm);
            this.DecomposeSceneNode(meshObject, viewTransform, hiddenLineCalc);

            foreach (Poly2 resultedPoly in hiddenLineCalc.Compute())
            {
                // A polyline of n points yields n-1 segments. Example: 4 points give 3 segments;
                // no segment is added from the last point back to the first.
                for (int i = 1; i < resultedPoly.Points.Count; ++i)
                {
                    int start = i - 1;
                    Vector2 v1 = new Vector2(resultedPoly.Points[start].x, resultedPoly.Points[start].y);
                    Vector2 v2 = resultedPoly.Points[i];
                    // The box grows with every endpoint, in step with the lines added to
                    // meshLines.
                    this.boundingBox.Add(v1.x, v1.y);
                    this.boundingBox.Add(v2.x, v2.y);
                    int result = this.meshLines.Add(new Line2(v1, v2));
                }
            }
        }
        #endregion 
    }
}
