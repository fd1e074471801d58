/*
 * Defines the extruded rafter beam and ties it to the roof it belongs to. Unless the rafter is
 * flagged as geometrically manual, UpdateModified rebuilds its node from the roof's static
 * structure when linked properties or constructional elements change. GetTopRays inserts the beam
 * node into a separate tree, keeps only cut clients there, and searches the resulting solids for
 * the two top edges, which feed the measurement line. During copy and paste, the original's parent
 * roof surface travels in tempCopyPasteParentSurface from PrepareForCopying through
 * PrepareForPasting. The first non-reactive PlacementChanged event then attaches the pasted rafter
 * to that surface and clears the field.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Diagnostics;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Text;

using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyAEC.Elements;

using Brivelin.CyGUI.Base;

using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// BeamRafter ist der geextrudierte Sparrenbeam.
    /// </summary>
    [Serializable]
    public class BeamRafter : BaseNcBeam, IItemTextProvider
    {
        /// <summary>
        /// Holds the roof surface of the rafter this one was copied from. It is set during copy,
        /// shared during paste, and cleared in UpdateModified once the rafter has been added to
        /// that surface.
        /// </summary>
        private BaseRoofSurface tempCopyPasteParentSurface;

        /// <summary>
        /// Construktor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="properties"></param>
        public BeamRafter(Document doc, BaseNcBeamProperties properties) : base(doc, properties)
        {
        }

        /// <summary>
        /// Construktor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="properties"></param>
        /// <param name="cloneVisuMat"></param>
        public BeamRafter(Document doc, BaseNcBeamProperties properties, bool cloneVisuMat) : base(doc, properties, cloneVisuMat)
        {           
        }

        /// <summary>
        /// Zur Erstellung von AutoBeams.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="globalMatrix"></param>
        /// <param name="axisLen"></param>
        /// <param name="properties"></param>
        public BeamRafter(Document doc, Matrix34 globalMatrix, double axisLen, BaseNcBeamProperties properties)
            : base(doc, globalMatrix, axisLen, properties)
        {
            // The base constructor has already built the beam from the matrix and length. The name
            // is then overwritten with a resource string, and the node gets this class's type
            // code.
            this.BeamProperties.Name = ResourceHelper.GetString(A.SL.L(195641));
            this.Bough.Typ = 10006;
        }

        /// <summary>
        /// BeamSparren Kopierkonstruktor.
        /// </summary>
        /// <param name="src"></param>
        /// <returns></returns>
        public BeamRafter(BeamRafter src) : base(src)
        {
        }

        /// <summary>
        /// Ctor. für die Deserialisierung.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public BeamRafter(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// GetObjectData für die Serialisierung.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Clone-Pattern.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            BeamRafter rafter = new BeamRafter(this);
            rafter.objectGuid = Guid.NewGuid();
            return rafter;
        }

        /// <summary>
        /// CloneUndo-Pattern.
        /// </summary>
        /// <returns></returns>
        public override object CloneUndo()
        {
            return new BeamRafter(this);
        }

        /// <summary>
        /// Only the Lower case has its own resource string; every other case returns the default
        /// name.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Lower:
                    return ResourceHelper.GetString(A.SL.L(192568));
            }
            return ResourceHelper.GetString(A.SL.L(192541));
        }

        /// <summary>
        /// Setzen der Linked-Delegates.
        /// </summary>
        /// <param name="reason"></param>
        public override void InitDelegates(Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            base.InitDelegates(reason);
        }

        /// <summary>
        /// Builds a rafter from the tool's document, foil and undo text. The properties are cloned
        /// first, so the rafter is not given the caller's instance, and a clone that is not
        /// BaseNcBeamProperties ends the method silently.
        /// </summary>
        public static void CreateAndInsert(ToolMulti3D theTool, BaseNcBeamProperties properties)
        {
            try
            {
                Document doc = theTool.Document;
                BFoil parentFoil = theTool.FoilRef;
                String undoDesc = theTool.UndoTextRef;

                BaseNcBeamProperties copyBaseProperties = properties.Clone() as BaseNcBeamProperties;
                if (copyBaseProperties == null)
                {
                    return;
                }
                BeamRafter rafter = new BeamRafter(doc, copyBaseProperties, true);
                if (rafter != null) 
                {
                    // Once the dialog is confirmed, a second rafter is built from the same
                    // property clone, its solids are constructed, and it is inserted under the
                    // tool's foil with the tool's undo text. A cancelled dialog inserts nothing.
                    if (DialogResult.OK == rafter.ShowDialog(CyCore.Application.MDIParent as IWin32Window))
                    {
                        rafter = new BeamRafter(doc, copyBaseProperties, true);
                        rafter.ConstructSolidGeometry();
                        doc.Insert(rafter, parentFoil, undoDesc);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged without an object, since the method is static.
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }
     
        /// <summary>
        /// Finds the top edges on both sides of the rafter. Both out values start null, and the
        /// method returns true only when both edges were found.
        /// </summary>
        public bool GetTopRays(out RayXYZ rayLeft, out RayXYZ rayRight)
        {
            rayLeft = rayRight = null;
            try
            {
                // The viewer page supplies the cross-section sizes. Rays at y = ±0.5·sizeY and z =
                // +0.5·sizeZ run along the two top corners; for example, with sizeY 0.08 the y
                // offsets are +0.04 and -0.04.
                NcPage page = new NcPage(this.Bough, Brivelin.CyNcStruct.eRefPageTyp.RPT_VIEWER);
                // Strahl zur Vordeckung-Oberkante.
                RayXYZ ray11 = page.GetRay(+0.5 * page.sizeY, +0.5 * page.sizeZ);
                // Strahl zur Rückdeckung-Oberkante.
                RayXYZ ray21 = page.GetRay(-0.5 * page.sizeY, +0.5 * page.sizeZ);
                // Ebene durch die Vordeckung-Oberkante.
                Plane plane = new Plane(page.matrix.MultNormal(new Vector3(0.0, 0.0, 1.0)), ray11.Org);
                // In einem eigenen Baum arbeiten.
                NcTree tree = new NcTree();
                // The beam node is inserted into a separate tree so that the pruning below works
                // on that tree.
                NcNode rafterNode = tree.Root.InsertBough(this.Bough);

                // Alle Beams von Node entfernen außer Cutbeams!
                NcBaseObjCollection cutNodes = new NcBaseObjCollection();
                // Clients that are not cut nodes are collected first and removed in a second loop.
                // Removing them inside the first loop would change Clients while it is being
                // enumerated.
                foreach (NcNode client in rafterNode.Clients)
                {
                    if (!client.CNC_IsCutNode())
                    {
                        cutNodes.Add(client);
                    }
                }

                foreach (NcNode cutNode in cutNodes) 
                {
                    rafterNode.Clients.Remove(cutNode);
                }

                // Einen Solidbaum aufbauen.
                SolidObjCollection soliObjs = tree.CreateSolids(null);
                // Without any solid there is nothing to search, so the method reports failure.
                if (soliObjs == null || soliObjs.Count < 1) return false;            
                // z0 is shared by reference across every LineAboutLine call below.
                double z0 = 0.0;
                foreach (SolidObj soliObj in soliObjs) 
                {
                    // Faces are taken relative to the plane through the left top edge, and only
                    // the first contour of each face polygon is walked.
                    foreach (Poly3Ex poly in soliObj.mCySolid.GetFacesPolysPlaneSpecific(plane))
                    {
                        Poly3 contour = poly.Contours[0];
                        // Each edge joins point i to i+1 and wraps the last point back to index 0.
                        // With four points, the edges are 0-1, 1-2, 2-3 and 3-0.
                        for (int i = 0; i < contour.Points.Count; i++) 
                        {
                            int iA = i;
                            int iB = iA + 1;
                            if (iB >= contour.Points.Count) 
                            {
                                iB = 0;
                            }

                            // The endpoints are swapped so every ray starts at the lower z. This
                            // gives the edges one orientation whatever the contour's winding.
                            if (contour.Points[iB].z < contour.Points[iA].z) 
                            {
                                int iHelp = iA;
                                iA = iB;
                                iB = iHelp;
                            }
                            // Suche nach dem linken und rechten oberen Ray.
                            RayXYZ ray = new RayXYZ(true, contour.Points[iA], contour.Points[iB]);
                            // An edge lying on ray11 within 0.0001 becomes rayLeft, and one lying
                            // on ray21 becomes rayRight. A later match overwrites an earlier one.
                            if (RayXYZ.LineAboutLine(ray, ray11, 0.0001, ref z0)) 
                            {
                                rayLeft = ray;
                            }

                            if (RayXYZ.LineAboutLine(ray, ray21, 0.0001, ref z0))
                            {
                                rayRight = ray;
                            }
                        }
                    }
                }
                return rayLeft != null && rayRight != null;
            }
            catch (Exception ex)
            {
                // Any exception is logged and treated as not found.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        /// <summary>
        /// Den von oben her sichtbaren, oberen Ray für die Vermaßung herausgeben.
        /// </summary>
        public override RayXYZ GetMeasurementLineOnTop()
        {
            RayXYZ rayLeft, rayRight;
            // The left ray is preferred unless the right ray is longer by more than 1e-6. With
            // lengths 2.0 and 2.0000005, the left ray is still returned. If either edge is
            // missing, the base line is used instead.
            if (this.GetTopRays(out rayLeft, out rayRight))
            {
                if (rayLeft.Dir.Length > rayRight.Dir.Length - 1e-6)
                {
                    return rayLeft;
                }
                else
                {
                    return rayRight;
                }
            }
            return base.GetMeasurementLineOnTop();
        }

        /// <summary>
        /// Anbauen der ToggleOffsets
        /// </summary>
        /// <param name="toggleOffsets"></param>
        /// <param name="modification"></param>
        /// <returns></returns>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            Matrix34 matrix;
            Vector3 leng2d;

            // On success the list is replaced by three entries: a zero offset, then shifts of half
            // the box width along local +Y and −Y. With leng2d.y 0.1, these move the rafter by
            // 0.05 either way across its width. On failure the list is left untouched.
            if (GetBoxParameter(out matrix, out leng2d))
            {
                toggleOffsets.Clear();
                toggleOffsets.Add(new Vector3());
                int iPlusOne = toggleOffsets.Add(matrix.Origin - matrix.MultPoint(new Vector3(0.0, -0.5 * leng2d.y, 0.0)));
                int iMinusOne = toggleOffsets.Add(matrix.Origin - matrix.MultPoint(new Vector3(0.0, 0.5 * leng2d.y, 0.0)));
                return true;
            }
            return false;
        }

        /// <summary>
        /// Ist das AECSolid mutierbar.
        /// </summary>
        /// <param name="modification"></param>
        /// <returns></returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Unlike the purlin, Copy or Delete alone is not accepted. Only Stretch, Rotate,
            // Screwing, Move or Entry allows the change.
            if (FlagSet.AnyFlagsSet(modification, Modifications.Stretch | Modifications.Rotate | Modifications.Screwing))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.Move))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.Entry))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Runs on the copy. The rafter finds its own index in copies and takes the original at the
        /// same index in origs, then remembers that original's roof surface. The field is reset
        /// first, so a copy whose original has no surface carries none.
        /// </summary>
        public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
        {
            this.tempCopyPasteParentSurface = null;
            int idx = copies.IndexOf(this);
            if (idx >= 0)
            {
                BeamRafter orig = origs[idx] as BeamRafter;
                if (orig != null)
                {
                    this.tempCopyPasteParentSurface = orig.FindParent(typeof(BaseRoofSurface)) as BaseRoofSurface;
                }
            }
            return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
        }

        /// <summary>
        /// Runs on the pasted object. It pairs with the copy at the same index and fills whichever
        /// side lacks a surface from the other. When both already hold one, neither is changed.
        /// </summary>
        public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
        {
            int idx = pasteObjects.IndexOf(this);
            if (idx >= 0)
            {
                BeamRafter copy = copyObjects[idx] as BeamRafter;
                if (copy != null)
                {
                    if (this.tempCopyPasteParentSurface == null)
                    {
                        this.tempCopyPasteParentSurface = copy.tempCopyPasteParentSurface;
                    }
                    else if (copy.tempCopyPasteParentSurface == null)
                    {
                        copy.tempCopyPasteParentSurface = this.tempCopyPasteParentSurface;
                    }
                }
            }
            return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
         }

        /// <summary>
        /// Zurückgeben einer möglichen Einschränkung für eine anstehende Mutation.
        /// </summary>
        /// <param name="tool"></param>
        /// <param name="modification"></param>
        /// <returns></returns>
        public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
        {
            // Übergeordnete Dachfläche ermitteln.
            BaseRoofSurface roofSurface = this.FindParent(typeof(BaseRoofSurface)) as BaseRoofSurface;
            // Inside a roof surface, mutations are restricted by a constraint built from this
            // rafter and that surface. Elsewhere the base constraint applies.
            if (roofSurface != null)
            {
                return new RoofSurfaceToolConstraint(this, roofSurface);
            }
            return base.GetMutationConstraint(tool, modification);
        }

        /// <summary>
        /// Ausgabe eines Cursors für eine Mutation.
        /// </summary>
        /// <param name="modification"></param>
        /// <param name="tool"></param>
        /// <param name="refPoint"></param>
        /// <returns></returns>
        public override CyCore.Cursors.Cursor GetMutationCursor(Modifications modification, Tool tool, Vector3 refPoint)
        {
            // Every kind of mutation uses the same base-object cursor at the reference point.
            return new CursorBaseObject(tool, this, refPoint);
        }

        /// <summary>
        /// Zusätzliche 2d-Darstellung URAUSFÜHRUNG.
        /// </summary>
        /// <param name="viewMan"></param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // The base representation is inserted first, and the lettering event is raised
                // only for section views.
                base.Insert2DRep(viewMan);

                // Beschriftung.
                if (viewMan is CyCore.ViewManSection)
                {
                    AECEvents.FireOnRafterLettering(this, new AECEventArgs(viewMan, eAECEventArgsDescription.eInsertedRep2D));
                }
            }
            catch (Exception ex)
            {
                // A failure is logged at debug level and leaves whatever the base had already
                // inserted.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
      }
      
        /// <summary>
        /// Baut die Sparrengeometrie aus der statischen Struktur des Dachs neu auf.
        /// </summary>
        internal void UpdateGeometryFromRoof()
        {
            try
            {
                // A geometrically manual rafter keeps its own geometry, so manual edits survive
                // roof changes.
                if (IsManuel(ComponentManuelFlags.geometrical))
                {
                    return;
                }

                BaseRoofCrease roofCrease = this.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                if (roofCrease != null)
                {
                    // A static structure is created for the roof shape above the crease and asked
                    // for rafter rays for a list that holds only this rafter. The crease's surface
                    // parameters and current matrix are recalculated first, so the rays use the
                    // crease's present state.
                    RoofStaticalStructure structure = new RoofStaticalStructure(roofCrease.FindParent(typeof(BaseRoofShape)) as CyAEC.Elements.Roof.AECRoofElement);
                    BaseObjectCollList sparren = new BaseObjectCollList();
                    sparren.Add(this);
                    roofCrease.ComputeRoofSurfaceParameters();
                    roofCrease.CalcCurrentMatrix();
                    RayXYZArray raysCenter = structure.ComputeRoofRafter(roofCrease, sparren);
                    // The first ray's tag carries the computed node, which becomes this rafter's
                    // Bough under a fresh tree root. With no rays the old geometry stays. Solids
                    // are not rebuilt here, so callers run ConstructSolidGeometry themselves where
                    // needed.
                    if (raysCenter.Rays.Count > 0)
                    {
                        A.RafterPlacement rayTag = raysCenter.Item(0).Tag as A.RafterPlacement;
                        NcTree tree = new NcTree();
                        this.Bough = tree.Root.AddClient(rayTag.Node);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
         }

        /// <summary>
        /// BeamSparren aktualisieren.
        /// </summary>
        /// <param name="eventArgs"></param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                // Only events sent by an AECNcNodeElement are dispatched here. The base handler
                // runs afterwards for every event that reaches it without an exception.
                if (eventArgs.Sender is AECNcNodeElement)
                {
                    switch (eventArgs.Description)
                    {
                        case Brivelin.CyCore.BaseObjectEventDescription.LinkPropertyChanged:
                            {
                                // Den Überhang beibehalten.
                                int crosssectionTyp = -1;
                                Matrix34 relativeMatrix = null;
                                // When the cross-section reports a reference type other than
                                // minusX_minusY, and that type is not negative, the axis is moved
                                // to minusX_minusY. The node is then shifted by the difference of
                                // the two centre movements, so the body stays where it was while
                                // its reference corner changes.
                                if (this.BeamProperties.GetCrosssectionInfo(out crosssectionTyp, out relativeMatrix))
                                {
                                    if (crosssectionTyp != (int)enumNodeWaypointIndex.minusX_minusY && crosssectionTyp >= 0)
                                    {
                                        Vector3 centerOffsetMinusXminusY = this.BeamProperties.GetCrosssectionCenterMovement((int)enumNodeWaypointIndex.minusX_minusY);
                                        Vector3 centerOffsetCrosssection = this.BeamProperties.GetCrosssectionCenterMovement(crosssectionTyp);
                                        Vector3 diff = centerOffsetMinusXminusY - centerOffsetCrosssection;
                                        AECNcNodeElement.MoveAxis(this.Bough, (int)enumNodeWaypointIndex.minusX_minusY);
                                        this.Bough.TransformCoordinates(true, Matrix34.Translation(diff.x, diff.y, diff.z) * this.Bough.Matrix);
                                    }
                                }

                                // The node is rebuilt from the roof, but this case does not
                                // reconstruct the solids, unlike ConstructionalElementChanged.
                                this.UpdateGeometryFromRoof();
                            }
                            break;
                        case Brivelin.CyCore.BaseObjectEventDescription.ConstructionalElementChanged:
                            {
                                // A geometrically manual rafter skips both the roof update and the
                                // solid rebuild.
                                if (this.IsManuel(ComponentManuelFlags.geometrical))
                                {
                                    break;
                                }

                                this.UpdateGeometryFromRoof();
                                this.ConstructSolidGeometry();
                                break;
                            }
                        case Brivelin.CyCore.BaseObjectEventDescription.PlacementChanged:
                            // The surface remembered from paste is used on the first non-reactive
                            // PlacementChanged event. The rafter is added to it as a child and the
                            // field is cleared, so later placement changes do not attach it again.
                            if (this.tempCopyPasteParentSurface != null)
                            {
                                if (eventArgs.Reactive == false)
                                {
                                    this.tempCopyPasteParentSurface.AddChildElement(this, false);
                                    this.tempCopyPasteParentSurface = null;
                                }
                            }
                            break;
                    }
                }
                base.UpdateModified(eventArgs);
            }
            catch (Exception ex)
            {
                // Any exception, including one from the base handler, is only logged.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Aufbau der 3D-Darstellung URAUSFÜHRUNG.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            // Without a Bough, building the solids does nothing.
            if (this.Bough != null)
            {
                base.ConstructSolidGeometry();
            }
        }

        /// <summary>
        /// Draw-Typ.
        /// </summary>
        public override eBeamDrawingType BeamDrawingType
        {
            get
            {
                return eBeamDrawingType.eBeamRafter;
            }
        }
    }
}
