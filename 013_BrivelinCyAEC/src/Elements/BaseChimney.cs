/*
 * Models a chimney as a Width×Depth box with a ventilation slot and flue shafts cut out, stacked
 * as one solid per story from its own story up to a height taken from fixed settings, a roof above
 * or the summed story heights. RebuildChimney drives a full update: it collects story guids,
 * updates materials, looks for a roof (which may also set the height), then calls
 * ConstructSolidGeometry and UpdateRoofClippings. ConstructSolidGeometry clears and refills the
 * shared solids list and recomputes the anchor points and measurement lines. Story and roof are
 * saved as guids and turned back into objects in OnReconstructReferences, before
 * OnDeserializationFinished clips against the roof again.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Quantities;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Chimney;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Chimney element that provides anchor points, measurement lines, corner offsets, area, volume
	/// and move-only resizing, all built from the properties returned by Props and the element
	/// transformation.
	/// </summary>
	[Serializable()]
	public class BaseChimney : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider,
                               IToggleOffsetProvider, IAreaProvider, IVolumeProvider, IResizableObject
	{
        #region Private fields

        /// <summary>
        /// Guids of every story in the current building, refilled by RebuildChimney and passed to
        /// Props.UpdateMaterials so the material list can follow the stories.
        /// </summary>
        private Brivelin.CyCore.Collections.GuidCollList  storiesGuids = null;
        /// <summary>
        /// Story the chimney stands on. While it is null, ConstructSolidGeometry builds nothing.
        /// </summary>
        private Brivelin.CyAEC.Model.BStory               story = null;
        /// <summary>
        /// Story guid read during deserialization. It stays unresolved until
        /// OnReconstructReferences looks it up in the document.
        /// </summary>
        private Guid                                      storyGuid = new Guid();
        /// <summary>
        /// Bottom and top footprint corners in world space, rebuilt by ConstructAnchorPoints at the
        /// end of each successful ConstructSolidGeometry call.
        /// </summary>
        private Vector3List                               anchorPoints = new Vector3List();
        /// <summary>
        /// Footprint edges and vertical corner lines in world space, rebuilt together with the
        /// anchor points.
        /// </summary>
        private Line3List                                 measureIntersectionLines = new Line3List();
        /// <summary>
        /// Roof found above the footprint by GetRoofAbove. When it is set, UpdateRoofClippings
        /// trims the solids against it.
        /// </summary>
        private BaseRoof                                  roof = null;
        /// <summary>
        /// Roof guid read during deserialization (object version 2 and later only).
        /// OnReconstructReferences resolves it.
        /// </summary>
        private Guid                                      roofGuid = new Guid();
        #endregion
		
        #region AEC object initialization and setup

		/// <summary>
		/// Constructor for BaseChimney.
		/// </summary>
		public BaseChimney( Document doc, Vector3 pos, IList propsList) : base( doc)
        {
            // Version 2 is the version whose serialized data also holds the roof guid.
            this.ObjectVersion = 2;
            Type elementType = typeof( BaseChimney);
            BaseProperties elementProps;

            // Only entries whose base type is exactly BaseChimney with subtype 0 are copied. Each
            // one is cloned so the chimney never shares a properties object with the list it was
            // given.
            foreach ( object props in propsList)
            {
                elementProps = props as BaseProperties;
                if ( elementProps != null && elementProps.BaseObjectType == elementType)
                {
                    switch( elementProps.BaseObjectSubType)
                    {
                        case 0:
                            objectProps.Add( (BaseProperties)elementProps.Clone());
                            break;
                    }
                }
            }

            // The insertion point becomes the element origin, which is the centre of the footprint
            // at the base.
            transformation.Move( pos);

            // Get Environment object and follow up on the story
            Model.BEnvironment environment  =  AECManager.GetEnvironment( this.objectDocument);
            // The chimney starts in whatever story is current in the environment at creation.
            // Later stories are reached by extruding upwards from this one.
            this.story = environment.CurrentBuilding.CurrentStory;

            // Needs story and properties set first, because the roof search and the height rules
            // both read them.
            RebuildChimney();
        }

        /// <summary>
        /// Constructor for BaseChimney.
        /// </summary>
        public BaseChimney( Document doc, BaseChimney referenceChimney, BaseChimneyProperties properties) : base( doc)
        {
            // With a reference chimney, the new one takes the same base story, its own copy of the
            // story guid list and a copy of the visualization materials.
            if ( referenceChimney != null)
            {
                this.story = referenceChimney.story;

                if ( referenceChimney.storiesGuids != null)
                    this.storiesGuids = new Brivelin.CyCore.Collections.GuidCollList( referenceChimney.storiesGuids);

                this.visualizationMaterials = referenceChimney.visualizationMaterials.Copy();
            }
            else
            {
                // Without a reference chimney the story stays null, so the ConstructSolidGeometry
                // call below produces no solids.
                properties.Height = 2.8;
            }

            // This properties object is added as given, not cloned, so the caller's instance
            // becomes the chimney's live Props.
            int index = this.objectProps.Add(properties);
            // Visualization materials have to exist before the loop below can bind each material
            // to this element.
            properties.Materials.InstantiateVisuMaterials(true);

            foreach (AECMaterial mat in this.Props.Materials)
            {
                mat.UpdateVisuMaterials(this.visualizationMaterials);
            }

            ConstructSolidGeometry();
        }

        /// <summary>
        /// Copy constructor for BaseChimney (used for undo history).
        /// </summary>
        public BaseChimney( BaseChimney source) : base( source)
		{
		}

		/// <summary>
		/// Constructor for de-serialization - called via .NET remoting at loading of a document.
		/// </summary>
		protected BaseChimney( SerializationInfo info, StreamingContext context) : base( info, context)
		{
            // Always read. Every saved chimney stores its story guid, possibly Guid.Empty.
            storyGuid = (Guid)info.GetValue( "story", typeof( Guid));
            // Older data written at version 1 has no roof entry, so roofGuid keeps its default
            // value.
            if ( this.ObjectVersion > 1)
                roofGuid = (Guid)info.GetValue( "roof", typeof( Guid));
        }

        /// <summary>
        /// Runs after the property dialog changes data. It reapplies rotation and materials first
        /// and then rebuilds only as much as the change reason needs.
        /// </summary>
        protected override void OnAppliedData( Brivelin.CyCore.AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
            
            // Rotation is reset and applied again around the origin so that Props.Rotation stays
            // absolute and does not add up across repeated edits.
            this.transformation.ResetRotation();
            this.transformation.Rotate( transformation.Matrix.Origin, Vector3.unitZ, this.Props.Rotation);

            // A non-negative DefaultMaterialStoryID asks for one story's material to be copied
            // onto the other story materials.
            if ( this.Props.DefaultMaterialStoryID > -1)
	        {
                // The loop covers indices 0 to Count-2. The last entry, which UpdateRoofClippings
                // uses for the part cut off by the roof, is left alone.
                for ( int i = 0; i < this.Props.Materials.Count - 1; ++i)
                {
                    if ( i != this.Props.DefaultMaterialStoryID)
                    {
                        ((IDisposable)this.Props.Materials[i]).Dispose();
                        // Each target gets its own clone with its own visualization material
                        // loaded, so later edits to one story's material do not affect the others.
                        AECMaterial tmpMat = (AECMaterial)((ICloneable)this.Props.Materials[this.Props.DefaultMaterialStoryID]).Clone();
                        tmpMat.LoadVisuMaterial();
                        this.Props.Materials[i] = tmpMat;
                    }
                }
	        
                // Resetting to -1 makes the copy a one-time action. The next apply leaves the
                // materials as they are.
                this.Props.DefaultMaterialStoryID = -1;
            }

            foreach (AECMaterial mat in this.Props.Materials)
            {
                mat.UpdateVisuMaterials(this.visualizationMaterials);
            }

            // With no dialog event information there is a full rebuild, including the roof search
            // and story-based height in RebuildChimney.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                this.RebuildChimney();
                this.visualizationObject = CreateVisualizationObject();
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    // A pure move keeps the geometry and only refreshes the existing scene node.
                    case Brivelin.CyGUI.Base.DialogChangeReason.OnlyMove:
                        this.UpdateVisualizationObject();
                        break;
                        
                    // A size change rebuilds solids and the scene node but skips RebuildChimney,
                    // so neither roof nor story heights are searched again. Any other reason only
                    // gets the rotation and material updates above.
                    case Brivelin.CyGUI.Base.DialogChangeReason.SizeChanged:
                        this.ConstructSolidGeometry();
                        this.visualizationObject = this.CreateVisualizationObject();
                        break;
                }
            }
        }

        /// <summary>
        /// Adds the 2D drawing for top views (position marker plus symbol or outline) and for
        /// section views (axis line plus outline).
        /// </summary>
        public override void Insert2DRep( ViewMan2D viewMan)
        {
            Vector3 translate = this.transformation.ExtractTranslate();

            if (viewMan is ViewManTopView)
            {
                viewMan.InsertPoint(this, translate, new MarkerProperties(), V2DObjectBehaviorFlags.None);

                // A symbol is drawn only when one exists and UseSymbol is set. Otherwise the solid
                // outline is used.
                if (Props.Symbol != null)
                {
                    if (Props.UseSymbol)
                    {
                        V2DObjectList symbol = new V2DObjectList(this.Props.Symbol);
                        V2DBoundingBox bbox = symbol.GetBoundingBox();
                        // A symbol with a zero-size bounding box would divide by zero, so nothing
                        // is drawn from it. The method still returns below, so no outline is drawn
                        // either.
                        if (bbox.Width > 0 && bbox.Height > 0)
                        {
                            // The symbol is stretched to fill the footprint. For example, a 2×1
                            // bounding box with Width 0.5 and Depth 0.4 scales by 0.25 in x and
                            // 0.4 in y.
                            double scaleX = this.Props.Width / bbox.Width;
                            double scaleY = this.Props.Depth / bbox.Height;
                            Matrix4 scaleMatrix = Matrix4.Scaling(scaleX, scaleY, 1.0);

                            foreach (V2DObject obj in symbol)
                            {
                                obj.Transform(scaleMatrix);
                                obj.Transform(this.transformation.Matrix);
                                viewMan.InsertV2DObject(this, obj);
                            }
                        }

                        // Returning here stops the outline from being drawn over the symbol.
                        return;
                    }
                }
                
                // In top view the outline is drawn unfilled.
                FillProperties noFillProps = new FillProperties();
                noFillProps.FillStyle = FillStyle.Empty;
                this.InsertSolid2DRep(viewMan, this.Props.LineProps, noFillProps);
            }
            
            // This is a separate check, not an else branch, so a view manager that is both a top
            // view and a section view gets both drawings.
            if (viewMan is ViewManSection)
            {
                // The axis line runs from the base position up to a z value equal to Props.Height.
                viewMan.InsertLineSegment(this, translate, new Vector3(translate.x, translate.y, this.Props.Height), 
                    LineProperties.Default, V2DObjectBehaviorFlags.None);
                
                this.InsertSolid2DRep(viewMan, this.Props.LineProps, FillProperties.Empty);
            }
        }
     
        /// <summary>
        /// A real copy gets a new guid so it is its own object in the document, and it keeps the
        /// source's story.
        /// </summary>
        public override object Clone()
        {
            BaseChimney chimney = new BaseChimney(this);
            // The copy constructor does not assign story, so the copied guid is replaced and story
            // is set here.
            chimney.objectGuid = Guid.NewGuid();
            chimney.story = this.story;
            return chimney;
		}

		/// <summary>
		/// An undo copy keeps the original guid so the undo history can put it back in place of the
		/// same object.
		/// </summary>
		public override object CloneUndo()
		{
            return new BaseChimney(this);
		}

        /// <summary>
        /// Exchange, distort and scale requests are refused. All other modifications are allowed.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.Exchange | Modifications.Distort | Modifications.Scale))
                return false;

            return true;
        }

		public override string GetTypeName(TypeNameCase nameCase)
        {
            if (nameCase == TypeNameCase.Singular)
                return ResourceHelper.GetString("strChimney");

            return base.GetTypeName( nameCase);
        }
        #endregion

        #region Modification
        /// <summary>
        /// Resize the chimney with given Geometry data.
        /// </summary>
        public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {

            // ResizeData is the element origin, so a resize is really a move. The difference
            // between the new and old origin is applied as a translation.
            base.Resize( resizeData, createUndoEntry);

            Vector3 newPos = resizeData.newGeo as Vector3;
            Vector3 oldPos = resizeData.oldGeo as Vector3;
            this.transformation.Move( newPos - oldPos);

            // The solids are in world space, so they have to be rebuilt after the move. Anchor
            // points and measurement lines are refreshed inside this call too.
            this.ConstructSolidGeometry();
        }

        #endregion

        #region ISerializable Members

        /// <summary>
        /// Caled via .NET remoting from object to pass its data to a serialization info object.
        /// </summary>
        public override void GetObjectData( SerializationInfo info, StreamingContext context)
		{
            // Set before the base call so the version written matches the roof entry that is added
            // below.
            this.ObjectVersion = 2;
            base.GetObjectData( info, context);

            // Only the story guid is stored, not the story itself. Guid.Empty stands for no story.
            info.AddValue( "story", story != null ? story.ObjectGuid : Guid.Empty);
            info.AddValue( "roof", roof != null ? roof.ObjectGuid : Guid.Empty);
        }

        #endregion

        #region BaseObject method implementation

        /// <summary>
        /// Turns the stored story and roof guids back into objects. This must happen before
        /// OnDeserializationFinished, which needs roof for clipping.
        /// </summary>
        public override void OnReconstructReferences()
        {
            // Guid.Empty means no story was saved. A guid that is not found, or an object of
            // another type, also leaves story null.
            if (storyGuid == Guid.Empty)
            {
                story = null;
            }
            else
            {
                story = this.objectDocument.FindBaseObjectByGuid(storyGuid) as Brivelin.CyAEC.Model.BStory;
            }

            // Same resolution for the roof. A null roof means UpdateRoofClippings does nothing.
            if (roofGuid == Guid.Empty)
            {
                roof = null;
            }
            else
            {
                roof = this.objectDocument.FindBaseObjectByGuid(roofGuid) as BaseRoof;
            }

            base.OnReconstructReferences();

            // Materials are bound to this element's visualization materials again once all
            // references are back.
            foreach(AECMaterial mat in this.Props.Materials)
            {
                mat.UpdateVisuMaterials(this.visualizationMaterials);
            }
        }

        /// <summary>
        /// The solids are not restored from the saved data. They are always rebuilt from properties
        /// and transformation.
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
            this.ConstructSolidGeometry();
        }

        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            // Roof clipping needs both the rebuilt solids and the roof resolved by
            // OnReconstructReferences.
            UpdateRoofClippings();
        }

        /// <summary>
        /// Builds the scene node on demand and updates it only when this call actually had to
        /// create it.
        /// </summary>
        public override ISceneNode GetVisualizationObject()
        {
            // Checked before the base call because that call may fill visualizationObject.
            bool isNullBeforeGetCall = this.visualizationObject == null;
            ISceneNode retObj = base.GetVisualizationObject();
            if (isNullBeforeGetCall)
                this.UpdateVisualizationObject();
            return retObj;
        }
        #endregion

        /// <summary>
        /// Rebuilds the world-space solids with one box per story, each with its flue and
        /// ventilation openings cut out, then refreshes anchor points and measurement lines.
        /// Props.Height is overwritten with the height actually built.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            // The old scene node describes the previous solids, so it is disposed before those
            // solids are cleared.
            if (this.visualizationObject != null)
                DisposeVisualizationObject(false);

            ClearSolidGeometry();

            // When story or Props is missing, the early returns below leave solids and face
            // polygons empty and anchor points and measurement lines unchanged.
            this.FacesPolys.Clear();

            // Don't make anything if there is no owner object
            if (this.story == null)
                return;

            // Cached once, because every Props access searches the properties list.
            BaseChimneyProperties props = this.Props;

            if (props == null)
                return;

            // The BaseChimney models everything until its own height and because of this all up to the next story has to
            // be modelled
            int minStoryIndex = (this.story != null) ? this.story.Building.Stories.IndexOf(this.story) : 0;
            // The stories from the base story up to the top story of the building are the
            // candidates for one segment each.
            int nStories = (this.story != null) ? this.story.Building.Stories.Count : 1;
            double actHeight = 0.0;

            // Segment heights add up in actHeight. For example, with story heights 2.8, 3.0 and
            // 2.5, a base story at index 0, Height 7.0 and FixedHeight set, the segments are 2.8,
            // 3.0 and then 1.2, so actHeight ends at 7.0.
            for (int stryInd = minStoryIndex; stryInd < nStories; ++stryInd)
            {
                double stryHght = 2.8;
                if (this.story != null)
                    stryHght = story.Building.Stories[stryInd].Props.Height;

                // Stops adding segments once the stories already built are taller than the target
                // height.
                if (actHeight > props.Height)
                    break;
			
                // The top story always takes the remaining height, which may be more or less than
                // that story's own height.
                if (stryInd == nStories - 1)
					stryHght = props.Height - actHeight;
				else
				{
					// Below the top story, only a fixed-height chimney is cut short inside a
					// story. A chimney without a fixed height uses the full story height.
					if (props.FixedHeight && props.Height < (actHeight + stryHght))
                        stryHght = props.Height - actHeight;
				}

				actHeight += stryHght;

                // Main solid
                Solid st = new Solid();
                // Falls back to visualization material 0 when the story has no matching material
                // entry or the lookup throws.
                int matPropsInd = 0;
                try
                {
                    // For each story find the corresponding material
                    int usableMatPropsInd = 0;
                    // Material entries are indexed by absolute story index, not by the offset from
                    // the base story.
                    if (stryInd >= 0 && stryInd < props.Materials.Count)
                        usableMatPropsInd = stryInd;
                    else
                        Logging.Log(this, "Math index out of bounds.", "The visualization material index will be set to 0. This might cause wrongly rendered chimneys.", LoggingType.Warning);
                    
                    matPropsInd = props.Materials[usableMatPropsInd].VisuMaterialIndex;
                }
                catch (Exception exc)
                {
                    Logging.Log(this, "Math index out of bounds.", exc.Message, LoggingType.Error);
                }
                // Origin at a corner, then moved below so the footprint is centred on the element
                // origin.
                Vector3 mainSize = new Vector3(props.Width, props.Depth, stryHght);
                st.Box(mainSize, matPropsInd, matPropsInd, matPropsInd);
			
                // Flues and ventilation space
                Solid ventBox = new Solid();
                // Total width taken by all openings. The remaining width is split into equal gaps
                // before, between and after them, which is one more gap than there are openings.
                double flueAreaHorzSpace = props.FluesCount * props.FlueDimension 
                                         + (props.WithVentilation ? props.VentilationWidth : 0.0);
                // Number of equal gaps. Example: Width 1.0, two flues of 0.2 and a 0.1 ventilation
                // slot use 0.5, which gives 4 gaps of 0.125.
                int flueCount = 1 + props.FluesCount + (props.WithVentilation ? 1 : 0);
                double flueHorzSpace = (props.Width - flueAreaHorzSpace) / flueCount;
                // Openings are centred in depth. With Depth 0.5 and FlueDimension 0.2 they start
                // at y 0.15.
                double flueY = (props.Depth - props.FlueDimension) / 2.0;
                double flueX = flueHorzSpace;

                // The ventilation slot comes first, one gap in from the left edge. Its material
                // index is stryInd+1.
                if (Props.WithVentilation)
                {
                    ventBox.Box(new Vector3(props.VentilationWidth, props.FlueDimension, stryHght), stryInd+1, stryInd+1, stryInd+1);
                    ventBox.Translate(flueX, flueY, 0.0);
                    st = Solid.Difference(st, ventBox); // Cut flues space
                    // After the ventilation opening the next flue starts at two gaps plus
                    // VentilationWidth, so all openings stay evenly spaced.
                    flueX = 2.0 * flueHorzSpace + props.VentilationWidth;
                }

                // Continuing the example, the flues start at x 0.35 and 0.675, and the last one
                // ends at 0.875, which leaves the final 0.125 gap.
                for (int i = 0; i < Props.FluesCount; i++)
                {
                    ventBox = new Solid();
                    ventBox.Box(new Vector3(props.FlueDimension, props.FlueDimension, stryHght),
                                matPropsInd, matPropsInd, matPropsInd);
                    ventBox.Translate(flueX, flueY, 0.0);
                    st = Solid.Difference(st, ventBox); // Cut flues space
                    // Each step moves past one flue and one gap.
                    flueX += flueHorzSpace + props.FlueDimension;
                }
			
                // Texture
				// At this moment the element is constructed in the local space and there is no valid information about the story.
				// Texture orientation ( horizontal - up, vertical - down) related to the story level texture matrix direction.
				// Sketchup has y-up direction and that information should be reversed by the texture matrix.
				// At that time the geometry transformation is not done yet. This means that y-up information is valid for the local
				// space and should be reversed by the material's texture matrix.
                st.TextureMatrixInverted = new Matrix34( new Vector3( 0.0, 0.0, 0.0), new Vector3( props.Width, 0.0, 0.0), true);
                
                // Transform main body
                double locY = -0.5 * props.Width;
                // Story segments are placed by level difference to the base story, not by the
                // summed segment heights, so each box starts at its own story's floor.
                double locX = -0.5 * props.Depth;
                // Story segments are placed by level difference to the base story, not by the
                // summed segment heights, so each box starts at its own story's floor.
                double locZ = (this.story != null && stryInd > 0) ? ((this.story.Building.Stories[stryInd].Level - this.story.Building.Stories[minStoryIndex].Level )) : (0.0);
                // The x shift is half the Depth and the y shift half the Width, as the locals are
                // named.
                st.Translate(locY, locX, locZ);

                // Transform whole element
                st.Transform(transformation.Matrix);

                // One solid per story is appended, so solids ends up in story order starting from
                // the base story.
                int ind = this.solids.Add(st);
            }

            // The stored height is replaced by what was built. This may be lower than requested
            // when the stories run out first.
            props.Height = actHeight;
            
            // Both are derived from Width, Depth and the updated Height, so they must come after
            // the height is written back.
            ConstructAnchorPoints();
			ConstructMeasureIntersectionLines();
        }

        /// <summary>
        /// Lets the AEC manager include this element in its intersection processing.
        /// </summary>
        public override bool IsHandledByAECManagerIntersection()
        {
            return true;
        }

        /// <summary>
        /// Returning false keeps the chimney in its base story and does not move it into a newly
        /// created story.
        /// </summary>
        public override bool TransferToNewStory()
        {
            return false;
		}
		
		/// <summary>
		/// A new story changes the stories the chimney passes through, so it is rebuilt. It is
		/// removed from the views first and inserted again afterwards so the views show the new
		/// geometry.
		/// </summary>
		public override void OnNewStoryInserted( Brivelin.CyAEC.Model.BStory story, double offset)
		{
			this.Document.ViewManRemove( this, false);
			this.RebuildChimney();
			this.Document.ViewManInsert( this, false);
		}

        #region BaseObject and CyCore.AECElement methods implementation

        /// <summary>
        /// Rotates through the base class and then keeps Props.Rotation in step with the resulting
        /// matrix, so OnAppliedData can rebuild the same orientation.
        /// </summary>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
            Vector3 translate = new Vector3();
            Vector3 scale = new Vector3();
            Vector3 rotAxis = new Vector3();
            Vector3 rotation = new Vector3();
            // Only the z component of the decomposed rotation is kept, which is the turn about the
            // vertical axis.
            Matrix4.Decompose(this.transformation.Matrix, translate, scale, rotAxis, rotation);

            // One full turn is taken off when the angle reaches 360°, so an angle of 370° is
            // stored as 10°.
            this.Props.Rotation = rotAxis.z >= Util.DegreesToRadians(360) ? rotAxis.z - Util.DegreesToRadians(360) : rotAxis.z;
        }
       #endregion

        #region Points & measure intersection lines
		public Vector3List AnchorPoints
		{
			get
			{
				return anchorPoints;
			}
		}
		
		public Line3List MeasureIntersectionLines
		{
			get
			{
				return measureIntersectionLines;
			}
		}
		#endregion

        #region IToggleOffsetProvider member method

        /// <summary>
        /// Adds the four footprint corners as offsets from the centre, counter-clockwise from
        /// (-Width/2, -Depth/2).
        /// </summary>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            double lX = this.Width;
            double lY = this.Depth;
            // A footprint with near-zero width or depth adds no offsets and reports false.
            if (!Util.NearZero(lX) && !Util.NearZero(lY))
            {
                int index = toggleOffsets.Add(new Vector3(-lX / 2.0, -lY / 2.0, 0.0));
                index = toggleOffsets.Add(new Vector3(lX / 2.0, -lY / 2.0, 0.0));
                index = toggleOffsets.Add(new Vector3(lX / 2.0, lY / 2.0, 0.0));
                index = toggleOffsets.Add(new Vector3(-lX / 2.0, lY / 2.0, 0.0));
                return true;
            }
            return false;
        }

        #endregion

        #region IAreaProvider member methods
        /// <summary>
        /// Selects what GetArea and GetAreaResult measure. SurfaceArea is the default when no
        /// option is given.
        /// </summary>
        public enum AreaType
        {
            ContactArea = 0,
            SurfaceArea = 1
        }

        /// <summary>
        /// The first option, if it is an AreaType, picks the measurement. Any other or missing
        /// option gives SurfaceArea.
        /// </summary>
        public double GetArea(params object[] options)
        {
            AreaType type = AreaType.SurfaceArea;
            if (options != null)
            {
                if (options.Length > 0)
                {
                    if (options[0] != null && options[0] is AreaType)
                        type = (AreaType)options[0];
                }
            }

            // ContactArea is the footprint and SurfaceArea the four side faces. With Width 0.5,
            // Depth 0.4 and Height 6 they are 0.2 and 2×0.9×6 = 10.8.
            double area = 0.0;
            switch (type)
            {
                case AreaType.ContactArea:
                    area = (this.Props.Width * this.Props.Depth);
                    break;
                case AreaType.SurfaceArea:
                    area = 2 * ((this.Props.Width + this.Props.Depth) * this.Props.Height);
                    break;
            }

            return area;
        }

        
        /// <summary>
        /// Returns the same two areas as geometry in world space for the formula creator: the
        /// footprint rectangle, or the four side faces.
        /// </summary>
        public AreaResult GetAreaResult(params object[] options)
        {
            AreaType type = AreaType.SurfaceArea;
            if (options != null)
            {
                if (options.Length > 0 && options[0] != null && options[0] is AreaType)
                    type = (AreaType)options[0];
            }

            switch (type)
            {
                case AreaType.ContactArea:
                    Poly3 poly = new Poly3();
                    int index = poly.Points.Add(new Vector3(0.0, 0.0, 0.0));
                    index = poly.Points.Add(new Vector3(0.0, this.Props.Depth, 0.0));
                    index = poly.Points.Add(new Vector3(this.Props.Width, this.Props.Depth, 0.0));
                    index = poly.Points.Add(new Vector3(this.Props.Width, 0.0, 0.0));
                    // Centred on the origin and then transformed, the same way as the solids, so
                    // the polygon lies under the chimney in the document.
                    poly.Translate(-0.5 * this.Props.Width, -0.5 * this.Props.Depth, 0.0);
                    poly.Transform(this.transformation.Matrix);

                    return FormulaCreator.CreateAreaResult(new Poly3Ex(poly));

                case AreaType.SurfaceArea:
                    Poly3 poly1 = new Poly3();
                    int index1 = poly1.Points.Add(new Vector3(0.0, 0.0, 0.0));
                    index1 = poly1.Points.Add(new Vector3(0.0, this.Props.Depth, 0.0));
                    index1 = poly1.Points.Add(new Vector3(this.Props.Width, this.Props.Depth, 0.0));
                    index1 = poly1.Points.Add(new Vector3(this.Props.Width, 0.0, 0.0));
                    poly1.Translate(-0.5 * this.Props.Width, -0.5 * this.Props.Depth, 0.0);
                    poly1.Transform(this.transformation.Matrix);

                    Poly3ExList polylist = new Poly3ExList(4);

                    // Each side face joins corner i to the next corner, wrapping from 3 back to 0,
                    // and is raised by Height.
                    for (int i = 0; i < 4; ++i)
                    {
                        int ii = i + 1;
                        if (ii >= 4)
                            ii = 0;

                        Poly3 polyFront = new Poly3();
                        int index2 = polyFront.Points.Add(poly1.Points[i]);
                        index2 = polyFront.Points.Add(poly1.Points[ii]);
                        index2 = polyFront.Points.Add(new Vector3(poly1.Points[ii].x, poly1.Points[ii].y, poly1.Points[ii].z + this.Props.Height));
                        index2 = polyFront.Points.Add(new Vector3(poly1.Points[i].x, poly1.Points[i].y, poly1.Points[i].z + this.Props.Height));

                        int list = polylist.Add(new Poly3Ex(polyFront));
                    }

                    return FormulaCreator.CreateAreaResult(polylist);
            }

            // Only reached if options[0] holds an AreaType value that is not one of the two named
            // ones.
            return null;
        }

        #endregion

        #region IVolumeProvider member methods

        /// <summary>
        /// By default, or when the first option is true, the volume is the outer box. When the
        /// option is false, it is the sum of the built solids with the openings removed.
        /// </summary>
        public double GetVolume(params object[] options)
        {
            bool box = true;

            if (options != null)
            {
                if (options.Length > 0)
                    if (options[0] != null && options[0] is bool)
                        box = (bool)options[0];
            }

            // Example: Depth 0.4, Width 0.5 and Height 6 give 1.2.
            if (box)
                return Depth * Width * Height;

            // Solids are built on demand. Without a story they stay empty and the volume is 0.
            if (this.solids.Count == 0)
                this.ConstructSolidGeometry();

            double volume = 0.0;
            foreach (Solid sol in this.solids)
            {
                volume += sol.Volume();
            }

            return volume;
        }
        
        /// <summary>
        /// Gives the box or the merged built solids as geometry for the formula creator, with the
        /// same option rule as GetVolume.
        /// </summary>
        public VolumeResult GetVolumeResult(params object[] options)
        {
            bool box = true;
            if (options != null)
            {
                if (options.Length > 0)
                {
                    if (options[0] != null && options[0] is bool)
                        box = (bool)options[0];
                }
            }

            if (box)
            {
                Solid sol = new Solid();
                // Width and Depth go in here in the same order as the centring shift.
                sol.Box(new Vector3(this.Width, this.Depth, this.Height));
                sol.Translate(-0.5 * this.Props.Width, -0.5 * this.Props.Depth, 0.0);
                sol.Transform(this.transformation.Matrix);

                return FormulaCreator.CreateVolumeResult(sol);
            }

            if (this.solids.Count == 0)
                this.ConstructSolidGeometry();

            // All story segments (and the roof cut-off part, if any) are merged into one temporary
            // solid so a single result covers the whole chimney.
            Solid tmp = new Solid();
            foreach(Solid slid in this.solids)
            {
                Solid.Merge(slid, tmp);
            }

            return FormulaCreator.CreateVolumeResult(tmp);
        }

        #endregion

        #region IResizableObject member methods

        /// <summary>
        /// Exchange and size changes are refused, so through IResizableObject the chimney can only
        /// be moved.
        /// </summary>
        public bool CanDoModification(ResizeModifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, ResizeModifications.Exchange | ResizeModifications.Resize))
                return false;

            return true;
        }

        /// <summary>
        /// The origin is the only resize handle. Resize reads it back as a Vector3 to work out the
        /// move.
        /// </summary>
        public IGeo3D ResizeData
        {
            get
            {
                return (transformation.Matrix.Origin);
            }
        }

        /// <summary>
        /// Horizontal plane through the origin, so dragging keeps the chimney at its level.
        /// </summary>
        public Plane ResizePlane
        {
            get
            {
                return new Plane(Vector3.unitZ, transformation.Matrix.Origin);
            }
        }
        #endregion

        #region ChimneyParameters
        /// <summary>
        /// The first BaseChimneyProperties entry in the element's property list. Callers across
        /// this class assume it exists.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Automatic)]
        public BaseChimneyProperties Props
        {
            get
            {
                // A lookup on every access, which is why long methods cache it in a local.
                return this.objectProps.GetTypedObject(typeof(BaseChimneyProperties)) as BaseChimneyProperties;
            }
        }

        /// <summary>
        /// Height, Width and Depth pass straight through to Props. Setting them does not rebuild
        /// the geometry.
        /// </summary>
        public double Height
        {
            get
            {
                return Props.Height;
            }
            set
            {
                Props.Height = value;
            }
        }

        public double Width
        {
            get
            {
                return this.Props.Width;
            }
            set
            {
                this.Props.Width = value;
            }
        }

        public double Depth
        {
            get
            {
                return this.Props.Depth;
            }
            set
            {
                this.Props.Depth = value;
            }
        }

        /// <summary>
        /// Full outer box without openings or story splitting, centred and transformed like the
        /// solids, for use by other elements that clip against the chimney.
        /// </summary>
        public Solid ClippingSolid
        {
            get
            {
                // A new solid on every access, so callers may change it.
                Solid clippingSolid = new Solid();
                clippingSolid.Box(new Vector3(this.Props.Width, this.Props.Depth, this.Props.Height));
                clippingSolid.Translate(-0.5 * this.Props.Width, -0.5 * this.Props.Depth, 0.0);

                clippingSolid.Transform(this.transformation.Matrix);
                return clippingSolid;
            }
        }

        /// <summary>
        /// Height of the chimney that lies at or above the given story's level, measured from the
        /// base story, and never negative.
        /// </summary>
        public double GetHeightInStory(Brivelin.CyAEC.Model.BStory story)
        {
            double minStoryLevel = 0.0;
            if (this.story != null)
                minStoryLevel = this.story.Level;

            // The base story gets the full height.
            if (this.story == story)
                return this.Height;

            // Example: base level 0, Height 7 and a story at level 3 give 4. A story at level 8
            // gives 0. The story argument must not be null here.
            return Util.Max(this.Height - (story.Level - minStoryLevel), 0.0);
        }
#endregion

        /// <summary>
        /// Trims the chimney against the roof cladding and adds the trimmed-off part as an extra
        /// solid with the last material.
        /// </summary>
        void UpdateRoofClippings()
        {
            // Without a roof the solids are left as they are.
            if (this.roof != null)
            {
                // Get main solid
                Solid mainSolid = new Solid();
                // The story segments are united into one body, so the roof is applied once to the
                // whole chimney.
                foreach (Solid sol in this.solids)
                {
                    mainSolid = Solid.Union(mainSolid, sol);
                }

                // Save & reset solids
                SolidCollList oldSolids = this.solids.Copy();
                // The per-story solids are kept in oldSolids so they can be trimmed one by one
                // afterwards.
                this.solids = new SolidCollList();

                //Add main solid again to solids list ind = 0
                int ind = this.solids.Add(new Solid(mainSolid));

                // Clip roof
                SolidCollList clipSolids = new SolidCollList();
                // The clip body is the roof solid above the rafters including cladding.
                // ClipAgainstSolids then works on the single united body in solids.
                int clipInd = clipSolids.Add(roof.GetRoofSolid(eRoofSolidTyp.AboveRaftersCladding, 0.0, true));
                this.ClipAgainstSolids(clipSolids);

                // Make intersection solid
                Solid interSol = Solid.Difference(mainSolid, this.solids[0]);
   				// Difference between the untrimmed body and the trimmed one at index 0, which is
   				// the part removed by the roof, with the same texture orientation as the story
   				// segments.
   				interSol.TextureMatrixInverted = new Matrix34( new Vector3( 0.0, 0.0, 0.0), new Vector3( this.Props.Width, 0.0, 0.0), true);
                // The removed part uses the last material entry, which the material copy in
                // OnAppliedData does not overwrite.
                interSol.SetMaterialID(this.Props.Materials[this.Props.Materials.Count - 1].VisuMaterialIndex);
                // Clip every other solid
                Solid clipper = new Solid(solids[0]);
                // Each original story segment is intersected with the trimmed body, so the
                // per-story materials stay in place. The result is one solid per story plus the
                // removed part at the end.
                solids = new SolidCollList();
                for (int i = 0; i < oldSolids.Count; ++i)
                {
                    Solid sld = Solid.Intersection(oldSolids[i], clipper);
                    int sldIndx = solids.Add(sld);
                }

                int solIndx = solids.Add(interSol);
            }
        }

        /// <summary>
        /// Collects the bottom and top footprint corners in world space.
        /// </summary>
        void ConstructAnchorPoints()
        {
			anchorPoints.Clear();
			
			// Built at z 0 and z Height in local space and then transformed, matching the
			// placement of the solids.
			Poly3 bottomPoly = Poly3.CreateShapeRectangular(this.Width, this.Depth, 0.0);
			bottomPoly.Transform(this.transformation.Matrix);
			anchorPoints.AddRange(bottomPoly.Points);
			
			Poly3 topPoly = Poly3.CreateShapeRectangular(this.Width, this.Depth, this.Height);
			topPoly.Transform(this.transformation.Matrix);
			anchorPoints.AddRange(topPoly.Points);
        }
		
		/// <summary>
		/// Collects bottom edges, top edges and vertical lines joining matching corners, all in
		/// world space.
		/// </summary>
		void ConstructMeasureIntersectionLines()
		{
            measureIntersectionLines.Clear();
            Poly3 bottomPoly = Poly3.CreateShapeRectangular(this.Width, this.Depth, 0.0);
            bottomPoly.Transform(this.transformation.Matrix);
            Poly3 topPoly = Poly3.CreateShapeRectangular(this.Width, this.Depth, this.Height);
            topPoly.Transform(this.transformation.Matrix);

            measureIntersectionLines.AddRange(bottomPoly.GetEdges());
            measureIntersectionLines.AddRange(topPoly.GetEdges());

            // Vertical lines only join corners in pairs when both polygons have the same number of
            // points.
            if (bottomPoly.PointCount == topPoly.PointCount)
            {
                for (int i = 0; i < bottomPoly.PointCount; ++i)
                {
                    int vertLineId = measureIntersectionLines.Add(new Line3(bottomPoly.Points[i], topPoly.Points[i]));
                }
            }
		}

        /// <summary>
        /// Finds the first roof in the document whose construction-bottom polygon contains a
        /// footprint corner. Unless the height is fixed, it also sets Props.Height from that roof.
        /// </summary>
        BaseRoof GetRoofAbove()
        {
            // Without a document there is nothing to search and no roof.
            if (this.Document == null) return null;
            Vector3 pos = this.transformation.ExtractTranslate();
            Vector2List cornerPoints = new Vector2List();

            // Axis-aligned footprint rectangle around the element position, built from the
            // translation, Width and Depth. Corners go counter-clockwise from the lower left.
            cornerPoints.Add(new Vector2(pos.x - (this.Props.Width / 2.0), pos.y - (this.Props.Depth / 2.0)));
            cornerPoints.Add(new Vector2(pos.x + (this.Props.Width / 2.0), cornerPoints[0].y));
            cornerPoints.Add(new Vector2(cornerPoints[1].x, pos.y + (this.Props.Depth / 2.0)));
            cornerPoints.Add(new Vector2(cornerPoints[0].x, cornerPoints[2].y));

            Poly2 chimneyFoot = new Poly2(cornerPoints);
            // Roofs are checked in the order the environment returns them. The first match ends
            // the search.
            foreach(Brivelin.CyAEC.Elements.BaseRoof roof in AECManager.GetEnvironment(this.Document).GetObjects( Brivelin.CyAEC.Model.ObjectSearchScope.Document, null, typeof(Brivelin.CyAEC.Elements.BaseRoof), 
                 true))
            {
                // Roof polygons are projected to 2D here, so only plan position counts, not
                // height.
                Poly3List roofPolygons = roof.GetRoofPolygons(Brivelin.CyAEC.Elements.Roof.RoofLayerType.RoofConstructionBottom, true);

                Brivelin.CyAEC.Elements.Chimney.BaseChimneyProperties cmnyProps = this.Props;
                if (cmnyProps != null)
                {
                    foreach (Poly3 poly in roofPolygons)
                    {
                        Poly2 rPoly = new Poly2(poly);
                        foreach (Vector2 pt in chimneyFoot.Points)
                        {
                            // One corner inside a roof polygon is enough to count as a hit.
                            if (rPoly.IsPointInside(pt))
                            {
                                // Roof found
                                if (!cmnyProps.FixedHeight)
                                {
                                    // The height is only updated when the roof has properties,
                                    // cladding properties and a top cladding. Otherwise the roof
                                    // is still returned and the height stays as it was.
                                    if (roof.RoofProps != null)
                                        if (roof.RoofProps.CladdingProps != null)
                                            if (roof.RoofCladdingTop != null)
                                            {
                                                // Top of the cladding plus half the ridge tile
                                                // diameter when ridge tiles are used.
                                                double tileHeight = roof.RoofCladdingTop.Max.z + (roof.RoofProps.CladdingProps.WithRidgeTiles ? roof.RoofProps.CladdingProps.RidgeTilesDiameter / 2.0 : 0.0);
                                                // Example: roof story level 6.0, own story level
                                                // 0.0, tileHeight 2.65 and RidgeHeight 0.5 give
                                                // 9.15.
                                                cmnyProps.Height = roof.ParentStory.Level - this.story.Level + tileHeight + cmnyProps.RidgeHeight;
                                            }
                                }
                                // Returning the roof also tells RebuildChimney not to fall back to
                                // the summed story heights.
                                return roof;
                            }
                        }
                    }
                }
            }
            // No roof covers the footprint.
            return null;
        }

        /// <summary>
        /// Full update: refreshes the story guids and, unless the height is fixed, the materials,
        /// the roof and the height, then rebuilds the solids and clips them against the roof.
        /// </summary>
        public void RebuildChimney()
        {
            // The guid list is filled from the building that is current in the environment, in
            // that building's story order.
            if (this.Document != null)
            {
                // Set up initial stories guids
                this.storiesGuids = new Brivelin.CyCore.Collections.GuidCollList();
                foreach (BStory s in AECManager.GetEnvironment(this.Document).CurrentBuilding.Stories)
                {
                    this.storiesGuids.Add(s.ObjectGuid);
                }
            }

            // With a fixed height, materials, roof and height are left untouched and only the
            // geometry is rebuilt.
            if (!Props.FixedHeight)
            {
                // Without a story, 2.8 is used as the height, but ConstructSolidGeometry will
                // still build nothing.
                if (this.story == null)
                {
                    Props.Height = 2.8;
                }
                else
                {
                    // Materials have to match the story list before the roof search and the
                    // geometry use them by story index.
                    Props.UpdateMaterials(this.storiesGuids);

                    Props.Materials.CloneOrInstantiateVisuMaterials();
                    foreach (AECMaterial mat in this.Props.Materials)
                    {
                        mat.UpdateVisuMaterials(this.visualizationMaterials);
                    }

                    // May already set Props.Height as a side effect when a roof with cladding is
                    // found.
                    roof = GetRoofAbove();

                    // Without a roof, the chimney runs through the top of the building. Example:
                    // story heights 2.8, 3.0 and 2.5 from the base story give 8.3.
                    if (this.roof == null)
                    {
                        Props.Height = 0.0;
                        for (int i = this.story.Building.Stories.IndexOf(this.story); i < this.story.Building.Stories.Count; ++i)
                        {
                            Props.Height += this.story.Building.Stories[i].Props.Height;
                        }
                    }
                }
            }

            // Solids must exist before UpdateRoofClippings can unite and trim them.
            ConstructSolidGeometry();
            UpdateRoofClippings();
        }
    }
}
