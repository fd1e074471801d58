/*
 * Builds a machining tree of roof timber for one roof element and can turn that tree into solids
 * raised to the roof's level. BuildTree runs three passes in a fixed order: purlins, then hip and
 * valley rafters with valley boards, then rafters, roof window frames and collar beams. Roof edges
 * and beam nodes are linked through edge.Info.NcComponent, which the second pass fills and the
 * third pass reads back when it cuts rafters against those beams. Each beam node gets a Typ number
 * and a Tag holding its axis ray, and that ray's own Tag often carries BeamEndEdges,
 * CollarBeamEndPlanes or a template, so later steps know which edges or planes bound each end.
 * Most steps catch exceptions, log the stack trace and return null or false, so one failing part
 * leaves the rest of the tree in place.
 */
using System;
using GarmeZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using ResourceHelper = Brivelin.CyAEC.ResourceHelper;

namespace A
{
    // Builds the NcTree of the roof timber: purlins, hip and valley rafters, valley boards,
    // rafters, roof window frames and collar beams.
    internal class RoofTimberBuilder
    {
        // The roof element the tree is built for.
        private AECRoofElement mRoofElement;

        public RoofTimberBuilder(AECRoofElement roofElement)
        {
            // Kept for the whole build; every pass reads roof properties, sizes, materials and
            // surfaces from it, and the purlin and collar passes hand their finished axes back to
            // it for clipping.
            mRoofElement = roofElement;
        }

        // Builds the NcTree of the roof.
        public NcTree BuildTree()
        {
            try
            {
                // Each pass adds its nodes under a logical node it creates below the root; their
                // bool results are not checked, so a pass that logs a failure still lets the later
                // passes run.
                NcTree ncTree = new NcTree();
                // The order of the passes matters: BuildHipValleyBeams stores each hip, valley and
                // valley board node in edge.Info.NcComponent, and CutRaftersAtEdge in the rafter
                // pass reads it through GetEdgeNode to cut rafters against that beam's side face.
                // Without those nodes the rafters along such edges would only get a vertical plane
                // through the edge.
                BuildPurlins(ref ncTree);
                BuildHipValleyBeams(ref ncTree);
                BuildRaftersAndCollarBeams(ref ncTree);
                return ncTree;
            }
            catch (Exception ex)
            {
                // Only the stack trace goes to the log, not the exception message, and the partly
                // built tree is dropped.
                Logging.Log(this, ex.StackTrace);
                // null means the tree could not be built. BuildSolids returns false for it.
                return null;
            }
        }

