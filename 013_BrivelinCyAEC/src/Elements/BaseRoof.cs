/*
 * Defines a roof element that keeps its outline and style as RoofStyleProperties in objectProps
 * and derives cached GarmeZoStyle surfaces from them. RebuildSurfaces resets materials, layers and
 * solids, copies the properties into a fresh Roof, computes it and, on request, the bottom and top
 * cladding layers; Rebuild then creates solids from that result. Adding or removing dormers and
 * roof windows as child elements takes the roof out of the view, rebuilds it and puts it back.
 * After loading, dormer links are restored from stored guids, and plain roofs of exactly this type
 * raise a static conversion event.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Text;
using Brivelin.CyAEC.Elements.Roof;
using GarmeZo;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath.Geo3D;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Drawing.Drawing2D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// Structure of BaseRoof.
    /// </summary>
    /// <remarks>
    /// \image html "AEC BaseRoof.gif" "AEC BaseRoof"
    /// </remarks>
    /// \nosubgrouping
    [Serializable]
    public class BaseRoof : AECRoofElement
    {
       
        //
        // Roof conversion event delegate, raised after deserialization of a plain roof.
        //
        public delegate void OnConvertRoofEventHandler(object sender);
        /// <summary>
        /// The event is static, so one subscription receives the raise from every plain BaseRoof
        /// instance, not from one roof only.
        /// </summary>
        public static event OnConvertRoofEventHandler OnConvertRoof;
        
        // Cache variables
        private GarmeZoStyle roof;
        /// <summary>
        /// Created on first read of RoofCladdingBottom or by ComputeLayers. InitRoofLayers resets
        /// it to null, so every surface rebuild discards the old layer.
        /// </summary>
        private GarmeZoStyle roofCladdingBottom;
        /// <summary>
        /// Filled only by ComputeLayers through the RoofCladdingTop setter. It stays null after
        /// RebuildSurfaces(false) or after a failed roof computation.
        /// </summary>
        private GarmeZoStyle roofCladdingTop;
        /// <summary>
        /// Cache behind ParentStory. The polygon constructor sets it, and the getter fills it on
        /// demand.
        /// </summary>
        private BStory parentStory;

        /// <summary>
        /// When set and holding at least one section, layer creation uses it instead of Roof as the
        /// base. Within this class it is only reset to null.
        /// </summary>
        protected GarmeZoStyle roofDoubleLayer;

        /// <summary>
        /// The input polygon is changed in place: it is marked closed, and a last point within
        /// 1e-05 of the first is removed. For example, a square given as five points ending on its
        /// start keeps four. The level comes from the first point's z. The outline is flattened to
        /// xy and reversed if clockwise, so GarmeZo gets a counter-clockwise outline.
        /// </summary>
        public BaseRoof(Document doc, BStory story, Poly3 inputPolygon, RoofStyleProperties props)
			: base(doc, false)
		{
            // The story is stored before the early returns, so even a roof with no outline knows
            // its story.
            parentStory = story;
			// A null or edgeless polygon leaves objectProps without roof properties, so RoofProps
			// returns null and the methods that guard on it do nothing.
			if (inputPolygon == null)
				return;
            	
			// no processing required / no polygon vertices
			if (inputPolygon.EdgeCount == 0)
				return;

            // close path
            inputPolygon.Closed = true;
            // remove last point (allow no empty segment)
            if (inputPolygon.Points[0].NearEqual(inputPolygon.Points[inputPolygon.Points.Count - 1], 1e-05))
                inputPolygon.Points.RemoveAt(inputPolygon.Points.Count - 1);

            // level
            double level = (double)inputPolygon.Points[0].z;

            // project polygon to xy
            Poly2 roofPoly = inputPolygon.Flatten(Util.AxisType.Z);
            // For GarmeZo add polygon counter clockwise (als negative Winding)
            if (roofPoly.Winding == Util.WindingRule.Clockwise)
                roofPoly.Points.Reverse();

            // neue Props mit Poly3 belegen
            RoofStyleProperties roofProps = new RoofStyleProperties(new Poly3(roofPoly, level), props);

            // Add roof properties
            var roofPropsIndex = objectProps.Add(roofProps);

            // Set and update the clone material properties with the roof props
            CloneAndUpdateVisuMaterials();
        }

        //Copy Constructor
        public BaseRoof(BaseRoof source)
            : base(source)
        {
        }

        // Serialization constructor
        protected BaseRoof(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

		/// <summary>
		/// Used by NewRoof. The given properties object itself is added, and no polygon processing
		/// takes place.
		/// </summary>
		public BaseRoof(RoofStyleProperties properties, bool createVisuMats)
			: base(null, true)
		{
			int propsIndex = objectProps.Add(properties);

            // create and update visualization material properties if requested
            if (createVisuMats)
            {
                // Each material's visualization index is reset before instantiation, so indices
                // are assigned anew for this roof. The new materials are then pushed into
                // visualizationMaterials.
                foreach (AECMaterial aecMat in properties.Materials)
                    aecMat.ResetVisuMaterialIndex();

                // This is neccessary to retain old Materials
                properties.Materials.InstantiateVisuMaterials(true);
                properties.Materials.UpdateVisuMaterials(visualizationMaterials);
            }
        }

        /// <summary>
        /// The null check skips the raise when nobody has subscribed, which would otherwise throw.
        /// </summary>
        private static void RaiseConvertRoof(object sender)
        {
            if (OnConvertRoof != null)
                OnConvertRoof(sender);
        }

        //
        // Creates a copy of this object instance.
        //
        // Returns:
        //   Clone of this instance
        //
        public override object Clone()
        {
            // The copy gets a fresh guid, so it counts as a separate object in the document.
            return new BaseRoof(this) { objectGuid = Guid.NewGuid() };
        }

        //Creates a copy of this object for undo functionality.
        public override object CloneUndo()
        {
            // Unlike Clone, no new guid is assigned here, so an undo copy keeps whatever identity
            // the copy constructor gives it.
            return new BaseRoof(this);
        }

		
		/// <summary>
        //   Checks if this base object type may be mutated by a specified modification.
        // Parameters:
        //   modification
        //     Modification to check
        // Returns:
        //   The call returns the mutability test result.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            // The result is false when the modification contains any of Move, Resize or Copy, even
            // combined with other flags. It is true only when none of these three bits is set.
            return !FlagSet.AnyFlagsSet(modification, Modifications.Move | Modifications.Resize | Modifications.Copy);
        }
        
        /// <summary>
        /// The base handler runs first. Without dialog event data, the call comes from the
        /// application or a preview re-application.
        /// </summary>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            // app generated || preview re-application
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                // A preview object gets a full rebuild plus a new visualization object. A
                // committed roof only recomputes its surfaces here.
                if (IsPreviewObject)
                {
                    Rebuild();
                    visualizationObject = CreateVisualizationObject();
                }
                else
                {
                    RebuildSurfaces();
                }
            }
            else
            {
                // Applied rebuilds the solid geometry and the visualization object. A page change
                // only refreshes the appearance. Any other reason leaves the roof untouched.
                switch (eventArgs.EventArgs.Reason)
                {
                    case DialogChangeReason.Applied:
                        {
                            // rebuild complete
                            ConstructSolidGeometry();
                            visualizationObject = CreateVisualizationObject();

                            break;
                        }

                    case DialogChangeReason.DialogPageChange:
                        {
                            // visual appearance change
                            UpdateVisuObject();

                            break;
                        }
                }
            }
        }

        //
        // Summary:
        //   This method gives a chance for the derived object to add special dialog pages
        //   to the dialog. This method is called by CyAEC.BaseRoof.PrepareDialog(Brivelin.CyGUI.Base.CyDialogPageArgs)
        //   after the default pages have been added. The method should add an arbitrary
        //   number of CyGUI.Base.RawPropertyPage dialog pages to the args given as parameter.
        //
        // Parameters:
        //   args:
        //     Dialog page contents
        //
        // Returns:
        //   In override, all the custom dialog pages generated for this object. What to
        //   be returned depends on implementation of details. CyAEC.BaseRoof.PrepareDialog(Brivelin.CyGUI.Base.CyDialogPageArgs)
        //   method will use the return values as a result values for its own call.
        //
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Without args, no pages are built and null is returned.
            if (args == null)
                return null;

            args.PageDialog.Text = ResourceHelper.GetString("LID179");

            // add the default pages
            var ilist = AddDialogPages(args);

            // Section parents are set before the dialog shows, so the section pages work on
            // sections that point back to this roof.
            RoofsectionsSetParent();
			// Data events fire on every value change and default handling on focus or activation.
			// Preview events are turned off.
			args.PageDialog.DataEventHandling = PageEventHandlingType.ValueChange;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Focus | PageEventHandlingType.Activate;
            args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;

            return ilist;
        }

        /// <summary>
        /// For each section, the live dormer list is rebuilt from its stored guids. Guids that the
        /// document does not resolve to a BaseDormer are skipped, so those dormers drop out. The
        /// guid list is emptied afterwards, so a second call would clear the dormers with nothing
        /// left to restore them.
        /// </summary>
        public virtual void OnReconstructDormerReferences()
        {
            BaseObjectCollList dormerList = new BaseObjectCollList();
            foreach (RoofSection roofSection in RoofProps.RoofSections)
            {
                // delete
                roofSection.mTheDormers.Clear();

                //reconstruct 
                foreach (Guid roofSectionGuid in roofSection.mTheDormerGuids)
                {
                    // The lookup result is cast with as, so an object of another type is treated
                    // like a missing one.
                    BaseDormer baseDormer = Document.FindBaseObjectByGuid(roofSectionGuid) as BaseDormer;
                    if (null == baseDormer)
                        continue;

                    // add dormer
                    roofSection.mTheDormers.Add(baseDormer);
                    dormerList.Add(baseDormer);
                    // set parent section
                    baseDormer.ParentSection = roofSection;
                }

                // delete guids
                roofSection.mTheDormerGuids.Clear();
            }
        }
        /// <summary>
        /// Base references are restored before dormers, so the document lookups for dormers run
        /// after the base pass.
        /// </summary>
        public override void OnReconstructReferences()
        {	
            base.OnReconstructReferences();
            OnReconstructDormerReferences();
        }
        /// <summary>
        /// After the base reconstruction, Rebuild recomputes surfaces and solids from the restored
        /// properties.
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
            Rebuild();
        }  

        /// <summary>
        /// The event is raised only when the runtime type is exactly BaseRoof. Derived roof types
        /// finish deserialization without it.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            if (GetType() == typeof(BaseRoof))
                RaiseConvertRoof(this);
        }

        //
        // Summary:
        //   Updates this object changes to object manager.
        //
        // Parameters:
        //   eventArgs:
        //     Event arguments containing information what has changed.
        //
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            base.UpdateModified(eventArgs);

            // Duplicated, InsertedToFoil and any unlisted description return without work. Only
            // Translated and ShapeChanged change geometry.
            switch (eventArgs.Description)
            {
                default:
                    {
                        return;
                    }
                case BaseObjectEventDescription.Duplicated:
                case BaseObjectEventDescription.InsertedToFoil:
                    {
                        return;
                    }
                // After a move, every roof window is placed again on its parent crease, and the
                // solids are then recreated. Preview objects skip this.
                case BaseObjectEventDescription.Translated:
                    {
                        // recalculate all sections;
                        if (IsPreviewObject == false)
                        {
                            foreach (var opening in Openings)
                            {
                                // Openings that are not roof windows are skipped.
                                BaseRoofWindow w = opening as BaseRoofWindow;
                                if (w != null)
                                    w.ParentRoofCrease.PlaceWindow(w);
                            }
                            CreateSolids();
                        }
                    }
                    return;

                // A shape change recomputes the surfaces only; solids are not recreated on this
                // path.
                case BaseObjectEventDescription.ShapeChanged:
                    RebuildSurfaces();
                    return;
            }
        }

        /// <summary>
        /// This reacts only to notifications sent by a BaseDormer, and only to the five geometry
        /// descriptions listed below.
        /// </summary>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification (eventArgs);

             //Dormers of this Roof
            if (eventArgs.Sender is BaseDormer)
            {
                BaseDormer dormer = eventArgs.Sender as BaseDormer;
                switch (eventArgs.Description)
                {
                    case BaseObjectEventDescription.Translated:
                    case BaseObjectEventDescription.ShapeChanged:
                    case BaseObjectEventDescription.OriginChanged:
                    case BaseObjectEventDescription.DirectionChanged:
                    case BaseObjectEventDescription.PointChanged:

                        // Reactive notifications are ignored. For direct ones, the roof and the
                        // dormer leave the view, the roof is rebuilt before the dormer, the
                        // dormer's foil is reset, and both are inserted again.
                        if (eventArgs.Reactive == false)
                        {
                            // Roof and Dormer
                            Document.ViewManRemove(this, true);
                            Document.ViewManRemove(dormer, true);
                            Rebuild();
                            dormer.Rebuild();
                            dormer.ResetObjectFoil();
                            Document.ViewManInsert(this, true);
                            Document.ViewManInsert(dormer, true);
                        }
                        return;
                }
            }
        }

        /// <summary>
        /// Always true, so AEC intersection handling includes every roof of this type.
        /// </summary>
        public override bool IsHandledByAECManagerIntersection()
        {
            return true;
        }

        /// <summary>
        /// Only the live dormer lists are emptied; the sections themselves are kept.
        /// </summary>
        private void ClearDormerLists()
        {
            foreach (RoofSection roofSection in RoofProps.RoofSections)
            {
                roofSection.TheDormers.Clear();
            }
        }

        public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
        {
            return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
        }

        public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
        {
            // Dormer lists are cleared before pasting, so the pasted roof does not keep the
            // dormers of the original.
            ClearDormerLists();
            return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
        }

        public override void OnNewStoryInserted(BStory story, double offset)
        {
            // The dormer lists are cleared before the base class handles the story insertion.
            ClearDormerLists();
            base.OnNewStoryInserted(story, offset);
        }

        /// <summary>
        /// The base result is returned unchanged. The dormer and window branches only rebuild
        /// geometry and refresh the view.
        /// </summary>
        public override int AddChildElement(IAECElement childElement, bool undoRedo)
        {
            var result = base.AddChildElement(childElement, undoRedo);

            if (childElement is BaseDormer)
            {
                // For undo or redo, the roof leaves the view and the dormer is inserted again into
                // its recorded ParentSection. For a new insert, the dormer's walls are placed on
                // this roof's foil after the roof rebuild.
                if (undoRedo == true)
                    Document.ViewManRemove(this, true);

                BaseDormer dormer = childElement as BaseDormer;
                if (undoRedo == true)
                    dormer.InsertIntoRoof(dormer.ParentSection, false);

                Rebuild();

                if (undoRedo == false)
                    dormer.PlaceWalls(Foil);
                dormer.Rebuild();
                
                // The visualization object is discarded so that it is recreated from the rebuilt
                // geometry.
                DisposeVisualizationObject(false);

                if (undoRedo == true)
                    Document.ViewManInsert(this, true);
            }

            if (childElement is BaseRoofWindow)
            {
                BaseRoofWindow w = childElement as BaseRoofWindow;
                // A window without a parent crease cannot be placed, so the method returns before
                // any rebuild.
                if (w == null || w.ParentRoofCrease == null)
                    return result;

                // Für Neueinfügung und Copy&Paste
                if (undoRedo == true)
                {
                    Document.ViewManRemove(this, false);
                    {
                        Rebuild();
                        w.OnParentChanged();
                    }
                }

                // When the crease places the window, only the solids are recreated. Otherwise the
                // whole roof is rebuilt.
                if (w.ParentRoofCrease.PlaceWindow(w))
                    CreateSolids();
                else
                    Rebuild();

                DisposeVisualizationObject(false);

                // für Neueinfügung und Copy&Paste
                if (undoRedo == true)
                    Document.ViewManInsert(this, false);
            }

            return result;
        }

        /// <summary>
        /// A removed dormer is taken out of its roof section before the roof rebuilds, so the new
        /// solids no longer include it. The visualization object is discarded before the roof
        /// returns to the view.
        /// </summary>
        public override void RemoveChildElement(IAECElement childElement, bool undoRedo)
        {
            base.RemoveChildElement(childElement, undoRedo);

            if (childElement is BaseDormer)
            {
                Document.ViewManRemove(this, true);
                (childElement as BaseDormer).RemoveFromRoof();
                Rebuild();
                DisposeVisualizationObject(false);
                Document.ViewManInsert(this, true);
            }
        }

        public override void ExChangeReference(BaseObject removingObject, BaseObject insertingObject)
        {
            base.ExChangeReference(removingObject, insertingObject);

            // Only a dormer-for-dormer swap is handled. The new dormer goes into the section
            // stored in its own ParentSection.
            if (removingObject is BaseDormer && insertingObject is BaseDormer)
            {
                BaseDormer dormerToRemove = removingObject as BaseDormer;
                BaseDormer dormerToInsert = insertingObject as BaseDormer;

                // remove from list and parent section
                dormerToRemove.RemoveFromRoof();

                // insert new dormer at same position
                dormerToInsert.InsertIntoRoof(dormerToInsert.ParentSection, false);
            }
        }

        /// <summary>
        /// The matrix argument is not used; the surfaces are recomputed from the already
        /// transformed properties.
        /// </summary>
        internal void AfterTransform(Matrix4 matrix)
        {
            RebuildSurfaces();
        }

        /// <summary>
        /// The base polygon points are transformed in place before the base transform runs, and the
        /// surfaces are recomputed last. Roofs without RoofStyleProperties or a base polygon skip
        /// the point step.
        /// </summary>
        internal override void TransformRoof(Matrix4 matrix)
        {
            RoofStyleProperties props = RoofProps as RoofStyleProperties;
            if (props != null)
            {
                if (props.BasePolygon != null)
                {
                        foreach (var x in props.BasePolygon.Points)
                            x.Transform(matrix);
                }
            }
            base.TransformRoof(matrix);
            AfterTransform(matrix);
        }

        /// <summary>
        /// A cached story is returned first. With no document, null is returned and nothing is
        /// cached. Otherwise the story is looked up by the foil or, when there is none, by the
        /// stored foil guid, and the result is cached. A null result is retried on the next read,
        /// and any exception yields null.
        /// </summary>
        public override BStory ParentStory
        {
            get
            {
                try
                {
                    if (parentStory != null)
                        return parentStory;

                    if (Document == null)
                        return null;

                    BFoil foil = Foil;
                    if (foil != null)
                        return parentStory = AECManager.GetStoryFromFoil(Document, foil);

                    return parentStory = AECManager.GetStoryFromFoil(Document, objectFoilGuid);
                }
                catch
                {
                    return null;
                }
            }
            set
            {
                parentStory = value;
            }
        }

        /// <summary>
        /// A new, empty style is created on first access. Because InitRoofLayers nulls the field,
        /// each rebuild starts from a fresh one.
        /// </summary>
        public override GarmeZoStyle Roof
        {
            get
            {
                if (roof == null)
                    roof = new GarmeZoStyle();
                return roof;
            }
        }

        public GarmeZoStyle RoofDoubleLayer
        {
            get
            {
                return roofDoubleLayer;
            }
        }

        /// <summary>
        /// If the roof has not been computed, the surfaces are rebuilt without layers. Passing
        /// false matters here: ComputeLayers calls this method, so rebuilding with layers could
        /// call it again.
        /// </summary>
        internal void CreateCladdingBottomLayer()
        {
            GarmeZoLayerProperties roofLayer = new GarmeZoLayerProperties();
            roofLayer.claddingLayer = true;
            roofLayer.withWallDistances = false;

            if (roof == null || roof.GetSectionCount() < 1)
                RebuildSurfaces(false);

            // choose double or single roof
            GarmeZoStyle roofClone = Roof;
            // The double layer wins only when it exists and has sections.
            if (RoofDoubleLayer != null && RoofDoubleLayer.GetSectionCount() > 0)
                roofClone = RoofDoubleLayer;

            // The layer is offset by minus the visible surface thickness. For example, 0.02 gives
            // CreateLayer(base, -0.02, ...). With surface options set to None, the offset is 0.
            double extrusion = 0;
            if (RoofProps.SurfacesOptions != eVisibleSurfaceOptions.None)
                extrusion = RoofProps.dVisibleSurThickness;

            roofCladdingBottom = GarmeZoStyle.CreateLayer(roofClone, -extrusion, roofLayer);
        }

        /// <summary>
        /// The getter creates the layer lazily on first read, so reading it can trigger a surface
        /// computation.
        /// </summary>
        public override GarmeZoStyle RoofCladdingBottom
        {
            get
            {
                if (roofCladdingBottom == null)
                    CreateCladdingBottomLayer();
                return roofCladdingBottom;
            }
            set
            {
                roofCladdingBottom = value;
            }
        }

        public override GarmeZoStyle RoofCladdingTop
        {
            get
            {
                return roofCladdingTop;
            }
            set
            {
                roofCladdingTop = value;
            }
        }

        /// <summary>
        /// Returns the first RoofStyleProperties found in objectProps, or null if there is none.
        /// Properties of any other type are passed over.
        /// </summary>
        public override RoofStyleBaseProperties RoofProps
        {
            get
            {
                foreach (BaseProperties properties in objectProps)
                {
                    RoofStyleProperties roofProps = properties as RoofStyleProperties;
                    if (roofProps != null)
                        return roofProps;
                }
                return null;
            }
        }

        /// <summary>
        /// Only collars with both endpoints inside the base polygon are kept. For example, a ray
        /// with its start inside and its end outside is dropped. The caller's array is replaced by
        /// a new one. Without properties or a polygon, collars are left unchanged.
        /// </summary>
        public override void ClearOutsideCollars(ref RayXYZArray collars)
        {
            RoofStyleProperties props = RoofProps as RoofStyleProperties;
            if (props == null)
                return;

            // select poly
            Poly3 outerPoly = props.BasePolygon;
            if (outerPoly == null)
                return;

            // select collars inside
            RayXYZArray collarsInside = new RayXYZArray();
            foreach (RayXYZ ray in collars.Rays)
            {
                // selected outside points
                bool orgInam = !outerPoly.IsPointInside(ray.Org);
                bool endInam = !outerPoly.IsPointInside(ray.End);

                // only inside collars
                if (orgInam == false && endInam == false)
                    collarsInside.Add(ray);
            }

            collars = collarsInside;
        }

        /// <summary>
        /// The clipping lines are the edges of a Poly2 built from the base polygon, and the purlins
        /// are clipped against them by the overload. Without properties or a polygon, the purlins
        /// are left as they are.
        /// </summary>
        public override void ClippPurlins(CyNcStruct.Lib3D.RayXYZArray purlins)
        {
            RoofStyleProperties props = RoofProps as RoofStyleProperties;
            if (props == null)
                return;

            // select poly
            Poly3 outerPoly = props.BasePolygon;
            if (outerPoly == null)
                return;

            Line2List lines = new Poly2(outerPoly).GetEdges();
            ClippPurlins(lines, purlins);
        }



        public override AECRoofElement NewRoof(RoofStyleBaseProperties props, bool createVisuMats)
        {
            // createVisuMats is passed on; the new roof creates visualization materials when requested.
            return new BaseRoof(props as RoofStyleProperties, createVisuMats);
        }

        /// <summary>
        /// All four layer caches are dropped. Roof recreates itself on the next read, the bottom
        /// cladding layer is recreated on its next read, and the top layer waits for ComputeLayers.
        /// </summary>
        protected override void InitRoofLayers()
        {
            roof = null;
            roofCladdingBottom = null;
            roofCladdingTop = null;
            roofDoubleLayer = null;
        }

        /// <summary>
        /// The steps run in this order: reset materials, layers and solids, point the sections to
        /// this roof, copy the properties into a new Roof, and compute it. The layer result is
        /// returned only if the roof computes and allLayers is set. A failed computation returns
        /// false and leaves the layers null.
        /// </summary>
        public override bool RebuildSurfaces(bool allLayers)
        {
            InitMaterials();
            InitRoofLayers();
            InitRoofSolids();

            RoofStyleProperties rsp = RoofProps as RoofStyleProperties;
            RoofsectionsSetParent();

            if (rsp != null)
                rsp.CopyValuesTo(this.Roof);

            if (ComputeRoof())
                return (allLayers) ? ComputeLayers() : true;
          
            return false;
        }
      
        /// <summary>
        /// The bottom layer is built first. The top layer is then offset by the cladding thickness,
        /// at least 0.001, plus the visible surface thickness when surfaces are shown. For example,
        /// cladding 0 and visible thickness 0.02 give an extrusion of 0.021, passed as -0.021. Any
        /// exception is logged and gives false.
        /// </summary>
        protected bool ComputeLayers()
        {
            try
            {
                CreateCladdingBottomLayer();

                GarmeZoLayerProperties roofLayer = new GarmeZoLayerProperties();
                roofLayer.claddingLayer = true;
                roofLayer.withWallDistances = false;
                // choose double or single roof
                GarmeZoStyle roofClone = Roof;
                if (RoofDoubleLayer != null)
                    if (RoofDoubleLayer.GetSectionCount() > 0)
                        roofClone = RoofDoubleLayer;

                double extrusion = Util.Max(0.001, RoofProps.CladdingProps.CladdingThickness);
                if (RoofProps.SurfacesOptions != eVisibleSurfaceOptions.None)
                    extrusion += RoofProps.dVisibleSurThickness;
                RoofCladdingTop = GarmeZoStyle.CreateLayer(roofClone, -extrusion, roofLayer);

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, "Roofs.CalculateSurfaces() => end contruction of 3D data", ex, LoggingType.Error);
                return false;
            }
        }
      

        protected override bool CreateSolids()
        {
            return base.CreateSolids();
        }

        /// <summary>
        /// Solids are created only if the surface rebuild succeeds. The inverse solid is cleared in
        /// every case. True is returned only when the solids collection holds at least one entry
        /// afterwards. Exceptions are logged and give false.
        /// </summary>
        public override bool Rebuild()
        {
            try
            {
                if (RebuildSurfaces())
                {
                    CreateSolids();
                }
                
                // delete inverse solid
                mSolidInvers = null;

                // check solids
                if (solids.Count <= 0)
                    return false;
                
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, "BaseRoof.Rebuild()", ex, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// The roof is computed from its current Roof data without resetting layers. A tree is
        /// returned only when the built tree exists and its CreateSolids(null) call returns
        /// non-null; otherwise the result is null.
        /// </summary>
        public NcTree CreateTree()
        {
            if (ComputeRoof())
            {
                A.RoofTimberBuilder rcb = new A.RoofTimberBuilder(this);
                var tree = rcb.BuildTree();
                if ( tree != null )
                    if (tree.CreateSolids(null) != null)
                        return tree;
            }
            return null;
        }

    }
}
