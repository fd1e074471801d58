/*
 * Places CNC saw cuts at the ends of roof angle and valley members, and links angle-valley beams
 * to the roof edges they follow. Edge rays are gathered from every roof surface, tagged with their
 * owning surface, and sorted by edge type. Each BeamAngleValley is matched to the nearest roughly
 * parallel ray, and that edge's info then records the beam's NC node. For a saw pass, the member's
 * axis is resolved and ordered from bottom to top. Edges of the two adjoining creases that meet
 * each axis end are found, and cutting planes built from their types go to CncSaws.CNC_PlaceSaw.
 */
#region Using directives

using System;
using System.Collections.Generic;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.AECPlus;

using GarmeZo;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;


#endregion

namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {

        #region private methods


        /// <summary>
        /// Cuts the lower end (vorg) and then the upper end (vend) of the element against the roof
        /// edge. Returns false for manual geometry or on any exception, and true otherwise, even
        /// when no cut was placed.
        /// </summary>
        private bool PlaceEdgeSaws(GarmeZoEdge edge, AECNcNodeElement element)
        {
            try
            {
                // Elements whose geometry was set manually keep their shape.
                if (element.IsManuel(ComponentManuelFlags.geometrical )) return false;

                NcNode nc = element.Bough  ;
                // Distance tolerance for treating two points as the same corner.
                double ka = 0.001;

                GarmeZoEdgeInfo rlinf = edge.Info;
                GarmeZoEdge nrl = rlinf.NeighbourEdge;

                GarmeZoCreaseBase ccop = rlinf.ParentSurface.Crease;
                GarmeZoCreaseBase ccnb = rlinf.NeighbourSurface.Crease; 

                RayXYZArray rayarr = ccop.GetEdges(true);
                RayXYZArray rayarrnb = ccnb.GetEdges(true); 

                GarmeZoEdge neededgeop = null;
                GarmeZoEdge neededgenb = null;

                GarmeZoEdge neededgeop2 = null;
                GarmeZoEdge neededgenb2 = null;


                RayXYZ ray = null;
                RayXYZ raynb = null;
                RayXYZ ray2 = null;
                RayXYZ raynb2 = null;


                Vector3 vorg = null;
                Vector3 vend = null;

                // Picks the axis source. A straight crease (no curve points) uses the edge's own
                // two points. Otherwise the code uses a ray stored on the NC node's Tag, or else a
                // ray taken from the node's XZ reference page at half its Y size and minus half
                // its Z size.
                if (ccop.CurvePoints == null)
                {
                    vorg = new Vector3(edge);
                    vend = new Vector3(edge.P2);
                }
                else if (nc.Tag is RayXYZ)
                {
                    RayXYZ ryxz = nc.Tag as RayXYZ;
                    vorg = new Vector3(ryxz.Org); //시작점
                    vend = ryxz.End; //끝점
                }
                else
                {
                    NcPage at = new NcPage(nc, eRefPageTyp.XZ);
                    RayXYZ rl = at.GetRay(0.5 * at.sizeY, -0.5 * at.sizeZ);
                    vorg = new Vector3(rl.Org);
                    vend = rl.End;
                }

                // Swaps the ends so vorg is the lower one, because the searches below pair vorg
                // with the lower cut and vend with the upper cut. Example: vorg.z 3.2 and vend.z
                // 0.4 are swapped.
                if (vorg.z > vend.z)
                {
                    Vector3 dmy = new Vector3(vorg);
                    vorg = vend;
                    vend = dmy;
                }

                // Looks for a parent-crease edge touching the lower end (neededgeop) and one
                // touching the upper end (neededgeop2). A ray joining both ends, in either
                // direction, is the axis edge itself and is skipped. A later match overwrites an
                // earlier one until both are set.
                foreach (RayXYZ ry in rayarr.Rays)
                {
                    Vector3 org = ry.Org;
                    Vector3 end = ry.Org + ry.Dir;
                    bool bo = vorg.GetDistanceTo(org) < ka;
                    bool be = vorg.GetDistanceTo(end) < ka;
                    bool bv = vend.GetDistanceTo(org) < ka;
                    bool bn = vend.GetDistanceTo(end) < ka;
                    if (!(bo & bn) && !(be & bv))
                    {
                        // On curved creases, edges of the same type as this edge are ignored as
                        // well.
                        if ((ccop.CurvePoints == null) || ( (ry.Tag as GarmeZoEdge).Info.TypeID != rlinf.TypeID ) )
                        {
                            if (bo | be)
                            {
                                neededgeop  = ry.Tag as GarmeZoEdge;
                                ray  = ry;
                            }

                            if (bv | bn)
                            {
                                neededgeop2  = ry.Tag as GarmeZoEdge;
                                ray2  = ry;
                            }

                            if (neededgeop != null  && neededgeop2 != null )
                            {
                                break;
                            }
                        }
                    }
                }

                // Runs the same search over the neighbouring crease, but without the type filter.
                foreach (RayXYZ raynb3 in rayarrnb.Rays)
                {
                    Vector3 org = raynb3.Org;
                    Vector3 end = raynb3.Org + raynb3.Dir;

                    bool bo = vorg.GetDistanceTo(org) < ka;
                    bool be = vorg.GetDistanceTo(end) < ka;
                    bool bv = vend.GetDistanceTo(org) < ka;
                    bool bn = vend.GetDistanceTo(end) < ka;

                    if (!(bo & bn) && !(be & bv)) 
                    {
                        if ((bo | be) ) 
                        {
                            neededgenb = raynb3.Tag as GarmeZoEdge;
                            raynb = raynb3;

                        }
                        if((bv | bn)) 
                        {
                            neededgenb2 = raynb3.Tag as GarmeZoEdge;
                            raynb2 = raynb3;
                              
                        }
                        if ((neededgenb != null && neededgenb2 != null))
                        {
                            break;
                        }
                    }
                }
                
                // The lower-end cut is built only when at least one side found an edge and both
                // creases yield rafter head plane directions.
                if (neededgeop != null || neededgenb != null) //roofedage값이 있다면
                {
                    GarmeZoEdge needboardedge = null;
                    GarmeZoEdge needboardedgenb = null;

                    RayXYZ rayns = null;

                    RayXYZ raynbs = null;

                    Vector3 s_raz = null;
                    Vector3 e_raz = null;
                    Vector3 e_razh = null;

                    Vector3 s_nbaz = null;
                    Vector3 e_nbaz = null;
                    Vector3 e_nbazh = null;

                    RoofCrease rfcr1 = ccop.CreaseDataReference as RoofCrease;
                    RoofCrease rfcr2 = ccnb.CreaseDataReference as RoofCrease;



                    if (rfcr1.GetRafterHeadPlaneDirs(out s_raz, out e_raz, out e_razh))
                    {
                        if (rfcr2.GetRafterHeadPlaneDirs(out s_nbaz, out e_nbaz, out e_nbazh))
                        {
                            RayXYZ wray = new RayXYZ(false, vorg, vend - vorg);

                            PlanePN ppn = null;
                            PlanePN ppnh = null;
                            PlanePN pnp = null;
                            PlanePN pnph = null;

                            double s_dis = 0.0;
                            if (rfcr1.Rafter.CutType1 == eRafterCutType.Crease)
                            {
                                s_dis = 0;
                            }
                            double e_dis = 0.0;
                            if (rfcr2.Rafter.CutType1 == eRafterCutType.Crease)
                            {
                                e_dis = 0;
                            }

                            // For a type 4 edge, the plane is vertical: it passes through the
                            // edge's start point, and its normal is the ray's XY direction turned
                            // 90 degrees.
                            if (neededgeop != null && neededgeop.IsTyp(4))
                            {
                                Vector3 che;
                                double o_dis;
                                Vector3 pno;
                                GarmeZoEdge vr;
                                GarmeZoEdge vrr;

                                double ds;
                                double dsc;
                                // When this edge is type 9, the lower end of the type 4 edge is
                                // followed to a type 6 edge and then a type 1 edge. If that
                                // crease's overhang is shorter than the default verge visible
                                // length, the plane shifts by overhang plus wall thickness.
                                // Example: visible length 0.3, overhang 0.2, wall 0.25 gives a
                                // shift of 0.45. Any failure here leaves the shift at 0.
                                if (edge.IsTyp(9))
                                {
                                    che = Vector3.Normalize(new Vector3(-ray.Dir.y, ray.Dir.x, 0));
                                    o_dis = 0.0;
                                    try
                                    {
                                        pno = neededgeop.P2;
                                        if (pno.z > neededgeop.z)
                                        {
                                            pno = neededgeop;
                                        }

                                        vr = neededgeop.Info.ParentSurface.FindEdge(neededgeop, 6, pno, 0.0001);
                                        if (vr != null)
                                        {
                                            vrr = vr.Info.NeighbourSurface.FindEdge(vr, 1, pno, 0.0001);

                                            if (vrr != null)
                                            {
                                                ds = this.roof.RoofProps.DefaultVergeProps.VisibleLength;
                                                dsc = vrr.Info.ParentSurface.Crease.Overhang;
                                                if (dsc < ds)
                                                {
                                                    o_dis = ((dsc + vrr.Info.ParentSurface.Crease.ParentSection.WallThickness));
                                                }
                                            }
                                        }
                                    }
                                    catch { }
                                    ppn = new PlanePN(new Vector3(neededgeop), che); 
                                    ppn.InParallelDisplace(o_dis);
                                }
                                else
                                {
                                    Vector3 pnhe = Vector3.Normalize(new Vector3(-ray.Dir.y, ray.Dir.x, 0));
                                    ppn = new PlanePN(new Vector3(neededgeop), pnhe);
                                    ppn.InParallelDisplace(-s_dis);
                                }
                            }
                            else if (neededgeop != null && neededgeop.IsTyp(1))
                            {
                                ppn = new PlanePN(ray.Org + (ray.Dir * 0.5), s_raz);
                                ppn.InParallelDisplace(-s_dis);
                                if (e_razh != null)
                                {
                                    ppnh = new PlanePN((ppn.Point + e_raz), e_razh);
                                }
                            }
                            else if (neededgeop != null)
                            {

                                // Types 2, 6, 7, 8 and 9 become board-edge candidates and get
                                // their plane further down.
                                if (neededgeop.IsTyp(2) || neededgeop.IsTyp(6) || neededgeop.IsTyp(7) || neededgeop.IsTyp(8) || neededgeop.IsTyp(9))
                                {
                                    needboardedge = neededgeop;
                                    rayns = ray;
                                }
                            }

                            // The neighbouring side follows the same type 1 and board rules,
                            // writing to pnp and pnph.
                            if (neededgenb != null && neededgenb.IsTyp(1))
                            {
                                pnp = new PlanePN((raynb.Org + (raynb.Dir * 0.5)), s_nbaz);
                                pnp.InParallelDisplace(-e_dis);
                                if (e_nbazh != null)
                                {
                                    pnph = new PlanePN((pnp.Point + e_nbaz), e_nbazh);
                                }
                            }
                            else if (neededgenb != null)
                            {

                                if (neededgenb.IsTyp(2) || neededgenb.IsTyp(6) || neededgenb.IsTyp(7) || neededgenb.IsTyp(8) || neededgenb.IsTyp(9))
                                {
                                    needboardedgenb = neededgenb;
                                    raynbs = raynb;

                                }
                            }

                            // When both sides are board edges and one is type 8 while the other is
                            // type 2, one plane is cut, perpendicular in XY to the type-2 edge's
                            // ray. rayns switches to the neighbour's ray when the neighbour is the
                            // type-2 edge. Any other pairing lets TiePiecesSortAxForJoint fill
                            // both planes for a two-plane cut.
                            if (needboardedge != null && needboardedgenb != null)
                            {

                                GarmeZoEdge chdg = null;

                                if (needboardedge.IsTyp(8))
                                {
                                    if (needboardedgenb.IsTyp(2))
                                    {
                                        chdg = needboardedge;
                                        rayns = raynbs;
                                    }
                                }
                                if (needboardedgenb.IsTyp(8))
                                {
                                    if (needboardedge.IsTyp(2))
                                    {
                                        chdg = needboardedgenb;
                                    }
                                }

                                if (chdg != null)
                                {
                                    ppn = new PlanePN((rayns.Org + rayns.Dir * 0.5), Vector3.Normalize( new Vector3(-rayns.Dir.y, rayns.Dir.x, 0))); 
                                    NcNode ncs = CncSaws.CNC_PlaceSaw(nc, vorg, ppn , null, 0.2, true);
                                }
                                else
                                {
                                    TiePiecesSortAxForJoint(false, nc, vorg, vend, ref needboardedge, ref needboardedgenb, ref rayns, ref raynbs, ref ppn, ref pnp);
                                    NcNode nts = CncSaws.CNC_PlaceSaw(nc, vorg, ppn, pnp ,0, true);
                                }
                            }
                            else
                            {
                                // Otherwise each plane pair is cut on its own. A lone neighbour
                                // plane moves into the first slot, so CNC_PlaceSaw always receives
                                // a non-null first plane.
                                if (ppn != null || pnp != null)
                                {
                                    if (ppn == null)
                                    {
                                        ppn = pnp;
                                        pnp = null;
                                    }
                                    CncSaws.CNC_PlaceSaw(nc, vorg, ppn, pnp ,0, true);
                                }

                                // Head planes follow the same rule as the main planes.
                                if (ppnh != null || pnph != null)
                                {
                                    if (ppnh == null)
                                    {
                                        ppnh = pnph;
                                        pnph = null;
                                    }
                                    CncSaws.CNC_PlaceSaw(nc, vorg, ppnh, pnph ,0, true);
                                }
                            }
                        }
                    }
                }

                // Builds the upper-end cut at vend. Only edge types 2, 6 and 7 count here.
                if (neededgeop2 != null || neededgenb2 != null)
                {
                    GarmeZoEdge zneed = null;
                    GarmeZoEdge zneednb = null;

                    RayXYZ zray2 = null;
                    RayXYZ zraynb2 = null;

                    if (neededgeop2 != null)
                    {
                        if (neededgeop2.IsTyp(2) || neededgeop2.IsTyp(6) || neededgeop2.IsTyp(7))
                        {
                            zneed = neededgeop2;
                            zray2= ray2;
                        }
                    }

                    if (neededgenb2 != null)
                    {
                        if (neededgenb2.IsTyp(2) || neededgenb2.IsTyp(6) || neededgenb2.IsTyp(7))
                        {
                            zneednb = neededgenb2;
                            zraynb2 = raynb2;
                        }
                    }

                    PlanePN ppnx = null;
                    PlanePN ppnz = null;

                    // With edges on both sides, TiePiecesSortAxForJoint is called with true for
                    // the upper end and supplies both planes.
                    if ((zneed != null && zneednb != null))
                    {
                        TiePiecesSortAxForJoint(true, nc, vorg, vend, ref zneed, ref zneednb, ref zray2, ref zraynb2, ref ppnx, ref ppnz);
                        NcNode ntp = CncSaws.CNC_PlaceSaw(nc, vend, ppnx, ppnz, 0, true);
                    }
                    else if (zneed != null || zneednb != null)
                    {

                        ppnz = null;
                        ppnx = null;

                        // With one side only, the plane passes through the ray's midpoint. Its
                        // normal is (-dy, dx, 0) normalised: a direction of (3, 4, z) gives (-0.8,
                        // 0.6, 0).
                        if (zneed != null)
                        {
                            ppnx = new PlanePN(zray2.Org + zray2.Dir * 0.5, Vector3.Normalize(new Vector3(-zray2.Dir.y, zray2.Dir.x, 0)));
                        }

                        if (zneednb != null)
                        {
                            ppnz = new PlanePN(zraynb2.Org + zraynb2.Dir * 0.5, Vector3.Normalize(new Vector3(-zraynb2.Dir.y, zraynb2.Dir.x, 0)));
                        }
                        // A lone neighbour plane is promoted to the first slot, as at the lower
                        // end.
                        if (ppnx != null || ppnz != null) 
                        {
                            if (ppnx == null)
                            {
                                ppnx = ppnz;
                                ppnz = null;
                            }
                        }

                        NcNode npt = CncSaws.CNC_PlaceSaw(nc, vend, ppnx, ppnz, 0 , true);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, as a warning.
                Logging.Log(this, ex.StackTrace, LoggingType.Warning);
                return false;
            }
        }

        /// <summary>
        /// Returns the edge stored on the nearest ray's Tag, or null when no ray qualifies.
        /// </summary>
        private GarmeZoEdge FindNearestEdge(Line3 line, RayXYZArray rays, GarmeZoEdge exclude)
        {
            RayXYZ l = FindNearestRay(line, rays, exclude);
            if (l != null)
            {
                return l.Tag as GarmeZoEdge;
            }
            return null;

        }
        /// <summary>
        /// Among rays that pass RayXYZ.LineAboutLine and lie within 22.5 degrees of the line,
        /// ignoring orientation, returns the nearest one. The ray tagged with exclude is skipped.
        /// Returns null when none qualifies or on an exception.
        /// </summary>
        private RayXYZ FindNearestRay(Line3 line, RayXYZArray rays, GarmeZoEdge exclude)
        {
            try
            {
                RayXYZ lray = new RayXYZ(true, line.p1, line.p2);
                Vector3 lhwr = Vector3.Normalize(lray.Dir);

                double lv2 = lray.Dir.Length / 4;
                double lv2a = 1E99;
                RayXYZ lvc = null;

                foreach (RayXYZ lnray in rays.Rays)
                {
                    if ((exclude != null))
                    {

                        if (object.Equals(exclude, lnray.Tag))
                        {
                            continue;
                        }
                    }

                    if (RayXYZ.LineAboutLine(lray, lnray, lv2, ref  lv2a))
                    {


                        Vector3 lhwnr = Vector3.Normalize(lnray.Dir);
                        double lva_dot = Util.Abs(Vector3.DotProduct(lhwr, lhwnr));
                        // Rays with an absolute dot product of 0.1 or less (nearly perpendicular)
                        // are skipped. Values above 0.9999999999 are clamped to 1 to keep ACos in
                        // range. The 22.5 degree limit matches a dot of about 0.924: 0.95 gives
                        // about 18.2 degrees and is accepted, while 0.9 gives about 25.8 degrees
                        // and is rejected.
                        if ((lva_dot > 0.1))
                        {
                            if ((lva_dot > 0.99999999990))
                            {
                                lva_dot = 1D;
                            }
                            if ((Util.RadiansToDegrees(Util.ACos(lva_dot)) < 22.5))
                            {
                                lvc = lnray;
                                lv2 = lv2a;
                            }
                        }
                    }
                }
                return lvc;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
                return null;

            }
        }
        /// <summary>
        /// Takes the nearest ray to the board, then the nearest one excluding that ray's edge. The
        /// second is returned if its surface, read from Dir.Tag as set by CollectEdgeRays, lies in
        /// the same roof section as the board. Otherwise the first is returned, or null on an
        /// exception.
        /// </summary>
        private GarmeZoEdge FindValleyBoardEdge(BeamValleyBoard board, Line3 line, RayXYZArray rays)
        {
            try
            {
                 RayXYZ KV = FindNearestRay(board.EdgeCoords, rays, null);
                 RayXYZ KVR = FindNearestRay(board.EdgeCoords, rays, KV.Tag as GarmeZoEdge);

                 GarmeZoEdge nedg = KV.Tag as GarmeZoEdge;

                 if (KV != null && KVR != null)  
                {
                    GarmeZoEdge nedgr = KVR.Tag as GarmeZoEdge;
                    BaseRoofSection a = board.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
                    BaseRoofSection ar = (KVR.Dir.Tag as BaseRoofSurface).FindParent(typeof(BaseRoofSection)) as BaseRoofSection;

                    if (a.Equals(ar)) 
                    {

                        return nedgr;


                    }

                }

                 return nedg;
               
           }
           catch (Exception e)
           {
               Logging.Log(this, e.StackTrace, LoggingType.Warning);
               return null;

           }



        }


        /// <summary>
        /// Gathers the edge rays of every roof surface under the roof that has a RoofSurface. Each
        /// edge's NcComponent is cleared, and the owning surface is stored in the ray's Dir.Tag.
        /// Returns false when both lists end up empty.
        /// </summary>
        private bool CollectEdgeRays(out RayXYZArray eaveVergeRays, out RayXYZArray valleyRays)
        {
            BaseObjectCollList nsl = this.roof.FindChildren(typeof(BaseRoofSurface), true);
            eaveVergeRays = new RayXYZArray();
            valleyRays = new RayXYZArray();

            IIBaseObjectEnumerator nse = nsl.GetEnumerator();
            while (nse.MoveNext())
            {
                BaseRoofSurface nsur = (BaseRoofSurface)nse.Current;
                if ((nsur.RoofSurface != null))
                {

                    foreach (RayXYZ ry in nsur.RoofSurface.GetEdges(true).Rays)
                    {
                        GarmeZoEdgeInfo eloy;
                        eloy = (ry.Tag as GarmeZoEdge).Info;
                        eloy.NcComponent = null;
                        ry.Dir.Tag = nsur;
                        int tyid = eloy.TypeID;

                        // Types 6, 7 and 8 go to the eave/verge list, and types 8 and 9 to the
                        // valley list, so type 8 rays land in both.
                        if ((tyid == 6) | (tyid == 7) | (tyid == 8))
                        {
                            eaveVergeRays.Rays.Add(ry);
                        }

                        if ((tyid == 8) | (tyid == 9))
                        {
                            int lc = valleyRays.Rays.Add(ry);
                        }
                    }
                }
            }

            if ((eaveVergeRays.Count + valleyRays.Count) < (1))
            {
                return false;
            }
            return true;

        }


        #endregion



        #region Public methods

        /// <summary>
        /// Links every BeamAngleValley under the roof to its roof edge. Stops quietly if no edge
        /// rays exist, and logs any exception as a warning.
        /// </summary>
        public void AngelAndValleySetReferences()
        {
            try
            {
                RayXYZArray eave_verg_ray;
                RayXYZArray valley_ray;

                if (!CollectEdgeRays(out eave_verg_ray, out valley_ray)) return;

                // Valley rays are appended to the eave/verge rays, so type 8 rays appear twice in
                // the combined search list.
                eave_verg_ray.AddRange(valley_ray);


                BaseObjectCollList niml = roof.FindChildren(typeof(BeamAngleValley), true);
                foreach (RayXYZ ncray in eave_verg_ray.Rays)
                {
                    GarmeZoEdge nedg = ncray.Tag as GarmeZoEdge;
                    if (!object.Equals(nedg, null))
                    {
                        GarmeZoEdgeInfo einf = nedg.Info;
                        if (!object.Equals(einf, null))
                        {
                            einf.NcComponent = null;
                        }
                    }
                }

                IIBaseObjectEnumerator nae = niml.GetEnumerator();
                while (nae.MoveNext())
                {
                    BeamAngleValley ncEle = (BeamAngleValley)nae.Current;
                    // Matches on the beam's EdgeCoords across all collected rays. If two beams
                    // match the same edge, NcComponent keeps the Bough of the last one.
                    GarmeZoEdge nedge = FindNearestEdge(ncEle.EdgeCoords, eave_verg_ray, null);
                    if (!object.Equals(nedge, null))
                    {
                        GarmeZoEdgeInfo einf = nedge.Info;
                        if (!object.Equals(einf, null))
                        {
                            // The matched edge is stored as both roofEdgeReference and Tag, and
                            // the edge info points back to the beam's NC node.
                            ncEle.roofEdgeReference = nedge;
                            ncEle.Tag = nedge;

                            einf.NcComponent = ncEle.Bough;

                        }
                    }

                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        #endregion
    }
}
