/*
 * Given a roof edge, FindAchsOnRine builds a ray along it and two planes through the ray origin,
 * using the normals of the edge's parent and neighbour surfaces, then moves each plane's point to
 * a nearby spot on the matching surface. EdgePair carries the start and end edges of a placement,
 * and its Find overloads reach it through NcNode.Tag → RayXYZ.Tag → RafterPlacement.Union.
 * PlanePair groups two planes with two untyped edge slots. Errors are logged and turned into false
 * or null, never rethrown.
 */
using System;

using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;



using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Diagnostics;
using Brivelin.CyCore.Collections;
using GarmeZo;
using Brivelin.CyCore;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements;


using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC.Elements;

using System.Windows.Forms;


namespace A
{
    internal class TL
    {
        public Vector2 opf;
        public TL(Vector2 p){
            opf = p;
        }

        /// <summary>
        /// Returns true whenever no exception occurs, even when the piercing step finds nothing; it
        /// returns false only after logging an exception.
        /// </summary>
        public bool FindAchsOnRine(GarmeZoEdge re0, ref RayXYZ r30, ref PlanePN pPn0, ref PlanePN pPn1)
        {

            try
            {
                // Clearing the planes first means an exception before they are built leaves both
                // at null for the caller.
                pPn0 = null;
                pPn1 = null;
               

                GarmeZoEdgeInfo info = re0.Info;
                r30 = new RayXYZ(true, re0, re0.P2, re0);
              
                // A ray with negative z is reversed, so the returned ray never points downward; in
                // that case pPn0 gets the neighbour normal and pPn1 the parent normal, the reverse
                // of the other branch.
                if (r30.Dir.z < 0)
                {
                    r30     = RayXYZ.Turn180(r30); 
                     
                    pPn1    = new PlanePN(r30.Org, info.ParentSurface.GetPolygonPlane().Normal, null);
                    pPn0    = new PlanePN(r30.Org, info.NeighbourSurface.GetPolygonPlane().Normal, null);
                }
                else
                {
                    pPn0    = new PlanePN(r30.Org, info.ParentSurface.GetPolygonPlane().Normal, null);
                    pPn1    = new PlanePN(r30.Org, info.NeighbourSurface.GetPolygonPlane().Normal, null);
                }

                

                // Sample point half of Dir along the ray from its origin.
                Vector3 op      = r30.Org + r30.Dir * 0.5;

                // Horizontal perpendicular to the ray, 0.01 long; for Dir (1,0,0) vt is
                // (0,0.01,0), so ptP and pptP lie 0.02 to either side of op.
                Vector3 vt      = (Vector3.Normalize(new  Vector3(-r30.Dir.y, r30.Dir.x,0))) * 0.01;
                Vector3 vvt     = vt * (-1);
                Vector3 ptP     = op + vt * 2.0;
                Vector3 pptP    = op + vvt * 2.0;

                Vector3 pf     = Vector3.PiercingVertialWidthPlane (ptP, pPn0.Point, pPn0.Normal);
                Vector3 ppf    = Vector3.PiercingVertialWidthPlane(pptP, pPn1.Point, pPn1.Normal);

                // If either piercing gives null, both plane points stay at r30.Org.
                if (pf != null)
                {
                    if (ppf !=null )
                    { 
                        // The first sides are kept only when pf lies on the parent surface and ppf
                        // on the neighbour surface; otherwise the sides are swapped.
                        if (info.ParentSurface.IsPointInside(pf))
                        {
                            if (info.NeighbourSurface.IsPointInside(ppf))
                            {
                                pPn0.Point       = pf;
                                pPn1.Point      = ppf;
                            }
                            else
                            {
                                // op - vt*2 equals the earlier pptP, and op - vvt*2 the earlier
                                // ptP, so each plane is now pierced from the opposite side.
                                ptP     = op - vt * 2.0;
                                pptP    = op - vvt * 2.0;

                                pPn0.Point      = Vector3.PiercingVertialWidthPlane(ptP, pPn0.Point, pPn0.Normal);
                                pPn1.Point      = Vector3.PiercingVertialWidthPlane(pptP, pPn1.Point, pPn1.Normal);
                            }
                            
                        }
                        else
                        {
                            // Same side swap as above, used when pf is not on the parent surface.
                            ptP     = op - vt * 2.0;
                            pptP    = op - vvt * 2.0;

                            pPn0.Point = Vector3.PiercingVertialWidthPlane(ptP, pPn0.Point, pPn0.Normal);
                            pPn1.Point = Vector3.PiercingVertialWidthPlane(pptP, pPn1.Point, pPn1.Normal);
                        }
                    }
                    
                }
                
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(re0, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }
    }

    /// <summary>
    /// Start and end edges kept together as RafterPlacement.Union.
    /// </summary>
    internal class EdgePair
    {
        public GarmeZoEdge StartEdge;
        public GarmeZoEdge EndEdge;

        public EdgePair(GarmeZoEdge A1, GarmeZoEdge A2)
        {
            StartEdge = A1;
            EndEdge = A2;
        }
        public static EdgePair Find(RayXYZ aor)
        {
            try
            {
                // The ray's tag must be an RafterPlacement, otherwise the cast fails, is logged and gives null.
                return ((aor.Tag as RafterPlacement).Union);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }
        public static EdgePair Find(NcNode pNcNode) 
        {
            try
            {
                // If either Tag is not the expected type, the as-cast gives null, the member
                // access throws, and the exception is logged and null returned.
                return ((pNcNode.Tag as RayXYZ).Tag as RafterPlacement).Union;
            }
            catch (Exception ex)
            {
                Logging.Log(pNcNode, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }



        /// <summary>
        /// Returns true only when the node's ray carries an RafterPlacement with an EdgePair; otherwise aor and aml
        /// may be left null.
        /// </summary>
        public static bool Find(NcNode pNcNode, out RayXYZ aor, out EdgePair aml)
        {
            aor = null;
            aml = null;

            try
            {
                // aor is assigned before the cast chain goes on, so if the later steps fail the
                // caller may still get the ray.
                aor = pNcNode.Tag as RayXYZ;
                RafterPlacement x = aor.Tag as RafterPlacement;
                aml = x.Union;
                return aml !=null;
            }
            catch (Exception ex)
            {
                Logging.Log(pNcNode, ex.StackTrace, LoggingType.Fatal);
                return false;
            }
        }
      
    }

    internal class PlanePair
    {
        public PlanePN First;
        public PlanePN Second;
        /// <summary>
        /// These two slots are not set by the constructor and stay null until assigned elsewhere.
        /// </summary>
        public object  FirstEdge;
        public object SecondEdge;


        public PlanePair(PlanePN P0, PlanePN P1)
        {
            First = P0;
            Second = P1;
        }
    }
}