        // Builds the NcTree and adds its solids, lifted to the level of the roof, to the collection.
        public bool BuildSolids(SolidCollList collList)
        {
            try
            {
                // BuildTree catches its own exceptions and reports failure as null, so a failed
                // build becomes false here instead of reaching the catch below.
                NcTree ncTree = BuildTree();
                if (ncTree == null)
                {
                    return false;
                }
                // A null collection still counts as success, with nothing added to collList.
                SolidObjCollection solidObjCollection = ncTree.CreateSolids();
                if (solidObjCollection != null)
                {
                    // Each solid's matrix is combined with a translation of levelZ along z; for
                    // levelZ 3.0, a point at z 2.4 in the tree ends up at z 5.4.
                    double levelZ = mRoofElement.GetLevelZ();
                    foreach (SolidObj solidObj in solidObjCollection)
                    {
                        solidObj.mMatrix *= Matrix34.Translation(0.0, 0.0, levelZ);
                        // The inverse is taken after the translation so the texture matrix follows
                        // the solid's final placement; computing it first would leave textures at
                        // the unraised position.
                        solidObj.mCySolid.TextureMatrixInverted = Matrix34.Invert(solidObj.mMatrix);
                        // The solid's Tag points back to its SolidObj, so code that later meets
                        // the solid in the collection can reach the tree object it came from.
                        solidObj.mCySolid.Tag = solidObj;
                        AECRoofElement.AddSolid(collList, solidObj.mCySolid);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // Any failure here, from building solids or adding them, is rethrown as
                // BaseNotSupportedException carrying only the message, without the original
                // exception as inner exception.
                throw new BaseNotSupportedException(ex.Message);
            }
        }

        // Computes the collar beam axes of the section pairs.
        // A collar beam lacking one of its end planes is skipped if it crosses an axis already collected.
        private void ComputeCollarBeams(TemplateCollarBeam collarBeam, RafterPairList pairs, ref RayXYZArray collarAxes)
        {
            // One placement option, taken from the default crease, applies to every pair of this
            // group.
            eCollarBeamPos eCollarBeamPos = mRoofElement.RoofProps.DefaultCrease.CollarBeamOpt;
            // width is the sideways offset used by the one-sided and two-sided placements;
            // upHeight is both the height the axis is lifted to and each height argument passed to
            // EndPlane.
            double width = collarBeam.Width;
            double upHeight = collarBeam.UpHeight;
            double upHeight2 = collarBeam.UpHeight;
            // Each pair yields zero, one or two collar beam axes, appended to collarAxes, which
            // also holds the axes of groups handled earlier.
            foreach (RafterPair zm in pairs)
            {
                // EndPlane is asked for a cut plane at each of the pair's two creases; null means
                // that crease supplied no plane.
                PlanePN planePN = zm.EndPlane(zm.FirstCrease, upHeight, upHeight2);
                PlanePN planePN2 = zm.EndPlane(zm.SecondCrease, upHeight, upHeight2);
                // A pair for which neither crease supplies a plane gets no collar beam at all.
                if (planePN == null && planePN2 == null)
                {
                    continue;
                }
                // The axis starts as the pair's line with its origin set to the collar height;
                // only Org.z changes, so Dir keeps whatever it had.
                RayXYZ rayXYZ = new RayXYZ(zm.Line);
                rayXYZ.Org.z = upHeight;
                // flag records that at least one crease plane was missing, so this beam rests on a
                // fallback plane and must pass the crossing test further down.
                bool flag = planePN == null || planePN2 == null;
                if (planePN == null)
                {
                    // First fallback: the EndPlane overload taking a bool, true for the start side
                    // and false for the end side.
                    planePN = zm.EndPlane(true, upHeight, upHeight2);
                }
                if (planePN2 == null)
                {
                    planePN2 = zm.EndPlane(false, upHeight, upHeight2);
                }
                if (planePN == null)
                {
                    // Last fallback: a plane through the axis origin facing backwards along the
                    // axis, and below one through the axis end facing forwards, so the beam keeps
                    // the full length of the pair's line.
                    planePN = new PlanePN(rayXYZ.Org, Vector3.Normalize(rayXYZ.Dir * -1.0));
                }
                if (planePN2 == null)
                {
                    planePN2 = new PlanePN(rayXYZ.Org + rayXYZ.Dir, Vector3.Normalize(rayXYZ.Dir * 1.0));
                }
                // org and end are where the lifted axis meets the start and end planes; the axis
                // is rebuilt between them, so it is trimmed or extended to the cut planes.
                Vector3 org = rayXYZ.InterSection(planePN);
                Vector3 end = rayXYZ.InterSection(planePN2);
                rayXYZ = new RayXYZ(true, org, end);
                // Beams of length 0.1 or less are dropped, for example when both planes meet the
                // axis almost at the same point.
                if (rayXYZ.Dir.Length <= 0.1)
                {
                    continue;
                }
                bool flag2 = false;
                // Only fallback-plane beams are tested: if the new axis crosses any axis already
                // collected, within tolerance 0.02, it is discarded, so beams from earlier pairs
                // and groups take precedence.
                if (flag)
                {
                    foreach (RayXYZ rayXYZ2 in collarAxes.Rays)
                    {
                        if (RayXYZ.InterSectionTwoLines(rayXYZ, rayXYZ2, 0.02) != null)
                        {
                            flag2 = true;
                            break;
                        }
                    }
                }
                if (flag2)
                {
                    continue;
                }
                // Every branch stores both planes in the ray's Tag; BuildRaftersAndCollarBeams
                // reads them back to saw the two ends of the beam.
                switch (eCollarBeamPos)
                {
                case eCollarBeamPos.Central:
                {
                    rayXYZ.Tag = new CollarBeamEndPlanes(planePN, planePN2);
                    collarAxes.Add(rayXYZ);
                    break;
                }
                case eCollarBeamPos.BothSides:
                {
                    // BothSides gives two beams offset by ±width along zm.Across. For example, width
                    // 0.1 puts their centres 0.2 apart.
                    RayXYZ rayXYZ3 = new RayXYZ(rayXYZ);
                    rayXYZ3.Org += zm.Across * width;
                    rayXYZ.Org -= zm.Across * width;
                    rayXYZ.Tag = new CollarBeamEndPlanes(planePN, planePN2);
                    collarAxes.Add(rayXYZ);
                    rayXYZ3.Tag = new CollarBeamEndPlanes(planePN, planePN2);
                    collarAxes.Add(rayXYZ3);
                    break;
                }
                // Left shifts the single beam by +width along Across; any other option, through
                // the default branch, shifts it by -width.
                case eCollarBeamPos.Left:
                {
                    rayXYZ.Org += zm.Across * width;
                    rayXYZ.Tag = new CollarBeamEndPlanes(planePN, planePN2);
                    collarAxes.Add(rayXYZ);
                    break;
                }
                default:
                {
                    rayXYZ.Org -= zm.Across * width;
                    rayXYZ.Tag = new CollarBeamEndPlanes(planePN, planePN2);
                    collarAxes.Add(rayXYZ);
                    break;
                }
                }
            }
        }

        // Fetches the rafter node of the roof edge or of its neighbour edge,
        // provided the "Typ" of the node matches the given type.
        private NcNode GetRafterNode(GarmeZoEdge edge, int typ)
        {
            try
            {
                // A missing edge info ends the search at once with null, even if a neighbour edge
                // exists.
                GarmeZoEdgeInfo info = edge.Info;
                if (info == null)
                {
                    return null;
                }
                NcNode ncNode = info.NcComponent as NcNode;
                // A node of another Typ on the edge itself does not stop the search, the neighbour
                // edge is still tried. Called with 10019, only nodes stamped by CreateHipRafter
                // match.
                if (ncNode != null && ncNode.Typ == typ)
                {
                    return ncNode;
                }
                // The second chance is the edge stored in info.NeighbourEdge; without one, or
                // without its info, the result is null.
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
                if (ncNode != null && ncNode.Typ == typ)
                {
                    return ncNode;
                }
                return null;
            }
            catch (Exception ex)
            {
                // Errors are logged and reported as no node, so callers only need a null check.
                Logging.Log(this, ex.StackTrace);
                return null;
            }
        }

        // Fetches the rafter node of the roof edge or of its neighbour edge. Does not need to know the type of the rafter node.
        private NcNode GetEdgeNode(GarmeZoEdge edge)
        {
            try
            {
                GarmeZoEdgeInfo info = edge.Info;
                if (info == null)
                {
                    return null;
                }
                // Unlike GetRafterNode any node type is accepted, so a valley rafter (Typ 10020)
                // or valley board (Typ 10021) stored on the edge is returned as readily as a hip
                // rafter (Typ 10019).
                NcNode ncNode = info.NcComponent as NcNode;
                if (ncNode != null)
                {
                    return ncNode;
                }
                // Only when the edge itself carries no node is its neighbour edge consulted.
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
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return null;
            }
        }

        // Computes the cut plane towards the hip rafter of the given edge.
        // The plane of the page is displaced by offset times its width. Of the intersections of the two
        // border rays of that rafter with it, the one with the smaller plumb parameter on the line from
        // start to end is taken; the cut plane is vertical through it in direction of the end point.
        private bool GetCreaseCutPlane(Vector3 start, Vector3 end, GarmeZoEdge edge, double offset, NcPage page, ref PlanePN cutPlane)
        {
            try
            {
                // Only a node created by CreateHipRafter on this edge or its neighbour counts;
                // without one false is returned and ComputeMiterPlanes uses its own vertical plane
                // instead.
                NcNode ncNode = GetRafterNode(edge, 10019);
                if (ncNode != null)
                {
                    // offset is a fraction of the page's sizeY; ComputeMiterPlanes passes -0.5 and
                    // 0.5, so for a sizeY of 0.12 the plane lies 0.06 to one side or the other of
                    // the page's XZ plane, on the beam's side faces.
                    PlanePN planePN = new PlanePN(page.GetPlaneXZ(offset * page.sizeY));
                    NcPage ncPage = new NcPage(ncNode, eRefPageTyp.eRafterA, true);
                    // The two rays run along the hip rafter's page at minus and plus half its
                    // sizeY, that is along its two side lines.
                    RayXYZ rayXYZ = new RayXYZ(ncPage.GetRay(-0.5 * ncPage.sizeY, 0.0));
                    RayXYZ rayXYZ2 = new RayXYZ(ncPage.GetRay(0.5 * ncPage.sizeY, 0.0));
                    Vector3 vector;
                    // If either side line misses the displaced plane, no cut plane is produced and
                    // false is returned.
                    if ((vector = rayXYZ.InterSection(planePN)) != null)
                    {
                        Vector3 vector2;
                        if ((vector2 = rayXYZ2.InterSection(planePN)) != null)
                        {
                            Vector3 vector3 = new Vector3(vector);
                            // GetLambdaPlumb gives the parameter of each point's perpendicular
                            // foot on the line from start to end; the point with the smaller
                            // parameter is kept. With 0.8 for the first and 0.6 for the second,
                            // the second point wins.
                            double lambdaPlumb = Vector3.GetLambdaPlumb(start, end, vector);
                            if (Vector3.GetLambdaPlumb(start, end, vector2) < lambdaPlumb)
                            {
                                vector3 = vector2;
                            }
                            Vector3 vector4 = end - vector3;
                            // The normal is the chosen-to-end direction d turned 90 degrees in
                            // plan with z dropped; for d = (3, 4, 1) it is (-4, 3, 0) normalised
                            // to (-0.8, 0.6, 0), a vertical plane.
                            cutPlane = new PlanePN(vector3, Vector3.Normalize(new Vector3(-vector4.y, vector4.x, 0.0)));
                            return true;
                        }
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Places the saw cuts at the lower and the upper end of a hip, valley or valley board beam,
        // derived from the roof edges that meet the end points of the beam.
        private bool PlaceEndCuts(NcNode node)
        {
            try
            {
                // Distance tolerance for matching the beam's end points to the end points of
                // crease edges.
                double num = 0.001;
                // The node's Tag must be its axis ray and that ray's Tag the roof edge the beam
                // belongs to; if either cast yields null, the next dereference throws and the
                // method returns false.
                RayXYZ rayXYZ = ((NcBaseNode)node).Tag as RayXYZ;
                GarmeZoEdge garmeZoEdge = rayXYZ.Tag as GarmeZoEdge;
                GarmeZoEdgeInfo info = garmeZoEdge.Info;
                GarmeZoEdge garmeZoEdge2 = info.NeighbourEdge;
                // The edge separates two surfaces; the edges of the parent crease and of the
                // neighbour crease are searched for edges that touch the beam ends.
                GarmeZoCreaseBase crease = info.ParentSurface.Crease;
                GarmeZoCreaseBase crease2 = info.NeighbourSurface.Crease;
                RayXYZArray edges = crease.GetEdges(true);
                RayXYZArray edges2 = crease2.GetEdges(true);
                // rayForward and garmeZoEdge3 will hold the parent-crease edges touching the lower
                // and upper end, with rays rayXYZ3 and rayXYZ4; rayBackward and garmeZoEdge4 the
                // neighbour-crease edges at the lower and upper end, with rays rayXYZ5 and
                // rayXYZ2.
                GarmeZoEdge rayForward = null;
                GarmeZoEdge rayBackward = null;
                GarmeZoEdge garmeZoEdge3 = null;
                GarmeZoEdge garmeZoEdge4 = null;
                RayXYZ rayXYZ2 = null;
                RayXYZ rayXYZ3 = null;
                RayXYZ rayXYZ4 = null;
                RayXYZ rayXYZ5 = null;
                Vector3 rayPoint;
                Vector3 rayEndPoint;
                // Straight creases take the ends from the roof edge itself; curved creases take
                // them from the node's axis, whose ends can differ from the edge's points.
                if (crease.CurvePoints == null)
                {
                    rayPoint = new Vector3(garmeZoEdge);
                    rayEndPoint = new Vector3(garmeZoEdge.P2);
                }
                else
                {
                    rayPoint = new Vector3(rayXYZ.Org);
                    rayEndPoint = rayXYZ.End;
                }
                // The ends are ordered by height so rayPoint is always the lower end and
                // rayEndPoint the upper end; all later matches rely on this.
                if (rayPoint.z > rayEndPoint.z)
                {
                    Vector3 vector = new Vector3(rayPoint);
                    rayPoint = rayEndPoint;
                    rayEndPoint = vector;
                }
                foreach (RayXYZ rayXYZ6 in edges.Rays)
                {
                    Vector3 vector2 = rayXYZ6.Org;
                    Vector3 vector3 = rayXYZ6.Org + rayXYZ6.Dir;
                    bool flag = rayPoint.GetDistanceTo(vector2) < num;
                    bool flag2 = rayPoint.GetDistanceTo(vector3) < num;
                    bool flag3 = rayEndPoint.GetDistanceTo(vector2) < num;
                    bool flag4 = rayEndPoint.GetDistanceTo(vector3) < num;
                    // An edge touching both beam ends is the beam's own edge and is skipped.
                    if (flag && flag4 || flag2 && flag3)
                    {
                        continue;
                    }
                    // On curved creases an edge of the same TypeID as the beam's edge is skipped
                    // too.
                    if (crease.CurvePoints != null && (rayXYZ6.Tag as GarmeZoEdge).Info.TypeID == info.TypeID)
                    {
                        continue;
                    }
                    // A later matching edge overwrites an earlier one; the loop stops as soon as
                    // both ends have a match.
                    if (flag || flag2)
                    {
                        rayForward = (rayXYZ6.Tag as GarmeZoEdge);
                        rayXYZ3 = rayXYZ6;
                    }
                    if (flag3 || flag4)
                    {
                        garmeZoEdge3 = (rayXYZ6.Tag as GarmeZoEdge);
                        rayXYZ4 = rayXYZ6;
                    }
                    if (rayForward != null && garmeZoEdge3 != null)
                    {
                        break;
                    }
                }
                // The same search on the neighbour crease, without the curved-crease type filter.
                foreach (RayXYZ rayXYZ7 in edges2.Rays)
                {
                    Vector3 vector4 = rayXYZ7.Org;
                    Vector3 vector5 = rayXYZ7.Org + rayXYZ7.Dir;
                    bool flag5 = rayPoint.GetDistanceTo(vector4) < num;
                    bool flag6 = rayPoint.GetDistanceTo(vector5) < num;
                    bool flag7 = rayEndPoint.GetDistanceTo(vector4) < num;
                    bool flag8 = rayEndPoint.GetDistanceTo(vector5) < num;
                    if (flag5 && flag8 || flag6 && flag7)
                    {
                        continue;
                    }
                    if (flag5 || flag6)
                    {
                        rayBackward = (rayXYZ7.Tag as GarmeZoEdge);
                        rayXYZ5 = rayXYZ7;
                    }
                    if (flag7 || flag8)
                    {
                        garmeZoEdge4 = (rayXYZ7.Tag as GarmeZoEdge);
                        rayXYZ2 = rayXYZ7;
                    }
                    if (rayBackward != null && garmeZoEdge4 != null)
                    {
                        break;
                    }
                }
                // Lower end: the cut is derived from the edges meeting there on either side of the
                // beam.
                if (rayForward != null || rayBackward != null)
                {
                    GarmeZoEdge line2CCW = null;
                    GarmeZoEdge forward = null;
                    RayXYZ rayXYZ8 = null;
                    RayXYZ rayXYZ9 = null;
                    Vector3 vector6 = null;
                    Vector3 vector7 = null;
                    Vector3 vector8 = null;
                    Vector3 vector9 = null;
                    Vector3 vector10 = null;
                    Vector3 normalUp = null;
                    RoofCrease roofCrease = crease.CreaseDataReference as RoofCrease;
                    RoofCrease roofCrease2 = crease2.CreaseDataReference as RoofCrease;
                    // GetRafterHeadPlaneDirs gives each crease a head cut normal, an offset vector
                    // and an optional second normal; if either crease cannot give them, no cut is
                    // placed at the lower end.
                    if (roofCrease.GetRafterHeadPlaneDirs(out vector6, out vector8, out vector7) && roofCrease2.GetRafterHeadPlaneDirs(out vector9, out normalUp, out vector10))
                    {
                        RayXYZ rayXYZ10 = new RayXYZ(false, rayPoint, rayEndPoint - rayPoint);
                        PlanePN planePN = null;
                        PlanePN planePN2 = null;
                        PlanePN planePN3 = null;
                        PlanePN planePN4 = null;
                        // The head plane is displaced by minus the thickness of the board in
                        // front, but not at all when the rafter's first cut type is horizontal; a
                        // thickness of 0.024 moves the plane by -0.024 along its normal.
                        double num2 = roofCrease.Cornice.GetThicknessBoardInFront();
                        if (roofCrease.Rafter.CutType1 == eRafterCutType.eHorizontal)
                        {
                            num2 = 0.0;
                        }
                        double num3 = roofCrease2.Cornice.GetThicknessBoardInFront();
                        if (roofCrease2.Rafter.CutType1 == eRafterCutType.eHorizontal)
                        {
                            num3 = 0.0;
                        }
                        // A parent-side edge of type 4 at the lower end gives a vertical plane
                        // through the start of that edge, following its ray in plan.
                        if (rayForward != null && rayForward.IsTyp(4))
                        {
                            // For a beam on a type 9 edge the plane moves by distanceByAngle: from
                            // the higher point of the type 4 edge, a type 6 edge is sought, then a
                            // type 1 edge on its neighbour surface. If that crease's overhang is
                            // below the verge visible length, the move is overhang plus wall
                            // thickness, for example 0.3 + 0.36 = 0.66; otherwise, or if the
                            // search throws, it stays 0.
                            if (garmeZoEdge.IsTyp(9))
                            {
                                Vector3 normal = Vector3.Normalize(new Vector3(-rayXYZ3.Dir.y, rayXYZ3.Dir.x, 0.0));
                                double distanceByAngle = 0.0;
                                try
                                {
                                    Vector3 vector11 = rayForward.P2;
                                    // The higher of the two end points of the type 4 edge is the
                                    // point the search starts from.
                                    if (vector11.z < rayForward.z)
                                    {
                                        vector11 = rayForward;
                                    }
                                    GarmeZoEdge garmeZoEdge5 = rayForward.Info.ParentSurface.FindEdge(rayForward, 6, vector11, 0.0001);
                                    if (garmeZoEdge5 != null)
                                    {
                                        GarmeZoEdge garmeZoEdge6 = garmeZoEdge5.Info.NeighbourSurface.FindEdge(garmeZoEdge5, 1, vector11, 0.0001);
                                        if (garmeZoEdge6 != null)
                                        {
                                            double visibleLength = mRoofElement.RoofProps.DefaultVergeProps.VisibleLength;
                                            double overhang = garmeZoEdge6.Info.ParentSurface.Crease.Overhang;
                                            if (overhang < visibleLength)
                                            {
                                                distanceByAngle = overhang + garmeZoEdge6.Info.ParentSurface.Crease.ParentSection.WallThickness;
                                            }
                                        }
                                    }
                                }
                                catch
                                {
                                }
                                planePN = new PlanePN(new Vector3(rayForward), normal);
                                planePN.InParallelDisplace(distanceByAngle);
                            }
                            else
                            {
                                // Beams on other edge types at a type 4 edge get the same vertical
                                // plane, displaced by minus the board thickness instead.
                                Vector3 normal2 = Vector3.Normalize(new Vector3(-rayXYZ3.Dir.y, rayXYZ3.Dir.x, 0.0));
                                planePN = new PlanePN(new Vector3(rayForward), normal2);
                                planePN.InParallelDisplace(-num2);
                            }
                        }
                        else
                        {
                            if (rayForward != null && rayForward.IsTyp(1))
                            {
                                // A type 1 edge gives the head plane through the middle of that
                                // edge with the crease's head normal, displaced by the board
                                // thickness; a second normal adds a second plane through that
                                // point moved by the offset vector.
                                planePN = new PlanePN(rayXYZ3.Org + rayXYZ3.Dir * 0.5, vector6);
                                planePN.InParallelDisplace(-num2);
                                if (vector7 != null)
                                {
                                    planePN2 = new PlanePN(planePN.Point + vector8, vector7);
                                }
                            }
                            else if (rayForward != null && (rayForward.IsTyp(2) || rayForward.IsTyp(6) || rayForward.IsTyp(8) || rayForward.IsTyp(7) || rayForward.IsTyp(9)))
                            {
                                // Types 2, 6, 7, 8 and 9 give no plane yet; the edge and its ray
                                // are kept for the miter logic below.
                                line2CCW = rayForward;
                                rayXYZ8 = rayXYZ3;
                            }
                        }
                        // The neighbour side follows the same rules without the type 4 case; its
                        // planes fill the second slot of each saw.
                        if (rayBackward != null && rayBackward.IsTyp(1))
                        {
                            planePN3 = new PlanePN(rayXYZ5.Org + rayXYZ5.Dir * 0.5, vector9);
                            planePN3.InParallelDisplace(-num3);
                            if (vector10 != null)
                            {
                                planePN4 = new PlanePN(planePN3.Point + normalUp, vector10);
                            }
                        }
                        else if (rayBackward != null && (rayBackward.IsTyp(2) || rayBackward.IsTyp(6) || rayBackward.IsTyp(8) || rayBackward.IsTyp(7) || rayBackward.IsTyp(9)))
                        {
                            forward = rayBackward;
                            rayXYZ9 = rayXYZ5;
                        }
                        // Both sides ended in one of the kept edge types, so the cut is either one
                        // vertical plane or a miter.
                        if (line2CCW != null && forward != null)
                        {
                            GarmeZoEdge rayForward2 = null;
                            // An 8 on one side and a 2 on the other get a single vertical plane;
                            // in both pairings the ray used is that of the type 2 edge, since
                            // rayXYZ8 switches to the neighbour's ray only when the neighbour is
                            // the type 2 side.
                            if (line2CCW.IsTyp(8))
                            {
                                if (forward.IsTyp(2))
                                {
                                    rayForward2 = line2CCW;
                                    rayXYZ8 = rayXYZ9;
                                }
                            }
                            if (forward.IsTyp(8))
                            {
                                if (line2CCW.IsTyp(2))
                                {
                                    rayForward2 = forward;
                                }
                            }
                            if (rayForward2 != null)
                            {
                                // The plane is vertical through the middle of that ray; for a ray
                                // from (0,0,0) with Dir (2,0,0) it passes (1,0,0) with normal
                                // (0,1,0). The saw gets offset 0.2.
                                planePN = new PlanePN(rayXYZ8.Org + rayXYZ8.Dir * 0.5, Vector3.Normalize(new Vector3(-rayXYZ8.Dir.y, rayXYZ8.Dir.x, 0.0)));
                                NcNode ncNode = CncSaws.CNC_PlaceSaw(node, rayPoint, planePN, null, 0.2);
                            }
                            else
                            {
                                bool buildMiter = false;
                                // Other pairings get two planes from ComputeMiterPlanes at the
                                // lower end; it may swap the edges, rays and planes by reference
                                // so the first plane belongs to one side of the beam.
                                ComputeMiterPlanes(buildMiter, node, rayPoint, rayEndPoint, ref line2CCW, ref forward, ref rayXYZ8, ref rayXYZ9, ref planePN, ref planePN3);
                                NcNode ncNode2 = CncSaws.CNC_PlaceSaw(node, rayPoint, planePN, planePN3, 0.0);
                            }
                        }
                        else if (planePN != null || planePN3 != null)
                        {
                            // When only the neighbour plane exists it is moved into the first
                            // slot, so the first plane argument is never null in this branch.
                            if (planePN == null)
                            {
                                planePN = planePN3;
                                planePN3 = null;
                            }
                            CncSaws.CNC_PlaceSaw(node, rayPoint, planePN, planePN3, 0.0);
                            // The optional second head planes are sawn as a separate cut, again
                            // filling the first slot first.
                            if (planePN2 != null || planePN4 != null)
                            {
                                if (planePN2 == null)
                                {
                                    planePN2 = planePN4;
                                    planePN4 = null;
                                }
                                CncSaws.CNC_PlaceSaw(node, rayPoint, planePN2, planePN4, 0.0);
                            }
                        }
                    }
                }
                // Upper end: only edges of types 2, 6 or 7 on either side take part.
                if (garmeZoEdge3 != null || garmeZoEdge4 != null)
                {
                    GarmeZoEdge rayForward3 = null;
                    GarmeZoEdge rayBackward2 = null;
                    RayXYZ rayXYZ11 = null;
                    RayXYZ rayXYZ12 = null;
                    if (garmeZoEdge3 != null && (garmeZoEdge3.IsTyp(2) || garmeZoEdge3.IsTyp(6) || garmeZoEdge3.IsTyp(7)))
                    {
                        rayForward3 = garmeZoEdge3;
                        rayXYZ11 = rayXYZ4;
                    }
                    if (garmeZoEdge4 != null && (garmeZoEdge4.IsTyp(2) || garmeZoEdge4.IsTyp(6) || garmeZoEdge4.IsTyp(7)))
                    {
                        rayBackward2 = garmeZoEdge4;
                        rayXYZ12 = rayXYZ2;
                    }
                    PlanePN planePN6 = null;
                    PlanePN planePN7 = null;
                    if (rayForward3 != null)
                    {
                        if (rayBackward2 != null)
                        {
                            // Both sides qualify: ComputeMiterPlanes builds a miter at the upper
                            // end, and the method returns right after this saw.
                            ComputeMiterPlanes(true, node, rayPoint, rayEndPoint, ref rayForward3, ref rayBackward2, ref rayXYZ11, ref rayXYZ12, ref planePN6, ref planePN7);
                            NcNode ncNode3 = CncSaws.CNC_PlaceSaw(node, rayEndPoint, planePN6, planePN7, 0.0);
                            return true;
                        }
                    }
                    // One side only: a vertical plane through the middle of its ray, a lone
                    // neighbour plane again moved into the first slot.
                    if (rayForward3 != null || rayBackward2 != null)
                    {
                        planePN7 = null;
                        planePN6 = null;
                        if (rayForward3 != null)
                        {
                            planePN6 = new PlanePN(rayXYZ11.Org + rayXYZ11.Dir * 0.5, Vector3.Normalize(new Vector3(-rayXYZ11.Dir.y, rayXYZ11.Dir.x, 0.0)));
                        }
                        if (rayBackward2 != null)
                        {
                            planePN7 = new PlanePN(rayXYZ12.Org + rayXYZ12.Dir * 0.5, Vector3.Normalize(new Vector3(-rayXYZ12.Dir.y, rayXYZ12.Dir.x, 0.0)));
                        }
                        if (planePN6 != null || planePN7 != null)
                        {
                            if (planePN6 == null)
                            {
                                planePN6 = planePN7;
                                planePN7 = null;
                            }
                        }
                        NcNode ncNode4 = CncSaws.CNC_PlaceSaw(node, rayEndPoint, planePN6, planePN7, 0.0);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                // Any exception, including the missing tags described above, yields false;
                // BuildHipValleyBeams does not look at the result.
                return false;
            }
        }

        // Computes the miter planes of a beam end where two edges meet. The edges and rays are ordered
        // by their position across the beam; planes that cannot be derived from the adjacent hip rafters
        // are taken vertically through the middle of the rays.
        private void ComputeMiterPlanes(bool atUpperEnd, NcNode node, Vector3 start, Vector3 end, ref GarmeZoEdge edge1, ref GarmeZoEdge edge2, ref RayXYZ ray1, ref RayXYZ ray2, ref PlanePN plane1, ref PlanePN plane2)
        {
            // The inverse two-point frame takes world points into the beam's frame; the y
            // coordinates compared next locate each ray across the beam.
            Matrix34 matrix = Matrix34.Invert(Matrix34.FromTwoPoints(start, end));
            Vector3 vector = matrix.MultPoint(ray1.Org);
            Vector3 vector2 = matrix.MultPoint(ray1.Org + ray1.Dir);
            Vector3 vector3 = matrix.MultPoint(ray2.Org);
            Vector3 vector4 = matrix.MultPoint(ray2.Org + ray2.Dir);
            // Each ray is reduced to the smaller y of its two ends, and the pair is swapped so
            // edge1 and ray1 have the smaller value; minima 0.4 and -0.2 swap them, putting the
            // -0.2 ray first. The swap is visible to the caller through the ref arguments.
            double num = Util.Min(vector.y, vector2.y);
            double num2 = Util.Min(vector3.y, vector4.y);
            if (num2 < num)
            {
                GarmeZoEdge garmeZoEdge = edge1;
                edge1 = edge2;
                edge2 = garmeZoEdge;
                RayXYZ rayXYZ = ray1;
                ray1 = ray2;
                ray2 = rayXYZ;
            }
            // For a lower-end cut start and end are exchanged, so the points passed to
            // GetCreaseCutPlane are ordered the same way relative to the beam end being cut.
            if (!atUpperEnd)
            {
                Vector3 fromCoordinates = start;
                start = end;
                end = fromCoordinates;
            }
            NcPage page = new NcPage(node, eRefPageTyp.eRafterA, true);
            // edge1, lying at smaller y, is cut against the beam's page plane at -0.5 of its size
            // and edge2 at +0.5, so each side uses the face nearer to it.
            if (!GetCreaseCutPlane(start, end, edge1, -0.5, page, ref plane1))
            {
                // Fallback without a hip rafter: a vertical plane through the middle of the ray;
                // for a ray from (0,0,0) with Dir (2,0,0) it passes (1,0,0) with normal (0,1,0).
                plane1 = new PlanePN(ray1.Org + ray1.Dir * 0.5, Vector3.Normalize(new Vector3(-ray1.Dir.y, ray1.Dir.x, 0.0)));
            }
            if (!GetCreaseCutPlane(start, end, edge2, 0.5, page, ref plane2))
            {
                plane2 = new PlanePN(ray2.Org + ray2.Dir * 0.5, Vector3.Normalize(new Vector3(-ray2.Dir.y, ray2.Dir.x, 0.0)));
            }
        }

        // Creates the rafter beam of a hip edge and places its end cut.
        // Along a dormer wing the beam is cut at the plane of the parent surface.
        private NcNode CreateHipRafter(NcNode parentNode, GarmeZoEdge edge, EdgeBeamSection size)
        {
            try
            {
                NcNode ncNode = null;
                PlanePN endPlanePN = null;
                PlanePN startPlanePN = null;
                RayXYZ rayXYZ = null;

                // A curved parent surface gets no hip rafter; a curved neighbour is only allowed
                // when it is a dormer wing.
                if (edge.Info.ParentSurface.IsCurved)
                {
                    return null;
                }

                if (edge.Info.NeighbourSurface.IsCurved && !edge.Info.NeighbourSurface.IsDormerWing)
                {
                    return null;
                }

                ncNode = null;
                Vector3 sawPoint = null;

                // Along a dormer wing the axis is the edge itself; only one cut plane is set, the
                // parent surface's polygon plane through the axis origin, and the saw point is the
                // origin of the beam's eRafterB page ray.
                if (edge.Info.NeighbourSurface.IsDormerWing)
                {
                    rayXYZ = new RayXYZ(true, edge, edge.P2, edge);
                    Vector3 dormerPlaneNormal = edge.Info.ParentSurface.GetPolygonPlane().Normal;
                    // A falling edge is turned 180 degrees so the axis rises; the turned beam uses
                    // posture eZNeg, an unturned one eZPos.
                    if (rayXYZ.Dir.z < 0.0)
                    {
                        rayXYZ = RayXYZ.Turn180(rayXYZ);
                        ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(17264)), rayXYZ, eAxisPosture.eZNeg, size.Size.x, size.Size.y, mRoofElement.MatRafter);
                        endPlanePN = new PlanePN(rayXYZ.Org, dormerPlaneNormal);
                        startPlanePN = null;
                        sawPoint = new NcPage(ncNode, eRefPageTyp.eRafterB, true).GetRay(0.0, 0.0).Org;
                    }
                    else
                    {
                        ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(17264)), rayXYZ, eAxisPosture.eZPos, size.Size.x, size.Size.y, mRoofElement.MatRafter);
                        endPlanePN = new PlanePN(rayXYZ.Org, dormerPlaneNormal);
                        startPlanePN = null;
                        sawPoint = new NcPage(ncNode, eRefPageTyp.eRafterB, true).GetRay(0.0, 0.0).Org;
                    }
                }
                else
                {
                    // Otherwise EdgeBeamSection supplies the axis and both end planes; if it
                    // cannot, no beam is made.
                    if (!size.GetAxisAndPlanes(edge, ref rayXYZ, ref endPlanePN, ref startPlanePN))
                    {
                        return null;
                    }
                    // The saw point is a clone of the axis origin, so the value used for the cut
                    // does not follow later changes to the ray.
                    sawPoint = rayXYZ.Org.Clone() as Vector3;
                    ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(17264)), rayXYZ, eAxisPosture.eYPos, size.Size.x, size.Size.y, mRoofElement.MatRafter);
                }
                if (ncNode == null)
                {
                    return null;
                }
                // 10019 is the Typ GetCreaseCutPlane asks GetRafterNode for, so other beams can
                // miter against this node.
                ncNode.Typ = 10019;
                // PlaceEndCuts later reads this ray back to find the beam's edge and its end
                // points.
                ncNode.Tag = rayXYZ;
                // Storing the node on the edge info lets GetRafterNode and GetEdgeNode find it
                // from this edge or from its neighbour edge.
                edge.Info.NcComponent = ncNode;
                NcNode ncNode2 = CncSaws.CNC_PlaceSawValleyHipRidge(ncNode, sawPoint, endPlanePN, startPlanePN);
                return ncNode;

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return null;
            }
        }

        // Creates the rafter beam of a valley edge, shifted along its local z axis so that its upper
        // corners reach the cut planes, and places its end cuts.
        private NcNode CreateValleyRafter(NcNode parentNode, GarmeZoEdge edge, EdgeBeamSection size)
        {
            try
            {
                NcNode ncNode = null;
                PlanePN planePN = null;
                PlanePN planePN2 = null;
                RayXYZ rayXYZ = null;
                // Valley rafters need straight surfaces on both sides; unlike hips there is no
                // dormer-wing exception.
                if (edge.Info.ParentSurface.IsCurved)
                {
                    return null;
                }
                if (edge.Info.NeighbourSurface.IsCurved)
                {
                    return null;
                }
                if (!size.GetAxisAndPlanes(edge, ref rayXYZ, ref planePN, ref planePN2))
                {
                    return null;
                }
                Matrix34 matrix = Matrix34.FromTwoPoints(rayXYZ.Org, rayXYZ.Org + rayXYZ.Dir);
                Matrix34 matrix2 = Matrix34.Invert(matrix);
                // Both cut plane normals are taken into the frame along the axis; each plane,
                // treated as passing through the axis origin, is traced in the cross section as a
                // 2D line pairing the frame's y with its z.
                Vector3 vector = matrix2.MultNormalNotNormalize(planePN.Normal);
                Vector3 vector2 = matrix2.MultNormalNotNormalize(planePN2.Normal);
                RayXYZ rayXYZ2 = new RayXYZ(0.0, 0.0, vector.z, -vector.y);
                RayXYZ rayXYZ3 = new RayXYZ(0.0, 0.0, -vector2.z, vector2.y);
                // Two lines at half the width size.x to either side stand for the beam's side
                // edges; their crossings with the plane traces give the heights where the planes
                // pass the upper corners.
                RayXYZ rayHoriz1 = new RayXYZ(-0.5 * size.Size.x, 0.0, 0.0, 1.0);
                RayXYZ rayHoriz2 = new RayXYZ(0.5 * size.Size.x, 0.0, 0.0, 1.0);
                Vector3 vector3 = RayXYZ.InterSectionTwoRays(rayXYZ2, rayHoriz1);
                Vector3 vector4 = RayXYZ.InterSectionTwoRays(rayXYZ3, rayHoriz1);
                Vector3 vector5 = RayXYZ.InterSectionTwoRays(rayXYZ2, rayHoriz2);
                Vector3 vector6 = RayXYZ.InterSectionTwoRays(rayXYZ3, rayHoriz2);
                // num is the largest of those heights, never below 0. For a normal of (0, 0.6,
                // 0.8) in the frame and width 0.12, the trace meets the left side at height 0.06 ·
                // 0.6 / 0.8 = 0.045.
                double num = 0.0;
                if (vector3 != null)
                {
                    num = Math.Max(num, vector3.y);
                }
                if (vector4 != null)
                {
                    num = Math.Max(num, vector4.y);
                }
                if (vector5 != null)
                {
                    num = Math.Max(num, vector5.y);
                }
                if (vector6 != null)
                {
                    num = Math.Max(num, vector6.y);
                }
                // Only a positive height moves the axis; in the example the origin rises 0.045
                // along the frame's z axis.
                if (num > 0.0)
                {
                    rayXYZ.Org += matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, num));
                }
                ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(24329)), rayXYZ, eAxisPosture.eYPos, size.Size.x, size.Size.y, mRoofElement.MatRafter);
                if (ncNode == null)
                {
                    return null;
                }
                // 10020 marks valley rafters; GetEdgeNode finds them, while GetRafterNode asked
                // for 10019 does not.
                ncNode.Typ = 10020;
                ncNode.Tag = rayXYZ;
                edge.Info.NcComponent = ncNode;
                // The saw point is the raised origin.
                NcNode ncNode2 = CncSaws.CNC_PlaceSawValleyHipRidge(ncNode, rayXYZ.Org, planePN, planePN2);
                return ncNode;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return null;
            }
        }

        // True for valley and valley board edges.
        private bool IsValleyEdge(GarmeZoEdgeInfo info)
        {
            // A missing info counts as no valley edge.
            if (info == null)
            {
                return false;
            }
            // Types 8 and 9 count; CreateDormerValleyBoard gathers such edges and sets every one
            // of them to 9.
            if (info.TypeID == 8)
            {
                return true;
            }
            return info.TypeID == 9;
        }

        // Creates the valley board along the run of valley edges of a curved dormer surface
        // and marks these edges as valley board edges.
        private bool CreateDormerValleyBoard(GarmeZoSurface surface, NcNode parentNode)
        {
            try
            {

                Vector3List valleyEdges = new Vector3List();
                // The run of valley edges may wrap from the end of the edge list to its start, so
                // the valley edges at the tail are collected first.
                Vector3List edgeList = surface.GetEdgeList(false);
                bool flag = false;
                GarmeZoEdge garmeZoEdge = edgeList[edgeList.Count - 1] as GarmeZoEdge;
                Vector3List tailEdges = new Vector3List();
                if (IsValleyEdge(garmeZoEdge.Info))
                {
                    // Walking back from the last edge collects the tail run, which is then added
                    // in forward order. For edges [A, b, C, D] with A, C and D valley edges, the
                    // list becomes [C, D, A, b]: the wrapped run plus the first following
                    // non-valley edge.
                    for (int i = edgeList.Count - 1; i >= 0; i--)
                    {

                        GarmeZoEdge garmeZoEdge2 = edgeList[i] as GarmeZoEdge;
                        if (!IsValleyEdge(garmeZoEdge2.Info))
                        {
                            break;
                        }
                        tailEdges.Add(garmeZoEdge2);
                    }
                    for (int j = tailEdges.Count - 1; j >= 0; j--)
                    {
                        valleyEdges.Add(tailEdges[j]);
                    }
                    flag = true;
                }
                // Only the first run is collected; the loop stops at the first non-valley edge
                // after it, after adding that edge, whose start point closes the run.
                foreach (Vector3 vector in edgeList)
                {
                    GarmeZoEdge garmeZoEdge3 = (GarmeZoEdge)vector;
                    if (IsValleyEdge(garmeZoEdge3.Info))
                    {
                        valleyEdges.Add(garmeZoEdge3);
                        flag = true;
                    }
                    else
                    {
                        if (!flag)
                        {
                            continue;
                        }
                        if (edgeList.IndexOf(garmeZoEdge3) >= edgeList.Count)
                        {
                            break;
                        }
                        valleyEdges.Add(garmeZoEdge3);
                        break;
                    }
                }
                // No valley edge at all: no board, and false is returned.
                if (valleyEdges == null || valleyEdges.Count < 1)
                {
                    return false;
                }
                GarmeZoEdge garmeZoEdge4 = null;
                if (valleyEdges != null)
                {
                    if (valleyEdges.Count > 0)
                    {
                        garmeZoEdge4 = (valleyEdges[0] as GarmeZoEdge);
                    }
                }
                // The first edge of the run with a neighbour surface decides which crease plane
                // the board lies against.
                GarmeZoSurface garmeZoSurface = null;
                foreach (Vector3 vector2 in valleyEdges)
                {
                    GarmeZoEdge garmeZoEdge5 = (GarmeZoEdge)vector2;
                    if (garmeZoEdge5.Info.NeighbourSurface != null)
                    {
                        garmeZoSurface = garmeZoEdge5.Info.NeighbourSurface;
                        break;
                    }
                }
                foreach (Vector3 vector3 in valleyEdges)
                {
                    GarmeZoEdge garmeZoEdge6 = (GarmeZoEdge)vector3;
                    // Every valley edge of the run is set to type 9, so later TypeID checks, such
                    // as in CutRaftersAtEdge and ExtendPurlin, handle it in the type 9 branch.
                    if (IsValleyEdge(garmeZoEdge6.Info))
                    {
                        garmeZoEdge6.Info.TypeID = 9;
                    }
                }
                RoofCrease roofCrease = null;
                if (garmeZoSurface != null)
                {
                    if (garmeZoSurface.Crease != null)
                    {
                        roofCrease = (garmeZoSurface.Crease.CreaseDataReference as RoofCrease);
                    }
                }
                Matrix34 matrix = null;
                Matrix34 matrix2 = null;
                if (roofCrease != null)
                {
                    matrix = roofCrease.GetMatrix();
                }
                if (matrix != null)
                {
                    matrix2 = Matrix34.Invert(matrix);
                }
                // The board's reference plane is the neighbour crease's local xy plane through the
                // frame origin.
                PlanePN planePN = new PlanePN(matrix.Origin, matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
                // The cross section is a rectangle from (0,0) to (x, -y) of SizeValleyBoard; for a
                // size of (0.3, 0.024) the corners are (0,0), (0.3,0), (0.3,-0.024) and
                // (0,-0.024).
                Vector2 sizeValleyBoard = mRoofElement.RoofProps.SizeValleyBoard.Clone() as Vector2;
                Vector3 translation = surface.Crease.SweepVector;
                Vector3 vector4 = matrix2.MultNormalNotNormalize(translation);
                double minArea = 0.0;
                double num = sizeValleyBoard.x;
                Poly2 poly = new Poly2();
                int item = poly.Points.Add(new Vector2(minArea, 0.0));
                int item2 = poly.Points.Add(new Vector2(num, 0.0));
                int item3 = poly.Points.Add(new Vector2(num, 0.0 - sizeValleyBoard.y));
                int item4 = poly.Points.Add(new Vector2(minArea, 0.0 - sizeValleyBoard.y));
                RayXYZArray rayXYZArray = new RayXYZArray();
                // One ray along the surface's sweep vector starts at each run point; edges act
                // here as their start points.
                foreach (Vector3 vector5 in valleyEdges)
                {
                    Vector3 vector6 = vector5;
                    rayXYZArray.Add(new RayXYZ(false, vector6, translation));
                }
                // The reference plane is displaced by the board thickness, and the sweep rays are
                // intersected with it to give the board's path points.
                planePN.InParallelDisplace(sizeValleyBoard.y);
                Vector3List vector3List = new Vector3List();
                foreach (RayXYZ rayXYZ in rayXYZArray.Rays)
                {
                    vector3List.Add(rayXYZ.InterSection(planePN));
                }
                // The first and last path points, taken into the crease frame and flattened to z
                // 0, give the board's length direction; the board frame is their two-point frame
                // combined with the crease frame.
                Vector3 vector7 = matrix2.MultPoint(vector3List[0]);
                Vector3 vector8 = matrix2.MultPoint(vector3List[vector3List.Count - 1]);
                vector7.z = (vector8.z = 0.0);
                matrix = Matrix34.FromTwoPoints(vector7, vector8) * matrix;
                Vector3 vector9 = vector8 - vector7;
                // If the flattened ends are less than 0.1 apart, no board is built, yet true is
                // returned.
                if (vector9.Length < 0.1)
                {
                    return true;
                }
                // The end-cut axis runs between the first and last original run points, not
                // between the displaced path points.
                vector7 = rayXYZArray.Item(0).Org;
                vector8 = rayXYZArray.Item(rayXYZArray.Count - 1).Org;
                NcNode ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(24300)), matrix, vector9.Length, vector3List, poly, mRoofElement.MatValleyBoard);
                RayXYZ rayXYZ2 = new RayXYZ(true, vector7, vector8);
                // The axis carries the first edge of the run, which PlaceEndCuts treats as the
                // beam's own edge.
                rayXYZ2.Tag = garmeZoEdge4;
                ncNode.Tag = rayXYZ2;
                // Like the other builders, the axis origin's Tag points back to the node.
                rayXYZ2.Org.Tag = ncNode;
                // The end cuts are placed here at once. This runs in the first loop of
                // BuildHipValleyBeams, before that call creates any hip rafter, so
                // GetCreaseCutPlane only finds hip nodes already stored on the edges.
                PlaceEndCuts(ncNode);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Creates the valley board node below a valley board edge, in the plane of the neighbour
        // surface, and cuts it at the plane of the parent surface's crease.
        private NcNode CreateValleyBoard(GarmeZoEdge edge, NcNode parentNode)
        {
            try
            {
                GarmeZoSurface parentSurface = edge.Info.ParentSurface;
                // Hole surfaces and curved neighbour surfaces get no valley board.
                if (parentSurface.IsHole)
                {
                    return null;
                }
                GarmeZoSurface neighbourSurface = edge.Info.NeighbourSurface;
                if (neighbourSurface.IsCurved)
                {
                    return null;
                }
                Vector2 vector = mRoofElement.RoofProps.SizeValleyBoard.Clone() as Vector2;
                eAxisPosture eAxisPosture = eAxisPosture.eInTrivial;
                // The axis runs from the edge start to its end and is turned to rise; a turned
                // axis uses posture eXPos, otherwise eInTrivial.
                RayXYZ rayXYZ = new RayXYZ(true, (edge.Clone() as Vector3), edge.P2, edge);
                if (rayXYZ.Org.z > rayXYZ.End.z)
                {
                    rayXYZ = RayXYZ.Turn180(rayXYZ);
                    eAxisPosture = eAxisPosture.eXPos;
                }
                // The board lies in the neighbour crease's frame: the axis is taken into that
                // frame, and the board frame is the two-point frame of the local axis combined
                // with the crease frame.
                Matrix34 transform = (neighbourSurface.Crease.CreaseDataReference as RoofCrease).GetMatrix();
                Matrix34 matrix = Matrix34.Invert(transform);
                Matrix34 transform2 = (parentSurface.Crease.CreaseDataReference as RoofCrease).GetMatrix();
                RayXYZ rayXYZ2 = RayXYZ.TransCoordinates(rayXYZ, matrix);
                Matrix34 transform3 = Matrix34.FromTwoPoints(rayXYZ2.Org, rayXYZ2.End) * transform;
                // The length is that of the local axis; width and thickness come from
                // SizeValleyBoard.
                NcNode ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(24300)), transform3, eAxisPosture, rayXYZ2.Dir.Length, vector.x, vector.y, mRoofElement.MatValleyBoard);
                if (ncNode == null)
                {
                    return null;
                }
                // 10021 marks valley boards; GetEdgeNode returns them for rafters cut along this
                // edge.
                ncNode.Typ = 10021;
                ncNode.Tag = rayXYZ;
                edge.Info.NcComponent = ncNode;
                // The saw reference point is (0.1, 0, half the thickness) in board coordinates,
                // for example (0.1, 0, 0.012) with a 0.024 board, close to the board's start.
                Vector3 vector2 = transform3.MultPoint(new Vector3(0.10000000000000001, 0.0, 0.5 * vector.y));
                // The cut plane is the parent crease's local xy plane through its origin, so the
                // board ends where it meets the parent surface's plane.
                PlanePN endPlanePN = new PlanePN(transform2.Origin, transform2.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
                NcNode ncNode2 = CncSaws.CNC_PlaceSawValleyHipRidge(ncNode, vector2, endPlanePN, null);
                return ncNode;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return null;
            }
        }

        // Creates the hip and valley rafters and the valley boards of the roof and places their end cuts.
        private bool BuildHipValleyBeams(ref NcTree tree)
        {
            
            try
            {
                // If the default crease uses no rafters, none of these beams are built, and that
                // counts as success.
                if (!mRoofElement.RoofProps.DefaultCrease.IsComponentUsed(RoofComponentType.Rafter))
                {
                    return true;
                }
                NcNode ncNode = (tree.Root as NcNode).CreateLogicalNode(ResourceHelper.GetString(PP.L(56947)));
                // Hip and valley rafters get separate copies of the same size.
                Vector2 sizeHipValleyRafter = mRoofElement.RoofProps.SizeHipValleyRafter.Clone() as Vector2;
                Vector2 sizeHipValleyRafter2 = mRoofElement.RoofProps.SizeHipValleyRafter.Clone() as Vector2;
                NcBaseObjCollection ncBaseObjCollection = new NcBaseObjCollection();
                // The surfaces are walked twice: first the curved dormer surfaces for their valley
                // boards, then the straight surfaces edge by edge according to TypeID.
                Poly3List roofPolygons = mRoofElement.GetRoofPolygons(mRoofElement.Roof);

                // valley boards of curved dormer surfaces
                foreach (Poly3 roofPolygon in roofPolygons)
                {
                    GarmeZoSurface garmeZoSurface = (GarmeZoSurface)roofPolygon;
                    if (garmeZoSurface.IsCurved)
                    {
                        if (garmeZoSurface.IsFromDormer)
                        {
                            bool success = CreateDormerValleyBoard(garmeZoSurface, ncNode);
                        }
                    }
                }

                // Curved surfaces are skipped here, since the creators below refuse curved parent
                // surfaces or put nothing on them.
                foreach (Poly3 roofPolygon in roofPolygons)
                {
                    GarmeZoSurface garmeZoSurface = (GarmeZoSurface)roofPolygon;
                    if (garmeZoSurface.IsCurved)
                    {
                        continue;
                    }
                    foreach (Vector3 vector2 in garmeZoSurface.GetEdgeList(true))
                    {
                        GarmeZoEdge garmeZoEdge = (GarmeZoEdge)vector2;
                        GarmeZoEdgeInfo info = garmeZoEdge.Info;
                        if (info == null)
                        {
                            continue;
                        }
                        int typeID = info.TypeID;
                        switch (typeID)
                        {
                        // Types 6 and 7 make a hip rafter, but only for active edge infos.
                        case 6:
                        case 7:
                            if (info.IsActive)
                            {
                                NcNode ncNode2 = CreateHipRafter(ncNode, garmeZoEdge, new EdgeBeamSection(sizeHipValleyRafter));
                                if (ncNode2 != null)
                                {
                                    ncBaseObjCollection.Add(ncNode2);
                                }
                            }
                            break;
                        // Type 9 makes a valley board without an IsActive check.
                        case 9:
                            {
                                NcNode ncNode4 = CreateValleyBoard(garmeZoEdge, ncNode);
                                if (ncNode4 != null)
                                {
                                    ncBaseObjCollection.Add(ncNode4);
                                }
                                break;
                            }
                        case 8:
                            // Type 8: an edge whose neighbour comes from a dormer always gets a
                            // valley rafter; otherwise the edge must be active and its own surface
                            // must not come from a dormer. An exception here only ends this case.
                            try
                            {
                                GarmeZoEdge garmeZoEdge2 = null;
                                if (info.NeighbourSurface.IsFromDormer)
                                {
                                    garmeZoEdge2 = garmeZoEdge;
                                }
                                else if (info.IsActive)
                                {
                                    if (!garmeZoSurface.IsFromDormer)
                                    {
                                        garmeZoEdge2 = garmeZoEdge;
                                    }
                                }

                                if (garmeZoEdge2 != null)
                                {
                                    NcNode ncNode3 = CreateValleyRafter(ncNode, garmeZoEdge2, new EdgeBeamSection(sizeHipValleyRafter2));
                                    if (ncNode3 != null)
                                    {
                                        ncBaseObjCollection.Add(ncNode3);
                                    }
                                }
                                break;
                            }
                            catch
                            {
                                break;
                            }
                        }
                    }
                }

                // End cuts are placed only after every beam exists, so GetCreaseCutPlane can find
                // a hip rafter on any adjacent edge no matter in which order the edges were
                // visited.
                int num = 0;
                foreach (object obj2 in ncBaseObjCollection)
                {
                    NcNode lncNode = (NcNode)obj2;
                    bool success = PlaceEndCuts(lncNode);
                    num++;
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Collects the axes of the jamb, centre and ridge purlins of a crease.
        private bool CollectPurlinAxes(RoofCrease roofCrease, Line3 referenceEdge, ref RayXYZArray purlinAxes)
        {
            try
            {
                GarmeZoCreaseBase creaseReference = roofCrease.CreaseReference;
                // Verge and eyebrow dormer creases get no purlins, which still counts as success.
                if (creaseReference.IsVerge)
                    return true;
                if (creaseReference is C1DormerCreaseEyebrow)
                    return true;
                // rafterHeight is the rafter height less the default kerf depth and becomes each
                // purlin's PlumbDis, the local depth of its axis below the crease plane; a 0.2
                // rafter with a 0.02 kerf gives 0.18.
                double rafterHeight = roofCrease.Rafter.Height - mRoofElement.RoofProps.DefaultKerfDepth;
                Matrix34 matrix = roofCrease.GetMatrix();
                Matrix34 matrix2 = Matrix34.Invert(matrix);
                TemplatePurlinCollection templatePurlins = new TemplatePurlinCollection();
                // The jamb purlin is only made for a section's first crease, with no previous
                // crease, and only when the section's template asks for it; the shared template
                // object itself is renamed and changed before it is added.
                if (creaseReference.CreasePrevious == null && roofCrease.ParentSection != null)
                {
                    TemplatePurlin purlin = roofCrease.ParentSection.JampPurlProps.Purlin;
                    if (purlin.ToCreate)
                    {
                        purlin.Name = ResourceHelper.GetString(PP.L(17419));
                        purlin.PlumbDis = rafterHeight;
                        purlin.SuppHeight = roofCrease.ParentSection.JampPurlProps.GetSupportheight();
                        purlin.mMatID = mRoofElement.MatInfPurlin;
                        templatePurlins.Add(purlin);
                    }
                }
                if (roofCrease.IsComponentUsed(RoofComponentType.CentrePurlin))
                {
                    // The centre purlin is only made for straight creases, with sizes from the
                    // crease's wood dimensions.
                    if (creaseReference.CurvePoints == null)
                    {
                        TemplatePurlin templatePurlin_ = new TemplatePurlin(roofCrease, ResourceHelper.GetString(PP.L(13874)), roofCrease.CentrePurlinHeightBE, rafterHeight, mRoofElement.MatCentrePurlin);
                        templatePurlin_.Size = new Vector2(roofCrease.GetWoodDimension(RoofComponentType.CentrePurlin, false), roofCrease.GetWoodDimension(RoofComponentType.CentrePurlin, true));
                        templatePurlin_.PlumbDis = rafterHeight;
                        templatePurlins.Add(templatePurlin_);
                    }
                }
                if (templatePurlins.Count >= 1)
                {
                    // The crease plane in world coordinates, obtained by transforming the local xy
                    // plane with the crease matrix.
                    PlanePN planePN = new PlanePN(new Vector3(), new Vector3(0.0, 0.0, 1.0)) * matrix;
                    // flag is true when that plane's normal is vertical, a flat crease; then the
                    // template's support height is used directly as the axis' local y.
                    bool flag = Math.Sqrt(planePN.Normal.x * planePN.Normal.x + planePN.Normal.y * planePN.Normal.y) < 1E-08;
                    foreach (TemplatePurlin current in templatePurlins)
                    {
                        double num = 0.0;
                        current.PlumbDis = rafterHeight;
                        RayXYZ rayXYZ;
                        if (flag)
                        {
                            num = current.SuppHeight;
                        }
                        else
                        {
                            Vector3 vector;
                            // On a sloped crease the template's horizontal ray meets the crease
                            // plane, the hit is taken into crease coordinates, and its y is
                            // reduced by PlumbDis times tan(pitch): y 2.0 with PlumbDis 0.18 and a
                            // 45 degree pitch gives 1.82. A ray that misses the plane gives no
                            // purlin.
                            if ((vector = current.GetHorizInterRay(planePN).InterSection(planePN)) == null)
                            {
                                continue;
                            }
                            vector = matrix2.MultPoint(vector);
                            num = vector.y - current.PlumbDis * Math.Tan(roofCrease.Pitch);
                        }
                        // The local axis starts at x 0, lies PlumbDis below the crease plane and
                        // spans the reference edge's length along x; its Tag keeps the template
                        // for name, size and material.
                        rayXYZ = new RayXYZ(false, new Vector3(0.0, num, -current.PlumbDis), new Vector3(referenceEdge.Length, 0.0, 0.0), current);
                        RayXYZ item = RayXYZ.TransCoordinates(rayXYZ, matrix);
                        purlinAxes.Add(RayXYZ.TransCoordinates(rayXYZ, matrix));
                    }
                }
                // Ridge purlins, on straight creases only: one axis per active type 2 edge of each
                // of the crease's surfaces, computed by the ridge template; null axes are skipped.
                if (roofCrease.IsComponentUsed(RoofComponentType.RidgePurlin) && creaseReference.CurvePoints == null)
                {
                    TemplatePurlinRidge templatePurlinRidge = new TemplatePurlinRidge(roofCrease, ResourceHelper.GetString(PP.L(20568)), rafterHeight, mRoofElement.MatRidgePurlin);
                    templatePurlinRidge.Size = new Vector2(roofCrease.GetWoodDimension(RoofComponentType.RidgePurlin, false), roofCrease.GetWoodDimension(RoofComponentType.RidgePurlin, true));
                    if (templatePurlinRidge.ToCreate)
                    {
                        for (int i = 0; i < creaseReference.GetSurfaceCount(); i++)
                        {
                            GarmeZoSurface surface = creaseReference.GetSurface(i);
                            if (surface != null)
                            {
                                for (int j = 0; j < surface.EdgeCount; j++)
                                {
                                    GarmeZoEdgeInfo edgeInfo = surface.GetEdgeInfo(j);
                                    if (edgeInfo != null)
                                    {
                                        if (edgeInfo.IsActive)
                                        {
                                            if (edgeInfo.TypeID == 2)
                                            {
                                                RayXYZ rayXYZ2 = templatePurlinRidge.ComputeAxis(surface.GetEdge(j));
                                                if (rayXYZ2 != null)
                                                {
                                                    purlinAxes.Add(rayXYZ2);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Intersects the horizontal projection of a purlin axis with the edges of the surfaces of its crease.
        // Each intersection point carries the roof edge it lies on.
        private bool IntersectSurfaces(RayXYZ purlinAxis, Poly3List surfaces, ref Vector2List intersections)
        {
            // The axis is projected to plan; a projection shorter than 0.01 gives false and no
            // points.
            Line2 lineQuerry = new Line2(new Vector2(purlinAxis.Org.x, purlinAxis.Org.y), new Vector2(purlinAxis.Org.x + purlinAxis.Dir.x, purlinAxis.Org.y + purlinAxis.Dir.y));
            if (lineQuerry.Length < 0.01)
            {
                return false;
            }
            TemplatePurlin templatePurlin = purlinAxis.Tag as TemplatePurlin;
            Vector2 vector = new Vector2();
            foreach (Poly3 poly3 in surfaces)
            {
                GarmeZoSurface garmeZoSurface = (GarmeZoSurface)poly3;
                // Only surfaces of the purlin's own crease take part, found through the template
                // stored in the axis' Tag.
                if (garmeZoSurface.Crease.Equals(templatePurlin.ParentCrease.CreaseReference))
                {
                    for (int i = 0; i < garmeZoSurface.PointCount; i++)
                    {
                        GarmeZoEdge garmeZoEdge = garmeZoSurface.GetEdge(i);
                        // Each segment runs from point i to the next point, wrapping from the last
                        // point back to 0.
                        int num = i + 1;
                        if (num >= garmeZoSurface.PointCount)
                        {
                            num = 0;
                        }
                        GarmeZoEdge garmeZoEdge2 = garmeZoSurface.GetEdge(num);
                        Line2 line2 = new Line2(new Vector2(((Vector3)garmeZoEdge).x, ((Vector3)garmeZoEdge).y), new Vector2(((Vector3)garmeZoEdge2).x, ((Vector3)garmeZoEdge2).y));
                        if (lineQuerry.IntersectLine(line2, vector) == Line2.IntersectLineResult.eIntersecting)
                        {
                            // Each hit keeps the edge whose segment was crossed in its tag;
                            // BuildPurlins reads it back as the edge the purlin ends on.
                            int item = intersections.Add(new Vector2(vector.x, vector.y, garmeZoEdge));
                        }
                    }
                }
            }
            return true;
        }

        // Transforms the points into the given local coordinates in place and
        // returns the indices of the leftmost and the rightmost point.
        private void GetExtremeIndices(Matrix34 toLocal, Vector2List points, out int minIndex, out int maxIndex)
        {
            minIndex = -1;
            maxIndex = -1;
            // num tracks the largest and num2 the smallest local x; on ties the earlier point
            // keeps the index, and an empty list leaves both indices at -1.
            double num = -1E+99;
            double num2 = 1E+99;
            int num3 = 0;
            foreach (Vector2 vector in points)
            {
                Vector2 vector2 = new Vector2(vector);
                // Only the 2D part of the matrix is used: rows 0 and 1 as rotation, row 3 as
                // translation. The caller's points are overwritten with local coordinates.
                vector.x = vector2.x * toLocal[0, 0] + vector2.y * toLocal[1, 0] + toLocal[3, 0];
                vector.y = vector2.x * toLocal[0, 1] + vector2.y * toLocal[1, 1] + toLocal[3, 1];
                if (vector.x > num)
                {
                    num = vector.x;
                    maxIndex = num3;
                }
                if (vector.x < num2)
                {
                    num2 = vector.x;
                    minIndex = num3;
                }
                num3++;
            }
        }

        // Extends a purlin axis at its start or its end by a fixed amount
        // where it ends at a hip, valley or valley board edge.
        private void ExtendPurlin(bool atStart, GarmeZoEdge edge, RayXYZ axis)
        {
            double num = 0.0;
            // Edge types 6, 7, 8 and 9 extend the axis by 0.1; any other type leaves it unchanged.
            switch (edge.Info.TypeID)
            {
            case 8:
            case 9:
                num = 0.1;
                break;
            case 6:
            case 7:
                num = 0.1;
                break;
            }
            if (num > 0.0001)
            {
                Vector3 vector = Vector3.Normalize(axis.Dir) * num;
                // At the start the origin moves back and Dir grows by the same vector, so the far
                // end stays put; at the end only Dir grows. A 4.0 long axis extended at both ends
                // is 4.2 long.
                if (atStart)
                {
                    axis.Org -= vector;
                    axis.Dir += vector;
                }
                else
                {
                    axis.Dir += vector;
                }
            }
        }

        // Fetches the roof section from the crease of the given surface.
        private RoofSection GetRoofSection(GarmeZoSurface surface)
        {
            try
            {
                // A missing crease, a missing reference or a reference that is no RoofCrease
                // raises an exception, which yields null.
                return (surface.Crease.CreaseDataReference as RoofCrease).ParentSection;
            }
            catch
            {
                return null;
            }
        }

        // Builds the purlins of all roof sections, trims them against each other and clips them.
        private bool BuildPurlins(ref NcTree tree)
        {
            try
            {
                NcNode ncNode = (tree.Root as NcNode).CreateLogicalNode(ResourceHelper.GetString(PP.L(56976)));
                RayXYZArray rayXYZArray = new RayXYZArray();
                int num = 0;
                foreach (RoofSection roofSection in mRoofElement.RoofProps.RoofSections)
                {
                    Line3 referenceEdge = roofSection.ReferenceEdge;
                    // Sections whose reference edge has almost no length are skipped.
                    if (referenceEdge.Length < 1E-08)
                        continue;
                    double dx = referenceEdge.p2.x - referenceEdge.p1.x;
                    // The reference edge's angle in plan; the section frame below has its origin
                    // at p1 and its x axis along the edge.
                    double num2 = Math.Atan2(referenceEdge.p2.y - referenceEdge.p1.y, dx);
                    RayXYZArray rayXYZArray2 = new RayXYZArray();
                    foreach (RoofCrease roofCrease in roofSection.RoofCreases)
                    {
                        bool flag = CollectPurlinAxes(roofCrease, referenceEdge, ref rayXYZArray2);
                    }
                    // transform maps section coordinates to world, and its inverse is what orders
                    // the intersection points along the reference edge.
                    Matrix34 transform = Matrix34.RotationZ(-num2) * Matrix34.Translation(referenceEdge.p1.x, referenceEdge.p1.y, 0.0);
                    Matrix34 matrix = Matrix34.Invert(transform);
                    Poly3List surfaces = roofSection.GetSurfaces();
                    if (surfaces.Count > 0)
                    {
                        RayXYZArray rayXYZArray3 = new RayXYZArray();
                        foreach (object obj in rayXYZArray2.Rays)
                        {
                            RayXYZ rayXYZ = (RayXYZ)obj;
                            // Each axis is lengthened by 50 at both ends before intersecting, so
                            // its plan line reaches every surface edge of its crease; a 6.0 axis
                            // is tested as 106.0.
                            Vector3 vector = Vector3.Normalize(rayXYZ.Dir) * 50.0;
                            RayXYZ rayXYZ2 = new RayXYZ(false, rayXYZ.Org - vector, rayXYZ.Dir + vector * 2.0, rayXYZ.Tag);
                            Vector2List vector2List = new Vector2List();
                            if (IntersectSurfaces(rayXYZ2, surfaces, ref vector2List) && vector2List.Count > 1)
                            {
                                // The outermost hits along the reference edge become the new ends.
                                // GetExtremeIndices has turned the points into section
                                // coordinates, so they are mapped back with transform, keeping the
                                // axis' original height.
                                GetExtremeIndices(matrix, vector2List, out int num3, out int num4);
                                if (num3 >= 0 && num4 >= 0)
                                {
                                    if (vector2List.Count > 1)
                                    {
                                        GarmeZoEdge garmeZoEdge = vector2List[num3].Tag as GarmeZoEdge;
                                        GarmeZoEdge garmeZoEdge2 = vector2List[num4].Tag as GarmeZoEdge;
                                        if (garmeZoEdge != null && garmeZoEdge2 != null)
                                        {
                                            Vector3 vector3 = transform.MultPoint(new Vector3(vector2List[num3].x, vector2List[num3].y, rayXYZ2.Org.z));
                                            Vector3 vector4 = transform.MultPoint(new Vector3(vector2List[num4].x, vector2List[num4].y, rayXYZ2.Org.z));
                                            rayXYZ.Org = vector3;
                                            rayXYZ.Dir = vector4 - vector3;
                                            (rayXYZ.Tag as TemplatePurlin).Tag = new BeamEndEdges(garmeZoEdge, garmeZoEdge2);
                                            ExtendPurlin(true, garmeZoEdge, rayXYZ);
                                            ExtendPurlin(false, garmeZoEdge2, rayXYZ);
                                            rayXYZArray3.Add(rayXYZ);
                                        }
                                    }
                                }
                            }
                        }
                        rayXYZArray.AddRange(rayXYZArray3);
                    }
                    num++;
                }
                // Trimming tolerances: 0.25 is the allowed overshoot along both axes and the
                // default largest piece to cut off, 0.001 the height tolerance.
                double num5 = 0.25;
                double num6 = 0.001;
                double num7 = 0.0;
                Vector3 vector5 = null;
                // Each purlin is checked against every other purlin whose height band, from Org.z
                // down by its size y, overlaps its own; changes apply at once, so later checks see
                // already trimmed axes.
                foreach (RayXYZ rayXYZ3 in rayXYZArray.Rays)
                {
                    TemplatePurlin templatePurlin = rayXYZ3.Tag as TemplatePurlin;
                    Vector2 vector6 = templatePurlin.Size;
                    double length = rayXYZ3.Dir.Length;
                    foreach (object obj2 in rayXYZArray.Rays)
                    {
                        RayXYZ rayXYZ4 = (RayXYZ)obj2;
                        if (rayXYZ3.Equals(rayXYZ4))
                        {
                            continue;
                        }

                        TemplatePurlin templatePurlin2 = rayXYZ4.Tag as TemplatePurlin;
                        Vector2 vector7 = templatePurlin2.Size;
                        if (!(rayXYZ4.Org.z - vector7.y > rayXYZ3.Org.z - num6) && !(rayXYZ4.Org.z + num6 < rayXYZ3.Org.z - vector6.y))
                        {

                            vector5 = RayXYZ.InterSectionTwoRays(rayXYZ3, rayXYZ4, ref num7);
                            if (vector5 != null)
                            {
                                // The crossing must lie within 0.25 beyond either end of this
                                // axis.
                                if (num7 >= -num5 && num7 <= length + num5)
                                {
                                    double length2 = rayXYZ4.Dir.Length;
                                    double lambdaPlumb = RayXYZ.GetLambdaPlumb(rayXYZ4, vector5);
                                    // It must also lie within 0.25 beyond either end of the other
                                    // axis.
                                    if (lambdaPlumb >= -num5 && lambdaPlumb <= length2 + num5)
                                    {
                                        // A crossing within 0.01 of this purlin's end leaves it
                                        // unchanged.
                                        if (Math.Abs(num7 - length) >= 0.01)
                                        {
                                            double num8 = num7;
                                            double num9 = length - num7;
                                            Vector3 vector8 = null;
                                            GarmeZoEdge garmeZoEdge3 = null;
                                            BeamEndEdges fj = templatePurlin.Tag as BeamEndEdges;
                                            if (fj != null)
                                            {
                                                // The longer part is kept: when more axis lies after
                                                // the crossing, the start piece is removed and the
                                                // start edge decides; otherwise the end piece and
                                                // the end edge.
                                                if (num9 > num8)
                                                {
                                                    vector8 = rayXYZ3.End - vector5;
                                                    garmeZoEdge3 = fj.StartEdge;
                                                }
                                                else
                                                {
                                                    vector8 = vector5 - rayXYZ3.Org;
                                                    garmeZoEdge3 = fj.EndEdge;
                                                }
                                                double length3 = vector8.Length;
                                                if (length3 >= 0.001)
                                                {
                                                    // num10 is the largest piece that may be cut off:
                                                    // 0.25 by default, 0 when the removed end lies on a
                                                    // type 6, 8 or 9 edge, and unlimited when the other
                                                    // purlin belongs to the section beyond that edge.
                                                    double num10 = num5;
                                                    double num11 = length - length3;
                                                    if (garmeZoEdge3 != null)
                                                    {
                                                        int typeID = garmeZoEdge3.Info.TypeID;
                                                        if (typeID == 6 || typeID == 8 || typeID == 9)
                                                        {
                                                            num10 = 0.0;
                                                            try
                                                            {
                                                                RoofSection crossSection = templatePurlin2.ParentCrease.ParentSection;
                                                                RoofSection crossSection2 = GetRoofSection(garmeZoEdge3.Info.NeighbourSurface);
                                                                if (crossSection.Equals(crossSection2))
                                                                {
                                                                    num10 = 1E+99;
                                                                    if (garmeZoEdge3.Info.TypeID == 8)
                                                                    {
                                                                        double num12 = lambdaPlumb;
                                                                        double num13 = length2 - lambdaPlumb;
                                                                        if (Math.Abs(num12) < num5 || Math.Abs(num13) < num5)
                                                                        {
                                                                            _ = templatePurlin2.Size.x;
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
                                                    // Example: length 5.0, crossing at 0.2: 4.8 remains
                                                    // after it, the removed piece is 0.2, and with the
                                                    // default limit of 0.25 the axis now starts at the
                                                    // crossing.
                                                    if (Math.Abs(num11) <= num10)
                                                    {
                                                        if (num9 > num8)
                                                        {
                                                            rayXYZ3.Org = new Vector3(vector5);
                                                            rayXYZ3.Dir = new Vector3(vector8);
                                                        }
                                                        else
                                                        {
                                                            rayXYZ3.Dir = vector5 - rayXYZ3.Org;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                foreach (object obj3 in rayXYZArray.Rays)
                {
                    RayXYZ rayXYZ5 = (RayXYZ)obj3;
                    TemplatePurlin templatePurlin3 = rayXYZ5.Tag as TemplatePurlin;

                    // Purlins of 0.1 or shorter after trimming get no beam.
                    if (templatePurlin3 != null)
                    {
                        if (rayXYZ5.Dir.Length > 0.10000000000000001)
                        {
                            NcNode ncNode2 = ncNode.CreateBeamNode(true, templatePurlin3.Name, rayXYZ5, eAxisPosture.eZPos, templatePurlin3.Size.x, templatePurlin3.Size.y, templatePurlin3.MatID);
                            if (ncNode2 != null)
                            {
                                // The axis origin's Tag links the axis to its node, and every
                                // purlin node gets Typ 10008.
                                rayXYZ5.Org.Tag = ncNode2;
                                ncNode2.Typ = 10008;
                            }
                        }
                    }
                }
                // The finished axes, with their node links, are handed to the roof element's
                // ClippPurlins.
                mRoofElement.ClippPurlins(rayXYZArray);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Places a saw cut with the given planes at that end of each beam which ends at the edge.
        private void PlaceEdgeSaws(GarmeZoEdge edge, NcBaseObjCollection nodes, PlanePN plane1, PlanePN plane2, double offset)
        {
            RayXYZ referenceRay = null;
            BeamEndEdges fj = null;
            foreach (object obj in nodes)
            {
                NcNode ncNode = (NcNode)obj;
                // Nodes without BeamEndEdges on their axis are skipped, as are nodes neither of
                // whose ends lies on this edge.
                if (BeamEndEdges.FromNode(ncNode, out referenceRay, out fj))
                {
                    Vector3 point;
                    if (edge == fj.StartEdge)
                    {
                        // The saw point lies 10 beyond the matching end along the axis; for an
                        // axis from (0,0,0) with Dir (4,0,0) ending at this edge it is (14,0,0).
                        point = new Vector3(referenceRay.Org - Vector3.Normalize(referenceRay.Dir) * 10.0);
                    }
                    else
                    {
                        if (edge != fj.EndEdge)
                        {
                            continue;
                        }
                        point = new Vector3(referenceRay.Org + referenceRay.Dir + Vector3.Normalize(referenceRay.Dir) * 10.0);
                    }
                    NcNode ncNode2 = CncSaws.CNC_PlaceSaw(ncNode, point, plane1, plane2, offset);
                }
            }
        }

        // Cuts the rafters that end at the given roof edge according to the type of the edge:
        // rafter heads at the eaves, cuts at the ridge, along adjoining surfaces, hips, valleys and valley boards.
        private bool CutRaftersAtEdge(RoofCrease roofCrease, GarmeZoEdge edge, NcBaseObjCollection nodes)
        {
            try
            {
                GarmeZoEdgeInfo info = edge.Info;
                int typeID = info.TypeID;
                // The nested tests dispatch on TypeID: 1 head cut, 5 and 10 neighbour surface
                // plane, 2 ridge, 3 vertical, 9 valley board plane, 6, 7 and 8 against the beam on
                // the edge, 12 a plane holding the edge and the crease normal, any other type
                // vertical through the edge.
                if (typeID != 1)
                {
                    if (typeID != 5 && typeID != 10)
                    {
                        if (typeID == 2)
                        {
                            Vector3 vector = new Vector3(edge.P2 - edge);
                            PlanePN startPN = null;
                            // Ridge: a vertical plane through the edge, or the neighbour surface
                            // plane for a lap joint, with the section's ridge cut projection as
                            // saw offset; any other ridge type passes a null plane.
                            double ceilingPosVertical = roofCrease.ParentSection.RafterRidgeCutProjection;
                            if (roofCrease.RafterRidgeType == eRafterRidgeType.eVertial)
                            {
                                startPN = new PlanePN(new Vector3(edge), Vector3.Normalize(new Vector3(-vector.y, vector.x, 0.0)));
                            }
                            else if (roofCrease.RafterRidgeType == eRafterRidgeType.eLapJoint)
                            {
                                GarmeZoEdgeInfo edgeInfo = edge.Info;
                                Vector3 normal = new Vector3(edgeInfo.NeighbourSurface.GetPolygonPlane().Normal);
                                startPN = new PlanePN(new Vector3(edgeInfo.NeighbourSurface.Points[0]), normal);
                            }

                            PlaceEdgeSaws(edge, nodes, startPN, null, ceilingPosVertical);
                        }
                        else if (typeID != 3)
                        {
                            if (typeID != 9)
                            {
                                if (typeID != 6 && typeID != 7 && typeID != 8)
                                {
                                    if (typeID == 12)
                                    {
                                        // The plane contains the edge direction and the crease's
                                        // local z axis; when the two are almost parallel no cut is
                                        // made.
                                        Vector3 normal2 = roofCrease.GetMatrix().MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
                                        Vector3 vector2 = Vector3.CrossProduct(Vector3.Normalize(edge.P2 - edge), normal2);
                                        if (vector2.Length > 1E-05)
                                        {
                                            PlanePN startPN2 = new PlanePN(new Vector3(edge), vector2);
                                            PlaceEdgeSaws(edge, nodes, startPN2, null, 0.0);
                                        }
                                    }
                                    else
                                    {
                                        Vector3 vector = new Vector3(edge.P2 - edge);
                                        PlanePN startPN3 = new PlanePN(new Vector3(edge), Vector3.Normalize(new Vector3(-vector.y, vector.x, 0.0)));
                                        PlaceEdgeSaws(edge, nodes, startPN3, null, 0.0);
                                    }
                                }
                                else
                                {
                                    // The beam stored for this edge supplies the side face: its
                                    // eRafterA page plane at minus half its sizeY when the edge
                                    // falls from start to end, at plus half otherwise. Without a
                                    // node a vertical plane through the edge is used.
                                    NcNode ncNode2 = GetEdgeNode(edge);
                                    if (ncNode2 != null)
                                    {
                                        Vector3 vector = new Vector3(edge.P2 - edge);
                                        NcPage ncPage = new NcPage(ncNode2, eRefPageTyp.eRafterA, true);
                                        PlanePN startPlanePN = null;
                                        if (vector.z < -0.0001)
                                        {
                                            startPlanePN = ncPage.GetPlaneXZ(-0.5 * ncPage.sizeY);
                                        }
                                        else
                                        {
                                            startPlanePN = ncPage.GetPlaneXZ(0.5 * ncPage.sizeY);
                                        }
                                        PlaceEdgeSaws(edge, nodes, startPlanePN, null, 0.0);
                                    }
                                    else
                                    {
                                        Vector3 vector = new Vector3(edge.P2 - edge);
                                        PlanePN planePN = new PlanePN(new Vector3(edge), Vector3.Normalize(new Vector3(-vector.y, vector.x, 0.0)));
                                        PlaceEdgeSaws(edge, nodes, planePN, null, 0.0);
                                    }
                                }
                            }
                            else
                            {
                                // Type 9: the neighbour surface plane, with the saw offset by
                                // minus the valley board thickness, -0.024 for a 0.024 board;
                                // without a neighbour nothing is cut.
                                GarmeZoSurface neighbourSurface = info.NeighbourSurface;
                                if (neighbourSurface == null)
                                {
                                    return true;
                                }
                                Vector3 novpn = new Vector3(neighbourSurface.GetPolygonPlane().Normal);
                                PlanePN planePN2 = new PlanePN(new Vector3(neighbourSurface.Points[0]), novpn);
                                double num = mRoofElement.RoofProps.SizeValleyBoard.y;
                                PlaceEdgeSaws(edge, nodes, planePN2, null, -num);
                            }
                        }
                        else
                        {
                            Vector3 vector = new Vector3(edge.P2 - edge);
                            PlanePN startPN = new PlanePN(new Vector3(edge), Vector3.Normalize(new Vector3(-vector.y, vector.x, 0.0)));
                            PlaceEdgeSaws(edge, nodes, startPN, null, 0.0);
                        }
                    }
                    else
                    {
                        GarmeZoSurface neighbourSurface2 = info.NeighbourSurface;
                        if (neighbourSurface2 == null)
                        {
                            return true;
                        }

                        // The saw offset is the rafter height when the neighbour crease lies
                        // higher in Pos.y and is steeper, or lower and flatter; with a shed dormer
                        // on either side it is the neighbour crease's rafter height; otherwise 0.
                        double topUpBaseFpos = 0.0;
                        GarmeZoCreaseBase crease = neighbourSurface2.Crease;
                        if (crease != null && roofCrease.CreaseReference != null)
                        {
                            if (crease.Pos.y > roofCrease.CreaseReference.Pos.y)
                            {
                                if (crease.Pitch > roofCrease.CreaseReference.Pitch)
                                {
                                    topUpBaseFpos = roofCrease.Rafter.Height;
                                }
                            }
                            if (crease.Pos.y < roofCrease.CreaseReference.Pos.y)
                            {
                                if (crease.Pitch < roofCrease.CreaseReference.Pitch)
                                {
                                    topUpBaseFpos = roofCrease.Rafter.Height;
                                }
                            }

                            if (crease is C1DormerCreaseShed)
                            {
                                if (crease.CreaseDataReference != null)
                                {
                                    topUpBaseFpos = (crease.CreaseDataReference as RoofCrease).Rafter.Height;
                                }
                            }
                            if (roofCrease.CreaseReference is C1DormerCreaseShed)
                            {
                                topUpBaseFpos = (crease.CreaseDataReference as RoofCrease).Rafter.Height;
                            }
                        }

                        // The cut plane is the neighbour surface's polygon plane through its first
                        // point.
                        PlanePN planePN2 = new PlanePN(neighbourSurface2.Points[0], neighbourSurface2.GetPolygonPlane().Normal);
                        PlaceEdgeSaws(edge, nodes, planePN2, null, topUpBaseFpos);
                    }
                }
                else
                {
                    Vector3 normal3 = null;
                    Vector3 normalUp = null;
                    Vector3 normal4 = null;
                    // Type 1: a head cut at each rafter end on this edge, through the end point
                    // and moved back along the head normal by the board thickness, 0 for
                    // horizontal cut types; a second normal adds a second plane.
                    if (roofCrease.GetRafterHeadPlaneDirs(out normal3, out normalUp, out normal4))
                    {
                        double thickness = roofCrease.Cornice.GetThicknessBoardInFront();
                        if (roofCrease.Rafter.CutType1 == eRafterCutType.eHorizontal)
                        {
                            thickness = 0.0;
                        }
                        RayXYZ referenceRay = null;
                        BeamEndEdges fj = null;
                        foreach (object obj in nodes)
                        {
                            NcNode ncNode = (NcNode)obj;
                            if (!BeamEndEdges.FromNode(ncNode, out referenceRay, out fj))
                            {
                                continue;
                            }
                            Vector3 point;
                            Vector3 rafterEnd;
                            if (edge == fj.StartEdge)
                            {
                                point = new Vector3(referenceRay.Org - Vector3.Normalize(referenceRay.Dir) * 10.0);
                                rafterEnd = new Vector3(referenceRay.Org);
                            }
                            else
                            {
                                if (edge != fj.EndEdge)
                                {
                                    continue;
                                }
                                point = new Vector3(referenceRay.Org + referenceRay.Dir + Vector3.Normalize(referenceRay.Dir) * 10.0);
                                rafterEnd = referenceRay.Org + referenceRay.Dir;
                            }
                            // For a thickness of 0.024, normal (1,0,0) and end (5,0,2), the plane
                            // passes (4.976,0,2).
                            PlanePN planePN = new PlanePN(rafterEnd - normal3 * thickness, normal3);
                            PlanePN planePN2 = null;
                            if (normal4 != null)
                            {
                                planePN2 = new PlanePN(planePN.Point + normalUp, normal4);
                            }
                            NcNode ncNode2 = CncSaws.CNC_PlaceSaw(ncNode, point, planePN, planePN2, 0.0, false);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Creates a beam node along the axis if the axis is long enough.
        private NcNode CreateBeamAlongAxis(string name, NcNode parentNode, RayXYZ axis, Vector2 size, int typ)
        {
            if (axis == null)
            {
                return null;
            }
            // Axes of 0.1 or less give no node. Node and axis are linked both ways; the window
            // frame code reads BeamEndEdges through node.Tag.
            if (axis.Dir.Length > 0.10000000000000001)
            {
                NcNode ncNode = parentNode.CreateBeamNode(false, name, axis, eAxisPosture.eYPos, size.x, size.y, mRoofElement.MatRafter);
                if (ncNode != null)
                {
                    ncNode.Typ = typ;
                    ncNode.Tag = axis;
                    axis.Org.Tag = ncNode;
                    return ncNode;
                }
            }
            return null;
        }

        // True if the projection of the axis runs through one of the polygons.
        private bool IntersectsPolygons(RayXYZ axis, Poly2List polygons)
        {
            Line2 l = new Line2(new Vector2(axis.Org), new Vector2(axis.End));
            foreach (Poly2 poly in polygons)
            {
                // A non-empty clipped result for any polygon counts as an intersection.
                Line2List item = poly.CreateClippedLines(l, true);
                if (item != null)
                {
                    if (item.Count > 0)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        // Creates the headers and trimmers around one roof window opening, in crease coordinates,
        // fits them between the surface edges and cuts them at these edges.
        private bool BuildRoofWindowFrame(RoofCrease roofCrease, Matrix34 toLocal, RayXYZArray rafterAxes, int index, Poly3List windowHoles, Poly2List windowPolygons, RayXYZArray surfaceEdges, ref NcNode parentNode)
        {
            bool result;
            try
            {
                // The hole comes from BuildRoofWindowFrames in crease coordinates, so its bounding
                // box axes are the crease's local axes; fewer than three points give no frame.
                Poly3 poly = windowHoles[index] as Poly3;
                if (poly.Points.Count < 3)
                {
                    result = false;
                }
                else
                {
                    BBox3 bbox = poly.GetBBox();
                    double woodDimension = roofCrease.GetWoodDimension(RoofComponentType.Rafter, false);
                    double woodDimension2 = roofCrease.GetWoodDimension(RoofComponentType.Rafter, true);
                    NcNode ncNode = parentNode.CreateLogicalNode(PP.L(56995));
                    // The logical node is given the crease matrix, so the frame beams below can be
                    // given in crease coordinates.
                    bool success = ncNode.TransformCoordinates(true, roofCrease.GetMatrix());
                    string @string = ResourceHelper.GetString(PP.L(24038));
                    string string2 = ResourceHelper.GetString(PP.L(19722));
                    Vector2 sizePoint = new Vector2(woodDimension, woodDimension2);
                    RayXYZ rayFrom1 = null;
                    RayXYZ rayFrom2 = null;
                    // Only holes with more than three points get headers: two horizontal axes
                    // across the box width, half a rafter width inside its top and bottom. A box
                    // from y 1.0 to 2.2 with width 0.08 puts them at 2.16 and 1.04.
                    if (poly.Points.Count > 3)
                    {
                        double x = bbox.min.x;
                        double width = bbox.Width;
                        rayFrom1 = new RayXYZ(false, new Vector3(x, bbox.max.y - 0.5 * woodDimension, 0.0), new Vector3(width, 0.0, 0.0));
                        rayFrom2 = new RayXYZ(false, new Vector3(x, bbox.min.y + 0.5 * woodDimension, 0.0), new Vector3(width, 0.0, 0.0));
                    }
                    Poly2 poly2 = windowPolygons[index];
                    if (poly2.Points.Count < 3)
                    {
                        result = false;
                    }
                    else
                    {
                        BBox2 bbox2 = poly2.GetBBox();
                        RayXYZ rayXYZ = null;
                        RayXYZ rayXYZ2 = null;
                        // The scan follows list order: rayXYZ becomes the axis before the first
                        // one whose right side passes the window's left edge, rayXYZ2 the first
                        // whose left side passes its right edge; only axes parallel to local y are
                        // checked.
                        for (int i = 0; i < rafterAxes.Rays.Count; i++)
                        {
                            RayXYZ rayXYZ3 = rafterAxes.Rays[i] as RayXYZ;
                            if (Math.Abs(rayXYZ3.Dir.x) <= 0.0001)
                            {
                                double num = rayXYZ3.Org.x + 0.5 * woodDimension - 1E-08;
                                if (rayXYZ == null && num > bbox2.min.x)
                                {
                                    if (i > 0)
                                    {
                                        rayXYZ = (rafterAxes.Rays[i - 1] as RayXYZ);
                                    }
                                }
                                num = rayXYZ3.Org.x - 0.5 * woodDimension + 1E-08;
                                if (rayXYZ2 == null && num > bbox2.max.x)
                                {
                                    rayXYZ2 = rayXYZ3;
                                    break;
                                }
                            }
                        }
                        // num2 and num3 are the clear gaps between the window and those rafters;
                        // window min x 1.5, left rafter at 1.0 and width 0.08 give 1.5 - 1.04 =
                        // 0.46.
                        double num2 = 0.0;
                        double num3 = 0.0;
                        if (rayXYZ != null)
                        {
                            num2 = Math.Max(0.0, bbox2.min.x - (rayXYZ.Org.x + 0.5 * woodDimension));
                        }
                        if (rayXYZ2 != null)
                        {
                            num3 = Math.Max(0.0, rayXYZ2.Org.x - 0.5 * woodDimension - bbox2.max.x);
                        }
                        RayXYZ rayXYZ4 = null;
                        RayXYZ rayXYZ5 = null;
                        // Trimmers span the box depth less two rafter widths, starting one width
                        // above its bottom; they need more than 0.1 of length and a gap wider than
                        // one rafter width on their side.
                        double num4 = bbox.Depth - 2.0 * woodDimension;
                        double num5 = bbox.min.y + woodDimension;

                        if (num4 > 0.1)
                        {
                            if (num2 > woodDimension)
                            {
                                // The trimmer stands 0.05 of a rafter width outside the window
                                // outline; one crossing any window outline is dropped.
                                rayXYZ4 = new RayXYZ(false, new Vector3(bbox2.min.x - 0.05 * woodDimension, num5, 0.0), new Vector3(0.0, num4, 0.0));
                                if (IntersectsPolygons(rayXYZ4, windowPolygons))
                                {
                                    rayXYZ4 = null;
                                }
                            }
                            if (num3 > woodDimension)
                            {
                                rayXYZ5 = new RayXYZ(false, new Vector3(bbox2.max.x + 0.05 * woodDimension, num5, 0.0), new Vector3(0.0, num4, 0.0));
                                if (IntersectsPolygons(rayXYZ5, windowPolygons))
                                {
                                    rayXYZ5 = null;
                                }
                            }
                        }

                        RayXYZArray rayXYZArray = new RayXYZArray();
                        if (rayFrom1 != null)
                        {
                            rayXYZArray.Add(rayFrom1);
                        }
                        if (rayFrom2 != null)
                        {
                            rayXYZArray.Add(rayFrom2);
                        }
                        if (rayXYZ4 != null)
                        {
                            rayXYZArray.Add(rayXYZ4);
                        }
                        if (rayXYZ5 != null)
                        {
                            rayXYZArray.Add(rayXYZ5);
                        }
                        int num6 = 0;
                        // Each frame axis is clipped to the surface edges it crosses and tagged
                        // with the edges it ends on.
                        foreach (object obj in rayXYZArray.Rays)
                        {
                            RayXYZ rayXYZ6 = (RayXYZ)obj;
                            Vector3List vector3List = new Vector3List();
                            BeamEndEdges tag = null;

                            foreach (object obj2 in surfaceEdges.Rays)
                            {
                                RayXYZ rayXYZ7 = (RayXYZ)obj2;
                                Vector3 vector = RayXYZ.InterSectionTwoLines(rayXYZ6, rayXYZ7, 1E-08);
                                if (vector != null)
                                {
                                    vector.Tag = rayXYZ7;
                                    vector3List.Add(vector);
                                }
                            }
                            RayXYZ rayXYZ8 = null;
                            // One crossing: if the axis start lies in the crossed edge's parent
                            // surface, the piece from start to crossing is kept and the edge's
                            // cross reference recorded as end edge; otherwise the piece from
                            // crossing to end, recorded as start edge.
                            if (vector3List.Count == 1)
                            {
                                GarmeZoEdge garmeZoEdge = (vector3List[0].Tag as RayXYZ).Tag as GarmeZoEdge;
                                if (new Poly2(garmeZoEdge.Info.ParentSurface).IsPointInside(new Vector2(rayXYZ6.Org), true, false))
                                {
                                    tag = new BeamEndEdges(null, garmeZoEdge.Info.CrossReference);
                                    rayXYZ8 = new RayXYZ(rayXYZ6.Org, vector3List[0]);
                                }
                                else
                                {
                                    tag = new BeamEndEdges(garmeZoEdge.Info.CrossReference, null);
                                    rayXYZ8 = new RayXYZ(vector3List[0], rayXYZ6.End);
                                }
                                // Pieces of 0.3 or less leave the axis unclipped and without tag.
                                if (rayXYZ8.Dir.Length > 0.29999999999999999)
                                {
                                    rayXYZ6.CopyValuesFrom(rayXYZ8);
                                    rayXYZ6.Tag = tag;
                                    num6++;
                                }
                            }
                            else if (vector3List.Count == 2)
                            {
                                // Two crossings: the axis becomes the piece between them, in the
                                // order the surface edges were listed, with both edges recorded.
                                rayXYZ8 = new RayXYZ(vector3List[0], vector3List[1]);
                                if (rayXYZ8.Dir.Length > 0.29999999999999999)
                                {
                                    RayXYZ rayXYZ9 = vector3List[0].Tag as RayXYZ;
                                    RayXYZ rayXYZ10 = vector3List[1].Tag as RayXYZ;
                                    GarmeZoEdge garmeZoEdge = rayXYZ9.Tag as GarmeZoEdge;
                                    GarmeZoEdge garmeZoEdge2 = rayXYZ10.Tag as GarmeZoEdge;
                                    tag = new BeamEndEdges(garmeZoEdge.Info.CrossReference, garmeZoEdge2.Info.CrossReference);
                                    rayXYZ6.CopyValuesFrom(rayXYZ8);
                                    rayXYZ6.Tag = tag;
                                    num6++;
                                }
                            }
                        }
                        // Headers get Typ 10023 and trimmers Typ 10022; null or too short axes
                        // give no node.
                        NcNode ncNode2 = CreateBeamAlongAxis(@string, ncNode, rayFrom1, sizePoint, 10023);
                        NcNode ncNode3 = CreateBeamAlongAxis(@string, ncNode, rayFrom2, sizePoint, 10023);
                        NcNode ncNode4 = CreateBeamAlongAxis(string2, ncNode, rayXYZ4, sizePoint, 10022);
                        NcNode ncNode5 = CreateBeamAlongAxis(string2, ncNode, rayXYZ5, sizePoint, 10022);
                        NcBaseObjCollection ncBaseObjCollection = new NcBaseObjCollection();

                        if (ncNode2 != null)
                        {
                            ncBaseObjCollection.Add(ncNode2);
                        }
                        if (ncNode3 != null)
                        {
                            ncBaseObjCollection.Add(ncNode3);
                        }
                        if (ncNode4 != null)
                        {
                            ncBaseObjCollection.Add(ncNode4);
                        }
                        if (ncNode5 != null)
                        {
                            ncBaseObjCollection.Add(ncNode5);
                        }

                        // When any axis was clipped, the beams ending on each surface edge are cut
                        // there by CutRaftersAtEdge, each node at most once per edge.
                        if (num6 > 0)
                        {
                            foreach (object obj in surfaceEdges.Rays)
                            {
                                RayXYZ rayRafter = (RayXYZ)obj;
                                try
                                {
                                    // BeamEndEdges holds cross references of the surface edges, so
                                    // the comparison uses the cross reference too.
                                    GarmeZoEdge garmeZoEdge3 = (rayRafter.Tag as GarmeZoEdge).Info.CrossReference;
                                    NcBaseObjCollection ncBaseObjCollection2 = new NcBaseObjCollection();
                                    foreach (object obj2 in ncBaseObjCollection)
                                    {
                                        NcNode ncNode6 = (NcNode)obj2;
                                        BeamEndEdges fj = (ncNode6.Tag as RayXYZ).Tag as BeamEndEdges;
                                        if (fj != null)
                                        {
                                            if (garmeZoEdge3.Equals(fj.StartEdge) || garmeZoEdge3.Equals(fj.EndEdge))
                                            {
                                                bool flag = false;
                                                foreach (object obj3 in ncBaseObjCollection2)
                                                {
                                                    NcNode ncNode7 = (NcNode)obj3;
                                                    if (ncNode6.Equals(ncNode7))
                                                    {
                                                        flag = true;
                                                        break;
                                                    }
                                                }
                                                if (!flag)
                                                {
                                                    ncBaseObjCollection2.Add(ncNode6);
                                                }
                                            }
                                        }
                                    }
                                    if (ncBaseObjCollection2.Count > 0)
                                    {
                                        bool flag2 = CutRaftersAtEdge(roofCrease, garmeZoEdge3, ncBaseObjCollection2);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Logging.Log(this, ex.StackTrace);
                                }
                            }
                        }
                        result = true;
                    }
                }
            }
            catch (Exception ex2)
            {
                Logging.Log(this, ex2.StackTrace);
                result = false;
            }
            return result;
        }

        // Creates the frames of the roof windows of a crease.
        private bool BuildRoofWindowFrames(RoofCrease roofCrease, ref NcNode parentNode)
        {
            bool result;
            try
            {
                if (roofCrease.RoofWindowList == null || roofCrease.RoofWindowList.Count < 1)
                {
                    result = true;
                }
                else
                {
                    // m takes world coordinates into the crease frame; surfaces, window outlines
                    // and rafter axes are all converted with it, so frames are built in local
                    // coordinates.
                    Matrix34 m = Matrix34.Invert(roofCrease.GetMatrix());
                    Poly3List poly3List = new Poly3List();
                    RoofSectionGroup.AddSurfaces(m, roofCrease, poly3List);
                    Poly3List poly3List2 = new Poly3List();
                    Poly2List poly2List = new Poly2List();
                    foreach (object obj in poly3List)
                    {
                        GarmeZoSurface garmeZoSurface = (GarmeZoSurface)obj;
                        if (garmeZoSurface.Holes != null)
                        {
                            foreach (object obj2 in garmeZoSurface.Holes)
                            {
                                GarmeZoSurface garmeZoSurface2 = (GarmeZoSurface)obj2;
                                // Only holes tagged with a roof window are framed; each gets its
                                // 3D hole and its 2D outline at the same index.
                                BaseRoofWindow baseRoofWindow = ((C1Poly3W)garmeZoSurface2).Tag as BaseRoofWindow;
                                if (baseRoofWindow != null)
                                {
                                    int item = poly3List2.Add(garmeZoSurface2);
                                    item = poly2List.Add(new Poly2(roofCrease.GetReplacementPoly(null, m, baseRoofWindow)));
                                }
                            }
                        }
                    }
                    // A window list without any framed hole gives false.
                    if (poly3List2.Count < 1)
                    {
                        result = false;
                    }
                    else
                    {
                        RayXYZArray rayXYZArray = new RayXYZArray();
                        foreach (object obj3 in roofCrease.RafterAxisField.Rays)
                        {
                            RayXYZ rayXYZ = (RayXYZ)obj3;
                            // Rafter axes are converted keeping their tags; Dir is transformed as
                            // a direction without normalising.
                            rayXYZArray.Add(new RayXYZ(false, m.MultPoint(rayXYZ.Org), m.MultNormalNotNormalize(rayXYZ.Dir), rayXYZ.Tag));
                        }
                        RayXYZArray rayXYZArray2 = new RayXYZArray();
                        foreach (object obj4 in poly3List)
                        {
                            GarmeZoSurface garmeZoSurface3 = (GarmeZoSurface)obj4;
                            // The edges of every crease surface serve to clip the frame axes.
                            rayXYZArray2.AddRange(garmeZoSurface3.GetEdges(false));
                        }
                        for (int i = 0; i < poly3List2.Count; i++)
                        {
                            bool flag = BuildRoofWindowFrame(roofCrease, m, rayXYZArray, i, poly3List2, poly2List, rayXYZArray2, ref parentNode);
                        }
                        result = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                result = false;
            }
            return result;
        }

        // Cuts the points of a curved rafter at the first two crossings with the edges of its crease.
        private bool ClipCurvePoints(RayXYZ rafterAxis, ref Vector3List points)
        {
            try
            {
                // The surface comes from the Tag on the axis' Dir vector; without it nothing is
                // clipped and false is returned.
                GarmeZoSurface garmeZoSurface = rafterAxis.Dir.Tag as GarmeZoSurface;
                if (garmeZoSurface == null)
                {
                    return false;
                }
                RayXYZArray edges = garmeZoSurface.Crease.GetEdges(false);

                int num = points.Count - 1;
                int num2 = -1;
                int num3 = -1;
                Vector3 vector = null;
                Vector3 vector2 = null;

                // Each segment of the chain is tested against the crease edges, taking the first
                // edge hit per segment; scanning stops at the third segment with a hit. Each hit
                // point keeps its edge ray in its Tag.
                for (int i = 0; i < num; i++)
                {
                    RayXYZ rayXYZ = new RayXYZ(true, points[i], points[i + 1]);
                    Vector3 vector3 = null;
                    foreach (object obj in edges.Rays)
                    {
                        RayXYZ rayXYZ2 = (RayXYZ)obj;
                        vector3 = RayXYZ.InterSectionTwoLines(rayXYZ, rayXYZ2, 0.0001, 1E-05);
                        if (vector3 != null)
                        {
                            vector3.Tag = rayXYZ2;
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
                            if (!(vector2 == null))
                            {
                                break;
                            }
                            vector2 = vector3;
                            num3 = i;
                        }
                    }
                }
                // Without a crossing the points stay as they are, which counts as success.
                if (num2 < 0)
                {
                    return true;
                }
                Vector3List vector3List = new Vector3List();
                // The new chain starts at the first crossing, unless it coincides with the next
                // point, takes the following points and ends at the second crossing. Points P0 to
                // P4 with crossings X1 on segment 1 and X2 on segment 3 give [X1, P2, P3, X2].
                for (int j = num2; j < num; j++)
                {
                    if (j == num2)
                    {
                        if (vector.GetDistanceTo(points[j + 1]) > 0.0001)
                        {
                            int num6 = vector3List.Add(vector);
                        }
                    }
                    if (num3 > num2 && j == num3)
                    {
                        if (!(vector2.GetDistanceTo(points[j]) > 0.0001))
                        {
                            break;
                        }
                        int num7 = vector3List.Add(vector2);
                        break;
                    }
                    else
                    {
                        int num8 = vector3List.Add(points[j + 1]);
                    }
                }
                points = vector3List;
                // Fewer than two points left means no usable rafter.
                return points.Count > 1;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Creates the rafters of a crease, straight or following the curve points of a curved crease,
        // and cuts them at the edges of the crease.
        private bool BuildRafters(RoofCrease roofCrease, ref NcNode parentNode)
        {
            try
            {
                // No rafter axes: nothing to build, which counts as success.
                if (roofCrease.RafterAxisField == null)
                {
                    return true;
                }
                NcBaseObjCollection ncBaseObjCollection = new NcBaseObjCollection();
                double woodDimension = roofCrease.GetWoodDimension(RoofComponentType.Rafter, false);
                double woodDimension2 = roofCrease.GetWoodDimension(RoofComponentType.Rafter, true);
                if (roofCrease.CreaseReference.CurvePoints == null)
                {
                    // normalUp and vector are the crease's local y and x directions in world
                    // coordinates.
                    Vector3 normalUp = roofCrease.GetMatrix().MultNormalNotNormalize(new Vector3(0.0, 1.0, 0.0));
                    Vector3 vector = roofCrease.GetMatrix().MultNormalNotNormalize(new Vector3(1.0, 0.0, 0.0));
                    for (int i = 0; i < roofCrease.RafterAxisField.Count; i++)
                    {
                        RayXYZ rayXYZ = roofCrease.RafterAxisField.Item(i);
                        RayXYZ rayXYZ2 = rayXYZ;
                        PlanePN planePN = null;
                        // Axes not parallel to the local y direction get a raised copy and a start
                        // cut plane; the copy's origin rises by the z where a vertical ray, half a
                        // width to the side in plan, meets the plane with normal normalUp *
                        // vector.
                        if (Util.Abs(Util.Abs(Vector3.DotProduct(Vector3.Normalize(rayXYZ.Dir), normalUp)) - 1.0) > 1E-05)
                        {
                            PlanePN planePN2 = new PlanePN(new Vector3(), normalUp * vector);
                            Vector3 origin = new Vector3(-rayXYZ.Dir.y, rayXYZ.Dir.x, 0.0);
                            origin.Normalize();
                            Vector3 vector2;
                            if ((vector2 = new RayXYZ(false, origin * (0.5 * woodDimension), new Vector3(0.0, 0.0, 1.0)).InterSection(planePN2)) != null)
                            {
                                rayXYZ2 = (rayXYZ.Clone() as RayXYZ);
                                rayXYZ2.Org.z += vector2.z;
                            }
                            planePN = new PlanePN(rayXYZ.Org, planePN2.Normal);
                        }
                        // Axes of 0.3 or less get no beam; the node's Tag is the original axis,
                        // while the beam itself may follow the raised copy.
                        if (rayXYZ.Dir.Length > 0.29999999999999999)
                        {
                            NcNode ncNode = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(20257)), rayXYZ2, eAxisPosture.eYPos, woodDimension, woodDimension2, mRoofElement.MatRafter);
                            if (ncNode != null)
                            {
                                ncNode.Typ = 10006;
                                ncNode.Tag = rayXYZ;
                                rayXYZ.Org.Tag = ncNode;
                                ncBaseObjCollection.Add(ncNode);
                                if (planePN != null)
                                {
                                    NcNode ncNode2 = CncSaws.CNC_PlaceSawValleyHipRidge(ncNode, rayXYZ2.Org, planePN, null);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Curved creases force the vertical ridge type on the crease itself, which
                    // CutRaftersAtEdge reads for type 2 edges.
                    roofCrease.RafterRidgeType = eRafterRidgeType.eVertial;
                    Matrix34 m = Matrix34.Invert(roofCrease.GetMatrix());
                    Vector3 vector3 = roofCrease.CreaseReference.SweepVector.Normalized();
                    Vector3 vector4 = m.MultNormalNotNormalize(vector3);
                    // The cross section is centred across and hangs below 0: width 0.06 and height
                    // 0.2 give (-0.03,0), (0.03,0), (0.03,-0.2) and (-0.03,-0.2).
                    double num = -0.5 * woodDimension;
                    double num2 = 0.5 * woodDimension;
                    double num3 = 1.0;
                    // num3 chooses the side of the half-width offset plane from the sign of the
                    // sweep direction's local x.
                    if (vector4.x > 1E-05)
                    {
                        num3 = -1.0;
                    }
                    Poly2 poly = new Poly2();
                    poly.Points.Add(new Vector2(num, 0.0));
                    int item = poly.Points.Add(new Vector2(num2, 0.0));
                    poly.Points.Add(new Vector2(num2, 0.0 - woodDimension2));
                    int item2 = poly.Points.Add(new Vector2(num, 0.0 - woodDimension2));
                    RayXYZArray rayXYZArray = new RayXYZArray();
                    foreach (Vector3 vector5 in roofCrease.CreaseReference.CurvePoints)
                    {
                        Vector3 vector6 = vector5;
                        rayXYZArray.Add(new RayXYZ(false, vector6, vector3));
                    }
                    for (int j = 0; j < roofCrease.RafterAxisField.Count; j++)
                    {
                        RayXYZ rayXYZ3 = roofCrease.RafterAxisField.Item(j);
                        // A vertical plane through each rafter axis cuts every sweep ray, tracing
                        // the rafter's curve in that plane; planePN4 is the same plane moved half
                        // a width to one side.
                        PlanePN planePN3 = new PlanePN(rayXYZ3.Org, Vector3.Normalize(new Vector3(-rayXYZ3.Dir.y, rayXYZ3.Dir.x, 0.0)));
                        PlanePN planePN4 = new PlanePN(planePN3);
                        planePN4.InParallelDisplace(0.5 * woodDimension * num3);
                        Vector3List vector3List = new Vector3List();
                        foreach (object obj in rayXYZArray.Rays)
                        {
                            RayXYZ rayXYZ4 = (RayXYZ)obj;
                            vector3List.Add(rayXYZ4.InterSection(planePN3));
                        }
                        if (ClipCurvePoints(rayXYZ3, ref vector3List))
                        {
                            RayXYZ rayXYZ5 = rayXYZArray.Item(0);
                            Vector3 vector7 = rayXYZ5.InterSection(planePN3);
                            // num4 is the change in height of the first sweep ray over that half
                            // width, and every curve point is lowered by it; 3.10 at the centre
                            // and 3.14 at the side lower the points by 0.04.
                            double num4 = rayXYZ5.InterSection(planePN4).z - vector7.z;
                            foreach (Vector3 vector8 in vector3List)
                            {
                                vector8.z -= num4;
                            }
                            // The length check uses the original axis, before it is rewritten.
                            if (rayXYZ3.Dir.Length > 0.29999999999999999)
                            {
                                Vector3 vector9 = new Vector3(vector3List[0]);
                                Vector3 vector10 = new Vector3(vector3List[vector3List.Count - 1]);
                                Matrix34 transform = Matrix34.FromTwoPoints(vector9, vector10);
                                double distanceTo = vector9.GetDistanceTo(vector10);
                                NcNode ncNode2 = parentNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(20257)), transform, distanceTo, vector3List, poly, mRoofElement.MatRafter);
                                if (ncNode2 != null)
                                {
                                    GarmeZoEdge garmeZoEdge = null;
                                    GarmeZoEdge garmeZoEdge2 = null;
                                    RayXYZ rayXYZ6 = vector3List[0].Tag as RayXYZ;
                                    RayXYZ rayXYZ7 = vector3List[vector3List.Count - 1].Tag as RayXYZ;
                                    if (rayXYZ6 != null)
                                    {
                                        garmeZoEdge = (rayXYZ6.Tag as GarmeZoEdge);
                                    }
                                    if (rayXYZ7 != null)
                                    {
                                        garmeZoEdge2 = (rayXYZ7.Tag as GarmeZoEdge);
                                    }
                                    // The axis is rewritten in place to the chord of the clipped
                                    // curve, and BeamEndEdges takes the crease edges from the
                                    // crossing points' tags; an end point without such a tag gives
                                    // null.
                                    rayXYZ3.Org.CopyValuesFrom(vector9);
                                    rayXYZ3.Dir.CopyValuesFrom(vector10 - vector9);
                                    rayXYZ3.Tag = new BeamEndEdges(garmeZoEdge, garmeZoEdge2);
                                    ncNode2.Tag = rayXYZ3;
                                    rayXYZ3.Org.Tag = ncNode2;
                                    ncBaseObjCollection.Add(ncNode2);
                                }
                            }
                        }
                    }
                }
                // Each crease edge cuts the rafters recorded as ending on it, straight and curved
                // alike.
                foreach (RayXYZ edgeRay in roofCrease.CreaseReference.GetEdges(true).Rays)
                {
                    GarmeZoEdge garmeZoEdge3 = edgeRay.Tag as GarmeZoEdge;
                    NcBaseObjCollection ncBaseObjCollection2 = new NcBaseObjCollection();
                    foreach (object obj2 in ncBaseObjCollection)
                    {
                        NcNode ncNode3 = (NcNode)obj2;
                        BeamEndEdges fj = BeamEndEdges.FromNode(ncNode3);
                        if (fj != null)
                        {
                            if (garmeZoEdge3 == fj.StartEdge || garmeZoEdge3 == fj.EndEdge)
                            {
                                int num5 = ncBaseObjCollection2.Add(ncNode3);
                            }
                        }
                    }
                    CutRaftersAtEdge(roofCrease, garmeZoEdge3, ncBaseObjCollection2);
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }

        // Builds the rafters, the roof window frames and the collar beams of the whole roof.
        // Collar beams are computed for opposite section pairs; their ends are cut at the planes of the pair.
        private bool BuildRaftersAndCollarBeams(ref NcTree tree)
        {
            try
            {
                RoofSectionGroupList tm = new RoofSectionGroupList();
                RoofSectionList roofSections = mRoofElement.RoofProps.RoofSections;
                foreach (RoofSection roofSection in roofSections)
                {
                    // Sections with an opposite are grouped in pairs; when the pair's group
                    // already exists, a section other than its main one joins as a further
                    // opposite.
                    if (roofSection.OppositeSection != null)
                    {
                        RoofSectionGroup jm = tm.Find(roofSection, roofSection.OppositeSection);
                        if (jm == null)
                        {
                            int num = tm.Register(roofSection, roofSection.OppositeSection);
                        }
                        else
                        {
                            OppositeSectionsGroup pm = jm as OppositeSectionsGroup;
                            if (pm != null)
                            {
                                if (!roofSection.Equals(pm.Section))
                                {
                                    pm.AddOpposite(roofSection);
                                }
                            }
                        }
                    }
                }
                // Each section without an opposite forms a group of its own.
                foreach (RoofSection roofSection2 in roofSections)
                {
                    if (roofSection2.OppositeSection == null)
                    {
                        tm.Register(new SingleSectionGroup(roofSection2));
                    }
                }
                RoofCrease defaultCrease = mRoofElement.RoofProps.DefaultCrease;
                RafterPairList lm = new RafterPairList();
                RayXYZArray rayXYZArray = new RayXYZArray();
                TemplateCollarBeam templateCollarBeam = new TemplateCollarBeam();
                // The collar beam template takes its height above base and its wood width and
                // height from the default crease.
                templateCollarBeam.UpHeight = defaultCrease.CollarBeamHeightBE;
                templateCollarBeam.Height = defaultCrease.GetWoodDimension(RoofComponentType.CollarBeam, true);
                templateCollarBeam.Width = defaultCrease.GetWoodDimension(RoofComponentType.CollarBeam, false);
                foreach (object obj in tm)
                {
                    RoofSectionGroup jm2 = (RoofSectionGroup)obj;
                    // Only groups of opposite sections yield collar beam axes; every group adds
                    // its rafter pairs to lm.
                    if (jm2 is OppositeSectionsGroup)
                    {
                        RafterPairList lm2 = jm2.GetRafterPairs();
                        lm.AddPairs(lm2);
                        ComputeCollarBeams(templateCollarBeam, lm2, ref rayXYZArray);
                    }
                }
                foreach (object obj2 in tm)
                {
                    RoofSectionGroup jm3 = (RoofSectionGroup)obj2;
                    if (!(jm3 is OppositeSectionsGroup))
                    {
                        lm.AddPairs(jm3.GetRafterPairs());
                    }
                }
                NcNode ncNode = (tree.Root as NcNode).CreateLogicalNode(PP.L(57018));
                // Rafters and window frames are built crease by crease into one logical node; the
                // window frames reuse each crease's rafter axes, so BuildRafters comes first.
                if (defaultCrease.IsComponentUsed(RoofComponentType.Rafter))
                {
                    foreach (RoofSection roofSection3 in mRoofElement.RoofProps.RoofSections)
                    {
                        foreach (object obj3 in roofSection3.RoofCreases)
                        {
                            RoofCrease roofCrease = (RoofCrease)obj3;
                            BuildRafters(roofCrease, ref ncNode);
                            bool flag = BuildRoofWindowFrames(roofCrease, ref ncNode);
                        }
                    }
                }
                if (defaultCrease.IsComponentUsed(RoofComponentType.CollarBeam))
                {
                    // The roof element filters the collar axes first, through the list passed by
                    // ref.
                    mRoofElement.ClearOutsideCollars(ref rayXYZArray);
                    int i = 0;
                    while (i < rayXYZArray.Count)
                    {
                        RayXYZ rayXYZ = rayXYZArray.Item(i);
                        NcNode ncNode2 = ncNode.CreateBeamNode(true, ResourceHelper.GetString(PP.L(13826)), rayXYZ, eAxisPosture.eYPos, templateCollarBeam.Width, templateCollarBeam.Height, mRoofElement.MatRafter);
                        if (ncNode2 != null)
                        {
                            // Collar beam nodes get Typ 10010 and keep their axis as Tag.
                            ncNode2.Typ = 10010;
                            ncNode2.Tag = rayXYZ;
                            CollarBeamEndPlanes sj = rayXYZ.Tag as CollarBeamEndPlanes;
                            if (sj != null)
                            {
                                // The saw points lie half the axis length before its start and
                                // beyond its end; an axis from (0,0,3) with Dir (6,0,0) gives
                                // (-3,0,3) and (9,0,3).
                                Vector3 point = rayXYZ.Org - rayXYZ.Dir * 0.5;
                                NcNode ncNode3 = CncSaws.CNC_PlaceSaw(ncNode2, point, sj.StartPlane, null, 0.0);
                                Vector3 point2 = rayXYZ.Org + rayXYZ.Dir * 1.5;
                                NcNode ncNode4 = CncSaws.CNC_PlaceSaw(ncNode2, point2, sj.EndPlane, null, 0.0);
                            }
                        }
                        i++;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
                return false;
            }
        }
    }
}
