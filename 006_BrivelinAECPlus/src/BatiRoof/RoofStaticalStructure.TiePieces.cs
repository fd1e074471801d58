/*
 * Turns the roof's section unions into tie piece axes and places tie piece beams, trimmer joists
 * and CNC saw cuts from them. TiePiecesCreateAxisArray builds the axis rays and the trimmer rays,
 * each tagged with its placement data. TiePiecesInsertIntoRoof then reads those tags back, reuses
 * or creates BeamTiePiece elements, and removes leftover tie pieces that carry no manual flag.
 * TiePiecesInsertTrimmerJoists consumes the trimmer rays per crease. The private helpers find
 * edge-linked NC nodes and derive the joint cutting planes used at each end of a tie piece.
 */
namespace Brivelin.AECPlus.BatiRoof
{
    using GarmeZo;
    using Brivelin.AECPlus.Elements.Beams;
    using Brivelin.AECPlus.Elements.Common;
    using Brivelin.AECPlus.Elements.Roof;
    using Brivelin.CyAEC.Elements;
    using Brivelin.CyAEC.Elements.Roof;
    using Brivelin.CyAEC.Materials;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using Brivelin.CyNcStruct.Lib3D;
    using Brivelin.PrilaZo;
    using System;
    using System.Diagnostics;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

