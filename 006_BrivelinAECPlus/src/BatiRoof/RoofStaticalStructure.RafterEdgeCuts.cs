/*
 * Turns the edges of a roof surface into CNC cuts on the rafters that end on them, then renames
 * and rebuilds those rafters. ApplyRafterEdgeCuts walks each surface edge, gathers the nodes of
 * rafters whose EdgePair start or end edge matches it, and flags the rafters that meet edges of
 * types 6 to 9. It then hands each group to ProcessRafterEdge, which picks a cutting plane from
 * the edge's TypeID and places saws, directly or through PlaceEdgeSaws. For vertical ridges it
 * goes to PlaceRidgeLapJoints instead, which pairs each rafter with the in-line rafter of the
 * neighbouring surface to set a lap joint. GetRafterAxisRays and GetRafterRays express rafters as
 * rays in crease-local coordinates on the z = 0 plane, and CollectUnmatchedRafters uses the latter
 * to find rafters in one list with no collinear partner in another. ApplyRafterEdgeCuts does
 * nothing unless the crease's tempRafterAxisList already holds rays tagged with RafterPlacement
 * objects.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Openings;

using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;

using GarmeZo;
using Brivelin.CyGUI;
using Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints;
using System.Diagnostics;

using A;
namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        #region 承重构件 构件计算

        //HouseLapJoints
        private void PlaceRidgeLapJoints(Crease crease, GarmeZoEdge edge, NcBaseObjCollection nodes, double levelZ)
        {
            // Places lap joints where this crease's rafters meet the neighbouring surface's
            // rafters across a vertical ridge. Each node is paired with the neighbour rafter lying
            // in the same vertical plane, and nodes that get a lap joint are dropped from
            // remainingNodes. Whatever is left, whether unpaired or failed, is cut flat against
            // the neighbour plane by PlaceEdgeSaws at the end. An exception outside the node loop
            // aborts the whole method and is only logged.
            try
            {
                // Working copy of the nodes; the caller's collection is left as it is, and this
                // copy shrinks as joints succeed.
                NcBaseObjCollection remainingNodes = new NcBaseObjCollection();
                foreach (NcBaseObj cr in nodes)
                {
                    int aHI = remainingNodes.Add(cr);
                }
                GarmeZoEdgeInfo T_info = edge.Info;
                GarmeZoSurface T_NeighbourSurface = T_info.NeighbourSurface;
                // Without a neighbour surface there is no plane to lap against, so nothing is
                // placed at all, not even the fallback saws.
                if (T_NeighbourSurface == null)
                {
                    return;
                }

                double ang = 0.0;
                Crease T_crease = T_NeighbourSurface.Crease.CreaseDataReference as Crease;

                BaseRoofShape baseRoofShape = this.roof as BaseRoofShape;
                BaseRoofCrease ownCrease = baseRoofShape.FindRoofCrease(crease.BaseObjectReference);
                // FindRoofCrease maps the neighbour's base object back to its BaseRoofCrease,
                // whose tempRafterAxisList supplies the rafters to pair with.
                BaseRoofCrease neighbourCrease = baseRoofShape.FindRoofCrease(T_crease.BaseObjectReference);

                Vector3 T_normal = new Vector3(T_info.NeighbourSurface.GetPolygonPlane().Normal);
                // Neighbour roof plane through the surface's first corner with its polygon normal,
                // raised by levelZ.
                PlanePN T2_plane = new PlanePN(new Vector3(T_info.NeighbourSurface.Points[0]), T_normal);
                T2_plane.Point.z += levelZ;
                // Own pitch converted to degrees, e.g. a pitch of π/4 rad gives 45; num2 is the
                // neighbour plane's inclination to XY, also in degrees.
                double num = crease.Pitch * 180.0 / Math.PI;
                double num2 = GeoTools.GeoMath.GetAngleToXYPlaneFromNormalVector(T2_plane.Normal) * 180.0 / Math.PI;
                RayXYZArray C_rafterList = new RayXYZArray();
                // Copy of the neighbour's axes, so matched rafters can be removed without changing
                // neighbourCrease.tempRafterAxisList; the removal keeps one neighbour rafter from
                // pairing with two nodes.
                C_rafterList.Rays.AddRange(neighbourCrease.tempRafterAxisList.Rays);
                // Tolerance for a neighbour axis point to count as lying in this rafter's vertical
                // plane.
                double num3 = 0.001;
                foreach (NcNode T_node in nodes)
                {
                    try
                    {
                        RayXYZ T_npray = T_node.Tag as RayXYZ;
                        RayXYZ C_rafRay = null;
                        // Vertical plane containing the rafter axis: its normal is the axis's XY
                        // direction turned by 90°, e.g. a direction of (1, 0, z) gives the normal
                        // (0, 1, 0).
                        PlanePN T2_nn = new PlanePN(T_npray.Org.Clone() as Vector3, Vector3.Normalize(new Vector3(-T_npray.Dir.y, T_npray.Dir.x, 0.0)));
                        foreach (RayXYZ T2_temp in C_rafterList.Rays)
                        {
                            // Both ends of the neighbour axis must lie in the plane, so only a
                            // rafter running in line with this one matches; a single touching end
                            // is not enough.
                            if (T2_nn.DistanceToPointAbs(T2_temp.Org) < num3)
                            {
                                if (T2_nn.DistanceToPointAbs(T2_temp.End) < num3)
                                {
                                    C_rafRay = T2_temp;
                                    // Breaking straight after Remove keeps the foreach from going
                                    // on over the changed list.
                                    C_rafterList.Rays.Remove(T2_temp);
                                    break;
                                }
                            }
                        }
                        // A rafter with no in-line partner stays in remainingNodes and gets the
                        // plain fallback saw.
                        if (C_rafRay == null)
                        {
                            continue;
                        }
                        // Point where the rafter axis meets the neighbour plane, lifted by levelZ;
                        // BeamTrimOnPlane turns it into a saw whose local position and side feed
                        // the lap below.
                        Vector3 interSection2 = T_npray.InterSection(T2_plane);
                        interSection2.z += levelZ;
                        CncSaws.ParaBaseSaw paraBaseSaw = T_node.BeamTrimOnPlane(interSection2, T2_plane, null) as 
                            CncSaws.ParaBaseSaw;
                        // If no ParaBaseSaw comes back, the node stays in remainingNodes.
                        if (paraBaseSaw == null)
                        {
                            continue;
                        }
                        BeamRafter beamMember = (T_npray.Tag as RafterPlacement).Rafter;
                        BeamRafter beamMember2 = (C_rafRay.Tag as RafterPlacement).Rafter;
                        // Lap length comes from the trim saw's local x, and the housing depth from
                        // the opposite rafter's section height. Bevel and opposite pitch are the
                        // degree values above, and the back cut is the section's ridge cut
                        // projection. There is no drill hole, and the lap goes on the top
                        // reference page.
                        ParaRidgeLap paraBarefacedVert = new ParaRidgeLap();
                        paraBarefacedVert.Length = paraBaseSaw.locPt.x;
                        paraBarefacedVert.dHouseLength = beamMember2.NcBeamProperties.Height;
                        paraBarefacedVert.dBevel = num;
                        paraBarefacedVert.dOppPitch = num2;
                        paraBarefacedVert.dBackCut = crease.ParentSection.RafterRidgeCutProjection;
                        paraBarefacedVert.dDrillDia = 0.0;
                        paraBarefacedVert.iLocation = paraBaseSaw.RL;
                        paraBarefacedVert.refPage = eRefPageTyp.eTop;
                        // Only a successful placement removes the node, so a refused operation
                        // falls back to a saw.
                        if (T_node.CNC_PlaceMachineOperation(paraBarefacedVert.New_CNC(), paraBarefacedVert.locPt) != null)
                        {
                            remainingNodes.Remove(T_node);
                        }
                    }
                    catch
                    {
                        // A failure on one node is traced and the loop goes on, leaving that node
                        // for the fallback saw.
                        Trace.WriteLine(SL.L(222167));
                    }
                }
                // Remaining nodes are trimmed on the neighbour plane with zero offsets; the plane
                // already carries levelZ, so none is passed here.
                this.PlaceEdgeSaws(edge, remainingNodes, T2_plane, null, ang, 0.0);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace);
            }
        }
         /// <summary>
         /// Picks a cutting plane for one roof edge from its TypeID and trims the given rafter
         /// nodes against it. Returns true when done or when there is nothing to do (no nodes, no
         /// neighbour surface), and false only after an exception was caught and logged.
         /// doubleRoofCut makes type 1 edges use the double roof cut plane instead of the head
         /// plane.
         /// </summary>
         private bool ProcessRafterEdge(Crease crease, GarmeZoEdge edge, NcBaseObjCollection nodes, double levelZ, bool doubleRoofCut)
        {
            try
            {
                if (nodes.Count < 1)
                {
                    return true;
                }
                GarmeZoEdgeInfo C_info = edge.Info;
                int i = C_info.TypeID;
                switch (i)
                {
                    // Each node is cut at whichever end of its axis lies on this edge, using the
                    // crease's head plane directions; if those directions cannot be obtained, no
                    // node is cut.
                    case 1:
                        {
                            RayXYZ ray = null;
                            EdgePair T_al = null;
                            Vector3 T_planeVector = null;
                            Vector3 T1_SideVector = null;
                            Vector3 T2_edgeRay = null;
                            double T_G = 0.0;
                            if (crease.GetRafterHeadPlaneDirs(out T_planeVector, out T1_SideVector, out T2_edgeRay))
                            {
                                double num = 0.0;
                                if (crease.Rafter.CutType1 == eRafterCutType.DoubleRoofCut)
                                {
                                    num = 0.0;
                                }
                                IEnumerator T_nodeEnum = nodes.GetEnumerator();
                                while (T_nodeEnum.MoveNext())
                                {
                                    NcNode T_node = (NcNode)T_nodeEnum.Current;
                                    // EdgePair.Find yields the node's axis ray and the pair of
                                    // edges it runs between; nodes without a pair are skipped.
                                    if (EdgePair.Find(T_node, out ray, out T_al))
                                    {
                                        Vector3 vector = null;
                                        Vector3 locPosi = null;
                                        // Start edge: the saw reference point sits 10 units behind
                                        // the axis origin and the cut goes at the origin. For
                                        // example, origin (0,0,0) with direction (5,0,0) gives
                                        // reference (-10,0,0).
                                        if ((Vector3)edge == (Vector3)T_al.StartEdge)
                                        {
                                            vector = new Vector3(ray.Org - Vector3.Normalize(ray.Dir) * 10.0);
                                            locPosi = new Vector3(ray.Org);
                                        }
                                        else
                                        {
                                            // A node whose pair matches neither end of this edge
                                            // is not cut here.
                                            if (!((Vector3)edge == (Vector3)T_al.EndEdge))
                                            {
                                                continue;
                                            }
                                            // End edge: the reference sits 10 units past the axis
                                            // end and the cut goes at the end; with the example
                                            // above that gives reference (15,0,0) and a cut at
                                            // (5,0,0).
                                            vector = new Vector3(ray.Org + ray.Dir + Vector3.Normalize(ray.Dir) * 10.0);
                                            locPosi = ray.Org + ray.Dir;
                                        }
                                        PlanePN T_plane1 = null;
                                        PlanePN T_plane2 = null;
                                        if (doubleRoofCut)
                                        {
                                            // One plane whose normal comes from the crease's
                                            // double roof cut; DoubleRoofCutProjection goes to the
                                            // saw as T_G, and there is no second plane.
                                            T_plane1 = new PlanePN(locPosi, crease.GetRafterDoubleRoofCut());
                                            T_plane1.Point.z += levelZ;
                                            vector.z += levelZ;
                                            T_G = crease.DoubleRoofCutProjection;
                                        }
                                        else
                                        {
                                            // Head plane at the cut point. When an edge direction
                                            // exists, a second plane goes through the head plane
                                            // point shifted by the side vector, with the edge ray
                                            // as its normal.
                                            T_plane1 = new PlanePN(locPosi - T_planeVector * num, T_planeVector);
                                            T_plane1.Point.z += levelZ;
                                            vector.z += levelZ;
                                            if (T2_edgeRay != null)
                                            {
                                                T_plane2 = new PlanePN(T_plane1.Point + T1_SideVector, T2_edgeRay);
                                            }
                                        }
                                        NcNode ncNode = CncSaws.CNC_PlaceSaw(T_node, vector, T_plane1, T_plane2, T_G, false);
                                    }
                                }
                            }
                            break;
                        }
                    // Edges shared with a neighbour surface: rafters are cut on the neighbour's
                    // plane, with an offset T_translate chosen from how the two creases relate.
                    case 5:
                    case 10:
                        {
                            GarmeZoSurface T_NeighbourSurface = C_info.NeighbourSurface;
                            if (T_NeighbourSurface == null)
                            {
                                // No neighbour surface means nothing to cut against, and this
                                // still counts as success.
                                return true;
                            }
                            double T_translate = 0.0;
                            GarmeZoCreaseBase neighbourCrease = T_NeighbourSurface.Crease;
                            if (neighbourCrease != null && crease.CreaseReference != null)
                            {
                                // The offset becomes this rafter's height when the neighbour lies
                                // further along y and is steeper, or nearer along y and flatter.
                                // For example, a neighbour at y 3 with pitch 0.8 against this
                                // crease at y 1 with pitch 0.6 gives crease.Rafter.Height.
                                if (neighbourCrease.Pos.y > crease.CreaseReference.Pos.y && neighbourCrease.Pitch > crease.CreaseReference.Pitch)
                                {
                                    T_translate = crease.Rafter.Height;
                                }
                                if (neighbourCrease.Pos.y < crease.CreaseReference.Pos.y && neighbourCrease.Pitch < crease.CreaseReference.Pitch)
                                {
                                    T_translate = crease.Rafter.Height;
                                }
                                // The dormer checks come after the pitch rule and so override it;
                                // a shed dormer neighbour gives the height of its own rafter.
                                if (neighbourCrease is C1DormerCreaseShed && neighbourCrease.CreaseDataReference != null)
                                {
                                    T_translate = (neighbourCrease.CreaseDataReference as RoofCrease).Rafter.Height;
                                }
                                if (crease.CreaseReference is C1DormerCreaseShed)
                                {
                                    // Here the height comes from this crease's own rafter, since
                                    // the check is on this crease's reference.
                                    T_translate = crease.Rafter.Height;
                                }
                            }
                            // Neighbour plane through its first point and polygon normal, not
                            // raised here; levelZ goes to PlaceEdgeSaws instead.
                            PlanePN T_pn = new PlanePN(T_NeighbourSurface.Points[0].Clone() as Vector3, T_NeighbourSurface.GetPolygonPlane().Normal, null);
                            PlaceEdgeSaws(edge, nodes, T_pn, null, T_translate, levelZ);
                            break;
                        }
                    // Sloped ridges get a vertical plane through the edge with the section's ridge
                    // cut projection as offset. Vertical ridges get lap joints against the
                    // neighbour, and any other ridge type is left uncut.
                    case 2:
                        {
                            Vector3 T_vectorV = new Vector3(edge.P2 - (Vector3)edge);
                            PlanePN T_PlaneP1 = null;
                            double RafterRidgeYCut = crease.ParentSection.RafterRidgeCutProjection;
                            if (crease.RafterRidgeType == eRafterRidgeType.Sloped)
                            {
                                // The normal (-v.y, v.x, 0) is the edge direction turned by 90° in
                                // XY, so the plane is vertical and contains the edge; e.g. an edge
                                // direction of (2,0,1) gives the normal (0,1,0).
                                T_PlaneP1 = new PlanePN(new Vector3((Vector3)edge), Vector3.Normalize(new Vector3(-T_vectorV.y, T_vectorV.x, 0.0)));
                                PlaceEdgeSaws(edge, nodes, T_PlaneP1, null, RafterRidgeYCut, levelZ);
                                break;
                            }
                            if (crease.RafterRidgeType == eRafterRidgeType.eVertial)
                            {
                                PlaceRidgeLapJoints(crease, edge, nodes, levelZ);
                            }
                            break;
                        }
                    case 3:
                        {
                            // The same vertical plane through the edge as for sloped ridges, with
                            // no offset.
                            Vector3 T_vectorV2 = new Vector3(edge.P2 - (Vector3)edge);
                            PlanePN T_PlaneP2 = new PlanePN(new Vector3((Vector3)edge), Vector3.Normalize(new Vector3(-T_vectorV2.y, T_vectorV2.x, 0.0)));
                            PlaceEdgeSaws(edge, nodes, T_PlaneP2, null, 0.0, levelZ);
                            break;
                        }
                    case 6:
                    case 7:
                    case 8:
                    case 9:
                        {
                            // When an edge of these types has a beam node, the rafters are cut on
                            // one face of that beam rather than on the edge itself.
                            NcNode T_NcNode = RoofStaticalStructure.GetNcNode(edge);
                            if (T_NcNode != null)
                            {
                                Vector3 vVector = new Vector3(edge.P2 - (Vector3)edge);
                                PlanePN pn = null;
                                int typ = T_NcNode.Typ;
                                // For node type 10021 the cut goes on the bottom page's XY plane,
                                // shifted by that page's sizeZ.
                                if (typ == 10021)
                                {
                                    int num6 = (int)NcPage.GetBottomPage(T_NcNode);
                                    NcPage anotherNcdPage = new NcPage(T_NcNode, NcPage.Page(num6), true);
                                    pn = anotherNcdPage.GetPlaneXY(anotherNcdPage.sizeZ);
                                }
                                else
                                {
                                    NcPage nc = new NcPage(T_NcNode, eRefPageTyp.eFront, true);
                                    // The first rafter node's local X axis is taken to world
                                    // coordinates and then into the front page's frame; the sign
                                    // of its y there chooses the face. nodes[0] exists because
                                    // empty collections return at the top.
                                    Vector3 vector3 = (nodes[0] as NcNode).Matrix.MultNormalNotNormalize(new Vector3(1.0, 0.0, 0.0));
                                    Vector3 v = nc.matrixInvers.MultNormalNotNormalize(vector3);
                                    // Type 10020 takes the -half sizeY face when v.y is negative,
                                    // and every other type does so when v.y is positive; all
                                    // remaining cases take the +half sizeY face.
                                    if ((T_NcNode.Typ == 10020 && v.y < 0.0) || (T_NcNode.Typ != 10020 && v.y > 0.0))
                                    {
                                        pn = nc.GetPlaneXZ(-0.5 * nc.sizeY);
                                    }
                                    else
                                    {
                                        pn = nc.GetPlaneXZ(0.5 * nc.sizeY);
                                    }
                                }
                                if (pn != null)
                                {
                                    // Lowered by the roof level so it matches the unraised edge
                                    // planes of the other cases, since levelZ is passed to
                                    // PlaceEdgeSaws separately.
                                    pn.Point.z -= this.roof.GetLevelZ();
                                    this.PlaceEdgeSaws(edge, nodes, pn, null, 0.0, levelZ);
                                }
                            }
                            else
                            {
                                // Without a beam node, the cut falls back to the vertical plane
                                // through the edge.
                                Vector3 vector4 = new Vector3(edge.P2 - (Vector3)edge);
                                PlanePN T_PlaneP3 = new PlanePN(new Vector3((Vector3)edge), Vector3.Normalize(new Vector3(-vector4.y, vector4.x, 0.0)));
                                this.PlaceEdgeSaws(edge, nodes, T_PlaneP3, null, 0.0, levelZ);
                            }
                            break;
                        }
                    case 12:
                        {
                            // The crease's local Z axis in world terms; crossing the edge
                            // direction with it gives a normal perpendicular to both, so the plane
                            // contains the edge and stands square to the roof plane.
                            Vector3 T_normal2 = crease.GetMatrix().MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
                            Vector3 T_vectorVV = Vector3.CrossProduct(Vector3.Normalize(edge.P2 - (Vector3)edge), T_normal2);
                            // If the edge runs along the crease normal the cross product vanishes
                            // and the edge is left uncut.
                            if (T_vectorVV.Length > 1E-05)
                            {
                                PlanePN T_pn2 = new PlanePN(new Vector3((Vector3)edge), T_vectorVV);
                                PlaceEdgeSaws(edge, nodes, T_pn2, null, 0.0, levelZ);
                            }
                            break;
                        }
                    default:
                        {
                            // Any other type gets the vertical plane through the edge with no
                            // offset.
                            Vector3 T_vectorVVV = new Vector3(edge.P2 - (Vector3)edge);
                            PlanePN T_PlaneP2 = new PlanePN(new Vector3((Vector3)edge), Vector3.Normalize(new Vector3(-T_vectorVVV.y, T_vectorVVV.x, 0.0)));
                            PlaceEdgeSaws(edge, nodes, T_PlaneP2, null, 0.0, levelZ);
                            break;
                        }
                }

                return true;
            }
            catch (Exception e)
            {
                // Logged with the stack trace only and reported by returning false.
                Logging.Log(this, e.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Builds one axis ray per rafter in the crease's local frame, with its origin on the z = 0
        /// plane, each tagged with a new RafterPlacement holding the rafter. A null or empty list
        /// gives an empty array, and every item is cast to BeamRafter.
        /// </summary>
        internal RayXYZArray GetRafterAxisRays(BaseRoofCrease baseRoofCrease, BaseObjectCollList baseObjectCollList)
        {
            RayXYZArray rayXYZArray = new RayXYZArray();
            if (baseObjectCollList == null)
            {
                return rayXYZArray;
            }
            if (baseObjectCollList.Count < 1)
            {
                return rayXYZArray;
            }
            // The crease matrix is computed on first use because tempGlobalMatrixInv is needed
            // below.
            if (baseRoofCrease.tempGlobalMatrix == null)
            {
                baseRoofCrease.CalcCurrentMatrix();
            }
            PlanePN T_plane = new PlanePN(new Vector3(), new Vector3(0.0, 0.0, 1.0));
            Vector3 v = new Vector3(1.0, 0.0, 0.0);
            IIBaseObjectEnumerator enumerator = baseObjectCollList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BeamRafter beamRafter = (BeamRafter)enumerator.Current;
                RafterPlacement T_xl = new RafterPlacement();
                T_xl.Rafter = beamRafter;
                // The rafter's global frame times the crease's inverse gives the rafter's
                // placement relative to the crease.
                Matrix34 matrix = beamRafter.Bough.ComputeGlobalMatrix() * baseRoofCrease.tempGlobalMatrixInv;
                RayXYZ T_rayXYZ = new RayXYZ(false, matrix.Origin, matrix.MultNormalNotNormalize(v), T_xl);
                // The direction is the rafter's local X flattened onto XY and normalised, so only
                // its plan bearing is kept; e.g. (3,0,4) becomes (1,0,0).
                T_rayXYZ.Dir.z = 0.0;
                T_rayXYZ.Dir.Normalize();
                // An origin off the crease plane is slid along the rafter's local Z onto z = 0;
                // e.g. an origin at z = 0.12 with local Z straight up lands directly below. If the
                // line misses the plane, the origin is kept.
                if (Math.Abs(T_rayXYZ.Org.z) > 1E-05)
                {
                    Vector3 T_vector = matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
                    Vector3 vector = T_plane.Intersection(T_rayXYZ.Org, T_rayXYZ.Org + T_vector);
                    if (vector != null)
                    {
                        T_rayXYZ.Org.CopyValuesFrom(vector);
                    }
                }
                rayXYZArray.Add(T_rayXYZ);
            }
            return rayXYZArray;
        }

        /// <summary>
        /// Like GetRafterAxisRays, but the ray spans the whole rafter: its direction is the local X
        /// scaled by the first Bough parameter, so End marks the far end, and its slope is kept
        /// until the end is projected.
        /// </summary>
        internal RayXYZArray GetRafterRays(BaseRoofCrease baseRoofCrease, BaseObjectCollList baseObjectCollList)
        {
            RayXYZArray rayXYZArray = new RayXYZArray();
            if (baseObjectCollList == null)
            {
                return rayXYZArray;
            }
            if (baseObjectCollList.Count < 1)
            {
                return rayXYZArray;
            }
            if (baseRoofCrease.tempGlobalMatrix == null)
            {
                baseRoofCrease.CalcCurrentMatrix();
            }
            PlanePN T_plane = new PlanePN(new Vector3(), new Vector3(0.0, 0.0, 1.0));
            IIBaseObjectEnumerator enumerator = baseObjectCollList.GetEnumerator();
            while (enumerator.MoveNext())
            {
                BeamRafter beamRafter = (BeamRafter)enumerator.Current;
                RafterPlacement T_xl = new RafterPlacement();
                T_xl.Rafter = beamRafter;
                Matrix34 matrix = beamRafter.Bough.ComputeGlobalMatrix() * baseRoofCrease.tempGlobalMatrixInv;
                // The floor of 0.001 keeps a zero or negative parameter from producing a
                // zero-length or reversed direction.
                Vector3 v = new Vector3(Math.Max(beamRafter.Bough.Parameter[0].mVal.dVal, 0.001), 0.0, 0.0);
                RayXYZ T_rayXYZ = new RayXYZ(false, matrix.Origin, matrix.MultNormalNotNormalize(v), T_xl);
                if (Math.Abs(T_rayXYZ.Org.z) > 1E-05)
                {
                    Vector3 T_vector = matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
                    Vector3 vector = T_plane.Intersection(T_rayXYZ.Org, T_rayXYZ.Org + T_vector);
                    if (vector != null)
                    {
                        T_rayXYZ.Org.CopyValuesFrom(vector);
                    }
                }
                // If the ray still climbs, its end is also slid along local Z onto z = 0 and the
                // direction is rebuilt as end minus origin, so both ends lie in the crease plane.
                if (Math.Abs(T_rayXYZ.Dir.z) > 1E-05)
                {
                    Vector3 T_vector2 = matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
                    Vector3 end = T_rayXYZ.End;
                    Vector3 vector2 = T_plane.Intersection(end, end + T_vector2);
                    if (vector2 != null)
                    {
                        T_rayXYZ.Dir = vector2 - T_rayXYZ.Org;
                    }
                }
                rayXYZArray.Add(T_rayXYZ);
            }
            return rayXYZArray;
        }

        /// <summary>
        /// Returns ComputeRoofRafter's result for those rafters of the second list that have no
        /// collinear counterpart in the first, passing rayXYZArray through. Matching uses
        /// full-length rays from GetRafterRays, so the crease matrix and surface parameters are
        /// refreshed first.
        /// </summary>
        internal RayXYZArray CollectUnmatchedRafters(BaseRoofCrease baseRoofCrease, BaseObjectCollList baseObjectCollList, BaseObjectCollList baseObjectCollList2,
            RayXYZArray rayXYZArray)
        {
            baseRoofCrease.CalcCurrentMatrix();
            baseRoofCrease.ComputeRoofSurfaceParameters();
            BaseObjectCollList baseObjectCollList4 = new BaseObjectCollList();
            RayXYZArray rayXYZArray2 = GetRafterRays(baseRoofCrease, baseObjectCollList);
            RayXYZArray rayXYZArray3 = GetRafterRays(baseRoofCrease, baseObjectCollList2);
            Matrix34 matrix = baseRoofCrease.CreaseProperties.Data.GetMatrix();
            RayXYZArray rayXYZArray4 = new RayXYZArray();
            IEnumerator enumerator = rayXYZArray3.Rays.GetEnumerator();
            while (enumerator.MoveNext())
            {
                RayXYZ rayXYZ = (RayXYZ)enumerator.Current;
                // A ray is kept only if FindCollinearRay finds nothing for it in the first list
                // and nothing among the rays already kept.
                if (FindCollinearRay(rayXYZ, rayXYZArray2) == null)
                {
                    if (FindCollinearRay(rayXYZ, rayXYZArray4) == null)
                    {
                        bool flag = false;
                        RafterPlacement xL = rayXYZ.Tag as RafterPlacement;
                        // A second check by rafter identity through Equals keeps the same rafter
                        // from being collected twice.
                        foreach (RayXYZ rayXYZ2 in rayXYZArray4.Rays)
                        {
                            RafterPlacement xL2 = rayXYZ2.Tag as RafterPlacement;
                            if (xL.Rafter != null && xL.Rafter.Equals(xL2.Rafter))
                            {
                                flag = true;
                                break;
                            }
                        }
                        if (!flag)
                        {
                            rayXYZArray4.Add(rayXYZ);
                        }
                    }
                }
            }
            foreach (RayXYZ rayXYZ3 in rayXYZArray4.Rays)
            {
                RafterPlacement xL3 = rayXYZ3.Tag as RafterPlacement;
                int aHI = baseObjectCollList4.Add(xL3.Rafter);
            }
            // Only the rafter objects are passed on; the rays built here are not.
            return ComputeRoofRafter(baseRoofCrease, baseObjectCollList4, null, null, rayXYZArray);
        }
        #endregion

        /// <summary>
        /// Cuts every rafter of a non-verge crease at the surface edges its axis ends on, then
        /// names and rebuilds the rafters. With no axes, or for a verge, nothing happens. An
        /// exception is logged and ends the method, possibly after only some edges were processed.
        /// </summary>
        internal void ApplyRafterEdgeCuts(BaseRoofCrease baseRoofCrease)
        {
            try
            {
                // Double roof cuts apply when the crease data asks for a double roof but this
                // crease is not itself a BaseDoubleRoofCrease.
                bool flag = false;
                if (baseRoofCrease.CreaseProperties.Data.WithDoubleRoof)
                {
                    if (!(baseRoofCrease is BaseDoubleRoofCrease))
                    {
                        flag = true;
                    }
                }
                if (!baseRoofCrease.CreaseProperties.Data.IsVerge)
                {
                    double levelZ = this.roof.GetLevelZ();
                    RayXYZArray rafterAxisList = baseRoofCrease.tempRafterAxisList;
                    if (rafterAxisList != null && rafterAxisList.Count >= 1)
                    {
                        // Each ray from this call carries its surface edge in Tag. Every edge is
                        // processed, even one no rafter ends on, in which case ProcessRafterEdge
                        // returns at once.
                        IEnumerator enumerator = baseRoofCrease.DachflaechenKantenToC1_lokCoordAlt(true).Rays.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            GarmeZoEdge garmeZoEdge = ((RayXYZ)enumerator.Current).Tag as GarmeZoEdge;
                            NcBaseObjCollection ncBaseObjCollection = new NcBaseObjCollection();
                            IEnumerator enumerator2 = rafterAxisList.Rays.GetEnumerator();
                            while (enumerator2.MoveNext())
                            {
                                RayXYZ rayXYZ = (RayXYZ)enumerator2.Current;
                                EdgePair T_al = EdgePair.Find(rayXYZ);
                                if (T_al != null)
                                {
                                    // Edges are compared through their Vector3 form, so a rafter
                                    // belongs to this edge when either end of its pair matches it.
                                    if ((Vector3)garmeZoEdge == (Vector3)T_al.StartEdge || (Vector3)garmeZoEdge == (Vector3)T_al.EndEdge)
                                    {
                                        RafterPlacement T_xl = rayXYZ.Tag as RafterPlacement;
                                       
                                        int aHI = ncBaseObjCollection.Add((NcBaseObj)T_xl.Node);

                                        // Types 6 and 7 set FirstFlag and types 8 and 9 set
                                        // SecondFlag on the rafter's placement; the flags build up
                                        // across edges and drive the naming pass below.
                                        switch (garmeZoEdge.Info.TypeID)
                                        {
                                            case 6:
                                            case 7:
                                                {
                                                    T_xl.FirstFlag = true;
                                                    break;
                                                }
                                            case 8:
                                            case 9:
                                                {
                                                    T_xl.SecondFlag = true;
                                                    break;
                                                }
                                        }
                                    }
                                }
                            }
                            // The result is not read; a failing edge is logged inside
                            // ProcessRafterEdge and the loop moves on.
                            this.ProcessRafterEdge(baseRoofCrease.CreaseProperties.Data, garmeZoEdge, ncBaseObjCollection, levelZ, flag);
                        }
                        // Naming pass: both flags, only FirstFlag and only SecondFlag each take a
                        // different resource string, and a rafter with neither keeps its name.
                        // Every rafter with a placement is rebuilt by ConstructSolidGeometry,
                        // flagged or not.
                        IEnumerator enumerator3 = rafterAxisList.Rays.GetEnumerator();
                        while (enumerator3.MoveNext())
                        {
                            RafterPlacement xl = ((RayXYZ)enumerator3.Current).Tag as RafterPlacement;
                            if (xl != null && xl.Rafter != null)
                            {
                                if (xl.FirstFlag && xl.SecondFlag)
                                {
                                    xl.Rafter.Bough.Name = resourceString2;
                                }
                                else if (xl.FirstFlag && !xl.SecondFlag)
                                {
                                    xl.Rafter.Bough.Name = resourceString1;
                                }
                                else if (!xl.FirstFlag && xl.SecondFlag)
                                {
                                    xl.Rafter.Bough.Name = resourceString3;
                                }
                                ((BConstructionalElement)xl.Rafter).ConstructSolidGeometry();
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace);
                return;
            }
        }
    }

}
