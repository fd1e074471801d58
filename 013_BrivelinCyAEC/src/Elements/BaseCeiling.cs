/*
 * Models a flat ceiling slab as a clockwise plan outline plus a transformation whose z translation
 * gives its height, with thickness and per-layer materials read from its property objects. The
 * constructors and story notifications derive that height from the story's level and height minus
 * the thickness. ConstructSolidGeometry then sweeps the outline downward from the top face, one
 * solid per layer, and cuts openings into the result. Moves, transforms, resizes, dialog changes
 * and opening events all lead back to a rebuild. Length, area and volume queries read the outline,
 * the cached face polygons and the layer solids, building the solids on demand.
 */
using System;

using System.Collections;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CySolid;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.V2D;

using Brivelin.MeltaBex.Public;

using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;

using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Elements.Ceiling;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// Custom serialization adds only contour and automatic to what the base stores: GetObjectData
    /// writes them and the protected SerializationInfo constructor reads them back under the same
    /// keys.
    /// </summary>
    [Serializable]
    public class BaseCeiling : AECElement, ILengthProvider, IAreaProvider, IVolumeProvider, IToggleOffsetProvider, IResizableObject
    {
        #region Fields

        /// <summary>
        /// Plan outline in world x and y with clockwise winding; the height is not stored here but
        /// comes from the z translation of transformation.
        /// </summary>
        protected Poly2 contour;
        /// <summary>
        /// Set true only by the first constructor when a story is passed. While true, the ceiling
        /// follows story height changes and refuses mutation and resizing.
        /// </summary>
        protected bool automatic;

        /// <summary>
        /// Prism over the outline, rebuilt by UpdateClippingSolid and created lazily by ClipSolid.
        /// </summary>
        private Solid clipSolid;
        /// <summary>
        /// 3D copy of the outline at ceiling height. It is exposed as ResizeData, and Resize copies
        /// it back into contour.
        /// </summary>
        private Poly3 contour3D;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        public BaseCeiling(Document doc, BFoil foil, Poly2 poly, BStory story, IList propsList)
            : base(doc)
        {
            // Only poly and propsList are checked; story may be null, in which case it is looked
            // up from the foil below.
            if (poly == null) throw new BaseArgumentNullException("poly");
            if (propsList == null) throw new BaseArgumentNullException("propsList");

            #region Properties
            Type type = typeof(BaseCeiling);
            // Keeps only BaseProperties whose object type is exactly BaseCeiling with subtype 0;
            // any other entry is skipped without error.
            foreach (object item in propsList)
            {
                BaseProperties props = item as BaseProperties;
                if (props == null)
                    continue;
                if (props.BaseObjectType != type)
                    continue;
                if (props.BaseObjectSubType != 0)
                    continue;

                // A clone is stored rather than the list entry itself, so the ceiling does not
                // hold the caller's property objects.
                objectProps.Add((BaseProperties) ((CyDialogData) props).Clone());
            }
            #endregion

            // Override ceiling properties automatically and always
            // depending on the current story ceiling properties
            // and story level and height?
            automatic = false;
            // Passing a story marks the ceiling automatic; without one, the story is found from
            // the foil.
            if (story != null)
                automatic = true;
            else
                story = AECManager.GetStoryFromFoil(doc, foil);

            // Level is relative to the story and puts the slab's top face at the story height,
            // e.g. height 2.80 and thickness 0.20 give level 2.60.
            CeilingProps.Level = story.Height - Thickness;
            // Layer widths are fitted to the thickness before ConstructSolidGeometry sweeps one
            // solid per layer.
            Layout.AdjustLayout(Thickness);

            // The transformation is reduced to a pure vertical move, because x and y live in
            // contour.
            transformation.Reset();
            Vector3 translate = new Vector3();
            // Continuing the example, story level 3.00 gives z = 5.60; the slab then spans 5.60 to
            // 5.80, ending at story level plus height.
            translate.z = story.Level + CeilingProps.Level;
            transformation.Move(translate);

            // Copies poly so the caller's outline is not reoriented or altered.
            contour = new Poly2(poly);
            contour.Winding = Util.WindingRule.Clockwise;
            contour.RemoveUnnecessaryPoints();

            contour3D = new Poly3(contour, translate.z);

            // Visualization materials must be ready before ConstructSolidGeometry, which reads
            // each layer's VisuMaterialIndex.
            CeilingProps.Materials.CloneOrInstantiateVisuMaterials();
            CeilingProps.Material.UpdateVisuMaterials(visualizationMaterials);

            ConstructSolidGeometry();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public BaseCeiling(Poly2 poly, IList propsList)
            : base((Brivelin.CyCore.Document)null)
        {
            // Insert given properties
            Type type = typeof(BaseCeiling);
            // Same filter as the document constructor, but matching entries are added as they are,
            // not cloned.
            foreach (object item in propsList)
            {
                BaseProperties props = item as BaseProperties;
                if (props == null)
                    continue;
                if (props.BaseObjectType != type)
                    continue;
                if (props.BaseObjectSubType != 0)
                    continue;

                objectProps.Add(props);
            }

            // A ceiling built without a document or story is never automatic.
            automatic = false;

            // Use defaults or inherits given
            if (poly == null)
            {
                // Default outline is a 4 by 4 square centred on the origin, area 16.
                double size = 2;

                contour = new Poly2();
                contour.Closed = true;
                contour.Points.Add(new Vector2(-size, -size));
                contour.Points.Add(new Vector2(size, -size));
                contour.Points.Add(new Vector2(size, size));
                contour.Points.Add(new Vector2(-size, size));
                contour.Winding = Util.WindingRule.Clockwise;
            }
            else
            {
                // The given poly itself is used and changed, not a copy.
                contour = poly;
                contour.Winding = Util.WindingRule.Clockwise;
                // Shifts the outline so its first point lies at the origin, e.g. a first point (5,
                // 3) moves every point by (-5, -3).
                contour.Translate(-poly.Points[0].x, -poly.Points[0].y);
            }
            // No height is given, so contour3D lies at z 0; the transformation is not set by this
            // constructor.
            contour3D = new Poly3(contour);

            CeilingProps.Material.UpdateVisuMaterials(visualizationMaterials);
            ConstructSolidGeometry();
        }

        public BaseCeiling(BaseCeiling source)
            : base(source)
        {
            // The outline is cloned so the copy and the source can be moved independently.
            contour = (Poly2)source.contour.Clone();

            // Uses the transformation as the base copy constructor leaves it, so contour3D matches
            // the copied height.
            contour3D = new Poly3(contour, transformation.ExtractTranslate().z);
            automatic = source.automatic;
        }

        // Special deserialization constructor
        protected BaseCeiling(SerializationInfo info, StreamingContext context)
            :
            base(info, context)
        {
            contour = (Poly2)info.GetValue("contour", typeof (Poly2));
            automatic = (bool)info.GetValue("automatic", typeof (bool));

            // The stored transformation is applied in full to the outline, which makes it hold
            // world x and y again.
            contour.Transform(transformation.Matrix);

            // Only the z translation is kept afterwards. For example, a stored translation (10, 4,
            // 3) moves the outline by (10, 4) and leaves the transformation at (0, 0, 3).
            Vector3 t = new Vector3();
            t.z = transformation.ExtractTranslate().z;
            transformation.Reset();
            transformation.Move(t);

            contour3D = new Poly3(contour, t.z);
        }

        #endregion

        #region Methods

        #region CBaseObject

        /// <summary>
        /// The base moves the transformation; the outline takes only x and y, because the height is
        /// carried by the transformation.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);

            contour.Translate(translation.x, translation.y);
        }

        /// <summary>
        /// The outline and the transformation both take the matrix, then the solids are rebuilt
        /// from the new outline and height.
        /// </summary>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            contour.Transform(matrix);
            ConstructSolidGeometry();
        }

        public override String ItemDescription
        {
            get
            {
                // Appends the thickness formatted in the current length unit; without such a unit
                // only the base text is returned.
                Unit thicknessUnit = Application.Settings.Unit.Units[(int)UnitType.Length];

                if (thicknessUnit != null)
                    return String.Format("{0}, {1}", base.ItemDescription,
                        thicknessUnit.FormatValue(Thickness, true));
                return base.ItemDescription;
            }
        }

        /// <summary>
        /// Automatic ceilings refuse every modification; others refuse any resize flag and accept
        /// the rest.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (automatic)
                return false;

            if ((modification & (Modifications.ResizeX | Modifications.ResizeY | Modifications.ResizeAll)) != 0)
                return false;

            return true;
        }

        public override Vector3 GetMutationOrigin(Modifications modification)
        {
            // The center is taken from the contour, which holds world x and y, at the height of the
            // transformation.
            Vector3 origin = new Vector3(contour.GetCenter(), transformation.Matrix.Origin.z);
            return origin;
        }

        /// <summary>
        /// Runs after property data is applied. It first re-derives the height from the foil's
        /// story, then rebuilds as much as the change reason needs.
        /// </summary>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            #region Foil
            if (Document != null)
            {
                if (Foil != null)
                {
                    BStory storyFoil = AECManager.GetStoryFromFoil(Document, Foil);
                    // When the story manages its ceiling automatically, the story's ceiling preset
                    // follows this ceiling's thickness.
                    if (storyFoil.Props.AutomaticCeiling)
                    {
                        storyFoil.Props.CeilingHeightPreset = Thickness;
                    }

                    // Keeps the x and y of the translation and sets z to story level plus the
                    // relative ceiling level.
                    Vector3 translate = transformation.ExtractTranslate();
                    transformation.Reset();
                    translate.z = storyFoil.Level + CeilingProps.Level;
                    transformation.Move(translate);
                }
            }
            #endregion

            // Without a specific reason, materials, solids and the visualization are all renewed.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                CeilingProps.Material.UpdateVisuMaterials(visualizationMaterials);
                ConstructSolidGeometry();
                visualizationObject = CreateVisualizationObject();
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    case DialogChangeReason.ChangedMaterial:
                        ConstructSolidGeometry();
                        visualizationObject = CreateVisualizationObject();
                        break;

                    case DialogChangeReason.ChangedOwnProps:
                        ConstructSolidGeometry();
                        visualizationObject = CreateVisualizationObject();
                        break;

                    // Material display changes only refresh the existing visualization; the solids
                    // are kept.
                    case DialogChangeReason.ChangedVisuMaterials:
                        CeilingProps.Material.UpdateVisuMaterials(visualizationMaterials);
                        UpdateVisualizationObject();
                        break;

                    case DialogChangeReason.ChangedOther:
                        UpdateVisualizationObject();
                        break;

                    // A colour change needs no rebuild here.
                    case DialogChangeReason.ChangedColor:
                        break;

                }
            }
        }

        public override Object Clone()
        {
            // A clone gets a new guid so it is a distinct object; CloneUndo below does not assign
            // a new guid.
            return new BaseCeiling(this) { objectGuid = Guid.NewGuid() };
        }

        public override Object CloneUndo()
        {
            return new BaseCeiling(this);
        }

        /// <summary>
        /// The top view gets the outline with either the material fill or an empty fill; section
        /// views get a cut of the solids with default lines and no fill. Other views get nothing
        /// from this method.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            if (viewMan is ViewManTopView)
            {
                // A copy is handed to the view, so the view does not hold the live outline.
                Poly2 c = new Poly2(Contour);
                if (CeilingProps.UseMaterialFillProps)
                {
                    viewMan.InsertPoly2(this, c, CeilingProps.LineProps, CeilingProps.FillProps,
                        V2DObjectBehaviorFlags.All);
                }
                else
                {
                    viewMan.InsertPoly2(this, c, CeilingProps.LineProps, FillProperties.Empty,
                        V2DObjectBehaviorFlags.All);
                }
            }

            if (viewMan is ViewManSection)
            {
                InsertSolid2DRep(viewMan, LineProperties.Default, FillProperties.Empty);
            }
        }

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            if (viewMan is ViewManTopView)
            {
                return new Poly2(contour);
            }
            
            return base.GetPoly2D(viewMan);
        }

        /// <summary>
        /// Re-links visualization materials, and when the layout has layers, takes the thickness
        /// from it. Setting Thickness also adjusts the layout to the same value.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            #region CeilingProps Properties
            CeilingProps.Material.UpdateVisuMaterials(visualizationMaterials);
            #endregion

            #region Layout Properties 
            if (Layout != null)
            {
                if (Layout.Layers.Count > 0)
                    Thickness = Layout.Thickness;
            }
            #endregion
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();

            // An opening with neither an element contour nor contours has its hole updated first,
            // so CutOutOpenings has a shape to cut. Only openings that are BaseHole are updated
            // this way.
            foreach (BaseOpening theOpening in Openings)
            {
                if (theOpening.ElementContour == null)
                {
                    if (theOpening.Contours == null || theOpening.Contours.Count < 1)
                    {
                        BaseHole theHole = theOpening as BaseHole;
                        if (theHole != null)
                            theHole.UpdateHole(true, true);
                    }
                }
            }

            ConstructSolidGeometry();
        }

        /// <summary>
        /// Adds one offset per outline point, pointing from the point to the outline centre. For
        /// example, for the default square, point (2, -2) gives (-2, 2). Always returns true.
        /// </summary>
        public override Boolean AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            Vector2 c = contour.GetCenter();
            
            foreach (var p in contour.Points)
            {
                Vector3 o = new Vector3(c.Subtracted(p));
                toggleOffsets.Add(o);
            }
            
            return true;
        }
        #endregion

        #region IResizableObject
        /// <summary>
        /// Mirrors IsMutableBy: automatic ceilings and resize requests are refused.
        /// </summary>
        public Boolean CanDoModification(ResizeModifications modification)
        {
            if (Automatic)
                return false;

            if ((modification & (ResizeModifications.Resize | ResizeModifications.Resize)) != 0)
                return false;
            
            return true;
        }

        /// <summary>
        /// Returns the live contour3D, so a resize edits it in place before Resize copies it into
        /// contour.
        /// </summary>
        public IGeo3D ResizeData { get { return contour3D; } }

        /// <summary>
        /// Resizing happens in the horizontal plane through the transformation origin.
        /// </summary>
        public Plane ResizePlane { get { return new Plane(Vector3.unitZ, transformation.Matrix.Origin); } }

        /// <summary>
        /// Three name cases have their own resource strings; any other case falls back to the base.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("strCeiling");
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString("strCeilings");
                case TypeNameCase.Royal:
                    return ResourceHelper.GetString("strCeilingsRoyal");
            }

            return base.GetTypeName(nameCase);
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args == null)
                return null;

            args.PageDialog.Text = ResourceHelper.GetString("strCeiling");

            IList dialogPages = AddDialogPages(args);
            // Data events fire in every case except a dialog abort.
            args.PageDialog.DataEventHandling = PageEventHandlingType.AlwaysExceptFireOnDialogAbort;

            return dialogPages;
        }
        #endregion

        public override void Resize(BaseObjectEventDataResized resizeData, Boolean createUndoEntry)
        {
            base.Resize(resizeData, createUndoEntry);

            // The outline is rebuilt from contour3D after the base resize, then the solids follow.
            contour = new Poly2(contour3D);

            ConstructSolidGeometry();
        }

        /// <summary>
        /// Only a visualization object that did not exist before the base call is updated
        /// afterwards; an existing one is returned as it is.
        /// </summary>
        public override ISceneNode GetVisualizationObject()
        {
            bool cremated = visualizationObject == null;

            var r = base.GetVisualizationObject();

            if (cremated)
                UpdateVisualizationObject();

            return r;
        }

        #region Construction
        /// <summary>
        /// Builds the slab from its top face downward, one swept solid per layer, then cuts
        /// openings. The old visualization and solids are always discarded first, so an invalid
        /// outline leaves the ceiling without solids.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            DisposeVisualizationObject(false);
            ClearSolidGeometry();

            if (!contour.IsValid || contour.Area <= 0 || Util.NearZero(contour.Area, 1e-05))
                return; // Nichts zu bauen

            // The clip solid is refreshed here, so it tracks every rebuild with a valid outline.
            UpdateClippingSolid();

            // Counterclockwise winding is set before the sweep; the outline is lifted by the
            // thickness to form the top face.
            Poly3 poly = new Poly3(contour, transformation.Matrix.Origin.z);
            poly.Winding = Util.WindingRule.CounterClockwise;

            Vector3 extent = new Vector3(0, 0, Thickness);
            poly.Translate(extent);
            poly.RemoveUnnecessaryPoints();

            if (!poly.IsValid)
                return;

            // Each layer is swept down by its width and the face follows it, e.g. z 2.60, layers
            // 0.05 and 0.20: first 2.85 to 2.80, then 2.80 to 2.60. Layers of zero width produce
            // no solid and do not move the face.
            for (int layerIndex = 0; layerIndex < Layout.Layers.Count; layerIndex++)
            {
                BaseLayer layer = Layout.Layers[layerIndex];

                extent = new Vector3(0, 0, -layer.Width);
                if (!Util.NearZero(extent.LengthSquared))
                {
                    Solid solid = new Solid();

                    // The layer's visualization material index is used for all three material
                    // slots of the sweep.
                    solid.Sweep(poly, extent,
                        Layout.Materials[layerIndex].VisuMaterialIndex,
                        Layout.Materials[layerIndex].VisuMaterialIndex,
                        Layout.Materials[layerIndex].VisuMaterialIndex);

                    // The texture mapping is derived from the first and the last point of the
                    // face.
                    solid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly.Points[0],
                        poly.Points[poly.PointCount - 1]);

                    solid.MaterialInfo = Layout.Materials[layerIndex];

                    int i = Solids.Add(solid);

                    extent = new Vector3(0, 0, -layer.Width);
                    poly.Translate(extent);
                }
            }

            // Openings are cut after all layer solids exist, so every layer is cut.
            CutOutOpenings();
        }
        #endregion

        public override Boolean IsHandledByAECManagerIntersection()
        {
            return true;
        }

        public override Int32 AddChildElement(IAECElement childElement, Boolean undoRedo)
        {
            int index = base.AddChildElement(childElement, undoRedo);

            // Only a successfully added opening is cut straight into the current solids, and the
            // visualization is dropped so it is recreated from them.
            if (index >= 0 && childElement is BaseOpening)
            {
                CutOutOpening(childElement as BaseOpening);
                DisposeVisualizationObject(false);
            }

            return index;
        }

        public override void RemoveChildElement(IAECElement childElement, Boolean undoRedo)
        {
            base.RemoveChildElement(childElement, undoRedo);

            // The ceiling is taken out of the views, rebuilt without the opening and put back, so
            // no view shows the old geometry.
            if (childElement is BaseOpening)
            {
                Document.ViewManRemove(this, true);
                ConstructSolidGeometry();
                Document.ViewManInsert(this, true);
            }
        }

        #region Notifications
        public override void OnNewStoryInserted(BStory story, double offset)
        {
            base.OnNewStoryInserted(story, offset);
            // An automatic ceiling adopts the story's ceiling preset as its thickness. It moves by
            // the difference so the top face stays put, e.g. thickness 0.20 and preset 0.30 move
            // it down 0.10 and lower the level by 0.10.
            if (automatic && !Util.NearEqual(Thickness, story.Props.CeilingHeightPreset))
            {
                Vector3 translate = new Vector3(0, 0, Thickness - story.Props.CeilingHeightPreset);
                Move(translate, false);
                Level += translate.z;
                CeilingProps.Level = Level;

                Thickness = story.Props.CeilingHeightPreset;
                ConstructSolidGeometry();
            }

            // The clip solid is refreshed whether or not the thickness changed.
            UpdateClippingSolid();
        }

        public override void OnStoryLevelChanged(BStory story, double offset)
        {
            base.OnStoryLevelChanged(story, offset);

            // Level is stored relative to the story, so only the geometry has to be rebuilt.
            ConstructSolidGeometry();
        }

        public override void OnStoryHeightChanged(BStory story, double offset)
        {
            base.OnStoryHeightChanged(story, offset);

            // An automatic ceiling moves with the story height by the same offset, and its
            // relative level grows by it, keeping the top face at the story height.
            if (automatic)
            {
                Vector3 translate = new Vector3(0, 0, offset);
                Move(translate, false);
                CeilingProps.Level += offset;
                UpdateClippingSolid();
            }
        }

        public override void OnFoilLevelChanged(BStory story, double offset)
        {
            // Only the relative level is reduced by the offset; the base handler is not called and
            // the transformation is not moved.
            if (automatic)
            {
                CeilingProps.Level -= offset;
            }
        }

        #region IProp
        /// <summary>
        /// Level reads and writes the relative level in CeilingProps.
        /// </summary>
        public override Double Level
        {
            get { return CeilingProps.Level; }
            set { CeilingProps.Level = value; }
        }
        #endregion

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            base.UpdateModified(eventArgs);

            // When the modified object is the story this ceiling's foil belongs to, the ceiling
            // fires its own modified event so its dependents update too.
            if (eventArgs.Description == BaseObjectEventDescription.ModifiedOtherBaseObject)
            {
                BStory story = eventArgs.Sender as BStory;
                if (story == null)
                    return;

                BFoilAEC storyFoil = Foil as BFoilAEC;
                if (storyFoil == null)
                    return;

                BStory foillessStory = AECManager.GetStoryFromFoil(Document, storyFoil);
                if (foillessStory != null)
                {
                    if (story == foillessStory)
                    {
                        FireBaseObjectModifiedEvent(BaseObjectEventDescription.ModifiedOtherBaseObject, null, true);
                    }
                }
            }

            // On paste, the story of this ceiling's foil takes the pasted ceiling's thickness as
            // its ceiling preset; the story is looked up in the pasted ceiling's document.
            if (eventArgs.Description == BaseObjectEventDescription.Paste)
            {
                BaseCeiling ceiling = eventArgs.Data as BaseCeiling;
                if (ceiling == null)
                    return;
                BFoilAEC foillessFoil = Foil as BFoilAEC;
                if (foillessFoil == null)
                    return;
                BStory newStory = AECManager.GetStoryFromFoil(ceiling.Document, foillessFoil);
                if (newStory != null)
                {
                        newStory.Props.CeilingHeightPreset = ceiling.Thickness;
                }
            }
        }

        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);

            // Reacts only to events sent by one of this ceiling's openings.
            foreach (BaseOpening theOpening in Openings)
            {
                if (theOpening == eventArgs.Sender)
                {
                    switch (eventArgs.Description)
                    {
                        case BaseObjectEventDescription.Modified:
                        case BaseObjectEventDescription.Resized:
                        case BaseObjectEventDescription.Move:
                        case BaseObjectEventDescription.Transform:
                        case BaseObjectEventDescription.Transaction:
                        case BaseObjectEventDescription.RotateAxes:
                            {
                                // Reactive notifications are ignored here.
                                if (eventArgs.Reactive)
                                    return;

                                // Views are disabled around the remove, rebuild and insert steps.
                                // The finally block re-enables them only if this call disabled
                                // them, also when the rebuild throws.
                                bool restore = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoModifications);
                                try
                                {
                                    Document.ViewManRemove(this, false);
                                    ConstructSolidGeometry();
                                    Document.ViewManInsert(this, false);
                                } finally
                                {
                                    if(restore)
                                        Document.EnableAllViewMans(true);
                                }
                                // Returning right after handling ends the loop, so enumeration
                                // does not continue once the solids, or the openings, have
                                // changed.
                                return;
                            }

                        case BaseObjectEventDescription.Removed:
                        case BaseObjectEventDescription.Cut:
                            {
                                bool restore = Document.DisableAllViewMans(ViewManEnableToggleFlags.NoModifications);
                                try
                                {
                                    Document.ViewManRemove(this, false);
                                    // A removed or cut opening is detached before the rebuild, so
                                    // it is no longer cut out.
                                    RemoveOpening(theOpening);
                                    ConstructSolidGeometry();
                                    Document.ViewManInsert(this, false);
                                } finally
                                {
                                    if(restore)
                                        Document.EnableAllViewMans(true);
                                }
                                return;
                            }
                    }
                }
            }
        }
        #endregion

        #region ISerializable
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // These keys must match the names read in the deserialization constructor.
            info.AddValue("contour", contour);
            info.AddValue("automatic", automatic);
        }
        #endregion ISerializable
        #endregion Methods

        #region IQuantifiable
        /// <summary>
        /// Returns scalar length.
        /// </summary>
        public double GetLength(params object[] options)
        {
            // Returns the outline's Length, or 0 when there is no outline.
            if (contour != null)
                return contour.Length;

            return 0;
        }

        public LengthResult GetLengthResult(params object[] options)
        {
            // Uses the outline at the ceiling's height.
            return FormulaCreator.CreateLengthResult(new Poly3(contour, transformation.Matrix.Origin.z));
        }

        /// <summary>
        /// Returns scalar outer area.
        /// </summary>
        public double GetArea(params object[] options)
        {
            // An optional first bool selects the face: true or missing means the upward face,
            // false the downward face. The area of the first cached face polygon in cache order
            // whose plane normal matches is returned, and 0 if none matches.
            bool inner = true;

            if (options.Length > 0)
                if (options[0] != null && options[0] is bool)
                    inner = (bool)options[0];

            Vector3 normal = GetNormal(inner);

            foreach (Poly3Ex poly in solidFacePolys)
            {
                if (poly.GetPolygonPlane().Normal.NearEqual(normal))
                    return poly.Area;
            }

            return 0;
        }

        public AreaResult GetAreaResult(params object[] options)
        {
            bool inner = true;

            // Same face selection as GetArea, but returns a formula result, and null when no face
            // matches.
            if (options.Length > 0)
                if (options[0] != null && options[0] is bool)
                    inner = (bool)options[0];

            Vector3 normal = GetNormal(inner);

            foreach (Poly3Ex poly in solidFacePolys)
            {
                if (poly.GetPolygonPlane().Normal.NearEqual(normal))
                {
                    return FormulaCreator.CreateAreaResult(poly);
                }
            }
            return null;
        }

        /// <summary>
        /// Returns scalar volume.
        /// </summary>
        public double GetVolume(params object[] options)
        {
            // Solids are built on demand, then the volumes of all layer solids are summed.
            if (solids == null || solids.Count == 0)
                ConstructSolidGeometry();

            double result = 0;
            foreach (Solid s in Solids)
            {
                result += s.Volume();
            }
            return result;
        }

        public VolumeResult GetVolumeResult(params object[] options)
        {
            // All layer solids are merged into one so a single volume formula covers the whole
            // slab; the result is null when no solid can be built.
            if (Solids == null || Solids.Count == 0)
                ConstructSolidGeometry();

            if (Solids.Count == 0)
                return null;

            // Ugly, but merge solids
            Solid result = (Solid)Solids[0].Clone();
            for (int i = 1; i < Solids.Count; i++ )
            {
                result = Solid.Merge(result, Solids[i]);
            }

            return FormulaCreator.CreateVolumeResult(result);
        }
        #endregion IQuantifiable

        #region Group'N'Properties
        //public specific

        // readonly
        public Poly2 Contour { get { return contour; } }

        /// <summary>
        /// Thickness.
        /// </summary>
        public double Thickness
        {
            get
            {
                // The thickness is held in CeilingProps; the setter first fits the layout layers
                // to the new value, then stores it.
                return CeilingProps.Thickness;
            }
            set
            {
                if (Layout != null)
                {
                    Layout.AdjustLayout(value);
                }
                CeilingProps.Thickness = value;
            }
        }

        /// <summary>
        /// AEC properties of a building structure.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.TypeChangeAllowed)]
        public BaseCeilingProperties CeilingProps
        {
            get
            {
                // Looks up the first property object of this type; the result is null when none is
                // present.
                return objectProps.GetTypedObject(typeof(BaseCeilingProperties)) as BaseCeilingProperties;
            }
        }

        /// <summary>
        /// Properties about layers/composites.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strLayoutProps", AssignablePropertyType.WindowsIfSelectedType)]
        public BaseLayoutProperties Layout
        {
            get
            {
                return objectProps.GetTypedObject(typeof(BaseLayoutProperties)) as BaseLayoutProperties;
            }
        }

        /// <summary>
        /// Constructional properties of a ceiling according to EnEV.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strEnevCeilProps", AssignablePropertyType.TypeChangeAllowed)]
        public EnevCeilingProperties EnevPropteries
        {
            get
            {
                return objectProps.GetTypedObject(typeof(EnevCeilingProperties)) as EnevCeilingProperties;
            }
        }
        /// <summary>
        /// Properties for the superstructure according to EnEV.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strEnEVSuperStructureCeil", AssignablePropertyType.TypeChangeAllowed)]
        public EnevSuperstructureProperties EnevSuperStrucProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(EnevSuperstructureProperties)) as EnevSuperstructureProperties;
            }
        }

        public bool Automatic { get { return automatic; } }

        /// <summary>
        /// Usually used for altering the topview.
        /// </summary>
        public Solid ClipSolid
        {
            // Built on first access; it stays null when the outline is not valid or has no
            // positive area.
            get
            {
                if (clipSolid == null)
                    UpdateClippingSolid();

                return clipSolid;
            }
        }
        #endregion

        #region Helpers
        /// <summary>
        /// Sweeps the outline from the ceiling height upward by the thickness plus 10. Errors are
        /// logged with their stack trace and not rethrown.
        /// </summary>
        private void UpdateClippingSolid()
        {
            try
            {
                // The previous clip solid is disposed before any validity checks.
                if (clipSolid != null)
                    clipSolid.Dispose();
                // Check coherence of poly
                if (!contour.IsValid)
                    return;
                if (contour.Area <= 0.0)
                    return;

                clipSolid = new Solid();

                Vector3 extent = new Vector3(0, 0, Thickness + 10);
                Poly3 outline = new Poly3(contour, transformation.Matrix.Origin.z);
                outline.RemoveUnnecessaryPoints();
                if (!outline.IsValid)
                    return;

                clipSolid.Sweep(outline, extent);
            } catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Besides returning +Z for the inner face or -Z otherwise, this builds the solids when
        /// missing and fills the face polygon cache on first use. The cache is not refilled once it
        /// holds entries.
        /// </summary>
        private Vector3 GetNormal(bool inner)
        {
            if (solids == null || solids.Count == 0)
            {
                ConstructSolidGeometry();
            }

            if(solidFacePolys.Count == 0)
            {
                foreach (Solid solid in solids)
                {
                    solidFacePolys.AddRange(solid.FacesPolys());
                }
            }

            return inner ? Vector3.unitZ : Vector3.unitZ.Inverted();
        }

        #endregion

    }
}
