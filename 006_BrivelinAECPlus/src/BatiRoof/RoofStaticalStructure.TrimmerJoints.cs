/*
 * Builds trimmer joints around the openings of a roof crease, which are its roof windows and
 * tagged holes. TrimmerJointInsert gathers the openings from the crease's local surfaces into
 * parallel 3D and XY lists, gathers every surface edge as a rafter line, and calls
 * TrimmerJointInsertHole once per opening. For each opening, that method sizes up to four beams
 * from the opening's replacement properties and places their rays from the opening's bounding
 * boxes. It cuts the rays at the rafter lines they cross, then creates or transforms nodes for
 * them and moves those nodes with the crease's global matrix. It links cut joints to their rafters
 * through SetWasserab and appends the joint rays to the caller's array. Two static helpers remove
 * attributed client nodes from a node and test two elements for overlapping solids.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CySolid.Collections;
using Brivelin.CySolid;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Roof.C00.RoofComponents;
using GarmeZo;

namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        // Setzt TrimmerJoints in den vorhandenen C.NET Strukturknoten ein
        private bool TrimmerJointInsertHole(BaseRoofCrease p_roofCrease, RayXYZArray p_replaceRayArray, int c, Poly3List holes, Poly2List holesXY, Poly2List BalkenXY, RayXYZArray balkenLinien, BaseObjectCollList trimmerJoints, RayXYZArray p_trimmerJointRayArray)
        {
            // Builds up to four joints (top, bottom, left, right) for the opening at index c and
            // appends their rays to p_trimmerJointRayArray. holes[c] and holesXY[c] must describe
            // the same opening; TrimmerJointInsert keeps this true by appending to both lists
            // together. Returns false when the opening has no replacement properties or when
            // anything throws. Otherwise it returns true, even if no joint was produced.
            try
            {
                // The element owning the opening. It is used later to find joints already in the
                // tree that reference this replacement.
                AECElement wAECElement = null;
                TimberReplacementProperties wReplacement = null;

                // A roof window gives its replacement properties directly by type. For a
                // RoofHoleTag only the first TimberReplacementProperties of type Rafter is used.
                // Any other tag leaves wReplacement null, so the method returns false below.
                if (holes[c].Tag is BaseRoofWindow)
                {
                    wAECElement = holes[c].Tag as BaseRoofWindow;
                    wReplacement = (holes[c].Tag as BaseRoofWindow).Properties.GetTypedObject(typeof(TimberReplacementProperties)) as TimberReplacementProperties;
                }
                else if (holes[c].Tag is RoofHoleTag)
                {
                    RoofHoleTag wHoleTag = holes[c].Tag as RoofHoleTag;

                    wAECElement = wHoleTag.Element;

                    foreach (BaseProperties item in wHoleTag.Element.Properties)
                    {
                        TimberReplacementProperties wItemReplacement = item as TimberReplacementProperties;

                        if (wItemReplacement != null && wItemReplacement.Type == eReplacementTypes.Rafter)
                        {
                            wReplacement = wItemReplacement;
                            break;
                        }
                    }
                }

                Crease wCrease = p_roofCrease.CreaseProperties.Data;
                Matrix34 mTmpMat34Inv = p_roofCrease.tempGlobalMatrixInv;

                Poly3 wHolePoly = holes[c] as Poly3;

                BBox3 wHoleBBox3 = wHolePoly.GetBBox();

                // Both beam sizes start as the crease's rafter section: width from
                // GetWoodDimension with false, height with true. The Rafter values size the top
                // and bottom trimmers, and the Joist values size the left and right packed pieces.
                double wWidth_Trimmer_Rafter_Top = wCrease.GetWoodDimension(RoofComponentType.Rafter, false);
                double wHeight_Trimmer_Rafter_Top = wCrease.GetWoodDimension(RoofComponentType.Rafter, true);
                double wWidth_Trimmer_Joist_Top = wCrease.GetWoodDimension(RoofComponentType.Rafter, false);
                double wHeight_Trimmer_Joist_Top = wCrease.GetWoodDimension(RoofComponentType.Rafter, true);

                if (wReplacement != null)
                {
                    // For a tie-piece replacement, the first tie piece of the crease sets all four
                    // values, but only when the crease has at least one tie piece.
                    if (wReplacement.Type == eReplacementTypes.TiePiece)
                    {
                        if (wCrease.TiePieces.Count > 0)
                        {
                            wWidth_Trimmer_Rafter_Top =wCrease.TiePieces[0].Width;
                            wHeight_Trimmer_Rafter_Top =wCrease.TiePieces[0].Height;
                            wWidth_Trimmer_Joist_Top =wCrease.TiePieces[0].Width;
                            wHeight_Trimmer_Joist_Top =wCrease.TiePieces[0].Height;
                        }
                    }
                }

                // The widths always come from the replacement here. The earlier values survive
                // only as heights, and only where the matching RafterHeight flag is true. Example:
                // with TrimmerJoistRafterHeight true, the top and bottom trimmers keep the rafter
                // or tie-piece height, but their width becomes TrimmerJoistWidth.
                if (wReplacement != null)
                {
                    wWidth_Trimmer_Rafter_Top = wReplacement.TrimmerJoistWidth;

                    if (wReplacement.TrimmerJoistRafterHeight == false)
                    {
                        wHeight_Trimmer_Rafter_Top = wReplacement.TrimmerJoistHeight;
                    }

                    wWidth_Trimmer_Joist_Top = wReplacement.PackedPieceWidth;

                    if (wReplacement.PackedPieceRafterHeight == false)
                    {
                        wHeight_Trimmer_Joist_Top = wReplacement.PackedPieceHeight;
                    }
                }
                else
                {
                    return false;
                }

                // Newly created joint nodes are built under this logical node of a fresh tree, not
                // inside the crease's existing structure.
                NcNode wTrimmerNode = (new NcTree()).Root.CreateLogicalNode("Trimmer");
                string wTrimmerJointArt = ResourceHelper.GetString("TrimmerJoint_Art");
                string wTrimmerJointArtPacked = ResourceHelper.GetString("TrimmerJoint_Art_Packed");                   //Packed Pieces
                Vector2 wTrimmerSize = new Vector2(wWidth_Trimmer_Rafter_Top, wHeight_Trimmer_Rafter_Top);
                Vector2 wTrimmerSizePacked = new Vector2(wWidth_Trimmer_Joist_Top, wHeight_Trimmer_Joist_Top);

                RayXYZ wTopTrimmerRay = null;
                RayXYZ wBtmTrimmerRay = null;

                // Top and bottom rays run along x over the full width of the 3D bounding box, each
                // set in by half the trimmer width. Example: a y range of 2.0 to 3.2 with width
                // 0.08 puts the top ray at 3.16 and the bottom ray at 2.04. Openings with three or
                // fewer points get no top or bottom ray.
                if (wHolePoly.Points.Count > 3)
                {
                    double x = wHoleBBox3.min.x;
                    double w = wHoleBBox3.Width;

                    wTopTrimmerRay = new RayXYZ(false , new Vector3(x, wHoleBBox3.max.y - 0.5 * wWidth_Trimmer_Rafter_Top, 0), new Vector3(w, 0, 0), new A.TrimmerPlacement(eTrimmerLocation.top, wHolePoly as GarmeZoSurface));
                    wBtmTrimmerRay = new RayXYZ(false, new Vector3(x, wHoleBBox3.min.y + 0.5 * wWidth_Trimmer_Rafter_Top, 0), new Vector3(w, 0, 0), new A.TrimmerPlacement(eTrimmerLocation.bottom, wHolePoly as GarmeZoSurface));
                }

                // Poly2 wHolePolyfür x ermitteln
                Poly2 wHolePoly2XY = holesXY[c] as Poly2;

                // The left and right positions come from the XY outline of the opening, not from
                // the 3D box used for top and bottom.
                BBox2 wRoofWindowHoleBBox2XY = wHolePoly2XY.GetBBox();
                RayXYZ wLeftZRay, wRightZRay;
                double width_left, width_right;

                // FindNeighbourAxes receives the replacement rafter rays and the outline's x
                // range. The width_left and width_right it returns decide below whether a packed
                // piece fits on each side.
                FindNeighbourAxes(wWidth_Trimmer_Rafter_Top, p_replaceRayArray, wRoofWindowHoleBBox2XY.min.x, wRoofWindowHoleBBox2XY.max.x, out wLeftZRay, out wRightZRay, out width_left, out width_right);

                //Abdecker links und rechts vom Ausschnitt
                RayXYZ wLeftTrimmerRay = null;
                RayXYZ wRightTrimmerRay = null;

                // Side pieces span the box depth minus one packed-piece width at each end and
                // start one width above min.y. Example: depth 1.2 and width 0.1 give a piece 1.0
                // long starting at min.y + 0.1. If the remaining length is 0.1 or less, no side
                // piece is made.
                double height = wHoleBBox3.Depth - 2 * wWidth_Trimmer_Joist_Top;
                double y = wHoleBBox3.min.y + wWidth_Trimmer_Joist_Top;

                if (height > 0.1)
                {
                    // A side piece sits half its width outside the outline. It is made only when
                    // the space reported for that side exceeds the piece width, and it is dropped
                    // if its ray collides with any opening outline in holesXY.
                    if (width_left > wWidth_Trimmer_Joist_Top)
                    {
                        wLeftTrimmerRay = new RayXYZ(false, new Vector3(wRoofWindowHoleBBox2XY.min.x - 0.5 * wWidth_Trimmer_Joist_Top, y , 0), new Vector3(0, height, 0), new A.TrimmerPlacement(eTrimmerLocation.left, wHolePoly as GarmeZoSurface));

                        if (IsCollision(wLeftTrimmerRay, holesXY))
                        {
                            wLeftTrimmerRay = null;
                        }
                    }

                    if (width_right > wWidth_Trimmer_Joist_Top)
                    {
                        wRightTrimmerRay = new RayXYZ(false, new Vector3(wRoofWindowHoleBBox2XY.max.x + 0.5 * wWidth_Trimmer_Joist_Top, y, 0), new Vector3(0, height, 0), new A.TrimmerPlacement(eTrimmerLocation.right, wHolePoly as GarmeZoSurface));

                        if (IsCollision(wRightTrimmerRay, holesXY))
                        {
                            wRightTrimmerRay = null;
                        }
                    }
                }

                //Ausschnitt Abdecker auf XML Abdecker abgleichen:
                wTopTrimmerRay = IsCollisionFittingPoly2Line(wTopTrimmerRay, BalkenXY);
                wBtmTrimmerRay = IsCollisionFittingPoly2Line(wBtmTrimmerRay, BalkenXY);
                wLeftTrimmerRay = IsCollisionFittingPoly2Line(wLeftTrimmerRay, BalkenXY);
                wRightTrimmerRay = IsCollisionFittingPoly2Line(wRightTrimmerRay, BalkenXY);

                // After each ray, null or not, is replaced by the result of
                // IsCollisionFittingPoly2Line against the surface outlines, only the non-null rays
                // are kept, in the order top, bottom, left, right.
                RayXYZArray wTrimmerRayArray = new RayXYZArray();

                if (wTopTrimmerRay != null) wTrimmerRayArray.Add(wTopTrimmerRay); 
                if (wBtmTrimmerRay != null) wTrimmerRayArray.Add(wBtmTrimmerRay); 
                if (wLeftTrimmerRay != null) wTrimmerRayArray.Add(wLeftTrimmerRay); 
                if (wRightTrimmerRay != null) wTrimmerRayArray.Add(wRightTrimmerRay); 

                // Counts the rays that were cut at rafter lines. The SetWasserab step below runs
                // only when this count is above zero.
                int wBalkenZaehler = 0;
                foreach (RayXYZ wTrimmerRay in wTrimmerRayArray.Rays)
                {
                    Vector3List wListRayDir = new Vector3List();                //Liste der Schnittpunkte eines neuen CrossReferenceEdges
                    A.EdgePair wJointList2Rays = null;

                    foreach (RayXYZ wBalken in balkenLinien.Rays)               //alle Balkenlinien, Schnittpunkte ermitteln
                    {
                        // Each hit is tagged with the rafter-line ray it came from. That ray's own
                        // tag is read back as a GarmeZoEdge, whose cross-reference goes into the
                        // edge pair.
                        Vector3 Schnittpunkt = RayXYZ.InterSectionTwoLines(wTrimmerRay, wBalken, 1e-08);
                        if (Schnittpunkt != null)
                        {
                            Schnittpunkt.Tag = wBalken;

                            int tmp_index = wListRayDir.Add(Schnittpunkt);
                        }
                    }

                    RayXYZ wNewTrimmerRay = null;

                    // With exactly one hit the ray is cut at that rafter line. If the ray's origin
                    // lies inside the surface owning the hit edge, the part from origin to hit is
                    // kept and the edge becomes the pair's end edge. Otherwise the part from hit
                    // to the original end is kept and the edge becomes the start edge.
                    if (wListRayDir.Count == 1)
                    {
                        if (new Poly2(((wListRayDir[0].Tag as RayXYZ).Tag as GarmeZoEdge).Info.ParentSurface as Poly3).IsPointInside(new Vector2(wTrimmerRay.Org), true, false))
                        {
                            GarmeZoEdge wtmpRayRI = (wListRayDir[0].Tag as RayXYZ).Tag as GarmeZoEdge;
                            wJointList2Rays = new A.EdgePair(null, wtmpRayRI.Info.CrossReference);

                            wNewTrimmerRay = new RayXYZ(wTrimmerRay.Org, wListRayDir[0]);
                        }
                        else
                        {
                            wJointList2Rays = new A.EdgePair(((wListRayDir[0].Tag as RayXYZ).Tag as GarmeZoEdge).Info.CrossReference, null);

                            wNewTrimmerRay = new RayXYZ(wListRayDir[0], wTrimmerRay.End);
                        }

                        // The cut applies only if the remaining piece is longer than 0.3. Org and
                        // Dir are overwritten in place instead of replacing the ray, because the
                        // node creation below uses these same ray objects and must see the
                        // shortened geometry.
                        if (wNewTrimmerRay.Dir.Length > 0.3)  //sinnvolle Eckenschwelle
                        {
                            wTrimmerRay.Org.CopyValuesFrom(wNewTrimmerRay.Org);
                            wTrimmerRay.Dir.CopyValuesFrom(wNewTrimmerRay.Dir);

                            (wTrimmerRay.Tag as A.TrimmerPlacement).Union = wJointList2Rays;

                            wBalkenZaehler++;
                        }
                    }
                    else if (wListRayDir.Count == 2)
                    {
                        // With exactly two hits the ray runs from the first hit to the second,
                        // with both edges linked. The order follows the order of the rafter lines.
                        // Zero hits, or more than two, leave the ray and its Union unchanged and
                        // do not count.
                        wNewTrimmerRay = new RayXYZ(wListRayDir[0], wListRayDir[1]);
                        if (wNewTrimmerRay.Dir.Length > 0.3)  //sinnvolle Eckenschwelle
                        {
                            RayXYZ wTmpRay0 = (wListRayDir[0].Tag as RayXYZ);
                            RayXYZ wTmpRay1 = (wListRayDir[1].Tag as RayXYZ);
                            GarmeZoEdge wTmpRoofEdge0 = (wTmpRay0.Tag as GarmeZoEdge);
                            GarmeZoEdge wTmpRoofEdge1 = (wTmpRay1.Tag as GarmeZoEdge);

                            wJointList2Rays = new A.EdgePair(wTmpRoofEdge0.Info.CrossReference, wTmpRoofEdge1.Info.CrossReference);

                            wTrimmerRay.Org.CopyValuesFrom(wNewTrimmerRay.Org);
                            wTrimmerRay.Dir.CopyValuesFrom(wNewTrimmerRay.Dir);

                            (wTrimmerRay.Tag as A.TrimmerPlacement).Union = wJointList2Rays;

                            wBalkenZaehler++;

                        }



                    }
                }

                //Suchen ob bereits TrimmerJoint im Tree mit dem Ausschnitt assoiziert ist
                BaseObjectCollList wTrimmerJointList = p_roofCrease.FindChildren(typeof(BeamTrimmerJoint), true);
                BeamTrimmerJoint wtop = null, wbtm = null, wleft = null, wright = null;



                // Existing BeamTrimmerJoints anywhere below the crease are sorted by side if they
                // reference this opening's element and are not tie-piece trimmers. The side comes
                // from the attribute key and value written when nodes are created below. If
                // several joints match one side, the last one found is used.
                foreach (BeamTrimmerJoint wbeamTrimmerJoint in wTrimmerJointList)
                {
                    if (wbeamTrimmerJoint.HasReferenceToReplacement(wAECElement))
                    {
                        if (!wbeamTrimmerJoint.IsTiePieceTrimmer)
                        {
                            NcAttribute wAttribute = (wbeamTrimmerJoint.Bough as NcBaseNode).Attributes.Find(StringTable.Get(216970));

                            if (wAttribute != null)
                            {

                                if (wAttribute.mVal == StringTable.Get(216987))
                                {
                                    wtop = wbeamTrimmerJoint;
                                }
                                else if (wAttribute.mVal == StringTable.Get(217008))
                                {
                                    wbtm = wbeamTrimmerJoint;
                                }
                                else if (wAttribute.mVal == StringTable.Get(216994))
                                {
                                    wleft = wbeamTrimmerJoint;
                                }
                                else if (wAttribute.mVal == StringTable.Get(217001))
                                {
                                    wright = wbeamTrimmerJoint;
                                }
                            }
                        }
                    }
                }

                NcNode wTopTrimmerJoint = null, wBtmTrimmerJoint = null, wLeftTrimmerJoint = null, wRightTrimmerJoint = null;

                // The inverse of the crease's global matrix. It is passed to
                // TransformManualTrimmer for sides that are placed manually.
                Matrix34 wInvMat = Matrix34.Invert(p_roofCrease.tempGlobalMatrix);
                // Every side follows the same rule. In automatic mode a new node is created from
                // the side's ray when IsTrimmerAutomatic accepts the existing joint, which may be
                // null, and the node is tagged with its side. In manual mode the existing joint's
                // bough goes to TransformManualTrimmer, and nothing is made if no joint exists.
                // Top and bottom use the trimmer art and size; left and right use the packed art
                // and size.
                if (wReplacement.GeometricManuelTop == false)
                {
                    if (IsTrimmerAutomatic(wtop))
                    {

                        wTopTrimmerJoint = CreateBeamTrussNode(wTrimmerJointArt, wTrimmerNode, wTopTrimmerRay, wTrimmerSize, 10023);
                        if (wTopTrimmerJoint != null)
                        {
                            // Writes the same attribute key and value that the side lookup above
                            // checks for the top trimmer.
                            int index_start_dummy = (wTopTrimmerJoint as NcBaseNode).Attributes.Add(new NcAttribute(StringTable.Get(216970), StringTable.Get(216987), false));
                        }
                    }
                }
                else if (wReplacement.GeometricManuelTop)
                {
                    if (wtop != null)
                    {
                        wTopTrimmerJoint = TransformManualTrimmer(wInvMat, wTopTrimmerRay, wtop.Bough);
                    }
                }

                if (wReplacement.GeometricManuelBtm == false)
                {
                    if (IsTrimmerAutomatic(wbtm))
                    {
                        wBtmTrimmerJoint = CreateBeamTrussNode(wTrimmerJointArt, wTrimmerNode, wBtmTrimmerRay, wTrimmerSize, 10023);
                        if (wBtmTrimmerJoint != null)
                        {
                            int index_start_dummy = (wBtmTrimmerJoint as NcBaseNode).Attributes.Add(new NcAttribute(StringTable.Get(216970), StringTable.Get(217008), false));
                        }
                    }
                }
                else if (wReplacement.GeometricManuelBtm)
                {
                    if (wbtm != null)
                    {
                        wBtmTrimmerJoint = TransformManualTrimmer(wInvMat, wBtmTrimmerRay, wbtm.Bough);
                    }
                }

                if (wReplacement.GeometricManuelLft == false)
                {
                    if (IsTrimmerAutomatic(wleft))
                    {
                        wLeftTrimmerJoint = CreateBeamTrussNode(wTrimmerJointArtPacked, wTrimmerNode, wLeftTrimmerRay, wTrimmerSizePacked, 10022);
                        if (wLeftTrimmerJoint != null)
                        {
                            int index_start_dummy = (wLeftTrimmerJoint as NcBaseNode).Attributes.Add(new NcAttribute(StringTable.Get(216970), StringTable.Get(216994), false));
                        }
                    }
                }
                else if (wReplacement.GeometricManuelLft)
                {
                    if (wleft != null)
                    {
                        wLeftTrimmerJoint = TransformManualTrimmer(wInvMat, wLeftTrimmerRay, wleft.Bough);
                    }
                }

                if (wReplacement.GeometricManuelRgt == false)
                {
                    if (IsTrimmerAutomatic(wright))
                    {
                        wRightTrimmerJoint = CreateBeamTrussNode(wTrimmerJointArtPacked, wTrimmerNode, wRightTrimmerRay, wTrimmerSizePacked, 10022);
                        if (wRightTrimmerJoint != null)
                        {
                            int index_start_dummy = (wRightTrimmerJoint as NcBaseNode).Attributes.Add(new NcAttribute(StringTable.Get(216970), StringTable.Get(217001), false));
                        }
                    }
                }
                else if (wReplacement.GeometricManuelRgt)
                {
                    if (wright != null)
                    {
                        wRightTrimmerJoint = TransformManualTrimmer(wInvMat, wRightTrimmerRay, wright.Bough);
                    }
                }

                // Only the sides that produced a node are collected, in the order top, bottom,
                // left, right.
                NcBaseObjCollection wTrimmerJointCollection = new NcBaseObjCollection();

                if (wTopTrimmerJoint != null) wTrimmerJointCollection.Add(wTopTrimmerJoint);
                if (wBtmTrimmerJoint != null) wTrimmerJointCollection.Add(wBtmTrimmerJoint);
                if (wLeftTrimmerJoint != null) wTrimmerJointCollection.Add(wLeftTrimmerJoint);
                if (wRightTrimmerJoint != null) wTrimmerJointCollection.Add(wRightTrimmerJoint);

                foreach (NcNode wCurrentTrimmerJoint in wTrimmerJointCollection)
                {
                    // Each node's coordinates are transformed by its own matrix combined with the
                    // crease's global matrix. Its tag ray is then rebuilt through the global
                    // matrix, so the ray matches the moved geometry.
                    Matrix34 revTransform = wCurrentTrimmerJoint.Matrix * p_roofCrease.tempGlobalMatrix;
                    bool derTest = wCurrentTrimmerJoint.TransformCoordinates(true, revTransform);

                    RayXYZ wCurrJointCreaseRay = (wCurrentTrimmerJoint as NcBaseNode).Tag as RayXYZ;

                    if (wCurrJointCreaseRay != null)
                    {
                        object wTrimmerJointObjectData = wCurrJointCreaseRay.Tag;
                        // The ray tag is transformed the same way. Its TrimmerPlacement is carried
                        // over so the edge links survive.
                        RayXYZ wNewRayXYZ = Brivelin.CyNcStruct.Lib3D.RayXYZ.TransCoordinates(wCurrJointCreaseRay, p_roofCrease.tempGlobalMatrix);

                        wNewRayXYZ.Tag = wTrimmerJointObjectData;
                        (wCurrentTrimmerJoint as NcBaseNode).Tag = wNewRayXYZ;
                    }
                }

                // For each rafter line, the joints whose edge pair names that line's
                // cross-reference edge at either end are gathered once each. They are passed to
                // SetWasserab for that line. A failure on one line is logged and the remaining
                // lines still run.
                if (wBalkenZaehler > 0)
                {
                    foreach (RayXYZ wReplacement_Ray in balkenLinien.Rays)
                    {
                        try
                        {
                            GarmeZoEdge wCrossRef = (wReplacement_Ray.Tag as GarmeZoEdge).Info.CrossReference;

                            NcBaseObjCollection tmpCollTrimmerForWoodShape = new NcBaseObjCollection();

                            foreach (NcNode wWasserAbTrimmerJointNode in wTrimmerJointCollection)
                            {
                                // Joints whose ray tag is not a RafterPlacement, or that have no edge
                                // pair, never take part in a rafter's Wasserab.
                                A.RafterPlacement tmpJointData = ((wWasserAbTrimmerJointNode as NcBaseNode).Tag as RayXYZ).Tag as A.RafterPlacement;

                                if (tmpJointData != null && tmpJointData.Union != null)
                                {
                                    // A joint linked to the same rafter at both ends matches here
                                    // twice. The duplicate check below keeps it in the list only
                                    // once.
                                    if ((wCrossRef).Equals(tmpJointData.Union.StartEdge) || (wCrossRef).Equals(tmpJointData.Union.EndEdge))
                                    {
                                        bool tmpNotSetted = false;
                                        foreach (NcNode wNode in tmpCollTrimmerForWoodShape)
                                        {
                                            if (wWasserAbTrimmerJointNode.Equals(wNode))
                                            {
                                                tmpNotSetted = true;
                                                break;
                                            }
                                        }

                                        if (!tmpNotSetted)
                                        {
                                            int tmpTrimmerIndex = tmpCollTrimmerForWoodShape.Add(wWasserAbTrimmerJointNode);
                                        }
                                    }
                                }
                            }

                            if (tmpCollTrimmerForWoodShape.Count > 0)
                            {
                                SetWasserab(wCrease, wCrossRef, tmpCollTrimmerForWoodShape, 0, false);
                            }
                        }
                        catch (Exception e)
                        {
                            Logging.Log(this, e.StackTrace, LoggingType.Debug);
                        }
                    }

                }

                // Each joint is linked back from its ray's TrimmerPlacement, and the ray, already
                // transformed by the global matrix, is appended to the caller's array.
                foreach (NcNode wTrimmer in wTrimmerJointCollection)
                {
                    RayXYZ ray = (wTrimmer as NcBaseNode).Tag as RayXYZ;
                    (ray.Tag as A.TrimmerPlacement).Node = wTrimmer;

                    p_trimmerJointRayArray.Add(ray);
                }

                return true;
            }
            catch (Exception e)
            {
                // Rays reach the caller's array only in the last loop, so a failure before that
                // loop reports no joint for this opening.
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        // Führt die Schritte zum Einsetzen der Habeisen in den C.NET Strukturbaum
        private bool TrimmerJointInsert(BaseRoofCrease p_roofCrease, RayXYZArray p_replaceRayArray, BaseObjectCollList trimmerJoints, RayXYZArray p_trimmerJointList)
        {
            // Collects the crease's openings and rafter lines, then runs TrimmerJointInsertHole
            // for each opening. Returns true when there is nothing to do or after all openings
            // were processed. Returns false when no qualifying opening is found or when an
            // exception occurs.
            try
            {
                Crease wCrease = p_roofCrease.CreaseProperties.Data;

                //keine Replacements oder keine WW-ZA vorhanden ? -> kein Abdecker
                if (p_replaceRayArray == null || p_replaceRayArray.Count < 1 ||
                    (wCrease.RoofWindowList == null || wCrease.RoofWindowList.Count < 1) && p_roofCrease.ParentSectionElement.tempChimneyList.Count < 1)
                {
                    // && binds tighter than ||. So besides missing replacement rays, the method
                    // leaves early only when the crease has no roof windows and its section has no
                    // chimneys; one empty list alone does not stop it.
                    return true;
                }

                Matrix34 tmpMat34 = p_roofCrease.tempGlobalMatrix;
                Matrix34 tmpMat34Inv = p_roofCrease.tempGlobalMatrixInv;
                Poly3List wHolesXYZ = p_roofCrease.tempLocalSurfaceList;

                // The result is ignored. The call works on the same surface list and replacement
                // rays before any opening is read from that list.
                bool unused1 = wCrease.ReplacementHoleMoveCoordinatesNearRafters(tmpMat34Inv, wHolesXYZ, p_replaceRayArray);

                //Polyliste zusammenstellen, um alle Löcher mit Tag drauf zu erhalten
                Poly3List wHolesXYZlist = new Poly3List();

                //Für den Abstand vom Wasserabzug der Trimmer
                Poly2List wHolesXYlist = new Poly2List();

                // Openings are the child holes of each local surface. Each branch appends to the
                // 3D and XY lists together, so one index names the same opening in both, which
                // TrimmerJointInsertHole depends on.
                foreach (GarmeZoSurface wWindowPoly in wHolesXYZ)
                {
                    if (wWindowPoly.Holes != null)
                    {
                        foreach (GarmeZoSurface wWindowPolyChild in wWindowPoly.Holes)
                        {
                            BaseRoofWindow wWindow = (wWindowPolyChild as C1Poly3W).Tag as BaseRoofWindow;

                            //Ausschnitt für alle Points berechen
                            if (wWindow != null)
                            {
                                wHolesXYZlist.Add(wWindowPolyChild);
                                wHolesXYZlist[wHolesXYZlist.Count - 1].Tag = (wWindowPolyChild as C1Poly3W).Tag;
                                // For a roof window, the XY outline is the crease's replacement
                                // polygon for that window, not the opening's own polygon. Both
                                // list entries carry the window as tag.
                                wHolesXYlist.Add(new Poly2(wCrease.GetReplacementPoly(null, tmpMat34Inv, wWindow)));
                                wHolesXYlist[wHolesXYlist.Count - 1].Tag = (wWindowPolyChild as C1Poly3W).Tag;
                            }

                            if ((wWindowPolyChild as C1Poly3W).Tag is RoofHoleTag)
                            {
                                // A RoofHoleTag opening uses an outline built from its own 3D
                                // polygon. It is kept only if IsInsideReplacementPoints accepts it
                                // against the replacement rays.
                                Poly2 wHolePoly2 = new Poly2(wWindowPolyChild as Poly3);

                                //nur Kernöffnung wo auch eine Balkenline durch den Schnitt ist

                                if (wCrease.IsInsideReplacementPoints(wWindowPolyChild, p_replaceRayArray))
                                {
                                    wHolesXYZlist.Add(wWindowPolyChild as Poly3);
                                    wHolesXYZlist[wHolesXYZlist.Count - 1].Tag = (wWindowPolyChild as C1Poly3W).Tag;

                                    wHolesXYlist.Add(wHolePoly2);
                                    wHolesXYlist[wHolesXYlist.Count - 1].Tag = wHolePoly2.Tag;
                                }
                            }
                        }
                    }
                }

                // No qualifying opening on any surface means no trimmers and a false result.
                if (wHolesXYZlist.Count < 1)
                {
                    return false;
                }



                // wBalkenXY holds one 2D outline per surface and is used to fit the trimmer rays.
                // wBalkenlinien holds the edges used for intersections.
                Poly2List wBalkenXY = new Poly2List();
                RayXYZArray wBalkenlinien = new RayXYZArray();

                //Dach-Poly zusammenstellen
                foreach (GarmeZoSurface wRoofSurface in wHolesXYZ)
                {
                    // All surface edges serve as the rafter lines for intersecting. Their tags are
                    // expected to be GarmeZoEdge.
                    wBalkenlinien.AddRange(wRoofSurface.GetEdges(false));

                    int index_dummy = wBalkenXY.Add(new Poly2(wRoofSurface));
                }
                
                //Trimmer einsetzen
                for (int i = 0; i < wHolesXYZlist.Count; i++)
                {
                    // Each opening is handled on its own and its result is ignored. A failed
                    // opening does not stop the others, and the method still returns true.
                    bool tmpIsMade =  TrimmerJointInsertHole(p_roofCrease, p_replaceRayArray, i, wHolesXYZlist, wHolesXYlist, wBalkenXY, wBalkenlinien, trimmerJoints, p_trimmerJointList);
                }

                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
                return false;
            }
        }



        internal static bool RemoveConstants(NcNode p_rootNode, NcNodeFilterCollection p_filters)
        {
            // Removes from the root node's direct clients every node that has the attribute named
            // by StringTable.Get(50). When filters are given, only nodes they accept are checked;
            // null filters check all clients. Returns true if at least one node was removed. An
            // exception is logged and gives false.
            try
            {
                NcBaseObjCollection coll = new NcBaseObjCollection();

                if (p_filters == null)
                {
                    foreach (NcBaseNode node in p_rootNode.Clients)
                    {
                        if (node.Attributes.Find(StringTable.Get(50)) != null)
                        {
                            int index_start_dummy = coll.Add(node);
                        }
                    }
                }
                else
                {
                    foreach (NcBaseNode node in p_rootNode.Clients)
                    {
                        if (p_filters.IsIn(node))
                        {
                            if (node.Attributes.Find(StringTable.Get(50)) != null)
                            {
                                int index_start_dummy = coll.Add(node);
                            }
                        }
                    }
                }

                // Nodes are removed only after the scan, because removing them inside the foreach
                // would change the Clients collection while it is being enumerated.
                foreach (NcBaseNode node in coll)
                {
                    p_rootNode.Clients.Remove(node);
                }

                return coll.Count > 0;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        public static bool TestCollisonOfTwoElements(AECElement ele1, AECElement ele2)
        {
            // Two elements collide when any solid of one intersects any solid of the other with a
            // volume above 0.0000005. The check stops at the first such pair. An element without
            // solids never collides, and any exception is logged and gives false.
            try
            {
                if (ele1.Solids.Count < 1 || ele2.Solids.Count < 1) return false;

                foreach (Solid sol1 in ele1.Solids)
                {
                    foreach (Solid sol2 in ele2.Solids)
                    {
                        Solid intersectionResult = Solid.Intersection(sol1, sol2);
                        if (intersectionResult != null)
                        {
                            // Touching or barely overlapping solids count as no collision.
                            // Example: an intersection volume of 0.0000003 is ignored, while
                            // 0.000001 returns true at once.
                            if (intersectionResult.Volume() > 0.0000005) return true;
                        }
                    }
                }

                return false;
            }
            catch
            {
                Logging.Log(null, StringTable.Get(222437), LoggingType.Debug);
                return false;
            }
        }
    }
}
