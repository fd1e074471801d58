/*
 * Builds the purlin structure of a roof and saws the ends of the resulting beams. CreateStructure
 * gathers one ray per purlin axis from every roof section and trims the rays where they cross. It
 * then lets each crease create or update its purlins, has the roof clip the purlins, cuts
 * purlin-to-purlin joints, and finally cuts purlin ends that rest on roof edges. Rays are the
 * shared state: a ray's Tag holds its PurlinPlacement or RafterPlacement, its origin's Tag is read
 * as the NcNode to cut, and placements keep the node and the pair of edges its ends touch. The
 * crease helpers build rafter beams along crease rays, and the remaining helpers test rays for
 * collinearity and resolve an edge to its node.
 */
using System;
using A;
using GarmeZo;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        /// <summary>
        /// Saws one end of a purlin where it meets a neighbouring purlin, using the XY plane of the
        /// neighbour node's top or bottom page as the cut plane. Both nodes come from the Tag of
        /// each ray's origin point, and if either is missing nothing happens. placed is only ever
        /// set to true, so a caller can pass one flag through several calls and learn whether any
        /// saw was added. Exceptions are logged and swallowed.
        /// </summary>
        private void PlaceJointSaw(eRefPageTyp pageType, RayXYZ ray, int end, RayXYZ neighbour, ref bool placed)
        {
            try
            {
                NcNode ncNode = ray.Org.Tag as NcNode;
                NcNode ncNode2 = neighbour.Org.Tag as NcNode;
                if (ncNode == null || ncNode2 == null)
                {
                    return;
                }
                PlanePN planeXY = new NcPage(ncNode2, pageType, false).GetPlaneXY();
                Vector3 pointArr;
                // The reference point lies outside the purlin past the chosen end, one full ray
                // length away: end 0 gives Org - Dir, any other value gives End + Dir. Example:
                // Org (0,0,0) and Dir (3,0,0) with end 0 give (-3,0,0).
                if (end == 0)
                {
                    pointArr = ray.Org - ray.Dir;
                }
                else
                {
                    pointArr = ray.End + ray.Dir;
                }
                if (CncSaws.CNC_PlaceSaw(ncNode, pointArr, planeXY) != null)
                {
                    placed = true;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Saws one end of a purlin at a roof edge with a vertical cut plane through the edge. end
        /// 0 is the Org end and end 1 the End end, matching StartEdge and EndEdge in CutRayEdges.
        /// The node comes from the Tag of the ray's origin point; without it, or with a vertical
        /// edge, no saw is placed. placed is only set to true, never reset.
        /// </summary>
        private void PlaceEdgeSaw(RayXYZ ray, int end, GarmeZoEdge edge, ref bool placed)
        {
            try
            {
                NcNode ncNode = ray.Org.Tag as NcNode;
                if (ncNode == null)
                {
                    return;
                }
                Vector3 direction = Vector3.Normalize(edge.P2 - edge);
                // Rotating the edge direction by 90 degrees in plan gives a horizontal normal, so
                // the plane is vertical and contains the edge. Example: an edge along (0.6,0,0.8)
                // gives (0,0.6,0), hence the second Normalize below; an edge along (0,0,1) gives
                // (0,0,0) and is rejected.
                Vector3 dir = new Vector3(-direction.y, direction.x, 0.0);
                if (dir.Length < 1E-05)
                {
                    return;
                }
                PlanePN pointNormal = new PlanePN(edge.Clone() as Vector3, Vector3.Normalize(dir));
                Vector3 pointArr;
                if (end == 0)
                {
                    pointArr = ray.Org - ray.Dir;
                }
                else
                {
                    pointArr = ray.End + ray.Dir;
                }
                // num is the opposite end's index (1 for end 0, 0 for end 1). If any client of the
                // node reports CNC_IsCutNode for that index, the method returns without sawing.
                int num = 1;
                if (end == 1)
                {
                    num = 0;
                }
                foreach (NcNode client in ncNode.Clients)
                {
                    if (client.CNC_IsCutNode(num))
                    {
                        return;
                    }
                }
                if (CncSaws.CNC_PlaceSaw(ncNode, pointArr, pointNormal) != null)
                {
                    placed = true;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Returns the first ray in rays, other than ray itself, that overlaps ray in height and
        /// has an end within tolerance of point in plan, or null. skipEnd 2 leaves out the
        /// candidates' Org ends and skipEnd 1 their End ends, so CutRayJoints can look for an End
        /// at this Org or an Org at this End; any other value tests both. Every ray in rays, ray
        /// included, must carry a PurlinPlacement in Tag, because its Purlin.Size is read.
        /// </summary>
        private RayXYZ FindNeighbourRay(int skipEnd, double tolerance, Vector3 point, RayXYZ ray, RayXYZArray rays)
        {
            double num = 0.001;
            Vector3 vector = null;
            Vector2 size = (ray.Tag as PurlinPlacement).Purlin.Size;
            foreach (RayXYZ current in rays.Rays)
            {
                if (!ray.Equals(current))
                {
                    Vector2 size2 = (current.Tag as PurlinPlacement).Purlin.Size;
                    // Candidates must overlap this ray vertically. Each ray spans from Org.z down
                    // by the y of its PurlinPlacement.ha.Size, with 0.001 slack on both bounds. Rays lying
                    // entirely above or below are not neighbours even if they meet in plan.
                    if (current.Org.z - size2.y <= ray.Org.z - num && current.Org.z + num >= ray.Org.z - size.y)
                    {
                        for (int i = 0; i < 2; i++)
                        {
                            // i 0 tests the candidate's Org and i 1 its End; the two guards drop
                            // the end excluded by skipEnd.
                            if (i != 0 || skipEnd != 2)
                            {
                                if (i != 1 || skipEnd != 1)
                                {
                                    if (i == 0)
                                    {
                                        vector = current.Org;
                                    }
                                    if (i == 1)
                                    {
                                        vector = current.End;
                                    }
                                    double num2 = point.x - vector.x;
                                    double num3 = point.y - vector.y;
                                    // tolerance is compared with the XY distance, both squared, so
                                    // 0.001 accepts ends up to 0.001 apart. Example: dx = 0.02,
                                    // dy = 0.02 gives 0.0008, which is no match. Height is ignored
                                    // here; the z-band test above handles it.
                                    if (Math.Abs(num2 * num2 + num3 * num3) < tolerance * tolerance)
                                    {
                                        return current;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// For each ray, saws the Org end against the purlin that ends there and the End end
        /// against the purlin that starts there. The neighbour comes from the placement's FirstRay
        /// or SecondRay. A ray whose stored neighbour is null gets no search on that side. The try
        /// wraps the whole loop, so an exception on one ray stops all remaining rays.
        /// </summary>
        private void CutRayJoints(RayXYZArray rays)
        {
            try
            {
                foreach (RayXYZ current in rays.Rays)
                {
                    Vector3 end = current.End;
                    PurlinPlacement nL = current.Tag as PurlinPlacement;
                    bool flag = false;
                    RayXYZ neighbour = nL.FirstRay;
                    if (neighbour != null)
                    {
                        // The neighbour stored in PurlinPlacement.he is used only if its End lies at this Org.
                        // Otherwise a matching ray is searched for among all rays.
                        if (current.Org.GetDistanceTo(neighbour.End) > 0.001)
                        {
                            neighbour = this.FindNeighbourRay(2, 0.001, current.Org, current, rays);
                        }
                        if (neighbour != null)
                        {
                            // FindNeighbourRay matched in plan only, so the 3D distance is checked
                            // again. A found ray whose end sits at another height within the
                            // overlap band is not sawn.
                            if (current.Org.GetDistanceTo(neighbour.End) < 0.001)
                            {
                                // The z of the cross product of the unit directions gives the turn
                                // between the two purlins in plan. Near-parallel pairs, with |z|
                                // not above 0.001, get no saw. Example: current (1,0,0) and
                                // neighbour (0,1,0) give z = 1.
                                Vector3 vector = Vector3.CrossProduct(Vector3.Normalize(current.Dir), Vector3.Normalize(neighbour.Dir));
                                if (Math.Abs(vector.z) > 0.001)
                                {
                                    // At the Org end the neighbour comes first, so the turn along
                                    // the run is the reverse of this cross product; the End branch
                                    // below swaps the pages to match. In both branches a right
                                    // turn along the run selects eTop and a left turn eBottom.
                                    if (vector.z > 0.001)
                                    {
                                        this.PlaceJointSaw(eRefPageTyp.eTop, current, 0, neighbour, ref flag);
                                    }
                                    else
                                    {
                                        this.PlaceJointSaw(eRefPageTyp.eBottom, current, 0, neighbour, ref flag);
                                    }
                                }
                            }
                        }
                    }
                    neighbour = nL.SecondRay;
                    if (neighbour != null)
                    {
                        if (end.GetDistanceTo(neighbour.Org) > 0.001)
                        {
                            neighbour = this.FindNeighbourRay(1, 0.001, end, current, rays);
                        }
                        if (neighbour != null)
                        {
                            if (end.GetDistanceTo(neighbour.Org) < 0.001)
                            {
                                Vector3 vector = Vector3.CrossProduct(Vector3.Normalize(current.Dir), Vector3.Normalize(neighbour.Dir));
                                if (Math.Abs(vector.z) > 0.001)
                                {
                                    // Example: current (1,0,0) followed by neighbour (0,1,0) is a
                                    // left turn with z = 1, so the End end uses the bottom page.
                                    if (vector.z > 0.001)
                                    {
                                        this.PlaceJointSaw(eRefPageTyp.eBottom, current, 1, neighbour, ref flag);
                                    }
                                    else
                                    {
                                        this.PlaceJointSaw(eRefPageTyp.eTop, current, 1, neighbour, ref flag);
                                    }
                                }
                            }
                        }
                    }
                    // flag gathers both ends, so the solid is rebuilt at most once per ray and
                    // only if a saw was placed.
                    if (flag && nL.NodeElement != null)
                    {
                        nL.NodeElement.ConstructSolidGeometry();
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Saws purlin ends that rest on roof edges. Only rays whose placement Tag is an EdgePair
        /// and whose NodeElement exists are handled, and an edge is used only when its Info.TypeID
        /// is 4. StartEdge is sawn at the Org end and EndEdge at the End end. As in CutRayJoints,
        /// one exception ends the loop for all later rays.
        /// </summary>
        private void CutRayEdges(RayXYZArray rays)
        {
            try
            {
                foreach (RayXYZ rayXYZ in rays.Rays)
                {
                    bool flag = false;
                    PurlinPlacement nl = rayXYZ.Tag as PurlinPlacement;
                    EdgePair al = nl.Tag as EdgePair;
                    if (al != null)
                    {
                        if (nl.NodeElement != null)
                        {
                            if (al.StartEdge != null)
                            {
                                if (al.StartEdge.Info.TypeID == 4)
                                {
                                    this.PlaceEdgeSaw(rayXYZ, 0, al.StartEdge, ref flag);
                                }
                            }
                            if (al.EndEdge != null)
                            {
                                if (al.EndEdge.Info.TypeID == 4)
                                {
                                    this.PlaceEdgeSaw(rayXYZ, 1, al.EndEdge, ref flag);
                                }
                            }
                            if (flag)
                            {
                                nl.NodeElement.ConstructSolidGeometry();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Runs the whole purlin pass on one shared ray list, ending with joint cuts and then edge
        /// cuts on the trimmed and clipped rays. Returns false only when an exception escapes; the
        /// result of TrimAtIntersections does not change the return value either.
        /// </summary>
        internal bool CreateStructure()
        {
            try
            {
                // rayXYZArray is passed by ref to CollectPurlinAxes, so each section can add to it
                // or replace it.
                RayXYZArray rayXYZArray = new RayXYZArray();
                foreach (BaseRoofSection baseRoofSection in this.roof.FindChildren(typeof(BaseRoofSection), true))
                {
                    // The results of CollectPurlinAxes are not checked. A section that fails still lets the others
                    // be collected.
                    bool flag = this.CollectPurlinAxes(baseRoofSection, ref rayXYZArray);
                }
                bool flag2 = this.TrimAtIntersections(rayXYZArray);
                foreach (BaseRoofCrease baseRoofCrease in this.roof.FindChildren(typeof(BaseRoofCrease), true))
                {
                    baseRoofCrease.CreateOrUdatePurlins();
                }
                this.roof.ClippPurlins(rayXYZArray);
                this.CutRayJoints(rayXYZArray);
                this.CutRayEdges(rayXYZArray);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        /// <summary>
        /// Uses 0.001 as the distance tolerance.
        /// </summary>
        internal RayXYZ FindCollinearRay(RayXYZ ray, RayXYZArray rays)
        {
            return this.FindCollinearRay(ray, rays, 0.001);
        }
        /// <summary>
        /// Tests whether other lies on the infinite line of ray: true when the directions are
        /// parallel and other's origin is within tolerance of that line. The rays need not overlap,
        /// and a ray is never collinear with itself (Equals).
        /// </summary>
        internal bool IsCollinear(RayXYZ ray, RayXYZ other, double tolerance)
        {
            if (other.Equals(ray))
            {
                return false;
            }
            // The directions are not normalized, so the parallel threshold scales with their
            // lengths. Example: two rays of length 10 give |cross|^2 = 10000 sin^2 of the angle,
            // so the angle must be below about 0.0001 radians, while rays of length 0.01 pass at
            // any angle.
            Vector3 vector = Vector3.CrossProduct(ray.Dir, other.Dir);
            if (Vector3.DotProduct(vector, vector) > 0.0001)
            {
                return false;
            }
            // num is the parameter of the foot of the perpendicular from other.Org on ray's line,
            // and b is that foot. Example: Org (0,0,0), Dir (2,0,0) and other.Org (5,0.0005,0)
            // give num 2.5, b (5,0,0) and distance 0.0005, which is within 0.001.
            double num = Vector3.DotProduct(ray.Dir, other.Org - ray.Org) / ray.Dir.LengthSquared;
            Vector3 b = ray.Org + ray.Dir * num;
            return other.Org.GetDistanceTo(b) < tolerance;
        }
        /// <summary>
        /// Returns the first ray in rays that is collinear with ray, or null for a null list. Each
        /// candidate serves as the reference line and ray's origin is measured against it; ray
        /// itself is skipped by Equals.
        /// </summary>
        internal RayXYZ FindCollinearRay(RayXYZ ray, RayXYZArray rays, double tolerance)
        {
            if (rays == null)
            {
                return null;
            }
            foreach (RayXYZ current in rays.Rays)
            {
                if (this.IsCollinear(current, ray, tolerance))
                {
                    return current;
                }
            }
            return null;
        }
        /// <summary>
        /// With overlapping set, a collinear candidate must also satisfy RayXYZ.LineAboutLine with
        /// the same tolerance. With it cleared, this matches the overload above.
        /// </summary>
        internal RayXYZ FindCollinearRay(RayXYZ ray, RayXYZArray rays, bool overlapping, double tolerance)
        {
            if (rays == null)
            {
                return null;
            }
            foreach (RayXYZ current in rays.Rays)
            {
                if (this.IsCollinear(current, ray, tolerance) && (!overlapping || RayXYZ.LineAboutLine(current, ray, tolerance)))
                {
                    return current;
                }
            }
            return null;
        }
        /// <summary>
        /// Returns how far the higher side of a beam of the given width rises on the plane built
        /// from the matrix's transformed X and Y axes. The ray is treated as passing through the
        /// origin: points half the width either side in plan are lifted vertically onto that plane,
        /// and the larger z is returned. The result is 0 when the ray runs along the transformed Y
        /// axis or when the first vertical ray misses the plane.
        /// </summary>
        private static double GetHeightOffset(double width, Matrix34 matrix, RayXYZ ray)
        {
            Vector3 a = matrix.MultNormalNotNormalize(Vector3.unitY);
            Vector3 vector = matrix.MultNormalNotNormalize(Vector3.unitX);
            Vector3 v = new Vector3(0.0, 0.0, 1.0);
            // An |cos| of the angle to the transformed Y axis within 1e-05 of 1 means the ray
            // follows that axis, and no offset is computed.
            if (Util.Abs(Util.Abs(Vector3.DotProduct(Vector3.Normalize(ray.Dir), a)) - 1.0) > 1E-05)
            {
                PlanePN pn = new PlanePN(new Vector3(), a * vector);
                Vector3 dir = new Vector3(-ray.Dir.y, ray.Dir.x, 0.0);
                double value = dir.Normalize();
                // Example: width 0.2 and a plane rising 0.5 per unit across the ray put the two
                // points at z 0.05 and -0.05, so 0.05 is returned.
                RayXYZ rayXYZ = new RayXYZ(false, dir * (0.5 * width), v);
                RayXYZ rayXYZ2 = new RayXYZ(false, dir * (-0.5 * width), v);
                Vector3 vector2 = rayXYZ.InterSection(pn);
                Vector3 vector3 = rayXYZ2.InterSection(pn);
                if (vector2 != null)
                {
                    return Util.Max(vector2.z, vector3.z);
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Creates one rafter beam node per ray along a crease. Each ray is cloned, the clone's
        /// origin is raised by the same half-width offset that GetHeightOffset computes, and a beam
        /// of the rafter's cross-section is built along the clone and linked to the placement. When
        /// the ray does not follow the crease's local Y axis, a valley/hip/ridge saw is placed at
        /// the raised origin, with a plane through the original origin. Exceptions are logged and
        /// end the loop.
        /// </summary>
        private void CreateCreaseBeams(BaseRoofCrease roofCrease, RayXYZArray rays)
        {
            try
            {
                // tempGlobalMatrix is computed on demand, since its Y and X axes are read below.
                if (roofCrease.tempGlobalMatrix == null)
                {
                    roofCrease.CalcCurrentMatrix();
                }
                Crease crease = roofCrease.CreaseProperties.Data;
                Vector3 a = roofCrease.tempGlobalMatrix.MultNormalNotNormalize(new Vector3(0.0, 1.0, 0.0));
                Vector3 vector = roofCrease.tempGlobalMatrix.MultNormalNotNormalize(new Vector3(1.0, 0.0, 0.0));
                Vector3 v = new Vector3(0.0, 0.0, 1.0);
                foreach (RayXYZ current in rays.Rays)
                {
                    RayXYZ rayXYZ = current.Clone() as RayXYZ;
                    RafterPlacement xL = current.Tag as RafterPlacement;
                    double width = xL.Rafter.CrossSectionWidth;
                    double height = xL.Rafter.CrossSectionHeight;
                    PlanePN planePN = null;
                    if (Util.Abs(Util.Abs(Vector3.DotProduct(Vector3.Normalize(current.Dir), a)) - 1.0) > 1E-05)
                    {
                        PlanePN pn = new PlanePN(new Vector3(), a * vector);
                        Vector3 normal = new Vector3(-current.Dir.y, current.Dir.x, 0.0);
                        normal.Normalize();
                        Vector3 vector2 = new RayXYZ(false, normal * (0.5 * width), v).InterSection(pn);
                        Vector3 vector3 = new RayXYZ(false, normal * (-0.5 * width), v).InterSection(pn);
                        if (vector2 != null)
                        {
                            double num2 = Util.Max(vector2.z, vector3.z);
                            rayXYZ.Org.z += num2;
                        }
                        planePN = new PlanePN(current.Org, pn.Normal);
                    }
                    // Rays not longer than the cross-section height get no beam, and their
                    // placement's Transform is left unchanged. Example: height 0.2 and length 0.15
                    // are skipped.
                    if (rayXYZ.Dir.Length > height)
                    {
                        Matrix34 axis = xL.Rafter.GetMatrixFromAxis(rayXYZ.Org, rayXYZ.End);
                        xL.Transform = axis;
                        NcNode ncNode = new NcTree().Root.CreateBeamNode(true, ResourceHelper.GetString(SL.L(195641)), axis, eAxisPosture.z0, rayXYZ.Dir.Length, width, height, 1);
                        if (ncNode != null)
                        {
                            ncNode.Typ = 10006;
                            // The node and RafterPlacement.hh point at each other through Tag, so later steps
                            // can go from node to ray and back.
                            ncNode.Tag = current;
                            xL.Node = ncNode;
                            // planePN exists only when the offset branch ran, so rays along the
                            // local Y axis get a beam but no saw.
                            if (planePN != null)
                            {
                                NcNode ncNode2 = CncSaws.CNC_PlaceSawValleyHipRidge(ncNode, rayXYZ.Org, planePN, null);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Trims a polyline to the part between its crossings with the crease edges of the ray's
        /// surface. The first two segments that hit an edge give the start and end points, and each
        /// hit keeps the crease edge ray in its Tag for CreateStickedRidgeBeams. Without any hit
        /// the list is left as it is and true is returned. Otherwise points is replaced, and true
        /// means at least two points remain; a null placement or an exception gives false.
        /// </summary>
        private bool ClipToCrease(RayXYZ ray, ref Vector3List points)
        {
            try
            {
                RafterPlacement xL = ray.Tag as RafterPlacement;
                if (xL == null)
                {
                    return false;
                }
                RayXYZArray rayXYZArray = xL.Surface.Crease.GetEdges(false);
                int num = points.Count - 1;
                int num2 = -1;
                int num3 = -1;
                Vector3 vector = null;
                Vector3 vector2 = null;
                for (int i = 0; i < num; i++)
                {
                    RayXYZ segment = new RayXYZ(true, points[i], points[i + 1]);
                    Vector3 vector3 = null;
                    foreach (RayXYZ current in rayXYZArray.Rays)
                    {
                        // Only the first crease edge a segment hits counts, so each segment gives
                        // at most one point.
                        vector3 = RayXYZ.InterSectionTwoLines(segment, current, 0.0001, 1E-05);
                        if (vector3 != null)
                        {
                            vector3.Tag = current;
                            break;
                        }
                    }
                    if (vector3 != null)
                    {
                        if (vector == null)
                        {
                            vector = vector3;
                            num2 = i;
                        }
                        else
                        {
                            // A third hitting segment ends the scan, so only the first two hits
                            // are used.
                            if (!(vector2 == null))
                            {
                                break;
                            }
                            vector2 = vector3;
                            num3 = i;
                        }
                    }
                }
                if (num2 < 0)
                {
                    return true;
                }
                Vector3List vector3List = new Vector3List();
                // Vertices before the first hit are dropped, and with a second hit so are those
                // after it. Example: points P0..P3 with hit H1 on segment 0 and hit H2 on segment
                // 2 give H1, P1, P2, H2.
                for (int j = num2; j < num; j++)
                {
                    if (j == num2)
                    {
                        // A hit within 0.0001 of the next vertex is left out, so the list does not
                        // start with a near-duplicate point. The second hit is likewise left out
                        // when it sits on its segment's start vertex, which was already added.
                        if (vector.GetDistanceTo(points[j + 1]) > 0.0001)
                        {
                            vector3List.Add(vector);
                        }
                    }
                    if (num3 > num2 && j == num3)
                    {
                        if (vector2.GetDistanceTo(points[j]) > 0.0001)
                        {
                            vector3List.Add(vector2);
                        }
                        break;
                    }
                    vector3List.Add(points[j + 1]);
                }
                points = vector3List;
                return points.Count > 1;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        /// <summary>
        /// Builds rafter beams that follow the crease profile for a sticked ridge and sets the
        /// crease's RafterRidgeType to Sticked. A sweep ray is made from each crease curve point
        /// along the sweep vector, and each rafter ray's vertical plane cuts these rays into a
        /// polyline that ClipToCrease trims to the crease edges. The polyline, lowered by a
        /// half-width correction, becomes the beam path, and the ray is then rewritten to span the
        /// beam's ends. The placement gets the node and an EdgePair from the crease edges the ends
        /// hit.
        /// </summary>
        private void CreateStickedRidgeBeams(BaseRoofCrease roofCrease, RayXYZArray rays)
        {
            try
            {
                Crease crease = roofCrease.CreaseProperties.Data;
                crease.RafterRidgeType = eRafterRidgeType.Sticked;
                Matrix34 inverse = Matrix34.Invert(crease.GetMatrix());
                Vector3 pointArr = crease.CreaseReference.SweepVector.Normalized();
                Vector3 vector = inverse.MultNormalNotNormalize(pointArr);
                double num = 1.0;
                // num is the side sign: -1 when the sweep direction in the crease's local frame
                // has an x above 1e-05, otherwise 1. It picks which way the second plane is
                // shifted.
                if (vector.x > 1E-05)
                {
                    num = -1.0;
                }
                RayXYZArray rayXYZArray = new RayXYZArray();
                foreach (Vector3 pointArr2 in crease.CreaseReference.CurvePoints)
                {
                    rayXYZArray.Add(new RayXYZ(false, pointArr2, pointArr));
                }
                foreach (RayXYZ current in rays.Rays)
                {
                    RafterPlacement xL = current.Tag as RafterPlacement;
                    double crossSectionWidth = xL.Rafter.CrossSectionWidth;
                    double crossSectionHeight = xL.Rafter.CrossSectionHeight;
                    // planePN is vertical through the ray's origin, with a horizontal normal
                    // across the ray. planePN2 is that plane moved along the normal by half the
                    // rafter width times num.
                    PlanePN planePN = new PlanePN(current.Org, Vector3.Normalize(new Vector3(-current.Dir.y, current.Dir.x, 0.0)));
                    PlanePN planePN2 = new PlanePN(planePN);
                    planePN2.InParallelDisplace(0.5 * crossSectionWidth * num);
                    Vector3List vector3List = new Vector3List();
                    foreach (RayXYZ current2 in rayXYZArray.Rays)
                    {
                        vector3List.Add(current2.InterSection(planePN));
                    }
                    if (this.ClipToCrease(current, ref vector3List))
                    {
                        RayXYZ rayXYZ = rayXYZArray.Item(0);
                        Vector3 vector2 = rayXYZ.InterSection(planePN);
                        // num2 is how much higher the first sweep ray lies on the shifted plane
                        // than on the ray's own plane, and every point is lowered by it. Example:
                        // z 3.10 on the shifted plane and 3.00 on the own plane lower the path by
                        // 0.10.
                        double num2 = rayXYZ.InterSection(planePN2).z - vector2.z;
                        foreach (Vector3 point in vector3List)
                        {
                            point.z -= num2;
                        }
                        // Only rays longer than 0.3 get a beam; the length tested is that of the
                        // unmodified ray.
                        if (current.Dir.Length > 0.3)
                        {
                            Vector3 vector3List2 = new Vector3(vector3List[0]);
                            Vector3 vector3List3 = new Vector3(vector3List[vector3List.Count - 1]);
                            Matrix34 matrix = Matrix34.FromTwoPoints(vector3List2, vector3List3);
                            double length = vector3List2.GetDistanceTo(vector3List3);
                            // The rectangle spans -w/2 to w/2 across and -h to 0 in height, so the
                            // section hangs below the path, centred across it.
                            NcNode ncNode = new NcTree().Root.CreateBeamNode(true, ResourceHelper.GetString(SL.L(195641)), matrix, length, vector3List, Poly2.CreateShapeRectangular(-0.5 * crossSectionWidth, -crossSectionHeight, 0.5 * crossSectionWidth, 0.0), 0);
                            if (ncNode != null)
                            {
                                GarmeZoEdge garmeZoEdge = null;
                                GarmeZoEdge garmeZoEdge2 = null;
                                // An end's edge is found through the crease edge ray that
                                // ClipToCrease put in the hit's Tag. An end that is not such a hit
                                // leaves its edge null.
                                RayXYZ rayXYZ2 = vector3List[0].Tag as RayXYZ;
                                RayXYZ rayXYZ3 = vector3List[vector3List.Count - 1].Tag as RayXYZ;
                                if (rayXYZ2 != null)
                                {
                                    garmeZoEdge = (rayXYZ2.Tag as GarmeZoEdge);
                                }
                                if (rayXYZ3 != null)
                                {
                                    garmeZoEdge2 = (rayXYZ3.Tag as GarmeZoEdge);
                                }
                                // The ray is changed in place to run between the beam's ends, so
                                // later steps that use the ray see the clipped, lowered axis.
                                current.Org.CopyValuesFrom(vector3List2);
                                current.Dir.CopyValuesFrom(vector3List3 - vector3List2);
                                xL.Union = new EdgePair(garmeZoEdge, garmeZoEdge2);
                                xL.Node = ncNode;
                                ncNode.Tag = current;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Saws each node whose ray touches edge at one end, with plane and the optional
        /// secondPlane raised by offsetZ and cut to the given depth. Nodes that EdgePair.Find
        /// cannot resolve, or whose edge pair does not include edge, are skipped.
        /// </summary>
        private void PlaceEdgeSaws(GarmeZoEdge edge, NcBaseObjCollection nodes, PlanePN plane, PlanePN secondPlane, double depth, double offsetZ)
        {
            RayXYZ rayXYZ = null;
            EdgePair al = null;
            PlanePN pointNormal = plane.Clone() as PlanePN;
            pointNormal.Point.z += offsetZ;
            PlanePN pointNormal2 = null;
            if (secondPlane != null)
            {
                pointNormal2 = (secondPlane.Clone() as PlanePN);
                pointNormal2.Point.z += offsetZ;
            }
            foreach (NcNode ncNode in nodes)
            {
                if (EdgePair.Find(ncNode, out rayXYZ, out al))
                {
                    Vector3 pointArr = null;
                    if (edge.Equals(al.StartEdge))
                    {
                        // The reference point lies 10 units outside the end that touches this
                        // edge. al.StartEdge is the Org end and al.EndEdge is the End end, and nodes touching
                        // neither are skipped.
                        pointArr = new Vector3(rayXYZ.Org - Vector3.Normalize(rayXYZ.Dir) * 10.0);
                    }
                    else
                    {
                        if (!edge.Equals(al.EndEdge))
                        {
                            continue;
                        }
                        // Example: Org (0,0,0) and Dir (4,0,0) give (14,0,0), 10 units past the
                        // End end.
                        pointArr = new Vector3(rayXYZ.Org + rayXYZ.Dir + Vector3.Normalize(rayXYZ.Dir) * 10.0);
                    }
                    // The reference point is raised by the same offsetZ as the planes, so it keeps
                    // its place relative to them.
                    pointArr.z += offsetZ;
                    CncSaws.CNC_PlaceSaw(ncNode, pointArr, pointNormal, pointNormal2, depth, true);
                }
            }
        }
        /// <summary>
        /// Returns the NcNode attached to the edge's Info, or else the one on its neighbour edge's
        /// Info, following one step only. Returns null when neither has a node, when any link is
        /// null, or after an exception has been logged.
        /// </summary>
        internal static NcNode GetNcNode(GarmeZoEdge edge)
        {
            try
            {
                if (edge == null)
                {
                    return null;
                }
                GarmeZoEdgeInfo info = edge.Info;
                if (info == null)
                {
                    return null;
                }
                NcNode ncNode = info.NcComponent as NcNode;
                if (ncNode != null)
                {
                    return ncNode;
                }
                GarmeZoEdge neighbourEdge = info.NeighbourEdge;
                if (neighbourEdge == null)
                {
                    return null;
                }
                info = neighbourEdge.Info;
                if (info == null)
                {
                    return null;
                }
                ncNode = (info.NcComponent as NcNode);
                if (ncNode != null)
                {
                    return ncNode;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
            return null;
        }
    }
}
