/*
 * Models a timber beam that runs along a hip or valley edge where two roof surfaces meet, and
 * turns it into an NC beam node with saw cuts. ComputePlacingParameter reads a roof edge into the
 * edge line, two bounding planes, two rafter heights and the bough type. ComputeBeamAxis turns
 * that state and the beam properties into an offset axis and a minimum cross height.
 * CreateBeamNode builds the node from that axis and the planes. CreateAndInsert runs this for a
 * list of edges: it takes the owning roof out of the document, attaches one beam per edge, then
 * rebuilds and reinserts the roof. While the beam sits inside a roof shape, rebuilds and
 * constructs are handed to that roof.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using GarmeZo;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.GeoTools;
using Brivelin.AECPlus.Tools;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Keeps placing state (edge line without roof level, two roof planes, two rafter heights)
    /// beside its properties; serialization, copying and transforms must carry these fields
    /// together, because the NC node is derived from them.
    /// </summary>
    [Serializable]
    public class BeamAngleValley : AECNcNodeElement, ICloneable
    {
        #region Constructors

        public BeamAngleValley(Document doc, BeamAngleValleyProperties properties)
            : base(doc, properties, true)
        {
        }

        /// <summary>
        /// Copies placing state from another beam. A plane is copied only when it exists and has a
        /// normal; otherwise the field initializer's default plane stays. Any exception is logged
        /// and not rethrown, so the thickness copies below still run.
        /// </summary>
        public BeamAngleValley(BeamAngleValley src) : base(src)
        {
            EdgeCoords.CopyValuesFrom(src.EdgeCoords);
            
            try
            {
                if (src.plane1 != null)
                {
                    if (src.plane1.Normal != null)
                    {
                        plane1 = new PlanePN(src.plane1);

                    }
                }

                if (src.plane2 != null)
                {
                    if (src.plane2.Normal != null)
                    {
                        plane2 = new PlanePN(src.plane2);

                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
            
           
            thickness1 = src.thickness1;
            thickness2 = src.thickness2;
        }


        /// <summary>
        /// Reads the fields under the same keys that GetObjectData writes; the keys on both sides
        /// must stay identical or saved documents will not load.
        /// </summary>
        public BeamAngleValley(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            EdgeCoords =
                (Line3)info.GetValue("EdgeCoords", typeof (Line3));            
            plane1 = (PlanePN)info.GetValue("plane1", typeof(PlanePN));

            plane2 = (PlanePN)info.GetValue("plane2", typeof(PlanePN));
            
            thickness1 = (double) info.GetValue("thickness1", typeof (double));
            thickness2 = (double) info.GetValue("thickness2", typeof (double));
        }


        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("EdgeCoords", EdgeCoords);            
            info.AddValue("plane1", plane1);
            info.AddValue("plane2", plane2);
            info.AddValue("thickness1", thickness1);
            info.AddValue("thickness2", thickness2);
        }

        /// <summary>
        /// Clone gives the copy a new object identity so it can live as a separate element, while
        /// CloneUndo keeps the source identity so an undo snapshot can stand in for the same
        /// object.
        /// </summary>
        public override object Clone()
        {
            return new BeamAngleValley(this) {objectGuid = Guid.NewGuid()};
        }

        public override object CloneUndo()
        {
            return new BeamAngleValley(this);
        }

        #endregion

        #region Display Methods

        /// <summary>
        /// Gets Element Name for Task Bar View
        /// </summary>        
        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Valley names are the default and are also used when no properties are attached; hip
            // names are used only when IsValley is false. Undo and Standard return the singular
            // text, Title the plural, and any other case falls back to the singular.
            var s = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY");
            var p = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY_Plural");
            var v = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY");

            if (BeamProperties != null)
            {
                if ( !BeamProperties.IsValley )
                {
                    s = ResourceHelper.GetString("S_BEAM_ANGLE_HIP");
                    p = ResourceHelper.GetString("S_BEAM_ANGLE_HIP_Plural");
                    v = ResourceHelper.GetString("S_BEAM_ANGLE_HIP");
                }
                else
                {
                    s = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY");
                    p = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY_Plural");
                    v = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY");
                }
            }

            switch (nameCase)
            {
                case TypeNameCase.Undo:
                    return s;
                case TypeNameCase.Title:
                    return p;
                case TypeNameCase.Standard:
                    return v;
            }

            return s;
        }

        #endregion

        #region AEC IMPLEMENTATION

        /// <summary>
        /// Under a roof shape, except on insertion, undo, update and update-data requests stay with
        /// this beam, but rebuilds go to the roof, since the beam geometry comes from the roof
        /// surfaces. The transformed-tree delegate is cleared. Outside a roof, or on insertion, the
        /// base wiring applies.
        /// </summary>
        public override void InitDelegates(TreeMutationReason reason)
        {
            BaseRoofShape roof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
            if (roof != null)
            {
                if (reason == TreeMutationReason.Inserted)
                {
                    base.InitDelegates(reason);
                    return;
                }

                Tree.SetUndoEntryDelegate = this;

                Tree.SetUpdateDelegates = this;
                Tree.SetRebuildDelegates = roof;
                Tree.SetTransformedTreeDelegate = null;
                Tree.SetGetUpdateDataDelegate = this;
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

        /// <summary>
        /// A rebuild requested by a beam of this type is redirected to the enclosing roof shape
        /// when one exists; otherwise the base decides.
        /// </summary>
        public override object GetRebuildElement(object sender, TreeMutationReason reason)
        {

            if ( sender is BeamAngleValley )
            {
                var roof = FindParent(typeof ( BaseRoofShape )) as AECElement;
                if ( roof != null )
                {
                    return roof;
                }
            }
            return base.GetRebuildElement(sender, reason);
        }

        #endregion       
        
        #region NC 2013 Beams

        /// <summary>
        /// Builds the line used for measuring along the top of the beam, from the page of the
        /// beam's own bough.
        /// </summary>
        public override RayXYZ GetMeasurementLineOnTop()
        {
            NcPage page = new NcPage(Bough, eRefPageTyp.eNULL);

            NcNode nc = null;
            // Picks the first solid or wire client that refers to a page; its matrix origin y
            // later shifts the ray sideways across the page.
            foreach (NcNode node in Bough.Clients)
            {
                if (node.Typ != (int) eClientType.Solid && node.Typ != (int) eClientType.Wire )
                {
                    continue;
                }

                if (node.RefPageTyp != eRefPageTyp.eNULL)
                {
                    nc = node;
                    break;
                }
            }

            RayXYZ ray;

             if ( nc != null )
             {
                 double originY = nc.Matrix.Origin.y;
                 // The page ray runs through the middle of the page height and is offset across
                 // the page by the client's origin y.
                 ray = page.GetRay(0.5* page.sizeY + originY, 0.5*page.sizeZ);

                 BaseRoofShape roof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                 if (roof != null)
                 {
                     // The edge is stored without the roof level, so the level is added before
                     // projecting. The two foot-point parameters are sorted so the trimmed ray
                     // keeps the page ray's direction; for example, lambdas 3.1 and 0.4 give a ray
                     // from 0.4 to 3.1 along it.
                     var edgeClone = EdgeCoords.Clone() as Line3;
                     if (edgeClone != null)
                     {
                         edgeClone.p1.z += roof.GetLevelZ();
                         edgeClone.p2.z += roof.GetLevelZ();
                         var d1 = RayXYZ.GetLambdaPlumb(ray, edgeClone.p1);
                         var d2 = RayXYZ.GetLambdaPlumb(ray, edgeClone.p2);
                         if (d1 > d2)
                         {
                             var swap = d1;
                             d1 = d2;
                             d2 = swap;
                         }
                         var dir = Vector3.Normalize(ray.Dir);
                         ray = new RayXYZ(true, ray.Org + dir*d1, ray.Org + dir*d2);
                     
                     }
                 }
                 
             }
             else if ( BeamProperties.DeepMove )
             {
                 
                 ray = page.GetRay(0.5*page.sizeY, 0.5*page.sizeZ);

                 BaseRoofShape roof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                 if (roof != null )
                 {
                      // With deep move the result is the two edge endpoints, raised to roof level
                      // and dropped onto the horizontal page plane at half the page height.
                      var plane = page.GetPlaneXY(0.5 * page.sizeZ);
                      var edgeClone = EdgeCoords.Clone() as Line3;
                      if (edgeClone != null)
                      {
                          edgeClone.p1.z += roof.GetLevelZ();
                          edgeClone.p2.z += roof.GetLevelZ();

                          var p1 = GeoMath.GetPlumbPointToPlane(plane, edgeClone.p1);
                          var p2 = GeoMath.GetPlumbPointToPlane(plane, edgeClone.p2);
                          ray = new RayXYZ(true, p1, p2);    
                      }
                 }
                
             }
             else
             {
                 // Without a page client or deep move, the untrimmed ray through the middle of the
                 // page is returned.
                 ray = page.GetRay(0.5*page.sizeY, 0.5*page.sizeZ);
             }

            return ray;
        }

        public override Line3 EdgeCoords { get { return edgeCoords; } set { edgeCoords = value; }}

        /// <summary>
        /// Fills EdgeCoords, plane1, plane2, thickness1, thickness2 and the bough type from a roof
        /// edge. Returns true on success; if any step throws, it logs and returns false, and fields
        /// already assigned keep their new values.
        /// </summary>
        public bool ComputePlacingParameter( GarmeZoEdge edge)
        {
            try
            {
                var v1 = new Vector3((Vector3) edge);
                var v2 = new Vector3(edge.P2);
                var ray1 = new RayXYZ(true, v1, v2);
                // EdgeCoords is ordered so it rises from p1 to p2; an edge with zero z change is
                // stored reversed.
                if (ray1.Dir.z > 0)
                {
                    EdgeCoords = new Line3(ray1.Org, ray1.End);        
                }
                else
                {
                    EdgeCoords = new Line3(ray1.End, ray1.Org);
                }

                var pl1 = ((Poly3) edge.Info.ParentSurface).GetPolygonPlane();
                var pl2 = ((Poly3)edge.Info.NeighbourSurface).GetPolygonPlane();
                var mp1 = ray1.Org + ray1.Dir*0.5;
                // dir1 is the horizontal perpendicular to the edge. Points 2 units to each side of
                // ray1.Org + 0.5*Dir are dropped vertically onto the parent and neighbour surface
                // planes, giving a point on each plane away from the shared edge. plane1 belongs
                // to the parent surface, plane2 to the neighbour.
                var dir1 = Vector3.Normalize(new Vector3(-ray1.Dir.y, ray1.Dir.x, 0));
                var dir2 = dir1*-1;

                var v11 = mp1 + dir1*2;
                var v22 = mp1 + dir2*2;
                var w1 = Vector3.PiercingVertialWidthPlane(v11, (pl1.Normal*pl1.D), pl1.Normal);
                var w2 = Vector3.PiercingVertialWidthPlane(v22, (pl2.Normal*pl2.D), pl2.Normal);
                plane1 = new PlanePN(w1, pl1.Normal.Clone() as Vector3);
                plane2 = new PlanePN(w2, pl2.Normal.Clone() as Vector3);

                // The rafter height of the crease on each side becomes the matching thickness used
                // for the cross height and the bottom groove.
                var crease1 = edge.Info.ParentSurface.Crease.CreaseDataReference as Crease;
                var crease2 = edge.Info.NeighbourSurface.Crease.CreaseDataReference as Crease;
                thickness1 = crease1.Rafter.Height;
                thickness2 = crease2.Rafter.Height;

                // Edge type IDs 8 and 9 make the bough a hip beam; every other ID makes it a
                // valley beam.
                switch (edge.Info.TypeID)
                {
                    case 8:
                    case 9:
                        Bough.Typ = (int) eClientType.HipBeam;
                        break;
                    default:
                        Bough.Typ = (int) eClientType.ValleyBeam;
                        break;
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error); 
            }
           
            return false;
        }

 
        /// <summary>
        /// Exchanges the stored planes together with the local normals passed in, so each normal
        /// stays paired with its plane. The swap of plane1 and plane2 persists after
        /// ComputeBeamAxis returns and therefore affects the saw cuts placed later.
        /// </summary>
        private void SwapPlanes(ref Vector3 normal1, ref Vector3 normal2)
        {
            var swap = plane1;
            plane1 = plane2;
            plane2 = swap;
            var swap2 = normal1;
            normal1 = normal2;
            normal2 = swap2;

        }

        /// <summary>
        /// In a local frame whose x runs up the edge, each roof plane is traced in the beam
        /// cross-section as a 2D line. The 2D x maps to local y (sideways) and 2D y to local z
        /// (height), so the axis ends are local (0, zip1, yip1) and (len, zip1, yip1). Returns null
        /// if the traces do not meet or anything throws; on success it also writes MinThickness.
        /// </summary>
        internal RayXYZ ComputeBeamAxis()
        {
            try
            {
                var properties = BeamProperties;
                var len = EdgeCoords.Length;
                var dir = Vector3.Normalize(EdgeCoords.p2 - EdgeCoords.p1);


                Matrix34 m = null;
                // The frame always runs from the lower to the higher end; for a near-level edge
                // the points are taken in reverse and dir is flipped to match.
                if (dir.z > 0.00000001)
                {
                    m = Matrix34.FromTwoPoints(EdgeCoords.p1, EdgeCoords.p2);
                }
                else
                {
                    m = Matrix34.FromTwoPoints(EdgeCoords.p2, EdgeCoords.p1);
                    dir *= -1;
                }

                var mInv = Matrix34.Invert(m);

                // The normals are moved into the local frame without normalizing; only their
                // direction is used to build the traces.
                var nPlane1 = mInv.MultNormalNotNormalize(plane1.Normal);
                var nPlane2 = mInv.MultNormalNotNormalize(plane2.Normal);
                double cross = 0, cross1 = 0, cross2 = 0;
                double pitch1 = 0, pitch2 = 0;
                double h1 = thickness1;
                double h2 = thickness2;
                // vDown is where the plane1 trace starting at x = 0 meets the plane2 trace
                // starting at x = Width, i.e. where the two roof lines cross under a beam of that
                // width.
                var rayXYZ1 = new RayXYZ(0.0, 0.0, nPlane1.z, -nPlane1.y);
                var rayXYZ2 = new RayXYZ(properties.Width, 0.0, -nPlane2.z, nPlane2.y);
                var vDown = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ2);
                if (vDown == null)
                {
                    return null;
                }
              
                // angle is the edge slope above horizontal; for dir (0.6, 0, 0.8) the horizontal
                // length is 0.6 and atan2(0.8, 0.6) gives about 53.1°.
                var cos = Math.Sqrt(dir.x*dir.x + dir.y*dir.y);
                var angle = Math.Atan2(dir.z, cos);
                var width = properties.Width;
                var yip1 = 0.0;
                var zip1 = 0.0;
                // GroundMove and DeepMove choose how the axis is offset; with neither set, the
                // axis stays over the edge and only rises.
                var yForDeep = properties.GroundMove;
                var zForDeep = properties.DeepMove;


                if (properties.IsValley)
                {
                    // For a valley, if the traces meet above the base line, the start points are
                    // exchanged and the planes swapped so that vDown is recomputed for the
                    // mirrored layout.
                    if (vDown.y > 0.0001)
                    {
                        rayXYZ1 = new RayXYZ(properties.Width, 0, nPlane1.z, -nPlane1.y);
                        rayXYZ2 = new RayXYZ(0, 0, -nPlane2.z, nPlane2.y);
                        vDown = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ2);
                        SwapPlanes(ref nPlane1, ref nPlane2);
                    }

                    // The block runs when either rafter thickness is non-zero. Each rafter height
                    // is turned into a vertical depth by dividing by
                    // cos(pitch), then scaled by the cosine of the beam slope. Example: thickness
                    // 0.2 at a 45° pitch gives 0.283; on an edge rising at 30° this becomes 0.245.
                    if (Math.Abs(h1) > 0.001 || Math.Abs(h2) > 0.001)
                    {
                        pitch1 = PlanePN.Pitch(plane1.Normal);
                        pitch2 = PlanePN.Pitch(plane2.Normal);
                        var temp2 = thickness1/Math.Cos(pitch1);
                        var temp3 = thickness2/Math.Cos(pitch2);
                        cross1 = temp2*Math.Cos(angle);
                        cross2 = temp3*Math.Cos(angle);
                        cross = Math.Max(cross1, cross2);
                    }
                    // With neither flag, each trace through the edge is cut by verticals at plus
                    // and minus half the width. yip1 becomes the highest cut height, never below
                    // zero, which lifts the axis until both upper corners reach the roof planes.
                    if (!yForDeep && !zForDeep)
                    {
                        rayXYZ1 = new RayXYZ(0, 0, nPlane1.z, -nPlane1.y);
                        rayXYZ2 = new RayXYZ(0, 0, -nPlane2.z, nPlane2.y);
                        var rayXYZ3 = new RayXYZ(-0.5*width, 0, 0, 1);
                        var rayXYZ4 = new RayXYZ(0.5*width, 0, 0, 1);
                        var vSec1 = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ3);
                        var vSec2 = RayXYZ.InterSectionTwoRays(rayXYZ2, rayXYZ3);
                        var vSec3 = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ4);
                        var vSec4 = RayXYZ.InterSectionTwoRays(rayXYZ2, rayXYZ4);
                        yip1 = 0.0;
                        if ((vSec1 != null))
                        {
                            yip1 = Math.Max(yip1, vSec1.y);
                        }
                        if (vSec2 != null)
                        {
                            yip1 = Math.Max(yip1, vSec2.y);
                        }
                        if (vSec3 != null)
                        {
                            yip1 = Math.Max(yip1, vSec3.y);
                        }
                        if (vSec4 != null)
                        {
                            yip1 = Math.Max(yip1, vSec4.y);
                        }
                    }
                    else
                    {
                        // Otherwise the axis is moved sideways onto vDown; for width 0.2 and
                        // vDown.x 0.08, zip1 = 0.1 - 0.08 = 0.02. Deep move keeps the height and
                        // adds vDown.y to the cross height, while ground move alone sets the axis
                        // height to -vDown.y.
                        zip1 = 0.5*width - vDown.x;
                        if (zForDeep)
                        {
                            yip1 = 0.0;
                            cross += vDown.y;
                        }
                        else
                        {
                            yip1 = -vDown.y;
                        }
                    }
                }
                else
                {
                    // For a hip, the planes are swapped when the traces meet below the base line,
                    // or meet at its height while either trace points downward.
                    if (vDown.y < -0.0001 ||
                        (Util.NearZero(vDown.y, 0.000001) && rayXYZ2.Dir.y < -0.0001) ||
                        (Util.NearZero(vDown.y, 0.000001) && rayXYZ1.Dir.y < -0.0001))
                    {
                        rayXYZ1 = new RayXYZ(properties.Width, 0, nPlane1.z, -nPlane1.y);
                        rayXYZ2 = new RayXYZ(0, 0, -nPlane2.z, nPlane2.y);
                        vDown = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ2);
                        SwapPlanes(ref nPlane1, ref nPlane2);
                    }

                    // Either flag moves the axis sideways onto vDown, using the same zip1 formula
                    // as the valley case.
                    if (yForDeep || zForDeep)
                    {
                        zip1 = 0.5*width - vDown.x;
                    }

                    if (zForDeep)
                    {
                        yip1 = -vDown.y;
                    }


                    // The rafter-height cross value is computed exactly as in the valley case.
                    if (Math.Abs(h1) > 0.001 || Math.Abs(h2) > 0.001)
                    {
                        if (Math.Abs(h1) > 0.001 || Math.Abs(h2) > 0.001)
                        {
                            pitch1 = PlanePN.Pitch(plane1.Normal);
                            pitch2 = PlanePN.Pitch(plane2.Normal);
                            var temp2 = thickness1/Math.Cos(pitch1);
                            var temp3 = thickness2/Math.Cos(pitch2);
                            cross1 = temp2*Math.Cos(angle);
                            cross2 = temp3*Math.Cos(angle);
                            cross = Math.Max(cross1, cross2);
                        }
                    }

                    // With neither flag, zip1 is still 0. The cross height is reduced by the
                    // heights where the plane1 trace meets the left vertical and the plane2 trace
                    // meets the right vertical, and the larger result is kept.
                    if (!yForDeep && !zForDeep)
                    {
                        rayXYZ1 = new RayXYZ(0.0, 0.0, nPlane1.z, -nPlane1.y);
                        rayXYZ2 = new RayXYZ(0.0, 0.0, -nPlane2.z, nPlane2.y);
                        var rayXYZ3 = new RayXYZ(-0.5*width + zip1, 0.0, 0.0, 1.0);
                        var rayXYZ4 = new RayXYZ(0.5*width + zip1, 0.0, 0.0, 1.0);
                        var piercing1 = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ3);
                        var piercing2 = RayXYZ.InterSectionTwoRays(rayXYZ2, rayXYZ4);
                        cross1 -= piercing1.y;
                        cross2 -= piercing2.y;
                        cross = Math.Max(cross1, cross2);
                    }
                    else
                    {
                        // Ground move alone raises the cross height by vDown.y; deep move leaves
                        // it as computed.
                        if (!zForDeep)
                        {
                            cross += vDown.y;
                        }
                    }
                }

                var xyz1 = m.MultPoint(new Vector3(0, zip1, yip1));
                var xyz2 = m.MultPoint(new Vector3(len, zip1, yip1));
                // MinThickness is written into the shared properties object; ComputeMinCrossHeigth
                // depends on this side effect.
                properties.MinThickness = cross;
                return new RayXYZ(true, xyz1, xyz2);
            }
        catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error); 
            }
            return null;
        }

        /// <summary>
        /// Builds the NC beam node from the computed axis and the stored planes. Returns null when
        /// no axis can be computed, when node creation yields nothing, or when an exception is
        /// logged.
        /// </summary>
        internal NcNode CreateBeamNode()
        {
            try
            {
                var ray = ComputeBeamAxis();
                if (ray != null)
                {
                    var properties = BeamProperties;
                    // The node is created in a fresh tree with Y-positive posture and the width
                    // and height taken from the properties.
                    NcNode bough = new NcTree().Root.CreateBeamNode(true,
                                                                    properties.Name, ray,
                                                                    eAxisPosture.eYPos,
                                                                    properties.Width,
                                                                    properties.Height, 0, 0);
                    if (bough != null)
                    {
                        bough.Attributes.CopyValuesFrom(properties.Bough.Attributes);
                        bough.Typ = properties.Bough.Typ;
                        // Without deep move, a saw cut starting at the axis origin trims the beam
                        // along both roof planes.
                        if (!properties.DeepMove)
                        {
                            var src = ray.Org;

                            var q = CncSaws.CNC_PlaceSawValleyHipRidge(bough, src, plane1, plane2);
                        }

                        // For a bottom groove, a second cut starts 0.2 along the page x axis at
                        // the bottom face, using copies of the planes moved parallel by the
                        // negative rafter heights. The stored planes stay unchanged.
                        if (properties.BotGroove)
                        {
                            NcPage page = new NcPage(bough, eRefPageTyp.eNULL);
                            var src = page.matrix.MultPoint(new Vector3(0.2, 0,
                                                                       -0.5*page.sizeZ));
                            var deepPlane1 = plane1.Clone() as PlanePN;
                            var deepPlane2 = plane2.Clone() as PlanePN;
                            deepPlane1.InParallelDisplace(-thickness1);
                            deepPlane2.InParallelDisplace(-thickness2);
                            
                            var q = CncSaws.CNC_PlaceSawValleyHipRidge(bough, src, deepPlane1, deepPlane2);
                        }
                        return bough;

                    }
                 }
                return null;
            }

            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error); 
            }

            return null;
        }
        
        /// <summary>
        /// Call order matters here: CreateBeamNode reads the edge, planes and thicknesses that
        /// ComputePlacingParameter writes, so a failed placement returns null without building a
        /// node.
        /// </summary>
        public NcNode GetNcNode(GarmeZoEdge edge)
        {
            if (ComputePlacingParameter(edge))
            {
                return CreateBeamNode();
            }
            return null;
        }
        
        /// <summary>
        /// Runs the axis computation only to refresh MinThickness in the properties; the returned
        /// axis is discarded.
        /// </summary>
        public void ComputeMinCrossHeigth()
        {
            ComputeBeamAxis();           
        }

        #endregion
        
        #region Static Methods

        /// <summary>
        /// Adds one beam per edge to the roof that owns the first edge, after the user confirms the
        /// beam dialog. The roof is rebuilt and reinserted as a whole, and the edits end up in the
        /// caller's properties.
        /// </summary>
        public static void CreateAndInsert(ToolMulti3D theTool, BeamAngleValleyProperties properties, List<GarmeZoEdge> edgeList)
        {
            Document doc = theTool.Document;
            bool bViewsDisabled = false;
            try
            {
                BFoil foil = theTool.FoilRef;
                string undo = theTool.UndoTextRef;

                // Works on a clone, so the caller's properties change only at the end. The bough
                // name is set from IsValley.
                var value = properties.Clone() as BeamAngleValleyProperties;
                if (value == null ) return;
                if( !value.IsValley ) value.Bough.Name = ResourceHelper.GetString("S_BEAM_ANGLE_HIP");
                else value.Bough.Name = ResourceHelper.GetString("S_BEAM_ANGLE_VALLEY");

                // Only the first edge is used to locate the roof shape, through the tag of its
                // parent surface.
                var edge0 = edgeList[0];
                var root =
                    ((((C1Poly3W)edge0.Info.ParentSurface).Tag as BaseRoofSurface)
                    .FindParent(typeof(BaseRoofShape)) as BaseRoofShape);
                
                //THIS SHOULD NEVER HAPPEN !!!
                if (root == null) throw new Exception("Could not find owner roof shape!");

                // The first edge is placed before the dialog is shown; the returned flag is not
                // used.
                var beam = new BeamAngleValley(doc, value);
                if (beam != null)
                {
                    var check = beam.ComputePlacingParameter(edge0);
                    {

                        if (DialogResult.OK == beam.ShowDialog(Brivelin.CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window))
                        {
                            // The whole roof is recorded in an undo entry as deleted before its
                            // tree is removed, so undo can bring back the earlier roof. Views are
                            // disabled during the rebuild, and the flag is kept for the finally
                            // block.
                            TreeUndoEntry entry = new TreeUndoEntry(doc, UndoManager.UndoType.Deleted, undo);
                            entry.AddUndoElement(root);
                            entry.CloseEntry();
                            bViewsDisabled = BatiUtils.GetDisableAllViewMans(doc);
                            //remove the Tree from the doc
                            root.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
                            // Each edge gets its own beam built from a fresh clone of the
                            // dialog-edited value, with Bough.Tag cleared first. A failure on one
                            // edge is logged as a warning and that edge is skipped.
                            foreach (var edge in edgeList)
                            {
                                try
                                {
                                    value.Bough.Tag = null;
                                    beam =
                                        new BeamAngleValley(doc,
                                                            (value.Clone() as
                                                             BeamAngleValleyProperties));
                                    beam.ComputePlacingParameter(edge);
                                    var node = beam.GetNcNode(edge);
                                    if (node != null)
                                    {
                                        NcTree tree = new NcTree();
                                        beam.Bough = tree.Root.AddClient(node);
                                        // Beam geometry is stored without the roof level, so the
                                        // bough is translated up by GetLevelZ. The beam is then
                                        // added to the roof section that holds the crease of the
                                        // edge's parent surface.
                                        var pos = beam.Bough.Movements.Add(new NcMovementTranslation(new Vector3(0, 0, root.GetLevelZ())));

                                        ((
                                            (((C1Poly3W)edge.Info.ParentSurface).Tag as BaseRoofSurface)
                                            .FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease)
                                            .FindParent(typeof(BaseRoofSection)) as BaseRoofSection).AddChildElement(beam, false);

                                    }

                                }
                                catch (Exception ex)
                                {
                                    Logging.Log(null, ex.StackTrace, LoggingType.Warning); 
                                }
                            }

                            // After all edges are processed, the roof solid is rebuilt with the
                            // chosen timber-detail option and put back into the document. The
                            // caller's properties then receive the values of the last beam
                            // created.
                            var askVal = RoofUtils.AskTimberDetailsRestrict(root);
                            root.ConstructSolidGeometryEx(true, askVal, true);
                            root.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                            properties.CopyValuesFrom(beam.BeamProperties);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error); 
            }
            finally
            {
                // Views are re-enabled only if this call disabled them, including when an
                // exception was logged.
                if (bViewsDisabled)
                    doc.EnableAllViewMans(true);
            }
        }
        #endregion

        #region IUpdatable

        /// <summary>
        /// On a construct event, a beam inside a roof causes the whole roof to be replaced in the
        /// document, while a standalone beam builds its own solid. The base update runs afterwards
        /// in both cases.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                if (eventArgs.Description == BaseObjectEventDescription.Construct)
                {
                    BaseRoofShape root = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                    if (root != null)
                    {
                        bool rebuildUp = root.ReplaceRoofInDocument();
                    }
                    else
                    {
                        ConstructSolidGeometry();
                    }
                }
                base.UpdateModified(eventArgs);
            }

            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region ITransform

        /// <summary>
        /// The edge line and both planes are transformed with the same matrix so they stay
        /// consistent for later node building. The backing field is used directly, and a failure is
        /// logged, not thrown.
        /// </summary>
        public override void TransformCoordinates(Matrix4 relTrans)
        {
            base.TransformCoordinates(relTrans);
            try
            {
                
                edgeCoords.Transform(relTrans);
                var m = relTrans.GetMatrix34();
                plane1.Trans(m);
                plane2.Trans(m);
            }

            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error); 
            }
        }

        #endregion

        #region Overrides of BeamBase
        /// <summary>
        /// Returns the first entry in Properties that is of this beam's properties type, or null if
        /// there is none. The cross-section and texture members below read through it.
        /// </summary>
        public BeamAngleValleyProperties BeamProperties
        {
            get
            {
                foreach (var value in Properties)
                {
                    var beamProperties = value as BeamAngleValleyProperties;                

                    if (beamProperties != null)
                    {
                        return beamProperties;
                    }
                }
                return null;
            }
        }

        public override eBeamDrawingType BeamDrawingType
        {
            get { return eBeamDrawingType.eBeamAngleValley; }
        }

        /// <summary>
        /// Gets the the cross section height.
        /// </summary>
        /// <value>The cross section height.</value>
        public override double CrossSectionHeight
        {
            get { return BeamProperties.Height; }
        }

        /// <summary>
        /// Gets the the cross section width.
        /// </summary>
        /// <value>The cross section width.</value>
        public override double CrossSectionWidth
        {
            get { return BeamProperties.Width; }
        }

        public override Transform3D TextureTransform
        {
            get { return BeamProperties.TextureTransform; }
        }

        #endregion

        /// <summary>
        /// Rafter heights on the parent and neighbour surface sides, set by ComputePlacingParameter
        /// and used for the cross height and the bottom groove.
        /// </summary>
        public double thickness1=0.0, thickness2=0.0;
        public object roofEdgeReference;
        /// <summary>
        /// Edge line stored without the roof level; ComputePlacingParameter stores it so that it
        /// rises from p1 to p2.
        /// </summary>
        private Line3 edgeCoords = new Line3();
        /// <summary>
        /// Planes of the parent and neighbour surfaces that bound the beam's top cuts;
        /// ComputeBeamAxis may exchange them.
        /// </summary>
        public PlanePN plane1 = new PlanePN();
        public PlanePN plane2 = new PlanePN();
    }
}
