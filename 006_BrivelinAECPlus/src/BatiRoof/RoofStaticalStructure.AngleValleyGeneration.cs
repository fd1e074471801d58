/*
 * Creates and updates the angle, valley and valley-board beams of a roof and the trimmer-joint
 * beams tied to reference rays. GenerateAngleAndValley turns active, typed edges of the roof
 * surfaces into new beam elements, each with its own structure tree moved up to the roof level.
 * PrepareAngleAndValley then matches the existing beams to the rays from CollectEdgeRays and
 * builds or reuses their structure nodes. It then places saw cuts, moves fresh nodes to roof level
 * and rebuilds the solids, in separate passes. The edge's Info.NcComponent, the beam's Tag and the
 * Tag on EdgeCoords.p1 carry the links between those passes. The trimmer-joint and truss helpers
 * work on rays whose Tag objects link them to beams or nodes.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyAEC.Elements.Roof;         // Roof Definitions
using Brivelin.PrilaZo;

// Components
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.BatiRoof;


namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        #region Area between Angle or Valley and Board or Valley Board

        /// <summary>
        /// Runs the same matching for two families: BeamAngleValley against the angle rays, then
        /// BeamValleyBoard against the valley rays. Each family goes through four passes over one
        /// shared list: match to an edge, attach a structure node, place edge saws, and move the
        /// node and rebuild the solid. The passes must run in this order, because each one reads
        /// the Tag values the previous pass wrote.
        /// </summary>
        internal void PrepareAngleAndValley(Brivelin.CyGUI.CyProgressDialog progress)
        {
            try
            {
                // CollectEdgeRays fills both arrays. If it returns false, the method leaves
                // without touching any beam or board.
                Brivelin.CyNcStruct.Lib3D.RayXYZArray atypAngle, atypValley;
                if (CollectEdgeRays(out atypAngle, out atypValley) == false)
                {
                    return;
                }

                // The search includes nested children, so beams held inside sub-elements of the
                // roof are found too.
                Brivelin.CyCore.Collections.BaseObjectCollList elements = this.roof.FindChildren(typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleValley), true);
                if (progress != null)
                {
                    progress.OverallText = ResourceHelper.GetString(A.SL.L(196807));
                    // The maximum comes from the ray counts, three steps per ray. Each later pass
                    // advances the value once per matched beam or board.
                    progress.OverallMaximum = 3 * (atypAngle.Count + atypValley.Count);
                }

                Brivelin.CyCore.Collections.BaseObjectCollList elementList = new Brivelin.CyCore.Collections.BaseObjectCollList();
                foreach (Brivelin.AECPlus.Elements.Beams.BeamAngleValley itemBeam in elements)
                {
                    // A beam is matched only against the angle rays here, whatever kind of beam it
                    // is.
                    GarmeZo.GarmeZoEdge edge = this.FindNearestEdge(itemBeam.EdgeCoords, atypAngle, null);
                    if (edge != null)
                    {
                        // The found edge is parked on the first edge point so that the next pass
                        // can read it back without searching again.
                        itemBeam.EdgeCoords.p1.Tag = edge;
                        elementList.Add(itemBeam);
                    }
                    else
                    {
                        // A beam with no matching edge is flagged as manually placed in geometry.
                        // It is left out of every later pass, and the flag stays on the beam.
                        itemBeam.SetManuel(ComponentManuelFlags.geometrical);
                    }
                }

                foreach (Brivelin.AECPlus.Elements.Beams.BeamAngleValley itemBeam in elementList)
                {
                    GarmeZo.GarmeZoEdge edge = itemBeam.EdgeCoords.p1.Tag as GarmeZo.GarmeZoEdge;
                    // A beam that is not manual gets a node built from the edge geometry. A manual
                    // beam keeps its existing Bough, and that Bough is published on the edge
                    // instead.
                    if (itemBeam.IsManuel(ComponentManuelFlags.geometrical) == false)
                    {
                        // Aufgrund der vorhandenen Geometrie einen Tragwerksknoten generieren
                        Brivelin.CyNcStruct.NcNode bough = itemBeam.GetNcNode(edge);
                        // If no node can be built, neither Tag nor the edge info is set. The saw
                        // pass will then skip this beam.
                        if (bough != null)
                        {
                            itemBeam.Bough = bough;
                            itemBeam.Tag = edge;
                            // Storing the node on the edge info lets other code that walks the
                            // roof edges find the component that belongs to the edge.
                            edge.Info.NcComponent = bough;
                        }
                    }
                    else
                    {
                        // Den vorhandenen Tragwerksknoten an die Kante des Daches speichern
                        itemBeam.Tag = edge;
                        edge.Info.NcComponent = itemBeam.Bough;
                    }

                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }

                foreach (Brivelin.AECPlus.Elements.Beams.BeamAngleValley itemBeam in elementList)
                {
                    // Tag holds an edge only when the previous pass linked one. Manual beams keep
                    // their cuts, because saws are placed only for generated beams.
                    GarmeZo.GarmeZoEdge edge = itemBeam.Tag as GarmeZo.GarmeZoEdge;
                    if (edge != null)
                    {
                        if (itemBeam.IsManuel(ComponentManuelFlags.geometrical) == false)
                        {
                            this.PlaceEdgeSaws(edge, itemBeam);
                        }
                    }
                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }
                foreach (Brivelin.AECPlus.Elements.Beams.BeamAngleValley itemBeam in elementList)
                {
                    if (itemBeam.IsManuel(ComponentManuelFlags.geometrical) == false)
                    {
                        // Only generated nodes are lifted. Their current matrix is composed with a
                        // Z translation by the roof level, for example a level of 2.5 moves the
                        // node up by 2.5. Manual nodes keep their position.
                        itemBeam.Bough.TransformCoordinates(true, itemBeam.Bough.Matrix * Brivelin.CyMath.Matrix34.Translation(0, 0, this.roof.GetLevelZ()));
                    }
                    // The solid is rebuilt for every matched beam, manual ones included, so each
                    // one reflects its current node.
                    itemBeam.ConstructSolidGeometry();
                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }

                // Compute Valley Boards
                Brivelin.CyCore.Collections.BaseObjectCollList boards = this.roof.FindChildren(typeof(Brivelin.AECPlus.Elements.Beams.BeamValleyBoard), true);
                // The list is reused for the boards, so it must be cleared first, or the beams
                // would go through the board passes as well.
                elementList.Clear();
                foreach (Brivelin.AECPlus.Elements.Beams.BeamValleyBoard itemBoard in boards)
                {
                    // Unlike the beams, boards are matched with a board-specific search against
                    // the valley rays only.
                    GarmeZo.GarmeZoEdge edge = this.FindValleyBoardEdge(itemBoard, itemBoard.EdgeCoords, atypValley);
                    if (edge != null)
                    {
                        itemBoard.EdgeCoords.p1.Tag = edge;
                        elementList.Add(itemBoard);
                    }
                    else
                    {
                        itemBoard.SetManuel(ComponentManuelFlags.geometrical);
                    }
                }

                foreach (Brivelin.AECPlus.Elements.Beams.BeamValleyBoard itemBoard in elementList)
                {
                    GarmeZo.GarmeZoEdge edge = itemBoard.EdgeCoords.p1.Tag as GarmeZo.GarmeZoEdge;

                    if (itemBoard.IsManuel(ComponentManuelFlags.geometrical) == false)
                    {
                        Brivelin.CyNcStruct.NcNode bough = itemBoard.GetNcNode(edge);
                        if (bough != null)
                        {
                            itemBoard.Bough = bough;

                            // The lines to equalize are taken from the edge's parent surface. Each
                            // entry that is itself an edge is linked to the same node below, so
                            // those edges also point at this board.
                            Brivelin.CyMath.Collections.Vector3List vertices = Brivelin.AECPlus.Elements.Beams.BeamValleyBoard.GetEqualizeDegreeLines(edge, edge.Info.ParentSurface);
                            if (vertices != null)
                            {
                                for (int i = 0; i < vertices.Count; i++)
                                {
                                    // Entries that are not edges are skipped.
                                    GarmeZo.GarmeZoEdge pnt = vertices[i] as GarmeZo.GarmeZoEdge;
                                    if (pnt != null)
                                    {
                                        pnt.Info.NcComponent = bough;
                                    }
                                }
                            }

                            // Den Knoten in die Info der Kante speichern
                            edge.Info.NcComponent = bough;

                            itemBoard.Tag = edge;
                        }
                    }
                    else
                    {
                        // Den vorhandenen Tragwerksknoten an die Kante des Daches speichern
                        itemBoard.Tag = edge;
                        edge.Info.NcComponent = itemBoard.Bough;
                    }

                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }

                foreach (Brivelin.AECPlus.Elements.Beams.BeamValleyBoard itemBoard in elementList)
                {
                    GarmeZo.GarmeZoEdge edge = itemBoard.Tag as GarmeZo.GarmeZoEdge;
                    if (edge != null)
                    {
                        if (itemBoard.IsManuel(ComponentManuelFlags.geometrical) == false)
                        {
                            this.PlaceEdgeSaws(edge, itemBoard);
                        }
                    }
                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }

                foreach (Brivelin.AECPlus.Elements.Beams.BeamValleyBoard itemBoard in elementList)
                {
                    if (itemBoard.IsManuel(ComponentManuelFlags.geometrical) == false)
                    {
                        itemBoard.Bough.TransformCoordinates(true, itemBoard.Bough.Matrix * Brivelin.CyMath.Matrix34.Translation(0, 0, this.roof.GetLevelZ()));
                    }
                    itemBoard.ConstructSolidGeometry();
                    if (progress != null)
                    {
                        progress.OverallValue++;
                    }
                }
            }
            catch (Exception e)
            {        
                // Any failure only logs the stack trace and ends the method. Beams already handled
                // in earlier passes keep their changes.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region Auto generate Angle or ValleyBoard over GarmeZoSurface

        /// <summary>
        /// Creates new valley boards on curved dormer surfaces, then angle and valley beams on
        /// every roof surface. The kind of each element comes from the active edge's TypeID. Each
        /// element gets cloned properties, a material, a node tree raised to the roof level, and a
        /// place under the enclosing roof section.
        /// </summary>
        internal void GenerateAngleAndValley()
        {
            try
            {   // get angle- and valley-props
                // Stored default properties are looked up per element type. When none are stored,
                // a new default set is created, so the three property objects below are never
                // null.
                Brivelin.AECPlus.Elements.Beams.BeamAngleProperties angleProps = (Brivelin.AECPlus.Elements.Beams.BeamAngleProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleValley), 0, typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleProperties));
                if (angleProps == null)
                {
                    angleProps = new Brivelin.AECPlus.Elements.Beams.BeamAngleProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleValley), true);
                }
                Brivelin.AECPlus.Elements.Beams.BeamValleyProperties valleyProps = (Brivelin.AECPlus.Elements.Beams.BeamValleyProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleValley), 0, typeof(Brivelin.AECPlus.Elements.Beams.BeamValleyProperties));
                if (valleyProps == null)
                {
                    valleyProps = new Brivelin.AECPlus.Elements.Beams.BeamValleyProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamAngleValley), true);
                }
                Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties boardProps = (Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamValleyBoard), 0, typeof(Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties));
                if (boardProps == null)
                {
                    boardProps = new Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties(typeof(Brivelin.AECPlus.Elements.Beams.BeamValleyBoard), true);
                }

                // create boards for dormer-roof-surfaces
                Brivelin.CyCore.Collections.BaseObjectCollList elements = this.roof.FindChildren(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofSurface), true);
                // This first pass looks only at curved surfaces from dormers. Only edge type 9
                // produces an element there.
                foreach (Brivelin.AECPlus.Elements.Roof.BaseRoofSurface roofSurface in elements)
                {
                    GarmeZo.GarmeZoSurface surface = roofSurface.RoofSurface;

                    if (surface != null)
                    {
                        // create boards for dormer-roof-surfaces
                        if (surface.IsCurved == true)
                        {
                            if (surface.IsFromDormer == true)
                            {
                                foreach (GarmeZo.GarmeZoEdge edge in surface.Points)
                                {
                                    GarmeZo.GarmeZoEdgeInfo info = edge.Info;
                                    if (info != null)
                                    {
                                        if (info.IsActive == true)
                                        {
                                            switch (info.TypeID)
                                            {
                                                case 9: // valley board
                                                    {
                                                        // The properties are cloned for each board, so
                                                        // boards created in one run do not share one
                                                        // properties object.
                                                        Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties props = (boardProps.Clone() as Brivelin.AECPlus.Elements.Beams.BeamValleyBoardProperties);
                                                        Brivelin.AECPlus.Elements.Beams.BeamValleyBoard board = new Brivelin.AECPlus.Elements.Beams.BeamValleyBoard(this.roof.Document, props);
                                                        if (this.roof != null)
                                                        {
                                                            // Every generated element takes its material from
                                                            // index 7 of the roof's material list.
                                                            board.CopyMaterialFrom((Brivelin.CyAEC.Materials.AECMaterial)this.roof.RoofProps.Materials[7]);
                                                        }
                                                        props.Bough.Name = ResourceHelper.GetString(A.SL.L(198148));

                                                        Brivelin.CyNcStruct.NcNode node = board.GetNcNode(edge);
                                                        if (node != null)
                                                        {
                                                            // Each board gets its own tree with the edge node as
                                                            // the root's client. The level Z is added as a
                                                            // movement, not baked into the coordinates.
                                                            Brivelin.CyNcStruct.NcTree tree = new Brivelin.CyNcStruct.NcTree();
                                                            board.Bough = tree.Root.AddClient(node);
                                                            board.Bough.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(new Brivelin.CyMath.Vector3(0, 0, roof.GetLevelZ())));
                                                        }
                                                        // The board is attached to the roof section that
                                                        // contains the surface, not to the roof itself.
                                                        int z = (roofSurface.FindParent(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofSection)) as Brivelin.AECPlus.Elements.Roof.BaseRoofSection).AddChildElement(board, false);
                                                    }
                                                    break;
                                                default:
                                                    break; 
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // create angles and valleys for all roof-surfaces
                foreach (Brivelin.AECPlus.Elements.Roof.BaseRoofSurface roofSurface in elements)
                {
                    if (roofSurface.RoofSurface != null)
                    {
                        // The edges are reached through the rays, whose Tag holds the edge object.
                        foreach (Brivelin.CyNcStruct.Lib3D.RayXYZ ray in roofSurface.RoofSurface.GetEdges(true).Rays)
                        {
                            GarmeZo.GarmeZoEdge edge = ray.Tag as GarmeZo.GarmeZoEdge;
                            GarmeZo.GarmeZoEdgeInfo info = edge.Info;
                            // Every edge's component link is reset first, even for inactive or
                            // untyped edges. This drops links to components from an earlier run
                            // before new beams are made.
                            info.NcComponent = null;
                            if (info.IsActive == true)
                            {
                                // transfer edge-info to component
                                switch (info.TypeID)
                                {
                                    case 6:
                                    case 7:
                                    case 8: // valley
                                        {
                                            Brivelin.AECPlus.Elements.Beams.BeamAngleValleyProperties prop = null;
                                            // Types 6 and 7 both use the angle properties. Only
                                            // type 8 uses the valley properties.
                                            if (info.TypeID == 8)
                                            {
                                                prop = (valleyProps.Clone() as Brivelin.AECPlus.Elements.Beams.BeamValleyProperties);
                                            }
                                            else
                                            {
                                                prop = (angleProps.Clone() as Brivelin.AECPlus.Elements.Beams.BeamAngleProperties);
                                            }
                                            // These fixed flags and the section size from the roof
                                            // properties replace whatever the stored defaults
                                            // held. The size uses x for the width and y for the
                                            // height.
                                            prop.BotGroove = false; 
                                            prop.GroundMove = true;
                                            prop.DeepMove = false;
                                            prop.Width  = this.roof.RoofProps.SizeHipValleyRafter.x;
                                            prop.Height = this.roof.RoofProps.SizeHipValleyRafter.y;

                                            // The name is picked by the IsValley flag of the
                                            // cloned properties, not by the TypeID directly.
                                            if (prop.IsValley == false)
                                            {
                                                prop.Bough.Name = ResourceHelper.GetString(A.SL.L(191606));
                                            }
                                            else
                                            {
                                                prop.Bough.Name = ResourceHelper.GetString(A.SL.L(198208));
                                            }
                                            Brivelin.AECPlus.Elements.Beams.BeamAngleValley beam = new Brivelin.AECPlus.Elements.Beams.BeamAngleValley(this.roof.Document, prop);

                                            if (this.roof != null)
                                            {
                                                beam.CopyMaterialFrom((Brivelin.CyAEC.Materials.AECMaterial)this.roof.RoofProps.Materials[7]);
                                            }

                                            Brivelin.CyNcStruct.NcNode node = beam.GetNcNode(edge);
                                            if (node != null)
                                            {
                                                Brivelin.CyNcStruct.NcTree tree = new Brivelin.CyNcStruct.NcTree();
                                                beam.Bough = tree.Root.AddClient(node);
                                                beam.Bough.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(new Brivelin.CyMath.Vector3(0, 0, roof.GetLevelZ())));
                                            }                                           
                                            int z = (roofSurface.FindParent(typeof(Brivelin.AECPlus.Elements.Roof.BaseRoofSection)) as Brivelin.AECPlus.Elements.Roof.BaseRoofSection).AddChildElement(beam, false);
                                        }
                                        break;
                                    default:
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Walks the rays, each tagged with a TrimmerJointReference. A ray that names an earlier
        /// joint gets that joint rebuilt from the reference edge and node. That joint is then
        /// removed from pElementList, so afterwards the list holds only joints that no ray reused.
        /// Any other ray gets a new joint with default properties for its beam type, added under
        /// paElement.
        /// </summary>
        internal static void CreateTrimmerJointList(Brivelin.CyAEC.Elements.AECElement paElement, Brivelin.CyNcStruct.Lib3D.RayXYZArray rayArray, ref Brivelin.CyCore.Collections.BaseObjectCollList pElementList)
        {
            for (int i = 0; i < rayArray.Count; i++)
            {
                // es muss festgestellt werden, ob es den schon vorher gab

                CyNcStruct.Lib3D.RayXYZ pRay = rayArray.Item(i);
                TrimmerJointReference pGaubenRefVerweiss = pRay.Tag as TrimmerJointReference;   // es gibt die verweiss zum element

                if (pGaubenRefVerweiss.mpPreviousTrimmerJoint != null)
                {// es gab den schon vorher, dann wird der Alte Verwendet
                    AECPlus.Elements.Beams.BeamTrimmerJoint pBeam = pGaubenRefVerweiss.mpPreviousTrimmerJoint as AECPlus.Elements.Beams.BeamTrimmerJoint;

                    pBeam.CreateTrimmerGeometry(pGaubenRefVerweiss.mpEdge);   // die Uurspruengliche Kante wird geizeichnet.

                    CyNcStruct.NcTree tree = new CyNcStruct.NcTree();
                    // A new tree is made for each reused joint, with the reference's node as the
                    // root's client. This replaces the joint's previous Bough.
                    pBeam.Bough = tree.Root.AddClient(pGaubenRefVerweiss.mpNcComponent);

                    pBeam.ConstructSolidGeometry();

                    pElementList.Remove(pBeam);
                    continue;
                }
                else
                {
                    AECPlus.Elements.Beams.BaseNcBeamProperties beamProperties = new AECPlus.Elements.Beams.BaseNcBeamProperties(AECPlus.Elements.Beams.BeamTrimmerJoint.GetDefaultProperties(paElement, pGaubenRefVerweiss.mpBeamType), pGaubenRefVerweiss.mpNcComponent);
                    AECPlus.Elements.Beams.BeamTrimmerJoint pBeam = new AECPlus.Elements.Beams.BeamTrimmerJoint(paElement.Document, beamProperties);

                    pBeam.Document = paElement.Document;
                    // For new joints the solid is built before the trimmer geometry. In the reuse
                    // branch the order is the other way round.
                    pBeam.ConstructSolidGeometry();

                    pBeam.CreateTrimmerGeometry(pGaubenRefVerweiss.mpEdge);

                    int nIndex = paElement.AddChildElement(pBeam, false);
                }
            }
        }

        /// <summary>
        /// Reuses joints by position rather than by reference. Ray i rebuilds list element i, and
        /// rays past the end of the list get new joints. For example, with 3 rays and 2 listed
        /// joints, rays 0 and 1 reuse them and ray 2 creates one. The list is not changed, and
        /// extra list entries beyond the ray count are left untouched.
        /// </summary>
        internal static void CreateTrimmerJointList(Brivelin.CyAEC.Elements.AECElement paElement, Brivelin.CyNcStruct.Lib3D.RayXYZArray rayArray, Brivelin.CyCore.Collections.BaseObjectCollList pElementList)
        {
            for (int i = 0; i < rayArray.Count; i++)
            {
                TrimmerJointReference pGaubenRefVerweiss = rayArray.Item(i).Tag as TrimmerJointReference;

                if (i < pElementList.Count)
                {// vorhandenes Element wiederverwenden
                    AECPlus.Elements.Beams.BeamTrimmerJoint pBeam = pElementList[i] as AECPlus.Elements.Beams.BeamTrimmerJoint;

                    pBeam.CreateTrimmerGeometry(pGaubenRefVerweiss.mpEdge);

                    CyNcStruct.NcTree tree = new CyNcStruct.NcTree();
                    pBeam.Bough = tree.Root.AddClient(pGaubenRefVerweiss.mpNcComponent);

                    pBeam.ConstructSolidGeometry();
                }
                else
                {
                    AECPlus.Elements.Beams.BaseNcBeamProperties beamProperties = new AECPlus.Elements.Beams.BaseNcBeamProperties(AECPlus.Elements.Beams.BeamTrimmerJoint.GetDefaultProperties(paElement, pGaubenRefVerweiss.mpBeamType), pGaubenRefVerweiss.mpNcComponent);
                    AECPlus.Elements.Beams.BeamTrimmerJoint pBeam = new AECPlus.Elements.Beams.BeamTrimmerJoint(paElement.Document, beamProperties);

                    pBeam.Document = paElement.Document;
                    pBeam.ConstructSolidGeometry();

                    pBeam.CreateTrimmerGeometry(pGaubenRefVerweiss.mpEdge);

                    int nIndex = paElement.AddChildElement(pBeam, false);
                }
            }
        }
        #endregion

        /// <summary>
        /// Builds a beam node under the level node along the ray, with the section's x and y as its
        /// dimensions and the roof's rafter material. It returns null for a null ray, for a ray
        /// whose direction length is 0.1 or less (a length of 0.05 gives null), or when no node is
        /// created.
        /// </summary>
        private Brivelin.CyNcStruct.NcNode CreateBeamTrussNode(string paKnotenName, Brivelin.CyNcStruct.NcNode pBoardNodeLevel, Brivelin.CyNcStruct.Lib3D.RayXYZ prPartRayXYZ, Brivelin.CyMath.Vector2 rpPartSection, int pnTrussTyp)
        {
            if (prPartRayXYZ == null)
            {
                return null;
            }
            
            if (prPartRayXYZ.Dir.Length > 0.1)
            {
                Brivelin.CyNcStruct.NcNode pTrussRafterNode = pBoardNodeLevel.CreateBeamNode(false, paKnotenName, prPartRayXYZ, Brivelin.CyNcStruct.eAxisPosture.YMajor, rpPartSection.x, rpPartSection.y, this.roof.MatRafter);
                if (pTrussRafterNode != null)
                {
                    pTrussRafterNode.Typ = pnTrussTyp;
                    // The node and the ray are linked both ways: the node's Tag holds the ray, and
                    // the ray's origin Tag holds the node.
                    pTrussRafterNode.Tag = prPartRayXYZ;
                    prPartRayXYZ.Org.Tag = pTrussRafterNode;
                    return pTrussRafterNode;
                }
            }
            return null;
        }

        /// <summary>
        /// Reports whether the ray's 2D line crosses the border of any polygon in the list. It
        /// stops at the first polygon whose clipping gives at least one segment. A null or empty
        /// clip result counts as no crossing, and an empty list gives false.
        /// </summary>
        private bool IsCollision(Brivelin.CyNcStruct.Lib3D.RayXYZ pRay, Brivelin.CyMath.Collections.Poly2List pPoly2List)
        {
            Brivelin.CyMath.Geo2D.Line2 l2 = new Brivelin.CyMath.Geo2D.Line2(new Brivelin.CyMath.Vector2(pRay.Org), new Brivelin.CyMath.Vector2(pRay.End));
            // Check, if the line do really intersect a polygon border
            foreach (Brivelin.CyMath.Geo2D.Poly2 polyLoop in pPoly2List)
            {
                // Make line clipping. Do not clip the border
                Brivelin.CyMath.Collections.Line2List clip = polyLoop.CreateClippedLines(l2, true);
                if (clip != null)
                {
                    if (clip.Count > 0)
                    {
                        // The line do really intersect a loop border. There is
                        // no "best" rule, which polygon is the right one
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the ray, if for every polygon at least one of its end points lies inside; otherwise null.
        /// </summary>
        private Brivelin.CyNcStruct.Lib3D.RayXYZ IsCollisionFittingPoly2Line(Brivelin.CyNcStruct.Lib3D.RayXYZ pRay, Brivelin.CyMath.Collections.Poly2List pPoly2List)
        {
            // With an empty polygon list the loop never runs, so any non-null ray is returned
            // unchanged.
            if (pRay == null)
            {
                return null;
            }
            Brivelin.CyMath.Vector2 VecStart = new CyMath.Vector2(pRay.Org);
            Brivelin.CyMath.Vector2 VecEnd = new CyMath.Vector2(pRay.End);

            foreach (Brivelin.CyMath.Geo2D.Poly2 poly in pPoly2List)
            {
                if (poly.IsPointInside(VecStart) == false)
                {
                    if (poly.IsPointInside(VecEnd) == false)
                    {
                        return null;
                    }
                }
            }

            return pRay;
        }

        /// <summary>
        /// Finds the first trimmer joint in the collection that refers to pElement and whose Bough
        /// has an attribute value equal to the level node's value under the same key. That joint's
        /// width and height are written onto the level node. A null level node, or no matching
        /// joint, leaves the level node unchanged.
        /// </summary>
        private void HangeTrimmerJoinUp(Brivelin.CyAEC.Elements.AECElement pElement, Brivelin.CyCore.Collections.BaseObjectCollList pCollBeams, Brivelin.CyNcStruct.NcNode pBoardNodeLevel)
        {
            try
            {
                if (pBoardNodeLevel == null)
                {
                    return;
                }

                // The foreach casts every item to a trimmer joint. A failed cast or any other
                // exception lands in the empty catch, which ends the method without any report.
                foreach (AECPlus.Elements.Beams.BeamTrimmerJoint pBeam in pCollBeams)
                {
                    if (pBeam.HasReferenceToReplacement(pElement))
                    {
                        Brivelin.CyNcStruct.NcAttribute ncBoardPptRef = pBeam.Bough.Attributes.Find(A.SL.L(216970));
                        Brivelin.CyNcStruct.NcAttribute ncLevelAttrRef = pBoardNodeLevel.Attributes.Find(A.SL.L(216970));
                        if (ncBoardPptRef != null && ncLevelAttrRef != null)
                        {
                            if (ncBoardPptRef.mVal == ncLevelAttrRef.mVal)
                            {
                                pBoardNodeLevel.SetParaDouble(A.SL.L(199125), pBeam.BeamProperties.Width);
                                pBoardNodeLevel.SetParaDouble(A.SL.L(199130), pBeam.BeamProperties.Height);
                                // Only the first matching joint is applied. Later joints with the
                                // same attribute value are ignored.
                                return;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }
    }
}
