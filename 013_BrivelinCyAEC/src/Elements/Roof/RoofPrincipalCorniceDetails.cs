/*
 * Generates board beams along the edges of a roof's polygons and cuts them to fit at the corners.
 * CreateEaveBoardNodes first builds a template solid from the roof's inverse solid. It then walks
 * every roof polygon twice: the first pass calls CreateVergeBoards for each S1S1 edge, and the
 * second calls CreateEaveBoards for each S1S4 edge. Each board method creates one or two beam
 * nodes according to the crease's PrincipalCorniceProperties.Typ, then saws or trims both ends
 * depending on the TypeID of the previous and next edge. The pass order matters because
 * CreateVergeBoards stores its main beam in the edge info's NcComponent, and CreateEaveBoards
 * later saws against it.
 */
using System;
using System.Linq;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// Dient der Parametrierung/Modifizierung der Eaveverbretterung
    /// </summary>
    public class RoofPrincipalCorniceDetails
    {
    
        #region Members

        /// <summary>
        /// Roof element that supplies the roof geometry, the board material mMatPrincipalCornice,
        /// the level Z and the cached inverse solid.
        /// </summary>
        private AECRoofElement mRef;

        /// <summary>
        /// Template solid node created in CreateEaveBoardNodes and placed as a boolean cut on gable
        /// stones and trimmed boards, so it must be set before any board method runs.
        /// </summary>
        private NcNode mCySolidName;

        #endregion

        #region Constructors

        /// <summary>
        /// konstruiert ein Eaveverbretterungobjekt auf einer Komponente
        /// </summary>
        /// <param name="roofAssemblies">Zeiger auf Sparren und Versätze</param>
        public RoofPrincipalCorniceDetails(AECRoofElement roofAssemblies)
        {
            mRef = roofAssemblies;
            // Remains null until CreateEaveBoardNodes creates the template; board methods called
            // earlier would place a null template.
            mCySolidName = null;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Looks up the section for an edge of a roof surface, using the edge's own coordinates
        /// without any transform.
        /// </summary>
        internal static GarmeZoSection FindSectionOfEdge(GarmeZoEdge edge)
        {
            try
            {
                if (edge == null)
                    return null;

                // The edge itself serves as the start point and edge.P2 as the end point. The roof
                // is reached through the chain surface, crease, section and parent roof.
                return RoofPrincipalCorniceDetails.FindSection
                    (edge.Info.ParentSurface.Crease.ParentSection.ParentRoof,
                    edge, edge.P2);
            }
            catch (Exception e) { Logging.Log(null, e.StackTrace, LoggingType.Error); return null; }
        }

        /// <summary>
        /// Same lookup as FindSectionOfEdge, but both edge end points are first mapped through
        /// matGlobal, for edges given in a local frame.
        /// </summary>
        public static GarmeZoSection FindVergeSection(Matrix34 matGlobal, GarmeZoEdge edge)
        {

            try
            {
                if (edge == null)
                    return null;

                GarmeZoStyle roof = edge.Info.ParentSurface.Crease.ParentSection.ParentRoof;
                Vector3 p1 = matGlobal.MultPoint(edge);
                Vector3 p2 = matGlobal.MultPoint(edge.P2);

                return FindSection(roof, p1, p2);
            }
            catch (Exception e) { Logging.Log(null, e.StackTrace, LoggingType.Error); return null; }

        }

        /// <summary>
        /// Returns the first section of the roof whose base line, shifted sideways by its first
        /// crease's overhang, lines up with the start–end segment in plan view. Returns null if no
        /// section matches or if an exception is logged.
        /// </summary>
        internal static GarmeZoSection FindSection(GarmeZoStyle roof, Vector3 start, Vector3 end)
        {

            try
            {
                // Shared by reference with LineAboutLine across all sections rather than reset per
                // section.
                double min_d2 = 1.0e99;

                Vector3 v3 = end - start;
                // Only the plan (XY) projection of the segment is compared, so differences in
                // height are ignored.
                v3.z = 0;

                Vector3 start2D = new Vector3(start.x, start.y, 0);
                RayXYZ rayEdge = new RayXYZ(false, start2D, v3);

                for (int i = 0; i < roof.GetSectionCount(); i++)
                {
                    GarmeZoSection sect = roof.GetSection(i);
                    GarmeZoCreaseBase crease = (GarmeZoCreaseBase)sect.GetCrease(0);

                    // Sections without a first crease have no overhang to shift by and are
                    // skipped.
                    if (crease == null)
                        continue;

                    Line2 l2 = sect.BaseLine;
                    double dLength = l2.Length;

                    // A degenerate base line would divide by zero in the normalised offset below.
                    if (dLength < 1e-8)
                        continue;


                    Vector2 w2 = l2.p2 - l2.p1;
                    // Unit normal of the base line, (-w.y, w.x)/length, scaled by the overhang.
                    // Example: a base line from (0,0) to (4,0) with overhang 0.5 gives of = (0,
                    // 0.5). Subtracting it in the next line starts the ray at (0, -0.5), moving it
                    // to the outer side by the overhang.
                    Vector2 of = new Vector2(-w2.y / dLength * crease.Overhang, w2.x / dLength * crease.Overhang);
                    RayXYZ ray = new RayXYZ(false, new Vector3(l2.p1.x - of.x, l2.p1.y - of.y, 0), new Vector3(w2.x, w2.y, 0));

                    // Matches within a tolerance of 1e-5; the first matching section wins, so
                    // section order decides ties.
                    if (RayXYZ.LineAboutLine(rayEdge, ray, 1e-5, ref min_d2))
                        return sect;
                }

                return null;
            }
            catch (Exception e) { Logging.Log(null, e.StackTrace, LoggingType.Error); return null; }
        }

        /// <summary>
        /// Stirnbrett am "Anfang"
        /// </summary>
        private bool CreateGableStone(NcNode parentNode, GarmeZoEdge edge, GarmeZoSection section, Vector3 point, NcNode boardNode, NcNode neighbourNode)
        {

            try
            {
                // Builds a horizontal beam at one end of a verge board, spanning between the eave
                // line of the neighbouring section and the base line of the edge's own section.
                PrincipalCorniceProperties conice = (edge.Info.ParentSurface.Crease.CreaseDataReference as RoofCrease).Cornice;

                NcPage page = new NcPage(neighbourNode, eRefPageTyp.PlaneXY, false);


                Line2 line = section.BaseLine;
                Vector2 v2 = line.p2 - line.p1;
                // Horizontal ray along the neighbouring section's base line, raised to the origin
                // height of the neighbour node's XY page.
                RayXYZ rayAlongEave = new RayXYZ(false, new Vector3(line.p1.x, line.p1.y, page.matrix.Origin.z), new Vector3(v2.x, v2.y, 0));

                RayXYZ rEave = new RayXYZ(true, edge, edge.P2);
                // v3 is where that line meets the edge, and v4 is where it meets the base line of
                // the edge's own section.
                Vector3 v3 = RayXYZ.InterSectionTwoRays(rayAlongEave, rEave);

                line = edge.Info.ParentSurface.Crease.ParentSection.BaseLine;
                v2 = line.p2 - line.p1;

                RayXYZ rayPrev = new RayXYZ(false, new Vector3(line.p1.x, line.p1.y, page.matrix.Origin.z), new Vector3(v2.x, v2.y, 0));
                Vector3 v4 = RayXYZ.InterSectionTwoRays(rayAlongEave, rayPrev);

                // Lowers the start by 0.005 and copies that height to v4, so the beam frame
                // between them stays horizontal.
                v3.z -= 0.005;
                v4.z = v3.z;

                Matrix34 om = Matrix34.FromTwoPoints(v3, v4);

                NcNode prim = null;
                // Beam height reaches from v3 up to the roof's maximum Z but is never less than 3.
                double trimZ = Util.Max(3, mRef.Roof.Max.z - v3.z);
                // A point away from the edge start means the beam is created at the P2 end; the
                // posture is flipped to the negative-Y variant there.
                if (point.GetDistanceTo(edge) > 1e-8)
                {
                    prim = parentNode.CreateBeamNode(true, "GableStone", om, eAxisPosture.WYNegUpBinde, v3.GetDistanceTo(v4), conice.BoardWidth, trimZ, mRef.mMatPrincipalCornice);
                }
                else
                {
                    prim = parentNode.CreateBeamNode(true, "GableStone", om, eAxisPosture.WZPosUpBinde, v3.GetDistanceTo(v4), conice.BoardWidth, trimZ, mRef.mMatPrincipalCornice);
                }

                if (conice.Typ == ePrincipalCorniceType.Typ1 || conice.Typ == ePrincipalCorniceType.Typ3)
                {
                    PlanePN pg = (new NcPage(boardNode, eRefPageTyp.PlaneYZ, true)).GetPlaneXY(0);
                    // The saw is only placed when the board node's plane is not horizontal; a
                    // normal Z below 0.0001 skips it.
                    if (System.Math.Abs(pg.Normal.z) > 0.0001)
                    {
                        Vector3 v5 = Vector3.Normalize(rEave.Dir);
                        // Vertical plane through the edge origin whose normal is the edge
                        // direction turned 90° in plan, then shifted by the thickness of the board
                        // in front.
                        PlanePN p2 = new PlanePN(rEave.Org, new Vector3(-v5.y, v5.x, 0));
                        p2.InParallelDisplace(conice.GetThicknessBoardInFront());

                        NcNode saw = CncSaws.CNC_PlaceSaw(prim, v3, pg, p2);
                    }
                }

                ((NcBaseSolid)prim.PlaceTemplateNode(true, mCySolidName, Matrix34.Translation(0, 0, -mRef.GetLevelZ()))).BooleanOperation = eBooleanOperation.Ausgefraest;

                // Returns false only when an exception is caught and logged.
                return true;
            }
            catch (Exception ex) { Logging.Log(this, ex.StackTrace, LoggingType.Error); return false; }
        }

        private double GetBoardAngle(RoofCrease crease)
        {
            // Right-angled boards follow the roof pitch. Otherwise the angle is measured from the
            // vertical. Example: Angle π/6 gives π/2 − π/6 = π/3.
            return crease.Cornice.RightAngled ? crease.Pitch : Math.PI / 2 - crease.Cornice.Angle;
        }

        private bool CreateEaveBoards(RoofCrease crease, PlanePN planeBoard, GarmeZoEdge se3, NcNode parentNode)
        {
            try
            {

                PrincipalCorniceProperties conice = crease.Cornice;

                // Typ0 creates no boards and counts as success.
                if (conice.Typ == ePrincipalCorniceType.Typ0)
                    return true;

                Matrix34 om_Main = Matrix34.FromTwoPoints(se3, se3.P2);
                double dLen_Main = ((Vector3)se3).GetDistanceTo(se3.P2);

                NcNode prim = null, primLeast = null;

                GarmeZoSection section = FindSectionOfEdge(se3);

                // Without a matching section the overhang is unknown, so no board is created and
                // false is returned.
                if (section == null)
                    return false;


                double rotX = 0;
                // The point one unit along the edge frame's local Y axis is measured against the
                // roof surface plane. Its signed distance is used as the sine of the tilt needed
                // to lay the board into the roof plane.
                Vector3 v3 = om_Main.MultPoint(0, 1, 0);
                double dist = planeBoard.DistanceToPoint(v3);
                if (Math.Abs(dist) > 1e-8)
                {
                    // Example: a distance of 0.5 gives rotX = asin(0.5) = 30°.
                    rotX = Util.ASin(dist);
                }

                switch (conice.Typ)
                {
                    case ePrincipalCorniceType.Typ1:
                    default:
                        {

                            // Converts the horizontal overhang to its length along the tilted
                            // board. Example: an overhang of 0.6 at 30° gives 0.6 / 0.866 ≈ 0.693.
                            double fOverhang2 = section.GetCrease(0).Overhang / Util.Cos(rotX);

                            Matrix34 om2 = Matrix34.RotationX(rotX) * om_Main;
                            prim = parentNode.CreateBeamNode(true, "Blatt", om2, eAxisPosture.WYPosUpBinde, dLen_Main, fOverhang2, conice.BoardWidth, mRef.mMatPrincipalCornice);
                        }
                        break;

                    case ePrincipalCorniceType.Typ2:
                    case ePrincipalCorniceType.Typ3:
                        {
                            double width = conice.BoardWidth;
                            // The tilted board is shortened by the board width because the upright
                            // "Board" below takes that width.
                            double fOverhang2 = section.GetCrease(0).Overhang / Util.Cos(rotX) - width;
                            // Drops the tilted board by Height − 0.005 − width. Example: Height
                            // 0.2 and width 0.02 give 0.175.
                            double down = conice.Height - 0.005 - width;

                            Matrix34 om2 = Matrix34.RotationX(rotX) * Matrix34.Translation(0, width, -down) * om_Main;
                            prim = parentNode.CreateBeamNode(true, "Blatt", om2, eAxisPosture.WYPosUpBinde, dLen_Main, fOverhang2, conice.BoardWidth, mRef.mMatPrincipalCornice);

                            om2 = om_Main;
                            // Upright board, BoardWidth wide and Height high, in the unrotated
                            // edge frame.
                            primLeast = parentNode.CreateBeamNode(true, "Board", om2, eAxisPosture.WYPosUpBinde, dLen_Main, conice.BoardWidth, conice.Height, mRef.mMatPrincipalCornice);
                        }
                        break;
                }

                // Index 0 handles the start point together with the previous edge, and index 1
                // handles the P2 end together with the next edge.
                GarmeZoEdge[] edges = new GarmeZoEdge[2] { se3.PrevEdge, se3.NextEdge };
                Vector3 p = null;
                for (int i = 0; i < 2; i++)
                {
                    if (i == 0)
                        p = se3;
                    else
                        p = se3.P2;

                    GarmeZoEdgeInfo info = edges[i].Info;
                    switch (info.TypeID)
                    {
                        case GarmeZoEdgeInfo.S1S1:

                            // Reads the main beam that CreateVergeBoards stored on the
                            // neighbouring edge. This only works because the verge pass runs
                            // before the eave pass; without a node that end is left uncut.
                            NcNode verge = info.NcComponent as NcNode;

                            if (verge == null)
                                continue;

                            PlanePN planeX = new NcPage(verge, eRefPageTyp.PlaneYZ).GetPlaneXY(0);

                            if (prim != null)
                                CncSaws.CNC_PlaceSaw(prim, p, planeX);

                            if (primLeast == null)
                                continue;

                            // The upright board is cut 0.005 further than the board width, leaving
                            // a small gap.
                            double offset = conice.BoardWidth + 0.005;
                            CncSaws.CNC_PlaceSaw(primLeast, p, planeX, null, offset);
                            break;

                        case GarmeZoEdgeInfo.S1S2:
                        case GarmeZoEdgeInfo.S1S5:
                            GarmeZoSurface surface = info.NeighbourSurface;
                            GarmeZoEdge se2 = info.NeighbourEdge;

                            GarmeZoEdge se = surface.FindEdge(se2, p, 0.001);
                            // At these joints both boards are cut on a shared miter plane between
                            // this edge and the neighbour's edge meeting at p.
                            PlanePN np = GetMiterPlane(p, se3, se);

                            // continue inside this switch moves on to the next end point, like
                            // break.
                            if (np == null)
                                continue;

                            NcNode primX = CncSaws.CNC_PlaceSaw(prim, p, np);
                            NcNode primLX = CncSaws.CNC_PlaceSaw(primLeast, p, np);
                            break;

                        case GarmeZoEdgeInfo.S1S6:
                            GarmeZoSurface surface2 = info.NeighbourSurface;
                            PlanePN np2 = new PlanePN(((Poly3)surface2).Points[0], ((Poly3)surface2).GetPolygonPlane().Normal);

                            // When the tilted board is trimmed on the neighbour surface's plane,
                            // the template solid is also cut out of it.
                            if (prim.BeamTrimOnPlane(p, np2, 0))
                            {
                                ((NcBaseSolid)prim.PlaceTemplateNode(true, mCySolidName, Matrix34.Translation(0, 0, -mRef.GetLevelZ()))).BooleanOperation = eBooleanOperation.Ausgefraest;
                            }

                            CncSaws.CNC_PlaceSaw(primLeast, p, np2);
                            break;

                    }

                }

                return true;
            }
            catch (Exception ex) { Logging.Log(this, ex.StackTrace, LoggingType.Error); return false; }
        }

        private bool CreateVergeBoards(RoofCrease crease, GarmeZoEdge se3, NcNode parentNode)
        {

            try
            {

                PrincipalCorniceProperties conice = crease.Cornice;
                // Typ0 creates no boards and counts as success.
                if (conice.Typ == ePrincipalCorniceType.Typ0)
                    return true;

                GarmeZoSurface surface = se3.Info.ParentSurface;

                Matrix34 om_Main = Matrix34.FromTwoPoints(se3, se3.P2);
                double dLen_Main = ((Vector3)se3).GetDistanceTo(se3.P2);

                NcNode primMain = null, primLeast = null;

                switch (conice.Typ)
                {
                    case ePrincipalCorniceType.Typ1:
                        {

                            primMain = parentNode.CreateBeamNode(true, "GableStone", om_Main, eAxisPosture.WYPosUpBinde, dLen_Main, conice.BoardWidth, conice.Height, mRef.mMatPrincipalCornice);

                            // The second board sits BoardWidth to the side and Height − 0.005 down
                            // from the main board, and is only created if the remaining overhang
                            // exceeds 0.001. Example: overhang 0.5 and width 0.025 leave 0.475.
                            Matrix34 om_Least = Matrix34.Translation(0, conice.BoardWidth, -conice.Height + 0.005) * om_Main;
                            double fOverhang2 = crease.Overhang - conice.BoardWidth;
                            if (fOverhang2 > 0.001)
                            {
                                primLeast = parentNode.CreateBeamNode(true, "GableWood", om_Least, eAxisPosture.WYNegUpBinde, dLen_Main, fOverhang2, conice.BoardWidth, mRef.mMatPrincipalCornice);
                            }

                        }
                        break;

                    case ePrincipalCorniceType.Typ2:
                        {

                            double dAlpha = GetBoardAngle(crease);
                            double cosAlpha = Math.Cos(dAlpha);
                            double sinAlpha = Math.Sin(dAlpha);

                            //Wie groß ist der ANschnittwinkel am Stück?
                            double beta = Math.PI / 2 - dAlpha + crease.Pitch;
                            double LengthMax = conice.Height / Util.Sin(beta);

                            Matrix34 om2 = Matrix34.RotationX(-dAlpha) * om_Main;
                            primMain = parentNode.CreateBeamNode(true, "GableStone", om2, eAxisPosture.WYPosUpBinde, dLen_Main, conice.BoardWidth, LengthMax, mRef.mMatPrincipalCornice);

                            double LengthMax2 = (conice.Height - 0.005) / Util.Sin(beta);
                            double angle = dAlpha - crease.Pitch;
                            double thick = conice.BoardWidth / Util.Cos(angle);
                            // Horizontal reach (open) and drop (down) of the lower end of the
                            // tilted board, including its thickness along the angle between the
                            // board and the roof. Example: pitch and alpha both 30°, Height 0.2
                            // and width 0.02 give open ≈ 0.1148 and down ≈ 0.1589.
                            double open = LengthMax2 * sinAlpha + thick * Util.Cos(crease.Pitch);
                            double down = LengthMax2 * cosAlpha - thick * Util.Sin(crease.Pitch);
                            // The remaining horizontal overhang is converted to the length along
                            // the pitch. Example: continuing with overhang 0.5, (0.5 − 0.1148) /
                            // 0.866 ≈ 0.4448.
                            double fOverhang2 = (crease.Overhang - open) / Util.Cos(crease.Pitch);
                            if (fOverhang2 > 0.001)
                            {
                                om2 = Matrix34.RotationX(-crease.Pitch) * Matrix34.Translation(0, open, -down) * om_Main;
                                primLeast = parentNode.CreateBeamNode(true, "GableWood", om2, eAxisPosture.WYNegUpBinde, dLen_Main, fOverhang2, conice.BoardWidth, mRef.mMatPrincipalCornice);
                            }
                        }
                        break;

                    case ePrincipalCorniceType.Typ3:
                        {

                            double dAlpha = GetBoardAngle(crease);
                            double sinAlpha = Math.Sin(dAlpha);
                            double cosAlpha = Math.Cos(dAlpha);

                            Matrix34 om2 = Matrix34.RotationX(-dAlpha) * om_Main;
                            primMain = parentNode.CreateBeamNode(true, "GableStone", om2, eAxisPosture.WYPosUpBinde, dLen_Main, conice.BoardWidth, conice.Height, mRef.mMatPrincipalCornice);

                            double L1 = conice.Height - 0.005;
                            // fOverhang2 is the horizontal reach of the tilted main board; the
                            // flat second board starts there and drops by down.
                            double open = conice.BoardWidth * sinAlpha;
                            double fOverhang2 = L1 * sinAlpha + conice.BoardWidth * cosAlpha;

                            double down = L1 * cosAlpha - open;

                            //least length
                            double trimLeast = crease.Overhang - fOverhang2;

                            if (trimLeast > 0.001)
                            {
                                om2 = Matrix34.Translation(0, fOverhang2, -down) * om_Main;
                                primLeast = parentNode.CreateBeamNode(true, "GableWood", om2, eAxisPosture.WYNegUpBinde, dLen_Main, trimLeast, conice.BoardWidth, mRef.mMatPrincipalCornice);
                            }
                        }
                        break;
                }

                GarmeZoEdge[] edges = new GarmeZoEdge[2] { se3.PrevEdge, se3.NextEdge };
                Vector3 p = null;
                for (int i = 0; i < 2; i++)
                {
                    if (i == 0)
                        p = se3;
                    else
                        p = se3.P2;

                    GarmeZoEdgeInfo info = edges[i].Info;
                    switch (info.TypeID)
                    {
                        // At an S1S4 neighbour, both boards are cut on the vertical plane through
                        // the start of that section's base line, perpendicular to it in plan.
                        case GarmeZoEdgeInfo.S1S4:

                            GarmeZoSection sect = FindSectionOfEdge(edges[i]);
                            if (sect == null)
                                continue;

                            Line2 line = sect.BaseLine;
                            Vector2 v2 = line.p2 - line.p1;
                            PlanePN planeX = new PlanePN(new Vector3(line.p1.x, line.p1.y, 0), Vector3.Normalize(new Vector3(-v2.y, v2.x, 0)));

                            double offset = 0;
                            if (conice.Typ == ePrincipalCorniceType.Typ1 || conice.Typ == ePrincipalCorniceType.Typ3)
                                offset = conice.BoardWidth;

                            // For Typ1 and Typ3 the second board is cut BoardWidth short of that
                            // plane; Typ2 uses no offset.
                            CncSaws.CNC_PlaceSaw(primLeast, p, planeX, null, -offset);
                            if (conice.Typ == ePrincipalCorniceType.Typ1)
                                CncSaws.CNC_PlaceSaw(primMain, p, planeX);

                            if (conice.Typ == ePrincipalCorniceType.Typ2 || conice.Typ == ePrincipalCorniceType.Typ3)
                            {
                                // Typ2 and Typ3 cut the main board on a parallel plane moved to p,
                                // instead of on the base line plane.
                                planeX = new PlanePN(p, Vector3.Normalize(new Vector3(-v2.y, v2.x, 0)));
                                CncSaws.CNC_PlaceSaw(primMain, p, planeX, null, -conice.BoardWidth);
                            }
                            if (conice.Typ == ePrincipalCorniceType.Typ1 || conice.Typ == ePrincipalCorniceType.Typ3)
                                CreateGableStone(parentNode, se3, sect, p, primMain, primLeast);
                            break;
                        case GarmeZoEdgeInfo.S1S6:
                        case GarmeZoEdgeInfo.EDGETEMPLATEID:
                            GarmeZoSurface surface2 = info.NeighbourSurface;
                            if (surface2 != null)
                            {
                                // If the neighbour surface has no S1S4 edge at p, both boards are
                                // cut square to the neighbouring edge in plan. Otherwise they are
                                // cut on the neighbour's surface plane, moved by −Height for Typ2
                                // and Typ3.
                                if (surface2.FindEdge(GarmeZoEdgeInfo.S1S4, p, 0.001) == null)
                                {
                                    Vector3 vDir = edges[i].P2 - (Vector3)edges[i];
                                    PlanePN planeXX = new PlanePN(p, Vector3.Normalize(new Vector3(-vDir.y, vDir.x, 0)));
                                    CncSaws.CNC_PlaceSaw(primMain, p, planeXX);
                                    CncSaws.CNC_PlaceSaw(primLeast, p, planeXX);
                                }
                                else
                                {
                                    PlanePN np3 = new PlanePN(((Poly3)surface2).Points[0], ((Poly3)surface2).GetPolygonPlane().Normal);

                                    double offset5 = 0;
                                    switch (conice.Typ)
                                    {
                                        case ePrincipalCorniceType.Typ2:
                                        case ePrincipalCorniceType.Typ3:
                                            offset5 = -conice.Height;
                                            break;
                                    }
                                    CncSaws.CNC_PlaceSaw(primMain, p, np3, null, offset5);
                                    NcNode primMaker = CncSaws.CNC_PlaceSaw(primLeast, p, np3, null, offset5);
                                }
                            }
                            break;
                    }

                }

                // Publishes the main beam on the edge info for CreateEaveBoards, and keeps the
                // second board in the main beam's Tag.
                se3.Info.NcComponent = primMain;
                primMain.Tag = primLeast;
                return true;
            }
            catch (Exception ex) { Logging.Log(this, ex.StackTrace, LoggingType.Error); return false; }
        }

        /// <summary>
        /// Builds the two rays that meet at corner v1 and hands them to the roof's plane
        /// interpolation.
        /// </summary>
        private PlanePN GetMiterPlane(Vector3 v1, GarmeZoEdge line1, GarmeZoEdge line2)
        {
            try
            {
                RayXYZ r1 = null, r2 = null;

                Vector3 value1 = line1.P2;
                Vector3 value2 = line2.P2;

                // r1 is oriented to run from the far end of line1 towards v1. r2 is oriented to
                // run from the point where r1 ends out along line2, so both rays share the corner.
                if (value1.GetDistanceTo(v1) < 0.001)
                {
                    r1 = new RayXYZ(true, line1, value1);
                }
                else
                {
                    r1 = new RayXYZ(true, value1, line1);
                }

                if (r1.End.GetDistanceTo(line2) < 0.001)
                {
                    r2 = new RayXYZ(true, line2, value2);
                }
                else
                {
                    r2 = new RayXYZ(true, value2, line2);
                }

                return mRef.GetInterpolatedPlane(r1, r2);
            }
            catch (Exception ex) { Logging.Log(this, ex.StackTrace, LoggingType.Error); return null; }
        }

        internal bool CreateEaveBoardNodes(NcNode stp)
        {

            try
            {
                // All boards are grouped under a new "EaveBoards" node, which replaces the passed
                // parent for the rest of the method.
                stp = stp.CreateLogicalNode("EaveBoards");



                if (mRef.mSolidInvers == null)
                {
                    // The inverse solid is built only once and then reused from the roof element
                    // by later calls.
                    mRef.mSolidInvers = new RoofSolidHelpElement(eRoofSolidTyp.AboveRafters, mRef.CreateInverseSolid(false, false), null, 0, true);
                }

                // The template must exist before the passes below, because CreateGableStone and
                // CreateEaveBoards place it.
                mCySolidName =  NcTree.CreateTemplateCySolid("CySolid", mRef.mSolidInvers.theSolid);

                Poly3List polygons = mRef.GetRoofPolygons(mRef.Roof);

                // First pass: boards for S1S1 edges. It must precede the second pass, because the
                // S1S1 saws in CreateEaveBoards read the nodes stored here.
                foreach (GarmeZoSurface surface in polygons)
                {
                    PlanePN planeBoard = new PlanePN(((Poly3)surface).Points[0], ((Poly3)surface).GetPolygonPlane().Normal);

                    RoofCrease crease = surface.Crease.CreaseDataReference as RoofCrease;

                    foreach (GarmeZoEdge se3 in ((Poly3)surface).Points)
                    {
                        switch (se3.Info.TypeID)
                        {
                            case GarmeZoEdgeInfo.S1S1:
                                // The result is not checked; failures are logged inside and the
                                // loop goes on.
                                bool qwe = CreateVergeBoards(crease, se3, stp);
                                break;
                        }
                    }
                }

                // Second pass: boards for S1S4 edges of every polygon.
                foreach (GarmeZoSurface surface in polygons)
                {
                    PlanePN planeBoard = new PlanePN(((Poly3)surface).Points[0], ((Poly3)surface).GetPolygonPlane().Normal);

                    RoofCrease crease = surface.Crease.CreaseDataReference as RoofCrease;

                    foreach (GarmeZoEdge se2 in ((Poly3)surface).Points)
                    {
                        switch (se2.Info.TypeID)
                        {
                            case GarmeZoEdgeInfo.S1S4:
                                bool qwe = CreateEaveBoards(crease, planeBoard, se2, stp);

                                break;
                        }
                    }
                }

                // Returns true even when individual boards failed; false only when an exception is
                // caught here.
                return true;

            }
            catch (Exception ex) { Logging.Log(this, ex.StackTrace, LoggingType.Error); return false; }

        }

        #endregion

    }

}