    public partial class RoofStaticalStructure
    {
        /// <summary>
        /// Returns true once every union is processed and false when an exception is logged; in
        /// that case both output arrays may already hold part of the result. trimmerAxList is
        /// filled only through ClipTiePieceAxes.
        /// </summary>
        public bool TiePiecesCreateAxisArray(BaseRoofSection baseSection, out RayXYZArray tiePieceAxList, out RayXYZArray trimmerAxList)
        {
            tiePieceAxList = new RayXYZArray();
            trimmerAxList = new RayXYZArray();
            try
            {
                // Each union gets its own scratch array, so clipping sees only that union's axes
                // before they are appended to the shared output.
                foreach (A.SectionUnion roofBaseHull in this.GetSectionUnions())
                {
                    A.TiePieceRegionCollection hullPoly = roofBaseHull.GetRegions();
                    if (hullPoly == null)
                    {
                        continue;
                    }
                    // With a section given, a union is used only if it is a ParallelSectionUnion
                    // whose Section1 or Section2 is that section, or whose ParallelSections list
                    // contains it. With null, every union that has regions is used.
                    if (baseSection != null)
                    {
                        if (!(roofBaseHull is A.ParallelSectionUnion))
                        {
                            continue;
                        }
                        A.ParallelSectionUnion mirrorRoofHull = roofBaseHull as A.ParallelSectionUnion;
                        bool flag = false;
                        foreach (BaseRoofSection baseRoofSection in mirrorRoofHull.ParallelSections)
                        {
                            if (baseRoofSection != null && baseRoofSection.Equals(baseSection))
                            {
                                flag = true;
                                break;
                            }
                        }
                        if (!mirrorRoofHull.Section1.Equals(baseSection) && !mirrorRoofHull.Section2.Equals(baseSection) && !flag)
                        {
                            continue;
                        }
                    }
                    RayXYZArray rayXYZArray = new RayXYZArray();
                    // Every tie piece of every region adds its axis to the same scratch array;
                    // ClipTiePieceAxes receives the array by ref and may change it, so the count
                    // is checked only after clipping.
                    foreach (A.TiePieceRegion region in hullPoly)
                    {
                        foreach (TiePiece tiePiece in this.GetTiePieces(region))
                        {
                            this.AddTiePieceAxis(region, tiePiece, ref rayXYZArray);
                        }
                    }
                    this.ClipTiePieceAxes(roofBaseHull, ref rayXYZArray, ref trimmerAxList);
                    if (rayXYZArray.Count > 0)
                    {
                        tiePieceAxList.AddRange(rayXYZArray);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// The axis must carry a TiePiecePlacement in its Tag, otherwise null is returned. The beam
        /// runs from Org to End, with length equal to the length of Dir and with the tie piece's
        /// width and height. The node's Tag points back to the axis, and a saw cut is placed at
        /// each end whose plane is set.
        /// </summary>
        public NcNode TiePieceGetNcNode(RayXYZ axis)
        {
            try
            {
                A.TiePiecePlacement tiePiecePool = axis.Tag as A.TiePiecePlacement;
                if (tiePiecePool == null)
                {
                    return null;
                }
                Matrix34 mat = Matrix34.FromTwoPoints(axis.Org, axis.End);
                // Each call builds its node under the root of a fresh NcTree, so nodes from
                // separate calls do not share a tree.
                NcNode ncNode = new NcTree().Root.CreateBeamNode(true, ResourceHelper.GetString(ResourceConstString.InstantBeam), mat,eAxisPosture.eXPos, axis.Dir.Length, tiePiecePool.TiePiece.Width, tiePiecePool.TiePiece.Height, 0);
                if (ncNode != null)
                {
                    ncNode.Typ = 10010;
                    ncNode.Tag = axis;
                    if (tiePiecePool.Planes.First != null)
                    {
                        NcNode ncNode2 = CncSaws.CNC_PlaceSaw(ncNode, axis.Org, tiePiecePool.Planes.First, null, 0.0, false);
                    }
                    if (tiePiecePool.Planes.Second != null)
                    {
                        NcNode ncNode3 = CncSaws.CNC_PlaceSaw(ncNode, axis.End, tiePiecePool.Planes.Second, null, 0.0, false);
                    }
                }
                return ncNode;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public BaseObjectCollList TiePiecesInsertIntoRoof(RayXYZArray axisList)
        {
            return this.TiePiecesInsertIntoRoof(null, axisList);
        }

        /// <summary>
        /// Searches recursively below the section when one is given, otherwise below the whole roof
        /// element. Tie pieces flagged as manually copied are then dropped, so callers never reuse
        /// or delete them.
        /// </summary>
        internal static BaseObjectCollList GetAECBeamTiePieceCollByConditon(AECRoofElement roofElem, BaseRoofSection rSection)
        {
            BaseObjectCollList baseObjectCollList = null;
            if (rSection != null)
            {
                baseObjectCollList = rSection.FindChildren(typeof(BeamTiePiece), true);
            }
            else
            {
                baseObjectCollList = roofElem.FindChildren(typeof(BeamTiePiece), true);
            }
            // Matches are gathered first and removed in a second loop, so the list being
            // enumerated is not changed inside its own loop.
            BaseObjectCollList baseObjectCollList2 = new BaseObjectCollList();
            foreach (BeamTiePiece beamTiePiece in baseObjectCollList)
            {
                if (beamTiePiece.IsManuel(ComponentManuelFlags.copied))
                {
                    int num = baseObjectCollList2.Add(beamTiePiece);
                }
            }
            foreach (BeamTiePiece beamTiePiece2 in baseObjectCollList2)
            {
                baseObjectCollList.Remove(beamTiePiece2);
            }
            return baseObjectCollList;
        }

        /// <summary>
        /// The existing tie pieces handed on are already filtered by
        /// GetAECBeamTiePieceCollByConditon. alwaysOverride is true, so every given axis is placed
        /// without matching against them.
        /// </summary>
        public BaseObjectCollList TiePiecesInsertIntoRoof(BaseRoofSection rSection, RayXYZArray axisList)
        {
            BaseObjectCollList existTieList = RoofStaticalStructure.GetAECBeamTiePieceCollByConditon(this.roof, rSection);
            return this.TiePiecesInsertIntoRoof(axisList, existTieList, true);
        }

        /// <summary>
        /// Builds the axis from the bough's global matrix: from its origin to the point at the beam
        /// length along its X axis, tagged with the beam. dir is not read.
        /// </summary>
        private RayXYZ TiePieceCreateAxis(BeamTiePiece tiebeam, double height, Vector3 dir, ref int creaseI)
        {
            try
            {
                Matrix34 matrix = tiebeam.Bough.ComputeGlobalMatrix();
                RayXYZ rayXYZ = new RayXYZ(true, matrix.Origin, matrix.MultPointX(tiebeam.NcBeamProperties.Length), tiebeam);
                BaseRoofCrease roofCrease = ((AECElement)tiebeam.Parent).FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                // When the bough has a SecondPropHeight attribute with an index of zero or more,
                // only the start point's z is raised. Example: with SupportHeight 2.5, Height 0.2
                // and a level z of 1.0, Org.z becomes 3.7, while End keeps its own height.
                if (tiebeam.Bough.Attributes.GetValue(ResourceConstString.SecondPropHeight, ref creaseI))
                {
                    if (creaseI >= 0)
                    {
                        TiePiece tiePiece = roofCrease.CreaseProperties.Data.TiePieces[creaseI];
                        rayXYZ.Org.z = tiePiece.SupportHeight + tiePiece.Height + height;
                    }
                    else
                    {
                        // A negative index only writes a trace line and leaves the axis as
                        // computed from the matrix.
                        Trace.WriteLine(ResourceConstString.AECPlus_RoofTiePieces_Modi_SecondPropHeightAttri);
                    }
                }
                return rayXYZ;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Warning);
                return null;
            }
        }

        /// <summary>
        /// tiepieces转换成roof 的feder数据ray的合集
        /// </summary>
        /// <param name="tieList"></param>
        /// <returns></returns>
        private RayXYZArray TiePiecesGetAxisArrayInst(BaseObjectCollList tieList)
        {
            // creaseI is shared by ref across all beams in the loop. It is read only when GetValue
            // reports the attribute present, so a beam without the attribute does not use the
            // previous beam's index.
            int creaseI = -1;
            RayXYZArray rayXYZArray = new RayXYZArray();
            // The roof level z is passed to every axis as the height added on top of the crease
            // tie piece's support height and height.
            double levelZ = this.roof.GetLevelZ();
            Vector3 vector = new Vector3(1.0, 0.0, 0.0);
            foreach (BeamTiePiece beamTiePiece in tieList)
            {
                RayXYZ rayXYZ = this.TiePieceCreateAxis(beamTiePiece, levelZ, vector, ref creaseI);
                if (rayXYZ != null)
                {
                    rayXYZArray.Add(rayXYZ);
                }
            }
            return rayXYZArray;
        }

        /// <summary>
        /// Returns only the newly created BeamTiePiece elements, or null after a logged exception.
        /// Existing tie pieces that are reused are updated in place and do not appear in the
        /// result.
        /// </summary>
        public BaseObjectCollList TiePiecesInsertIntoRoof(RayXYZArray axisList, BaseObjectCollList existTieList, bool alwaysOverride)
        {
            try
            {
                BaseObjectCollList baseObjectCollList = new BaseObjectCollList();
                RayXYZArray rayXYZArray = axisList;
                // When matching is on and tie pieces already exist, only new axes that
                // RayXYZ.LineAboutLine pairs with some existing axis, using 0.1, are kept. The
                // matched existing beam is stored on the placement so the loop below reuses it
                // instead of creating a new one.
                if (!alwaysOverride)
                {
                    if (existTieList.Count > 0)
                    {
                        rayXYZArray = new RayXYZArray();
                        double num = 0.0;
                        RayXYZArray rayXYZArray2 = this.TiePiecesGetAxisArrayInst(existTieList);
                        foreach (RayXYZ rayXYZ in axisList.Rays)
                        {
                            RayXYZ rayXYZ2 = null;
                            foreach (RayXYZ rayXYZ3 in rayXYZArray2.Rays)
                            {
                                if (RayXYZ.LineAboutLine(rayXYZ, rayXYZ3, 0.1, ref num))
                                {
                                    rayXYZ2 = rayXYZ3;
                                    break;
                                }
                            }
                            if (rayXYZ2 != null)
                            {
                                rayXYZArray.Add(rayXYZ);
                                A.TiePiecePlacement tiePiecePool = rayXYZ.Tag as A.TiePiecePlacement;
                                if (tiePiecePool != null)
                                {
                                    tiePiecePool.Beam = (rayXYZ2.Tag as BeamTiePiece);
                                    // Unless the placement reserves the existing tie piece, its
                                    // axis is removed from the candidates, so a later new axis
                                    // cannot be paired with the same beam.
                                    if (!tiePiecePool.ReserveExistTiepiece)
                                    {
                                        rayXYZArray2.Rays.Remove(rayXYZ2);
                                    }
                                }
                            }
                        }
                    }
                }
                // A material lookup failure is logged and the loop continues with a null material,
                // so tie pieces are still created.
                AECMaterial material = null;
                try
                {
                    int num2 = 7;
                    material = (this.roof.RoofProps.Materials[num2] as AECMaterial);
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }
                BaseNcBeamProperties baseNcBeamProperties = new BaseNcBeamProperties(typeof(BeamTiePiece), eNcBeamTypes.FreeTimber, true);
                // baseObjectCollList2 starts as every existing tie piece and loses each one that
                // gets reused. Whatever remains after the loop is what the cleanup pass considers
                // for removal. baseObjectCollList3 records the reused beams.
                BaseObjectCollList baseObjectCollList2 = new BaseObjectCollList(existTieList);
                BaseObjectCollList baseObjectCollList3 = new BaseObjectCollList();
                int i = 0;
                while (i < rayXYZArray.Rays.Count)
                {
                    RayXYZ rayXYZ4 = rayXYZArray.Item(i);
                    NcNode ncNode = this.TiePieceGetNcNode(rayXYZ4);
                    if (ncNode != null)
                    {
                        A.TiePiecePlacement tiePiecePool2 = rayXYZ4.Tag as A.TiePiecePlacement;
                        BeamTiePiece tiebeamOnSite = tiePiecePool2.Beam;
                        // A beam is reused only the first time it is met. A second axis paired
                        // with the same beam falls through to the else branch and gets a newly
                        // created tie piece.
                        if (tiebeamOnSite != null && !baseObjectCollList3.Contains(tiebeamOnSite))
                        {
                            int num3 = baseObjectCollList3.Add(tiebeamOnSite);
                            // A beam that was not edited geometrically by hand gets a new bough
                            // built from the fresh node and has its solid rebuilt. A hand-edited
                            // beam keeps its geometry and only has its bough tag pointed at the
                            // new axis.
                            if (!tiebeamOnSite.IsManuel(ComponentManuelFlags.geometrical))
                            {
                                NcTree ncTree = new NcTree();
                                tiebeamOnSite.Bough = ncTree.Root.AddClient(ncNode);
                                tiebeamOnSite.ConstructSolidGeometry();
                            }
                            else
                            {
                                tiebeamOnSite.Bough.Tag = ncNode.Tag;
                            }
                            baseObjectCollList2.Remove(tiebeamOnSite);
                        }
                        else
                        {
                            BaseNcBeamProperties data = new BaseNcBeamProperties(baseNcBeamProperties, ncNode);
                            Document document = null;
                            if (this.roof != null)
                            {
                                document = this.roof.Document;
                            }
                            BeamTiePiece beamTiePiece = new BeamTiePiece(document, data);
                            beamTiePiece.CopyMaterialFrom(material);
                            // The rafter placement is taken from the first end plane's tag, or
                            // from the second one when the first has none. It supplies both the
                            // roof surface that receives the new tie piece and the crease whose
                            // tie piece list gives the stored index.
                            A.RafterPlacement xlinesJoin = tiePiecePool2.Planes.First.Tag as A.RafterPlacement;
                            if (xlinesJoin == null)
                            {
                                xlinesJoin = (tiePiecePool2.Planes.Second.Tag as A.RafterPlacement);
                            }
                            if (xlinesJoin != null)
                            {
                                BaseRoofSurface baseRoofSurface = xlinesJoin.Rafter.FindParent(typeof(BaseRoofSurface)) as BaseRoofSurface;
                                if (baseRoofSurface != null)
                                {
                                    Crease data2 = xlinesJoin.Crease.CreaseProperties.Data;
                                    if (data2 != null)
                                    {
                                        // The index stored as SecondPropHeight is what
                                        // TiePieceCreateAxis later uses to look up the crease tie
                                        // piece when it rebuilds this beam's axis height.
                                        int num4 = data2.TiePieces.IndexOf(tiePiecePool2.TiePiece);
                                        if (num4 >= 0)
                                        {
                                            NcAttribute ncAttribute = ncNode.Attributes.Set(new NcAttribute(ResourceConstString.SecondPropHeight, num4.ToString(), false));
                                        }
                                    }
                                    // The new beam is returned and attached only when a parent
                                    // roof surface is found. Otherwise only a warning is logged,
                                    // and the created beam is neither returned nor attached.
                                    int num5 = baseObjectCollList.Add(beamTiePiece);
                                    int num6 = baseRoofSurface.AddChildElement(beamTiePiece, false);
                                }
                                else
                                {
                                    Logging.Log(this, ResourceConstString.AECPlus_RoofTiePieces_TiePiecesInsertIntoRoof, LoggingType.Warning);
                                }
                            }
                        }
                    }
                    i += 1;
                }
                // Unused existing tie pieces are detached from their parent only when they carry
                // none of the copied, geometrical, transformed or rotated manual flags. Any
                // hand-edited piece survives regeneration.
                foreach (BeamTiePiece beamTiePiece2 in baseObjectCollList2)
                {
                    AECElement aECElement = beamTiePiece2.Parent as AECElement;
                    if (aECElement != null)
                    {
                        if (!beamTiePiece2.IsManuel(ComponentManuelFlags.copied))
                        {
                            if (!beamTiePiece2.IsManuel(ComponentManuelFlags.geometrical))
                            {
                                if (!beamTiePiece2.IsManuel(ComponentManuelFlags.transformed))
                                {
                                    if (!beamTiePiece2.IsManuel(ComponentManuelFlags.rotated))
                                    {
                                        aECElement.RemoveChildElement(beamTiePiece2, false);
                                    }
                                }
                            }
                        }
                    }
                }
                return baseObjectCollList;
            }
            catch (Exception ex2)
            {
                Logging.Log(this, ex2.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Handles each crease in the roof separately: its candidate trimmer joints are those
        /// returned by the helper that report IsTiePieceTrimmer. The trimmer rays are those whose
        /// TrimmerPlacement names this crease.
        /// </summary>
        public void TiePiecesInsertTrimmerJoists(RayXYZArray trimmerAxArray)
        {
            try
            {
                foreach (BaseRoofCrease roofCrease in this.roof.FindChildren(typeof(BaseRoofCrease), true))
                {
                    BaseObjectCollList baseObjectCollList = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(roofCrease, typeof(BeamTrimmerJoint), true);
                    BaseObjectCollList baseObjectCollList2 = new BaseObjectCollList();
                    foreach (BeamTrimmerJoint beamTrimmerJoint in baseObjectCollList)
                    {
                        if (beamTrimmerJoint.IsTiePieceTrimmer)
                        {
                            baseObjectCollList2.Add(beamTrimmerJoint);
                        }
                    }
                    RayXYZArray rayXYZArray = new RayXYZArray();
                    foreach (RayXYZ rayXYZ in trimmerAxArray.Rays)
                    {
                        A.TrimmerPlacement trimmerAxisInfo = rayXYZ.Tag as A.TrimmerPlacement;
                        if (trimmerAxisInfo != null)
                        {
                            if (trimmerAxisInfo.Crease.Equals(roofCrease))
                            {
                                rayXYZArray.Add(rayXYZ);
                            }
                        }
                    }
                    if (rayXYZArray.Count > 0)
                    {
                        // The candidate list is passed by ref, and any joint still in it after the
                        // call is removed from the crease below. With no rays for this crease,
                        // every candidate is removed.
                        this.TrimmerCreateTiePieces(roofCrease, rayXYZArray, ref baseObjectCollList2);
                    }
                    foreach (BeamTrimmerJoint beamTrimmerJoint2 in baseObjectCollList2)
                    {
                        roofCrease.RemoveChildElement(beamTrimmerJoint2, false);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns the NC node attached to the edge if its Typ matches. Otherwise it returns the
        /// node on the edge's neighbour if that Typ matches, and null when neither does or any link
        /// in the chain is missing.
        /// </summary>
        private NcNode TiePieceGetNcNode(GarmeZoEdge redge, int ncNodeType)
        {
            try
            {
                GarmeZoEdgeInfo edgeInfo = redge.Info;
                if (edgeInfo == null)
                {
                    return null;
                }
                NcNode ncNode = edgeInfo.NcComponent as NcNode;
                if (ncNode != null)
                {
                    if (ncNode.Typ == ncNodeType)
                    {
                        return ncNode;
                    }
                }
                GarmeZoEdge neighbourEdge = edgeInfo.NeighbourEdge;
                if (neighbourEdge == null)
                {
                    return null;
                }
                edgeInfo = neighbourEdge.Info;
                if (edgeInfo == null)
                {
                    return null;
                }
                ncNode = (edgeInfo.NcComponent as NcNode);
                if (ncNode != null && ncNode.Typ == ncNodeType)
                {
                    return ncNode;
                }
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Finds the node of type 10019 on the edge or its neighbour. It intersects the node's two
        /// side rays, at plus and minus half its sizeY, with the base page's XZ plane shifted by
        /// offset times sizeY. An offset of ±0.5 therefore puts that plane on one side face of the
        /// base page.
        /// </summary>
        private bool RoofSurfaceComputeJoinLinePlanes(Vector3 p0, Vector3 p1, GarmeZoEdge redgeSrc, double offset, NcPage basePage, ref PlanePN planePtoNbyOffset)
        {
            try
            {
                NcNode ncNode = this.TiePieceGetNcNode(redgeSrc, 10019);
                if (ncNode != null)
                {
                    PlanePN planePN = new PlanePN(basePage.GetPlaneXZ(offset * basePage.sizeY));
                    NcPage ncPage = new NcPage(ncNode, eRefPageTyp.ePageVert, true);
                    RayXYZ rayXYZ = new RayXYZ(ncPage.GetRay(-0.5 * ncPage.sizeY, 0.0));
                    RayXYZ rayXYZ2 = new RayXYZ(ncPage.GetRay(0.5 * ncPage.sizeY, 0.0));
                    Vector3 vector;
                    if ((vector = rayXYZ.InterSection(planePN)) != null)
                    {
                        Vector3 vector2;
                        if ((vector2 = rayXYZ2.InterSection(planePN)) != null)
                        {
                            Vector3 pos = new Vector3(vector);
                            // Of the two intersections, the one with the smaller plumb parameter
                            // along p0 to p1 is kept, which is the point lying earlier from p0
                            // toward p1.
                            double lambdaPlumb = Vector3.GetLambdaPlumb(p0, p1, vector);
                            if (Vector3.GetLambdaPlumb(p0, p1, vector2) < lambdaPlumb)
                            {
                                pos = vector2;
                            }
                            // The normal is p1 - pos turned by 90 degrees in the XY plane with z
                            // dropped. Example: p1 - pos = (3, 4, 2) gives (-4, 3, 0), normalised
                            // to (-0.8, 0.6, 0).
                            Vector3 vector3 = p1 - pos;
                            planePtoNbyOffset = new PlanePN(pos, Vector3.Normalize(new Vector3(-vector3.y, vector3.x, 0.0)));
                            return true;
                        }
                    }
                }
                // False leaves the plane untouched and tells the caller to use its own fallback
                // plane, as TiePiecesSortAxForJoint does.
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        private void TiePiecesSortAxForJoint(bool dir, NcNode boughTie, Vector3 laP0, Vector3 laP1, ref GarmeZoEdge redgeSrc, ref GarmeZoEdge redgeNgb, ref RayXYZ rayFirLeft, ref RayXYZ raySecRight, ref PlanePN planeJointPtoN1, ref PlanePN planeJointPtoN2)
        {
            // Both rays are expressed in the local frame running from laP0 to laP1, built before
            // any swap for dir. Their smallest local y decides the order.
            Matrix34 matrix = Matrix34.Invert(Matrix34.FromTwoPoints(laP0, laP1));
            Vector3 vector = matrix.MultPoint(rayFirLeft.Org);
            Vector3 vector2 = matrix.MultPoint(rayFirLeft.Org + rayFirLeft.Dir);
            Vector3 vector3 = matrix.MultPoint(raySecRight.Org);
            Vector3 vector4 = matrix.MultPoint(raySecRight.Org + raySecRight.Dir);
            // If the second ray reaches a lower local y, the edges and rays are swapped together,
            // so rayFirLeft and redgeSrc always belong to the ray with the lower minimum y.
            if (Util.Min(vector3.y, vector4.y) < Util.Min(vector.y, vector2.y))
            {
                GarmeZoEdge garmeZoEdge = redgeSrc;
                redgeSrc = redgeNgb;
                redgeNgb = garmeZoEdge;
                RayXYZ rayXYZ = rayFirLeft;
                rayFirLeft = raySecRight;
                raySecRight = rayXYZ;
            }
            // laP0 and laP1 are value parameters, so reversing them only changes the direction
            // passed to the plane computation below and is not seen by the caller.
            if (!dir)
            {
                Vector3 vector5 = laP0;
                laP0 = laP1;
                laP1 = vector5;
            }
            NcPage basePage = new NcPage(boughTie, eRefPageTyp.ePageVert, true);
            // The first joint plane uses the source edge on the -0.5 side and the second uses the
            // neighbour edge on the +0.5 side. When no suitable edge node is found, each falls
            // back to a vertical plane through its ray's midpoint, normal to the ray's horizontal
            // direction.
            if (!this.RoofSurfaceComputeJoinLinePlanes(laP0, laP1, redgeSrc, -0.5, basePage, ref planeJointPtoN1))
            {
                planeJointPtoN1 = new PlanePN(rayFirLeft.Org + rayFirLeft.Dir * 0.5, Vector3.Normalize(new Vector3(-rayFirLeft.Dir.y, rayFirLeft.Dir.x, 0.0)));
            }
            if (!this.RoofSurfaceComputeJoinLinePlanes(laP0, laP1, redgeNgb, 0.5, basePage, ref planeJointPtoN2))
            {
                planeJointPtoN2 = new PlanePN(raySecRight.Org + raySecRight.Dir * 0.5, Vector3.Normalize(new Vector3(-raySecRight.Dir.y, raySecRight.Dir.x, 0.0)));
            }
        }
    }
}
