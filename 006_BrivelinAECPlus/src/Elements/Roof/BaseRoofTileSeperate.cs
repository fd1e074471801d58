/*
 * Keeps the tile separator lines of one roof crease. ConstructSolidGeometry clips one ray per axis
 * distance from RoofTileSeperateProperties against each roof surface of the parent BaseRoofCrease,
 * and stores the clipped segments in global coordinates. Insert2DRep and Insert3DRep draw those
 * stored segments in top views and in a cached 3D group node. UpdateModified either replaces the
 * parent roof in the document or rebuilds only this element's lines. The static creation methods
 * run the properties dialog on a temporary instance, then create or update one separator per
 * affected crease. The lines are not serialized, so a loaded element draws nothing until
 * ConstructSolidGeometry runs.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CyAEC.Elements;

using Brivelin.MeltaBex.Public;

using Brivelin.AECPlus.GeoTools;
using Brivelin.AECPlus.Tools;

namespace Brivelin.AECPlus.Elements.Roof
{

    /// <summary>
    /// An AECElement placed as a child of a BaseRoofCrease. Its only stored settings are the
    /// RoofTileSeperateProperties in objectProps; the line list and the scene node are derived
    /// state rebuilt from the crease's surfaces.
    /// </summary>
    [Serializable]
    public class BaseRoofTileSeperate : AECElement, IAECTreeElement
    {
        #region Konstruktoren

        /// <summary>
        /// The given properties instance itself is registered in objectProps, so the caller should
        /// not keep sharing it; the static creation methods pass clones. The line list starts empty
        /// until ConstructSolidGeometry fills it.
        /// </summary>
        public BaseRoofTileSeperate(Document doc, BaseRoofSurface surface, RoofTileSeperateProperties props)
            : base(doc)
        {
            int LI_0 = objectProps.Add(props);
        }

        public BaseRoofTileSeperate(BaseRoofTileSeperate src)
            : base(src)
        {
            // The separator lines go into a fresh list, so the copy and the source can be rebuilt
            // independently. visuContainer stays null, so the copy builds its own scene node on
            // its first 3D insertion.
            if (src.lines != null)
            {
                this.lines = new Line3List();
                this.lines.AddRange(src.lines);
            }
        }

        /// <summary>
        /// Only base state is restored; the lines field keeps its empty initial list, so nothing is
        /// drawn until ConstructSolidGeometry recomputes it.
        /// </summary>
        public BaseRoofTileSeperate(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }
        #endregion

        #region Serialisierung
        /// <summary>
        /// Writes only base state; the lines and the scene node are derived and never persisted.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Returns a copy of the object.
        /// </summary>
        /// <returns>A copy of the object.</returns>
        public override object Clone()
        {
            // The copy receives a new objectGuid, so it is a separate object from the source.
            return new BaseRoofTileSeperate(this) {objectGuid = Guid.NewGuid()};
        }

        public override object CloneUndo()
        {
            // Unlike Clone, objectGuid is not replaced here; this is the copy handed out for
            // undo/redo.
            return new BaseRoofTileSeperate(this);
        }

        #endregion
        #region Tree Behandlung

        #region Dialog Handling

        #region Preparing
        /// <summary>
        /// The header text and the page list are prepared first. The three event-handling modes are
        /// then set to None after AddDialogPages, so these values replace any that call may have
        /// set.
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {

            // First set values specific to this object.
            args.PageDialog.Text = ResourceHelper.GetString(Language.StaticLiterals.DialogHeader_TileSeperateElement);

            // Call base method.
            IList L_list = this.AddDialogPages(args);

            // Prepare the standard set of page dialog extensions.
            args.PageDialog.DataEventHandling = PageEventHandlingType.None;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.None;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;

            return L_list;

        }
        #endregion

        #region DataEvents
        /// <summary>
        /// Applies the passed CyDialogData to the calling object.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="eventArgs">The <see cref="CyDialogChangeEventArgs"/> args.</param>
        /// <returns>True, if succeded.</returns>
        public override bool ApplyDataToObject(
            CyDialogData data,
            CyDialogChangeEventArgs eventArgs
        )
        {
            return base.ApplyDataToObject(data, eventArgs);
        }

        /// <summary>
        /// Applies the <see cref="Brivelin.CyGUI.Base.CyDialogData"/> objects to this element.
        /// </summary>
        /// <param name="dataObjects">The source data objects.</param>
        /// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogChangeEventArgs"/> args.</param>
        /// <returns></returns>
        public override bool ApplyDataToObject(
            IList dataObjects,
            CyDialogChangeEventArgs eventArgs
        )
        {
            return base.ApplyDataToObject(dataObjects, eventArgs);
        }

        #endregion

        #endregion





        /// <summary>
        /// Removes the given element from the document's view managers; any exception is logged
        /// with its stack trace and swallowed.
        /// </summary>
        private void InsertRibsOfModule(AECElement m)
        {
            try
            {
                this.Document.ViewManRemove(m, true);

            }
            catch (System.Exception L_ex)
            {
                Logging.Log(this, L_ex.StackTrace, LoggingType.Error);
            }

        }


        #endregion






        internal void InsertRibsOfModule()
        {

        }



        /// <summary>
        /// Returns the enclosing BaseRoofShape only when this element has a BaseRoofCrease ancestor
        /// with at least one BaseRoofDragg found through FindChildren(..., true). In every other
        /// case, including a missing roof, it returns null, and callers use that null to decide
        /// between handling the whole roof and rebuilding only this element.
        /// </summary>
        BaseRoofShape GetRoof()
        {

            BaseRoofCrease aCrease = this.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
            if (aCrease != null)
            {
                if (aCrease.FindChildren(typeof(BaseRoofDragg), true).Count > 0)
                {
                    BaseRoofShape aRoof = this.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                    if (aRoof != null)
                    {
                        return aRoof;
                    }
                }
            }

            return null;
        }


        /// <summary>
        /// When GetRoof finds a roof and the document has an undo manager, the opened entry records
        /// the whole parent roof instead of this element. The early return then skips
        /// base.InitializeUpdateUndo; in all other cases the base implementation runs.
        /// </summary>
        protected override void InitializeUpdateUndo()
        {
            BaseRoofShape aRoof = GetRoof();
            if ((aRoof) != null)
            {
                if (this.objectDocument != null)
                {
                    if (this.objectDocument.DocUndoManager != null)
                    {
                        //Register parent roof for undo/redo
                        string undoText = ResourceHelper.GetString(Language.StaticLiterals.docMngrForm_tree_modifyModelElement);
                        this.objectDocument.DocUndoManager.OpenEntry(UndoManager.UndoType.Changed, undoText);
                        bool L_bOK = this.objectDocument.DocUndoManager.AddElement(aRoof);
                        return;
                    }
                }
            }
            base.InitializeUpdateUndo();
        }

        /// <summary>
        /// The base reacts first. Then, only for a Modified event, the change is passed on. With a
        /// roof from GetRoof, ReplaceRoofInDocument is called with true when the roof has
        /// BaseRoofDragg descendants and false otherwise. Without a roof, only this element's lines
        /// are rebuilt. Exceptions are logged and swallowed.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                base.UpdateModified(eventArgs);

                BaseObjectEventDescription lastEventDescription = eventArgs.Description;


                if (lastEventDescription == BaseObjectEventDescription.Modified)
                {

                    BaseRoofShape theRoof = GetRoof();
                    if (theRoof != null)
                    {
                        if (theRoof.FindChildren(typeof(BaseRoofDragg), true).Count > 0)
                        {
                            theRoof.ReplaceRoofInDocument(true);


                        }
                        else
                        {
                            bool L_bOK = theRoof.ReplaceRoofInDocument(false);

                        }
                    }
                    else //==> no base roof shape.
                    {
                        // No roof was found, so only this separator's lines and scene node are
                        // recomputed; this method does not reinsert the element into any view.
                        ConstructSolidGeometry();
                    }

                }
            }
            catch (Exception L_ex)
            {
                Logging.Log(this, L_ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// The scene node's LockDispose flag, set in Insert3DRep, is cleared before
        /// DisposeSceneNode. base.Dispose sits in finally, so it runs even when disposing the node
        /// throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if ((disposing) && (this.visuContainer != null))
                {
                    this.visuContainer.LockDispose = false;
                    SceneManager.DisposeSceneNode(this.visuContainer);


                    this.visuContainer = null;
                }
            }
            finally
            {

                base.Dispose(disposing);
            }
        }

        #region IAECTreeElement Members

        public virtual void RebuildTree(AECElement sender, object data)
        {
        }

        #endregion

        /// <summary>
        /// Looks up the RoofTileSeperateProperties held in objectProps by type. It yields null if
        /// none is registered, and then ConstructSolidGeometry fails at its first use and logs the
        /// error.
        /// </summary>
        public RoofTileSeperateProperties TileProperties
        {
            get
            {
                return objectProps.GetTypedObject(typeof(RoofTileSeperateProperties)) as RoofTileSeperateProperties;
            }
        }





        /// <summary>
        /// Cached 3D group node for the lines. Null means Insert3DRep must build it;
        /// ConstructSolidGeometry and Dispose release it.
        /// </summary>
        ISceneNode visuContainer = null;
        /// <summary>
        /// Separator segments in global coordinates, filled by ConstructSolidGeometry and read by
        /// both Insert2DRep and Insert3DRep.
        /// </summary>
        Line3List lines = new Line3List();

        /// <summary>
        /// Only a ViewManTopView gets the lines; other 2D view managers receive nothing. Each
        /// stored segment becomes a line with default LineProperties, flagged as having dimensions
        /// and being hatch-clickable.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {

            if (lines.Count < 1) return;

            //Add the valid lines.
            if (viewMan != null)
            {
                if (viewMan is ViewManTopView)
                {
                    using (System.Collections.Generic.IEnumerator<Line3> L_enum = lines.GetEnumerator())
                    {
                        while (L_enum.MoveNext())
                        {
                            Line3 aLine = L_enum.Current;
                            viewMan.InsertLineSegment(this,
                                aLine.p1,
                                aLine.p2,
                                new LineProperties(),
                                V2DObjectBehaviorFlags.HasDimensions | V2DObjectBehaviorFlags.HatchClickable
                                );
                        }
                    }



                }
            }


        }

        /// <summary>
        /// Each segment becomes a black ColoredLine3 parented to the group node. LockDispose marks
        /// the node as held by this element until Dispose or ConstructSolidGeometry clears the flag
        /// again.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            if (lines.Count < 1) return;
            // The group node is built once per geometry rebuild. While it exists, later calls add
            // nothing; ConstructSolidGeometry releases it so the next call builds it anew.
            if (visuContainer == null)
            {
                this.visuContainer = SceneManager.CreateGroupNode();
                visuContainer.GUID = this.ObjectGuid;
                visuContainer.LockDispose = true;



                using (System.Collections.Generic.IEnumerator<Line3> L_enum = lines.GetEnumerator())
                {
                    while (L_enum.MoveNext())
                    {
                        Line3 aLine = L_enum.Current;
                        ColoredLine3 aColoredLine3 = new ColoredLine3();
                        aColoredLine3.Color = new MeltaBex.Color4(0.0d, 0.0d, 0.0d);
                        aColoredLine3.Line.p1.CopyValuesFrom(aLine.p1);
                        aColoredLine3.Line.p2.CopyValuesFrom(aLine.p2);
                        // IsSelected is read only while the node is built, so a later selection
                        // change shows up only after the node is rebuilt.
                        aColoredLine3.Selected = IsSelected;
                        aColoredLine3.ParentNode = visuContainer;
                        visuContainer.Lines3D.Add(aColoredLine3);
                    }
                }


                visuContainer.Selectable = true;
                // The node is handed to the view manager only when it is first built; an existing
                // node is not inserted again.
                viewMan.InsertVisualizationObject(this, visuContainer);
            }
        }


        /// <summary>
        /// Rebuild order matters: the old visualization, solids, lines and scene node are discarded
        /// before anything is computed. A failure further down therefore leaves only the lines
        /// computed before it, never stale ones. Surfaces are expressed in the crease's local frame
        /// through the inverse of the crease's global matrix, the axis rays are clipped there, and
        /// each clipped ray is mapped back with the forward matrix before it is stored.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                //Get Clipping Polygon
                //Clipp  Lines
                // Update
                if (visualizationObject != null)
                {
                    this.DisposeVisualizationObject(false);
                }

                this.ClearSolidGeometry();
                lines.Clear();
                if (this.visuContainer != null)
                {
                    // Same release sequence as Dispose, so the next Insert3DRep call builds a new
                    // node.
                    this.visuContainer.LockDispose = false;
                    SceneManager.DisposeSceneNode(this.visuContainer);
                    this.visuContainer = null;
                }
                // A BaseRoofCrease ancestor is required; without one the next line throws, the
                // catch below logs it, and lines stays empty.
                BaseRoofCrease aRoofCrease = this.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;

                // The element always adopts the crease's global matrix; mtr is its inverse as a
                // Matrix34, used to bring the surfaces into the crease's local frame.
                this.Transformation.Matrix = new Matrix4(aRoofCrease.GetGlobalMatrix());
                Matrix34 mtr = this.Transformation.InverseMatrix.GetMatrix34();


                #region Get roof surface
                // Only direct BaseRoofSurface children of the crease count. With none, the thrown
                // message ends up in the catch below and the element has no lines.
                BaseObjectCollList roofSurfaceList = aRoofCrease.FindChildren(typeof(BaseRoofSurface), false);
                if (roofSurfaceList.Count < 1)
                {
                    throw new Exception(Language.StaticLiterals.slRoofSurface_RoofCreaseHasNoRoofSurface);
                }
                #endregion

                #region Get tile settings and get tile distance
                // Layer distances are initialized from the first surface only, then used for every
                // surface in the loop.
                this.TileProperties.InitLayerDistances(roofSurfaceList[0] as BaseRoofSurface);
                #endregion

                #region Clipping
                foreach (BaseRoofSurface sf in roofSurfaceList)
                {
                    DoubleCollection axisDists = TileProperties.GetAxisDists();
                    if (sf == null)
                    {
                        // A null entry ends the whole rebuild, keeping the lines of the surfaces
                        // already processed.
                        return;
                    }


                    #region Inverse-transform the surface
                    GarmeZo.GarmeZoSurface aSurface = sf.GetRoofSurface(mtr);
                    #endregion

                    if (aSurface != null)
                    {

                        #region Build the axis list
                        // One ray per axis distance, built from that distance and the fixed
                        // arguments 0, 0, 0, 1, 0. For distances 0.3 and 0.6 the two rays differ
                        // only in their first argument, and clipping decides which part of each
                        // lies on the surface.
                        RayXYZArray axisList = new RayXYZArray();

                        for (int i = 0; i < axisDists.Count; i += 1)
                        {
                            axisList.Add(new RayXYZ(axisDists[i].Value, 0.0, 0.0, 0.0, 1.0, 0.0, null));
                        }
                        #endregion


                        Matrix4 L_Mat = this.Transformation.Matrix;
                        // Clipping happens in the local frame of aSurface. The returned rays are
                        // mapped back by L_Mat, so lines holds global coordinates and collects
                        // segments from all surfaces. A null result adds nothing for this surface.
                        RayXYZArray axisLinesToAdd = AxisClipping.ClippAxisList(axisList, aSurface);
                        if (axisLinesToAdd != null)
                        {
                            foreach (RayXYZ L_ray in axisLinesToAdd.Rays)
                            {


                                this.lines.Add(new Line3(L_Mat * L_ray.Org, L_Mat * L_ray.End));
                            }

                        }
                    }

                }

                #endregion





            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }

        }









        #region static create
        /// <summary>
        /// Keeps one separator per crease. If the surface's crease already has a direct
        /// BaseRoofTileSeperate child, only the first one found is updated in place: removed from
        /// the view managers, given the new values, rebuilt and reinserted. Otherwise a new
        /// separator gets a clone of the properties, is attached to the crease, receives the
        /// crease's global matrix and is built. A surface without a crease ancestor is ignored.
        /// </summary>
        static void InsertIntoCrease(ToolMulti3D theTool, BaseRoofSurface surface, RoofTileSeperateProperties properties)
        {
            try
            {
                BaseRoofCrease aRoofCrease = surface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                if (aRoofCrease == null)
                {
                    return;
                }



                BaseObjectCollList L_TileCollList = aRoofCrease.FindChildren(typeof(BaseRoofTileSeperate), false);
                if (L_TileCollList.Count > 0)
                {
                    BaseRoofTileSeperate aBaseRoofTileSeperate = L_TileCollList[0] as BaseRoofTileSeperate;




                    #region Remove the existing one from the view man, update and reinsert it.

                    {
                        theTool.Document.ViewManRemove(aBaseRoofTileSeperate, true);
                        // Values are copied into the element's existing properties object, so the
                        // caller's instance does not become part of the element.
                        aBaseRoofTileSeperate.TileProperties.CopyValuesFrom(properties);

                        aBaseRoofTileSeperate.ConstructSolidGeometry();

                        theTool.Document.ViewManInsert(aBaseRoofTileSeperate, true);
                    }
                    #endregion




                }
                else
                {
                    // The properties are cloned, so each crease filled from the same dialog result
                    // owns its own settings.
                    BaseRoofTileSeperate aBaseRoofTileSeperate = new BaseRoofTileSeperate(theTool.Document, surface, properties.Clone() as RoofTileSeperateProperties);
                    aRoofCrease.AddChildElement(aBaseRoofTileSeperate, false);
                    aBaseRoofTileSeperate.Transformation.Matrix = new Matrix4(aRoofCrease.GetGlobalMatrix());

                    aBaseRoofTileSeperate.ConstructSolidGeometry();

                }
            }
            catch (Exception err)
            {
                Logging.Log(null, err.StackTrace, LoggingType.Error);
            }



        }




        /// <summary>
        /// Works on a clone of the tool's properties. Layer distances are initialized for the
        /// picked surface, and a temporary element carries them through the dialog. On OK, the
        /// edited TileProperties are applied to the surface's crease through InsertIntoCrease,
        /// which copies or clones them. Cancel disposes the temporary element. Exceptions are
        /// logged and swallowed.
        /// </summary>
        public static void CreateAndInsert(ToolMulti3D theTool, BaseRoofSurface surface, RoofTileSeperateProperties properties)
        {

            try
            {
                // Get the important tool data.
                Document aDoc = theTool.Document;
                BFoil aFoil = theTool.FoilRef;
                string undoText = theTool.UndoTextRef;




                // Get the settings from the tool so that a new instance of the properties
                // can be created.
                RoofTileSeperateProperties theSettings = properties.Clone() as RoofTileSeperateProperties;
                // Called before the dialog opens, so the temporary element's properties already
                // hold the layer distances for the picked surface.
                bool L_preorderSuccess = theSettings.InitLayerDistances(surface);








                BaseRoofTileSeperate newBaseRoofTileSeperate = new BaseRoofTileSeperate(aDoc, surface, theSettings);

                if (newBaseRoofTileSeperate != null)
                {
                    if (newBaseRoofTileSeperate.ShowDialog(CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window) == DialogResult.OK)
                    {
                        InsertIntoCrease(theTool, surface, newBaseRoofTileSeperate.TileProperties);
                    }
                    else
                    {
                        newBaseRoofTileSeperate.Dispose();
                    }

                }
            }
            catch (Exception err)
            {
                Logging.Log(null, err.StackTrace, LoggingType.Error);
            }





        }



        /// <summary>
        /// Same dialog flow as CreateAndInsert, but on OK the result goes to every BaseRoofSurface
        /// of the surface's parent roof. View managers are disabled for the operation and
        /// re-enabled in finally only if disabling succeeded. A surface without a parent roof
        /// returns early, and finally still re-enables them.
        /// </summary>
        public static void CreateAndInsertOnRoof(ToolMulti3D theTool, BaseRoofSurface surface, RoofTileSeperateProperties properties)
        {
            bool L_ViewMansDisabled = false;
            Document aDoc = theTool.Document;
            try
            {
                // Get the important tool data.

                BFoil aFoil = theTool.FoilRef;
                string undoText = theTool.UndoTextRef;




                // Get the settings from the tool so that a new instance of the properties
                // can be created.
                RoofTileSeperateProperties theSettings = properties.Clone() as RoofTileSeperateProperties;
                bool L_preorderSuccess = theSettings.InitLayerDistances(surface);








                BaseRoofTileSeperate newBaseRoofTileSeperate = new BaseRoofTileSeperate(aDoc, surface, theSettings);



                if (newBaseRoofTileSeperate != null)
                {


                    if (newBaseRoofTileSeperate.ShowDialog(CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window) == DialogResult.OK)
                    {

                        L_ViewMansDisabled = aDoc.DisableAllViewMans(ViewManEnableToggleFlags.None);

                        BaseRoofShape aRoof = surface.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                        if (aRoof == null)
                        {
                            return;
                        }

                        //Register parent roof for undo/redo
                        bool beginEntry = aDoc.DocUndoManager.OpenEntry(UndoManager.UndoType.Changed, undoText);

                        bool op1 = aDoc.DocUndoManager.AddElement(aRoof);
                        aDoc.DocUndoManager.CloseEntry();

                        // The roof tree leaves the document while separators are added and comes
                        // back afterwards with the tool's foil, so the reinserted tree includes
                        // the new or updated separators. Surfaces sharing a crease reach the same
                        // separator: the first call creates it and later calls update it.
                        aRoof.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);

                        //Create or update the separators on all roof surfaces.
                        foreach (BaseRoofSurface aSurface in aRoof.FindChildren(typeof(BaseRoofSurface), true))
                        {
                            InsertIntoCrease(theTool, aSurface, newBaseRoofTileSeperate.TileProperties);
                        }

                        aRoof.InsertTreeToDocument(TreeArgs.defaultTreeArgs, aFoil, true);

                    }
                    else
                    {
                        newBaseRoofTileSeperate.Dispose();
                    }
                    return;
                }




            }
            catch (Exception err)
            {
                Logging.Log(null, err.StackTrace, LoggingType.Error);
            }
            finally
            {
                if ((aDoc != null) && (L_ViewMansDisabled))
                {
                    aDoc.EnableAllViewMans(true);
                }


            }




        }




        #endregion




        /// <summary>
        /// Only a modification that includes the AssignProperties flag is accepted; every other
        /// kind is refused.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.AssignProperties))
                return true;
            return false;
        }
    }
}
