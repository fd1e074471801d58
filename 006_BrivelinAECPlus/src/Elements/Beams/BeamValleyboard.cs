/*
 * Models a roof valley board beam and builds its NC beam node from a roof edge. It stores the edge
 * line and a support-plane normal, and serializes both. GetNcNode is the entry point:
 * ComputePlacingParameter first fills EdgeCoords, cutPlaneMat and supPlaneMat from the edge and
 * its two surfaces. Then BeamFromPlane handles two flat surfaces, and CreateBeam handles a curved
 * parent surface; both read those matrices. The single-edge CreateAndInsert shows the properties
 * dialog and builds the node. It then records an undo entry for the whole roof shape, attaches the
 * beam to its roof section, and rebuilds and reinserts the shape. When the beam sits under a roof
 * shape, rebuilds and property edits go to that shape.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using GarmeZo;
using Brivelin.CyNcStruct.CAM;
using Brivelin.AECPlus.BatiRoof;

namespace Brivelin.AECPlus.Elements.Beams
{
    [Serializable()]
    public class BeamValleyBoard : AECNcNodeElement
    {
        /// <summary>
        /// Backing store for EdgeCoords. After ComputePlacingParameter, p1 is the lower endpoint in
        /// z. An edge with no rise is stored reversed.
        /// </summary>
        Line3 edgeCoords = new Line3();
        /// <summary>
        /// Unnormalized z axis of supPlaneMat. It is serialized under "P1" and transformed along
        /// with the element.
        /// </summary>
        public Vector3 planeNormal = new Vector3();
        /// <summary>
        /// Frame of the parent surface's crease. It is not serialized or copied, so it is valid
        /// only after ComputePlacingParameter runs on this same instance.
        /// </summary>
        Matrix34 cutPlaneMat;
        /// <summary>
        /// Frame of the neighbour surface's crease, used as the support plane. Like cutPlaneMat, it
        /// is not serialized or copied.
        /// </summary>
        Matrix34 supPlaneMat;

        #region Constructors

        /// <summary>
        /// Creates an unplaced beam. The edge and the two plane matrices keep their defaults until
        /// ComputePlacingParameter is called.
        /// </summary>
        public BeamValleyBoard(Document doc, BeamValleyBoardProperties properties) : base(doc, properties, true) { }

        /// <summary>
        /// Clones the edge line and normal so the copy and the source do not share these mutable
        /// geometry objects. The plane matrices are not carried over.
        /// </summary>
        public BeamValleyBoard(BeamValleyBoard src)
            : base(src)
        {
            EdgeCoords = src.EdgeCoords.Clone() as Line3;
            planeNormal = src.planeNormal.Clone() as Vector3;
        }

        /// <summary>
        /// Deserialization reads the keys "LN" and "P1". These must stay identical to the keys
        /// written in GetObjectData.
        /// </summary>
        public BeamValleyBoard(System.Runtime.Serialization.SerializationInfo info, 
            System.Runtime.Serialization.StreamingContext context) : base(info, context) 
        {
            EdgeCoords = (Line3)info.GetValue("LN", typeof(Line3));
            planeNormal = (Vector3)info.GetValue("P1", typeof(Vector3));
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, 
            System.Runtime.Serialization.StreamingContext context) 
        {
            base.GetObjectData(info, context);
            info.AddValue("LN", EdgeCoords);
            info.AddValue("P1", planeNormal);
        }

        /// <summary>
        /// clone method
        /// </summary>
        /// <returns> the coppied BeamValleyBoard</returns>
        public override object Clone()
        {
            // Clone gives the copy a fresh Guid so it counts as a distinct object. CloneUndo skips
            // that step.
            BeamValleyBoard clone = new BeamValleyBoard(this);
            clone.objectGuid = Guid.NewGuid();
            return clone;
        }
        /// <summary>
        /// clone method for undo
        /// </summary>
        /// <returns> the coppied BeamValleyBoard</returns>
        public override object CloneUndo()
        {
            return new BeamValleyBoard(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Plural and default cases return the same resource key.
            switch (nameCase)
            {
                case TypeNameCase.Plural: return ResourceHelper.GetString("CommonStructure.陆载Beam");
                case TypeNameCase.Singular: return ResourceHelper.GetString("CommonStructure.单载beam");
                default: return ResourceHelper.GetString("CommonStructure.陆载Beam");
            }
        }

        /// <summary>
        /// Under a roof shape, any reason other than Changed routes undo, update and update-data
        /// delegates to this beam. Rebuild goes to the roof shape, and no transformed-tree delegate
        /// is set. With no roof shape, or on Changed, the base wiring is used.
        /// </summary>
        public override void InitDelegates(TreeMutationReason reason)
        {
            BaseRoofShape roofShape = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
            if(roofShape !=null)
            {
                if (reason == TreeMutationReason.Changed)
                {
                    base.InitDelegates(reason);
                }
                else {
                    Tree.SetUndoEntryDelegate = this;
                    Tree.SetUpdateDelegates = this;
                    Tree.SetRebuildDelegates = roofShape;
                    Tree.SetTransformedTreeDelegate = null;
                    Tree.SetGetUpdateDataDelegate = this;
                }
            }
            else
            {
                base.InitDelegates(reason);
            }
        }

        public override void RebuildTree(AECElement sender, object data)
        {
            base.RebuildTree(sender, data);
        }

        public override object GetRebuildElement(object sender, TreeMutationReason reason)
        {
            // Rebuild requests resolve to the enclosing roof shape when there is one, so the whole
            // roof is rebuilt rather than the beam alone.
            object baseShape = FindParent(typeof(BaseRoofShape)) as AECElement;
            return baseShape != null ? baseShape : base.GetRebuildElement(sender, reason);
        }

        #endregion
        #region 原直梁创建代码

        /// <summary>
        /// Builds the placement matrix for a beam on a flat support plane. It also outputs the saw
        /// reference point and the cut plane in world space. It reads EdgeCoords, cutPlaneMat and
        /// supPlaneMat, so ComputePlacingParameter must run first. It returns null, with both
        /// outputs null, if anything throws.
        /// </summary>
        Matrix34 CreateNodeBeam(out Vector3 hipRigePt, out PlanePN cutPlane)
        {
            hipRigePt = null;
            cutPlane = null;

            try
            {
                double beamHeight = BeamProperties.Height;
                double beamWidth = BeamProperties.Width;
                double editionBeamHeight = BeamProperties.EditionHeight;

                double WidthOffset = 0;
                double heightOffset = 0;

                double beamRotateAngle = Math.PI / 2;
                Vector3 afterP1 = EdgeCoords.p1;
                Vector3 afterP2 = EdgeCoords.p2;
                
                Vector3 p1P2 = afterP2 - afterP1;
                // Makes afterP1 the lower endpoint so that p1P2 always points upward in z.
                if (p1P2.z < 0)
                {
                    afterP1 = EdgeCoords.p2;
                    afterP2 = EdgeCoords.p1;
                    p1P2 = afterP2 - afterP1;
                }
                // When the edge direction crossed with the support normal has a positive z, the
                // beam sits on the other side. The 90° roll is then reversed to -90°, and
                // heightOffset becomes -width.
                if (Vector3.CrossProduct(p1P2, supPlaneMat.MultNormalNotNormalize(Vector3.unitZ)).z > 0)
                {
                    WidthOffset = 0;
                    heightOffset = -beamWidth;
                    beamRotateAngle *= -1;
                }

                double floatHeight = p1P2.Length;

                // Expresses both endpoints in the support-plane frame, with afterP2OnSup taken
                // relative to afterP1. rotateX is the edge heading in that plane. For example,
                // afterP2OnSup = (0, 2, h) gives rotateX = π/2.
                Matrix34 invSupPlaneMat = Matrix34.Invert(supPlaneMat);
                Vector3 afterP1OnSup = invSupPlaneMat.MultPoint(afterP1);
                Vector3 afterP2OnSup = invSupPlaneMat.MultPoint(afterP2) - afterP1OnSup;
                double rotateX = Util.Atan2(afterP2OnSup.y, afterP2OnSup.x);

                // World-space cut plane: it passes through the parent frame origin with normal
                // along that frame's z axis. It is returned to the caller for the saw cut and also
                // transformed into the support frame.
                cutPlane = new PlanePN(cutPlaneMat.Origin, 
                    cutPlaneMat.MultNormalNotNormalize(new Vector3(0, 0, 1)));

                PlanePN invCutPlane = PlanePN.Trans(cutPlane, invSupPlaneMat);
                // Without a cut along the edge, the reference ray is raised by one beam width.
                if (BeamProperties.CutAlong == false)
                {
                    editionBeamHeight += beamWidth;
                }

                // A ray along the support x axis, at the adjusted height above the lower endpoint,
                // meets the cut plane. From that hit point, a second ray along the edge direction
                // is intersected with the vertical plane through the first ray's origin. The x and
                // y of that point become the beam's origin.
                RayXYZ hipRigeRayBg = new RayXYZ(false, 
                    new Vector3( afterP1OnSup.x, afterP1OnSup.y, editionBeamHeight), 
                    new Vector3(1.0, 0, 0));
                Vector3 cross = hipRigeRayBg.InterSection(invCutPlane);
                Vector3 directionXY = Vector3.Normalize(new Vector3(afterP2OnSup.x, afterP2OnSup.y, 0));
                PlanePN planeDir = new PlanePN(new Vector3(hipRigeRayBg.Org), directionXY);
                Vector3 rotateOrigin = new RayXYZ(false, cross,
                    Vector3.Normalize(afterP2OnSup)).InterSection(planeDir);
                Vector3 originPoint = Vector3.PiercingVertialWidthPlane(
                    new Vector3(afterP1OnSup.x, afterP1OnSup.y, 0) * new Vector3(-afterP2OnSup.y, afterP2OnSup.x, 0),
                    invCutPlane.Point, invCutPlane.Normal);

                // The z of the translation is EditionHeight + width + heightOffset. For example,
                // with width 0.1 and EditionHeight 0.2 this is 0.3 normally and 0.2 when the roll
                // is reversed.
                Matrix34 roofMat =
                /* 旋转90度 to vertical */
                Matrix34.RotationX(beamRotateAngle) *
                /* 移动到width中心 */
                Matrix34.Translation(0, WidthOffset, 0) *
                /* 根据斜边方向对齐梁 */
                Matrix34.RotationZ(Util.Cos(-rotateX), Util.Sin(-rotateX)) *
                /* 移动梁到屋脊线中心 */
                Matrix34.Translation(rotateOrigin.x, rotateOrigin.y, BeamProperties.EditionHeight + beamWidth + heightOffset) *
                /* 拷贝平面上的方向 */
                supPlaneMat;

                // The saw reference point is the local origin, or (0, width/2, 0) when reversed,
                // mapped to world space.
                hipRigePt = roofMat.MultPoint(new Vector3(0, -heightOffset / 2, 0));

                return roofMat;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Creates a straight beam node in a new NcTree using the matrix from CreateNodeBeam. The
        /// node takes the full EdgeCoords length and the property width and height. It returns null
        /// if the matrix or node cannot be made.
        /// </summary>
        NcNode BeamFromPlane()
        {
            try
            {
                Vector3 hipRigePt = null;
                PlanePN cutPlane = null;

                Matrix34 roofMat = CreateNodeBeam(out hipRigePt, out cutPlane);
                if (roofMat != null)
                {
                    BeamValleyBoardProperties props = BeamProperties;
                    NcTree tree = new NcTree();

                    double length = EdgeCoords.Length;
                    NcNode node =
                        tree.Root.CreateBeamNode(true, props.Name, roofMat,
                          eAxisPosture.ePosture_XY,
                          length, props.Width, props.Height, 0);
                    if (node != null)
                    {
                        node.Attributes.CopyValuesFrom(props.Bough.Attributes);
                        // Tags the node with the same type code that CreateBeam uses.
                        node.Typ = 10021;
                        // With CutAlong set, a valley/hip/ridge saw is placed on the node at the
                        // reference point against the cut plane.
                        if (props.CutAlong)
                        {
                            NcNode leftCutter = CncSaws.CNC_PlaceSawValleyHipRidge(node, hipRigePt, cutPlane, null);
                        }
                    }
                    return node;
                }
                return null;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }
        #endregion

        #region 分段单梁创建代码
        /// <summary>
        /// An edge qualifies for the run only when its info has TypeID 8 or 9. Null info never
        /// qualifies.
        /// </summary>
        static bool IsEdgeLineEq(GarmeZoEdgeInfo edge)
        {
            if (edge == null) return false;

            return edge.TypeID == 8 ||
                   edge.TypeID == 9;
        }

        /// <summary>
        /// Runs only when either surface of the root edge is curved; otherwise it returns null. It
        /// collects the consecutive qualifying edges around rootEdge in edge-list order, then
        /// appends the last edge's P2 as the closing point. Any exception, including an empty run,
        /// is logged and yields null.
        /// </summary>
        static internal Vector3List GetEqualizeDegreeLines(GarmeZoEdge rootEdge, GarmeZoSurface surface)
        {
            try
            {
                GarmeZoEdgeInfo rootInfo = rootEdge.Info;
                Vector3List outList;
                if (rootInfo.ParentSurface.IsCurved || rootInfo.NeighbourSurface.IsCurved)
                {
                    outList = new Vector3List();
                    var roofEdges = surface.GetEdgeList(false);
                    int rootEdgeIndex = roofEdges.IndexOf(rootEdge);

                    if (rootEdgeIndex < 0)
                    {
                        throw new Exception("Don't find the rootEdge in  surface!");
                    }

                    Vector3List leftList1 = new Vector3List();
                    int leftEdgeIndex = rootEdgeIndex;
                    // Walks backward from the root edge while edges qualify. leftEdgeIndex ends at
                    // the first edge of the run.
                    for (int i = rootEdgeIndex; i >= 0; i--)
                    {
                        GarmeZoEdge edge = roofEdges[i] as GarmeZoEdge;
                        if (IsEdgeLineEq(edge.Info) == false)
                        {
                            break;
                        }

                        int index = leftList1.Add(edge);
                        leftEdgeIndex = i;
                    }
                    
                    // The backward walk collected edges in reverse, so they are re-added from last
                    // to first to restore edge order.
                    for (int i = leftList1.Count - 1; i >= 0; i--)
                    {
                        int index = outList.Add(leftList1[i]);
                    }

                    int rightEdgeIndex = rootEdgeIndex + 1;
                    // Walks forward from the edge after the root, using surface.Points.Count as
                    // the edge count.
                    while (rightEdgeIndex < surface.Points.Count)
                    {
                        GarmeZoEdge edge = roofEdges[rightEdgeIndex] as GarmeZoEdge;
                        if (IsEdgeLineEq(edge.Info) == false)
                        {
                            break;
                        }

                        int index = outList.Add(edge);
                        rightEdgeIndex++;
                    }

                    // If the forward walk reached the end, it wraps to index 0 and stops before
                    // leftEdgeIndex, so no edge is added twice. For example, with six edges, root
                    // 4, and qualifying edges 3, 4, 5, 0, the result is 3, 4, 5, 0 followed by the
                    // P2 of edge 0.
                    if (rightEdgeIndex >= surface.Points.Count)
                    {
                        rightEdgeIndex = 0;
                        while (rightEdgeIndex < leftEdgeIndex)
                        {
                            GarmeZoEdge edge = roofEdges[rightEdgeIndex] as GarmeZoEdge;
                            if (IsEdgeLineEq(edge.Info) == false)
                            {
                                break;
                            }

                            int index = outList.Add(edge);
                            rightEdgeIndex++;
                        }
                    }

                    GarmeZoEdge lastEdge = outList[outList.Count - 1] as GarmeZoEdge;
                    outList.Add(lastEdge.P2);
                }
                else
                {
                    outList = null;
                }

                return outList;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Builds a profiled beam for a curved parent surface. It projects each point of the
        /// qualifying edge run along the crease sweep vector onto the raised support plane. If
        /// GetEqualizeDegreeLines returns null, indexing points throws, and the method returns null
        /// after logging.
        /// </summary>
        NcNode CreateBeam(GarmeZoEdge edge, GarmeZoSurface surface, GarmeZoSurface surface2)
        {
            try
            {
                BeamValleyBoardProperties props = BeamProperties;
                Vector3List points = GetEqualizeDegreeLines(edge, surface);
                GarmeZoEdge firsEdge = points[0] as GarmeZoEdge;

                foreach (GarmeZoEdge item in points)
                {
                    if (item.Info.NeighbourSurface != null)
                    {
                        GarmeZoSurface neighbor = item.Info.NeighbourSurface;
                        break;
                    }
                }

                // Marks every qualifying edge in the run with TypeID 9. This changes the shared
                // edge info, not a copy.
                foreach (GarmeZoEdge item in points)
                {
                    if (IsEdgeLineEq(item.Info))
                    {
                        item.Info.TypeID = 9;
                    }
                }

                // The support frame is lifted by EditionHeight. Its plane is later displaced by
                // one beam width before the rays are intersected with it.
                Matrix34 supTopPlaneMat =
                    Matrix34.Translation(0, 0, props.EditionHeight) * supPlaneMat;
                Matrix34 inverSurfaceMat = Matrix34.Invert(supTopPlaneMat);
                PlanePN topSupPlane = new PlanePN(supTopPlaneMat.Origin,
                    supTopPlaneMat.MultNormalNotNormalize(new Vector3(0, 0, 1)));
                Vector2 beamSize = new Vector2(props.Width, props.Height);
                Vector3 rayDir = surface.Crease.SweepVector;
                Vector3 rayDir2 = inverSurfaceMat.MultNormalNotNormalize(rayDir);
                RayXYZArray rayXyzs = new RayXYZArray();
                foreach (Vector3 point in points)
                {
                    rayXyzs.Add(new RayXYZ(false, point, rayDir));
                }

                topSupPlane.InParallelDisplace(props.Width);

                points = new Vector3List();
                foreach (RayXYZ ray in rayXyzs.Rays)
                {
                    int index = points.Add(ray.InterSection(topSupPlane));
                }

                // Projects the first and last hit points into the lifted frame and flattens them
                // to z = 0. The frame is then realigned along the org-to-end direction. A span
                // shorter than 0.1 produces no beam.
                Vector3 len;
                {
                    Vector3 org = inverSurfaceMat.MultPoint(points[0]);
                    Vector3 end = inverSurfaceMat.MultPoint(points[points.Count - 1]);
                    org.z = end.z = 0;
                    supTopPlaneMat = Matrix34.FromTwoPoints(org, end) * supTopPlaneMat;
                    len = end - org;
                    if (len.Length < 0.1)//禁止过窄的beam
                    {
                        return null;
                    }
                }

                Vector3 start = rayXyzs.Item(0).Org;
                Vector3 finish = rayXyzs.Item(rayXyzs.Count - 1).Org;
                NcNode xTimberNode = new NcTree().Root.CreateBeamNode(true,
                    ResourceHelper.GetString("CommonStructure.斜梁"), supTopPlaneMat,
                              len.Length,
                              points,
                              eAxisPosture.ePosture_XZ,
                              props.Width, props.Height, 0,
                              true);

                // Links the objects for later lookup: the node's Tag is a ray from the first to
                // the last original point, that ray's Tag is the first edge, and the ray origin's
                // Tag points back to the node.
                RayXYZ rayXyz = new RayXYZ(true, start, finish);
                rayXyz.Tag = firsEdge;

                xTimberNode.Tag = rayXyz;
                xTimberNode.Attributes.CopyValuesFrom(props.Bough.Attributes);
                xTimberNode.Typ = 10021;
                rayXyz.Org.Tag = xTimberNode;
                return xTimberNode;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Chooses the builder from the surface types. Both flat uses BeamFromPlane, and a curved
        /// parent with a flat neighbour uses CreateBeam. Every other combination returns null.
        /// Because of short-circuiting, ComputePlacingParameter runs only in the qualifying
        /// branches, just before the builder that needs it.
        /// </summary>
        public NcNode GetNcNode(GarmeZoEdge edge)
        {
            try
            {
                GarmeZoEdgeInfo edgeInfo = edge.Info;

                if (edgeInfo.ParentSurface.IsCurved == false && 
                   (edgeInfo.NeighbourSurface.IsCurved == false && ComputePlacingParameter(edge)))
                {
                    return BeamFromPlane();
                }
                else if(edgeInfo.ParentSurface.IsCurved == true)
                {
                    if(edgeInfo.NeighbourSurface.IsCurved == false && ComputePlacingParameter(edge))
                    {
                        return CreateBeam(edge, edgeInfo.ParentSurface, null);
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }
        #endregion

        #region 获取屋顶需要得到的方法

        /// <summary>
        /// The setter stores the given reference without copying it.
        /// </summary>
        public override Brivelin.CyMath.Geo3D.Line3 EdgeCoords 
        { 
            get
            {
                return edgeCoords;
            }
            set
            {
                edgeCoords = value;
            }
        }

        public override eBeamDrawingType BeamDrawingType
        {
            get { return eBeamDrawingType.eBeamValleyBoard; }
        }

        /// <summary>
        /// return the properties
        /// </summary>
        public BeamValleyBoardProperties BeamProperties
        {
            get
            {
                // Yields null if the stored properties are not of this type.
                return this.objectProps.GetTypedObject(typeof(BeamValleyBoardProperties)) as BeamValleyBoardProperties;
            }
        }

        public override double CrossSectionHeight
        {
            get 
            { 
                return BeamProperties.Height; 
            }
        }
        public override double CrossSectionWidth
        {
            get 
            { 
                return BeamProperties.Width; 
            }
        }
        public override Brivelin.CyMath.Transform3D TextureTransform
        {
            get 
            { 
                return BeamProperties.TextureTransform; 
            }
        }
        #endregion
        #region 用于创建的3个控制平面
        /// <summary>
        /// Sets EdgeCoords from the edge's start and its P2, with the rising end as p2. It also
        /// takes the cut frame from the parent surface crease and the support frame from the
        /// neighbour surface crease. It returns false only when an exception is caught.
        /// </summary>
        public bool ComputePlacingParameter(GarmeZoEdge edge)
        {
            try
            {
                Vector3 vlStart = new Vector3(edge);
                Vector3 vlEnd = new Vector3(edge.P2);
                RayXYZ ray = new RayXYZ(true, vlStart, vlEnd);
                if (ray.Dir.z > 0)
                {
                    EdgeCoords = new Line3(ray.Org, ray.End);
                }
                else
                {
                    EdgeCoords = new Line3(ray.End, ray.Org);
                }
                cutPlaneMat = edge.Info.ParentSurface.Crease.ComputeMatrix();
                supPlaneMat = edge.Info.NeighbourSurface.Crease.ComputeMatrix();

                planeNormal = supPlaneMat.MultNormalNotNormalize(new Vector3(0, 0, 1));
                return true;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return false;
            }
        }
        #endregion

        #region 文档的插入及相关方法

        /// <summary>
        /// Does nothing outside a roof shape. Otherwise it removes the shape's tree, rebuilds its
        /// solid geometry and reinserts it with the given foil. The view managers are re-enabled in
        /// the finally block only if the disable call reported them disabled.
        /// </summary>
        public void DocumentInsert(Document doc, BFoil foil)
        {
            BaseRoofShape roofShape = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
            if (roofShape == null)
            {
                return;
            }

            bool viewMansDisabled = BatiUtils.GetDisableAllViewMans(doc);
            try
            {
                roofShape.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                roofShape.ConstructSolidGeometryEx(true, true);
                roofShape.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
            }
            finally
            {
                if (viewMansDisabled)
                {
                    doc.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Prepares a beam from the first edge of the list: it clones the properties, renames the
        /// bough and computes the placing parameters. An empty list throws, and the exception is
        /// logged.
        /// </summary>
        public static void CreateAndInsert(
            ToolMulti3D theTool,
            BeamValleyBoardProperties properties,
            List<GarmeZoEdge> edgeList)
        {
            try
            {
                Document doc = theTool.Document;
                BFoil foil = theTool.FoilRef;
                string undoText = theTool.UndoTextRef;

                BeamValleyBoardProperties localProps = properties.Clone() as BeamValleyBoardProperties;
                if (localProps == null) return;
                localProps.Bough.Name = ResourceHelper.GetString("RoofBatten.30LateralBattenNames");

                GarmeZoEdge edge = edgeList[0];
                BaseRoofSurface surface = ((C1Poly3W)edge.Info.ParentSurface).Tag as BaseRoofSurface;
                BaseRoofShape shape = surface.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                BeamValleyBoard dataBeam = new BeamValleyBoard(doc, localProps);

                bool success = dataBeam.ComputePlacingParameter(edge);
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Interactive creation for one edge. heightSet tracks whether the view managers were
        /// disabled, so the finally block re-enables them even after an exception.
        /// </summary>
        public static void CreateAndInsert(
            ToolMulti3D theTool,
            BeamValleyBoardProperties properties,
            GarmeZoEdge edge)
        {
            Document doc = theTool.Document;
            bool heightSet = false;
            try
            {
                BFoil undoFoil = theTool.FoilRef;
                string undoText = theTool.UndoTextRef;

                BeamValleyBoardProperties localProps = properties.Clone() as BeamValleyBoardProperties;
                if (localProps == null)
                {
                    return;
                }

                // An edge that already has an opposite edge is refused with an error box, and
                // nothing is created.
                if (BatiRoof.RoofStaticalStructure.GetOppositeEdge(edge) != null)
                {
                    DialogResult res = MessageBox.Show(
                        ResourceHelper.GetString("RoofPlusMessages.MoreInfoCreateBeamByNodeCS.ConfirmMessageBoxCap"),
                        ResourceHelper.GetString("CommonStructure.伐跌伐谷"),
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                // Resolves the current roof surface to its crease through the surface Tag, and the
                // crease to its roof shape. It stops if no shape is found.
                BaseRoofSurface baseRootSurface = ((C1Poly3W)theTool.CurrRoofSurface).Tag as BaseRoofSurface;
                BaseRoofCrease baseRootCrease = baseRootSurface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                var creaseData = baseRootCrease.CreaseProperties.Data;
                BaseRoofShape baseShape = baseRootCrease.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                if (baseShape == null)
                {
                    return;
                }

                {
                    localProps.Bough.Name = ResourceHelper.GetString("RoofBatten.30LateralBattenNames");
                    BeamValleyBoard dataBeam = new BeamValleyBoard(doc, localProps);
                    // Copies the default material from an entry of the roof shape's material list.
                    dataBeam.CopyMaterialFrom((AECMaterial)baseShape.RoofProps.Materials[7]);

                    // After OK, a fresh beam is built from the same localProps object, then placed
                    // on the edge through GetNcNode.
                    if (dataBeam.ShowDialog(Brivelin.CyCore.Application.MDIParent as IWin32Window) == DialogResult.OK)
                    {
                        dataBeam = new BeamValleyBoard(doc, localProps);
                        NcNode beamNode = dataBeam.GetNcNode(edge);
                        if (beamNode != null)
                        {
                            baseShape = (baseRootCrease.FindParent(typeof(BaseRoofShape)) as BaseRoofShape);
                            // Records the whole roof shape for undo before the shape is taken out
                            // of the document and changed.
                            TreeUndoEntry tue = new TreeUndoEntry(doc, UndoManager.UndoType.Replace, undoText);
                            tue.AddUndoElement(baseShape);
                            tue.CloseEntry();

                            heightSet = BatiUtils.GetDisableAllViewMans(doc);
                            baseShape.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);

                            NcTree tree = new NcTree();

                            // Wraps the node in a new tree and lifts it by the shape's level Z.
                            // The beam is then added as a child of the enclosing roof section.
                            dataBeam.Bough = tree.Root.AddClient(beamNode) as NcNode;
                            int rCookie = dataBeam.Bough.Movements.Add(new NcMovementTranslation(
                                new Vector3(0, 0, baseShape.GetLevelZ())));
                            int editCookie = (baseRootCrease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection).AddChildElement(dataBeam,
                                false);
                            // The user's answer decides whether the rebuild splits lines.
                            bool splitLine = RoofUtils.AskTimberDetailsRestrict(baseShape);
                            baseShape.ConstructSolidGeometryEx(true, splitLine, true);
                            // After reinsertion, the beam's properties are copied back into the
                            // caller's properties, so the next call starts from the values just
                            // used.
                            baseShape.InsertTreeToDocument(TreeArgs.defaultTreeArgs, undoFoil, true);

                            (properties as CyDialogData).CopyValuesFrom(dataBeam.BeamProperties);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
            finally
            {
                if (heightSet)
                {
                    doc.EnableAllViewMans(true);
                }
            }
        }
        #endregion

        #region 其他方法
        /// <summary>
        /// Transforms the edge line and normal in place after the base transform, and logs any
        /// failure. The plane matrices are left unchanged until ComputePlacingParameter recomputes
        /// them.
        /// </summary>
        public override void TransformCoordinates(Matrix4 relTrans)
        {
            base.TransformCoordinates(relTrans);
            try
            {
                edgeCoords.Transform(relTrans);
                planeNormal.TransformNormal(relTrans);
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        #region 用于修正梁的方法
        /// <summary>
        /// Only a properties-edited event triggers work here. Under a roof shape the whole roof is
        /// replaced in the document; otherwise the beam rebuilds its own solid geometry. The base
        /// handler runs in every case.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                BaseRoofShape roofShape = null;
                switch (eventArgs.Description)
                {
                    case BaseObjectEventDescription.ePropertiesEdited:
                        roofShape = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                        if (roofShape != null)
                        {
                            bool ok = roofShape.ReplaceRoofInDocument(false, null);
                        }
                        else
                        {
                            ConstructSolidGeometry();
                        }
                        break;
                }
                base.UpdateModified(eventArgs);
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }
        }
        #endregion
    }
}
