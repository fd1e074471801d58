/*
 * Models a straight wall as a center line between two points at a lower level, with an upper level
 * and property objects that supply thickness, height, length and materials. Each constructor fills
 * the levels, center line, direction and the top, bottom and lateral material indices; the
 * document-bound and visualization constructors then build the primal geometry. After an update or
 * transform, openings that reach into an adjacent story are cut into the walls there, and openings
 * of walls there that hit this wall are cut into it, with all view managers except visualization
 * paused meanwhile. Notifications from child elements rebuild the solid and wall sides.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyGUI;

namespace Brivelin.CyAEC.Elements
{
	[Serializable]
	public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, 
		IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
	{
		/// <summary>
		/// The placement and visualization constructors set this to WallSideNumInput.None; the copy
		/// and deserialization constructors leave it at the type's default.
		/// </summary>
		protected WallSideNumInput wallSideNumInput;

		protected bool isInterim;

		protected bool intersectWithInserted;

		/// <summary>
		/// Visualization material indices for the top, bottom and lateral faces. They stay -1
		/// unless Materials[0] has a visualization material; bottom and lateral then fall back to
		/// the top index when Materials[1] or Materials[2] has none.
		/// </summary>
		protected int topMatID = -1;
		protected int bottomMatID = -1;
		protected int lateralMatID = -1;

		/// <summary>
		/// Absolute elevations of the wall's base and top; the placement constructor derives
		/// Props.Height from their difference.
		/// </summary>
		protected double lowerLevel;
		protected double upperLevel;

		/// <summary>
		/// The placement constructor forces both z values to lowerLevel, and the transformation is
		/// moved to the first point.
		/// </summary>
		protected Line3 centerLine;
		/// <summary>
		/// Unit vector from start to end point, normalized at construction; the CenterLine setter
		/// does not recompute it.
		/// </summary>
		protected Vector3 direction;

		//cached values
		protected double height;

		protected Poly2 topViewEdges;
		protected Poly2 topViewEdgesIntersected;
		protected Poly2 innerPoly;

		/// <summary>
		/// The copy constructor builds a new array from the source's sides and sets Owner to the
		/// copy, so sides are not shared between walls.
		/// </summary>
		protected WallSideArray wallSides;

		protected WallFaceLocation layoutLocation;

		/// <summary>
		/// Every constructor except the deserializing one starts this empty; that one restores it
		/// from the stream.
		/// </summary>
		ArrayList innerMatIDs;

		public bool intersectAtBeginning = true;
		public bool intersectAtEnd = true;

		Vector3List anchorPoints = new Vector3List();
		
		Line3List measureIntersectionLines = new Line3List();
		
		/// <summary>
		/// Built on first access by the HullSolid getter and disposed in Dispose(true).
		/// </summary>
		Solid hullSolid;

		WallFaceLocation selectedWallSide = WallFaceLocation.Top;
		WallSegment selectedSegment;

		public string debugName;

		/// <summary>
		/// Cleared when a child sends a non-reactive SecondActivationAcknowledged notification.
		/// </summary>
		bool geometryChanged;

		/// <summary>
		/// Keeps the disposal work from running twice when Dispose is called again.
		/// </summary>
		bool disposed;


		/// <summary>
		/// Walls joined at each end; the copy constructor shares these same instances with the
		/// source instead of cloning them.
		/// </summary>
		BaseWall fixedIntersectedWallBeginning;
		BaseWall fixedIntersectedWallEnd;

		/// <summary>
		/// Read from the stream for objects with ObjectVersion above 2; older objects and streams
		/// lacking the keys get Guid.Empty.
		/// </summary>
		Guid fixedIntersectedWallBeginningGuid;
		Guid fixedIntersectedWallEndGuid;

		/// <summary>
		/// Every constructor starts this as a new, empty list, so intersection results are never
		/// carried over from a source or a file.
		/// </summary>
		public ArrayList intersectedWalls;
		public bool keepInnerPolyBeginning;
		public bool keepInnerPolyEnd;

		public bool intersectionHandled = false;
		public bool intersectionHandledBeginning = false;
		public bool intersectionHandledEnd = false;
		
		public bool isClipped;

		bool showTopViewEdges;

		static readonly double footNeighboorBasementOffset = 2.0;

		int anchorPointsStartIndex;

		/// <summary>
		/// Places a new wall from p1 to p2 in a document. ll and ul values of zero or less are
		/// replaced by levels taken from the story's current foil. The geometry, the solid and the
		/// document's selection handlers are all set up before the constructor returns.
		/// </summary>
		public BaseWall(Document doc,
			Model.IAECModelNode parentNode, Vector3 p1, Vector3 p2, double ll, double ul,
			IList propsList) : base(doc)
		{
			ObjectVersion = 3;

			// Only BaseProperties entries are taken, and each one is cloned, so the wall does not
			// share property objects with the caller's list.
			foreach (object el in propsList)
			{
				BaseProperties props = el as BaseProperties;
				if (null != props)
				{
					objectProps.Add((BaseProperties) props.Clone());
				}
			}

			// check for user default thickness

			if (this.LayoutProps.Thickness > 0)
				this.Props.Thickness = this.LayoutProps.Thickness;
			
			double tmp; // for clarity & convenience
			// The layout bearing depth is copied only when it is positive and
			// Props.UseLayoutBearing is set; otherwise the wall keeps its own value.
			tmp = this.LayoutProps.BearingDepth;
			if (tmp > 0)
			{
				if (this.Props.UseLayoutBearing)
					this.Props.BearingDepth = tmp;
			}

			wallSideNumInput = WallSideNumInput.None;
			intersectWithInserted = true;
			intersectedWalls = new ArrayList();
			layoutLocation = WallFaceLocation.Right;

			// now we only allow wall to be on a AECStory
			BStory story = parentNode as BStory;
			// A parent that is not a BStory is replaced by the current story of the document's
			// current building.
			if (null == story)
				story = AECManager.GetEnvironment(doc).CurrentBuilding.CurrentStory;

			// Slot 0 of the paneling thicknesses always takes the story's preset, whatever the
			// cloned properties held.
			this.Props.PanelingThickness[0] = story.Props.PanelingThicknessPreset;

			// cache default wall types
			this.CacheDefaultWallTypes();
            this.CacheDefaultLayoutTypes();

			if (null == doc)
			{
				doc = Application.ActiveDocument;
				objectDocument = doc;
			}

			BFoilAEC structuralFoil = (BFoilAEC)story.CurrentFoil;
			// methods of this class allow height being unspecified
			this.lowerLevel = ll;
			// A non-positive lower level means "unspecified" and takes the z of the current foil's
			// working plane.
			if (this.lowerLevel <= 0)
				this.lowerLevel = story.CurrentFoil.WorkingPlane.PlanePoint.z;

			this.upperLevel = ul;

			// For example, with lowerLevel 3.0, Props.Height 2.75 and a foil level of 0.25,
			// upperLevel becomes 3.0 + 2.75 - 0.25 = 5.5.
			if (this.upperLevel <= 0)
				this.upperLevel = lowerLevel + this.Props.Height - structuralFoil.Props.Level;


			// Height is always recomputed from the two levels; in the example above it becomes 5.5
			// - 3.0 = 2.5, replacing the 2.75 from the properties.
			this.Props.Height = this.upperLevel - lowerLevel;

			// The points' own z values are dropped so that the center line lies on the lower
			// level.
			this.centerLine = new Line3(p1, p2);
			this.centerLine.p1.z = lowerLevel;
			this.centerLine.p2.z = lowerLevel;

			this.Length = centerLine.Length;

			this.transformation.Move(this.centerLine.p1);

			direction = p2 - p1;
			direction.Normalize();

			Props.Materials.CloneOrInstantiateVisuMaterials();
			Props.Materials.UpdateVisuMaterials(this.visualizationMaterials);

			LayoutProps.Materials.CloneOrInstantiateVisuMaterials();

			// Material slots 0, 1 and 2 map to the top, bottom and lateral faces; with no
			// visualization material in slot 0, all three IDs stay -1.
			if (null != Props.Materials[0].VisuMaterial)
			{
				topMatID = Props.Materials[0].VisuMaterialIndex;
				bottomMatID = topMatID;
				lateralMatID = topMatID;

				if (null != Props.Materials[1].VisuMaterial)
					bottomMatID = Props.Materials[1].VisuMaterialIndex;
				if (null != Props.Materials[2].VisuMaterial)
					lateralMatID = Props.Materials[2].VisuMaterialIndex;
			}

			innerMatIDs = new ArrayList();

			// The primal outline is built before the solid, because ConstructSolidGeometry follows
			// it.
			BuildPrimalGeometry(false);

			ConstructSolidGeometry();

			this.drawingPriority = AECManager.wallDrawingPriority;

			// These subscriptions are made on objectDocument, which the null check above sets when
			// doc was null.
			objectDocument.SelectingBaseObject += new SelectObjectEventHandler(MD_SelectBaseObject);
			objectDocument.DeselectingBaseObject += new SelectObjectEventHandler(MD_DeselectBaseObject);
		}

		
		// method for creating wall in visualize

		
		internal BaseWall(Vector3 startPoint, Vector3 endPoint, double ll,
			double ul,
			BaseWallProperties wallProps, BaseLayoutProperties layoutProps)
			: base((Document)null)
		{
			// wallProps and layoutProps are added as given, not cloned, so the thickness override
			// below also changes the caller's wallProps object.
			objectProps.Add((BaseWallProperties) wallProps);
			this.objectProps.Add(layoutProps);
			if (layoutProps.Thickness > 0)
				wallProps.Thickness = layoutProps.Thickness;

			wallSideNumInput = WallSideNumInput.None;
			intersectWithInserted = true;			
			intersectedWalls = new ArrayList();
			layoutLocation = WallFaceLocation.Right;

			// cache default wall types
			this.CacheDefaultWallTypes();
		    this.CacheDefaultLayoutTypes();

			BStory story = AECManager.GetEnvironment(Application.ActiveDocument).CurrentBuilding.CurrentStory;
	
			this.lowerLevel = ll; 
			this.upperLevel = ul;

			// Unlike the placement constructor, this one keeps the z values of the given points
			// and uses ll and ul without any fallback.
			this.centerLine = new Line3(startPoint, endPoint);

			this.Length = centerLine.Length;

			this.transformation.Move(startPoint);

			direction = endPoint - startPoint;
			direction.Normalize();

			// Each material's index is reset before the materials are instantiated and registered
			// with this wall's visualizationMaterials.
			foreach (AECMaterial aecMaterial in wallProps.Materials)
				aecMaterial.ResetVisuMaterialIndex();

			wallProps.Materials.CloneOrInstantiateVisuMaterials();
			foreach (AECMaterial aecMaterial in wallProps.Materials)
				aecMaterial.UpdateVisuMaterials(this.visualizationMaterials);

			// The layout materials are also registered here with visualizationMaterials, while the
			// placement constructor only clones or instantiates them.
			layoutProps.Materials.InstantiateVisuMaterials(true);
			layoutProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);

			if (null != wallProps.Materials[0].VisuMaterial)
			{
				topMatID = wallProps.Materials[0].VisuMaterialIndex;
				bottomMatID = topMatID;
				lateralMatID = topMatID;

				if (null != wallProps.Materials[1].VisuMaterial)
					bottomMatID = wallProps.Materials[1].VisuMaterialIndex;
				if (null != wallProps.Materials[2].VisuMaterial)
					lateralMatID = wallProps.Materials[2].VisuMaterialIndex;
			}

			innerMatIDs = new ArrayList();

			// Only the primal geometry is built: the wall has no document, so no solid is
			// constructed and no selection handlers are attached.
			BuildPrimalGeometry(false);
		}

		/// <summary>
		/// Copies the levels, geometry, material IDs and end-wall references from source. The lists
		/// of intersected walls and inner material IDs start empty.
		/// </summary>
		public BaseWall(BaseWall source) : base(source)
		{
			intersectWithInserted = source.IntersectWithInserted;
			layoutLocation = source.layoutLocation;
			
			this.lowerLevel = source.lowerLevel;
			this.upperLevel = source.upperLevel;
			// The geometry is cloned, so later edits to the copy do not move the source wall.
			this.centerLine = (Line3)source.CenterLine.Clone();
			this.direction = (Vector3)source.Direction.Clone();
			this.topViewEdges = (Poly2)source.TopViewEdges.Clone();
			this.topViewEdgesIntersected = (Poly2)source.TopViewEdgesIntersected.Clone();
			this.innerPoly = (Poly2)source.innerPoly.Clone();
			this.wallSides = new WallSideArray(source.wallSides);
			this.wallSides.Owner = this;

			fixedIntersectedWallBeginning = source.FixedIntersectedWallBeginning;
			fixedIntersectedWallEnd = source.FixedIntersectedWallEnd;

			this.topMatID = source.topMatID;
			this.bottomMatID = source.bottomMatID;
			this.lateralMatID = source.lateralMatID;

			this.innerMatIDs = new ArrayList();
			this.intersectedWalls = new ArrayList();

			#region prevent events from being registered twice
			// The return values are not used; the detach calls only clear handlers the base copy
			// may have attached.
			bool foilActivation = this.DetachFoilEvents();
			bool docActivation = this.DetachDocumentEvents();
			#endregion
			// Handlers are attached only when the copy has a document, unlike the placement
			// constructor, which always attaches them.
			if (this.objectDocument != null)
			{
				this.objectDocument.SelectingBaseObject += new SelectObjectEventHandler(this.MD_SelectBaseObject);
				this.objectDocument.DeselectingBaseObject += new SelectObjectEventHandler(this.MD_DeselectBaseObject);
			}
		}

		/// <summary>
		/// Restores the wall's fields by key. Property objects may not be populated yet at this
		/// point, so nothing here reads Props.
		/// </summary>
		protected BaseWall(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// b. int intersectWithInserted
			this.intersectWithInserted = info.GetBoolean("intersectWithInserted");
			// d. WallSideLocation layoutLocation
			this.layoutLocation = (WallFaceLocation) info.GetValue("layoutLocation", typeof(WallFaceLocation));
			// f. double lowerLevel
			this.lowerLevel = info.GetDouble("lowerLevel");
			// g. double upperLevel
			this.upperLevel = info.GetDouble("upperLevel");
            // h. Line3 centerline
			this.centerLine = (Line3) info.GetValue("centerLine", typeof(Line3));
			// i. Vector3 direction
			this.direction = (Vector3) info.GetValue("direction", typeof(Vector3));
			// k.0 int TopMatID
			this.topMatID = info.GetInt32("topMatID");
			// k.1 int BottomMatID
			this.bottomMatID = info.GetInt32("bottomMatID");
			// k.2 int LateralMatID
			this.lateralMatID = info.GetInt32("lateralMatID");
			// l.1 ArrayList innerMatIDs
			this.innerMatIDs = (ArrayList) info.GetValue("innerMatIDs", typeof(ArrayList));

			// load guid of intersected wall from file
			if (this.ObjectVersion > 2)
			{
				// v.0330 try/catch added to load files which contain no beginning/end-guids
				try
				{
					// Both end GUIDs are read together, so if either key is missing both are reset
					// and the error is logged instead of failing the load.
					this.fixedIntersectedWallBeginningGuid = (Guid) info.GetValue("fixedIntersectedWallBeginningGuid", typeof(Guid));
					this.fixedIntersectedWallEndGuid = (Guid) info.GetValue("fixedIntersectedWallEndGuid", typeof(Guid));
				}
				catch (SerializationException se)
				{
					Logging.Log(this, ResourceHelper.strLogObjectLoad, se.Message, LoggingType.Error);
					this.fixedIntersectedWallBeginningGuid = Guid.Empty;
					this.fixedIntersectedWallEndGuid = Guid.Empty;
				}
			}
			else
			{
				this.fixedIntersectedWallBeginningGuid = Guid.Empty;
				this.fixedIntersectedWallEndGuid = Guid.Empty;
			}

			// The list of intersected walls is not serialized and starts empty after loading.
			this.intersectedWalls = new ArrayList();

			// The outline is rebuilt from the loaded center line and levels (OnDeserialization: it
			// reads the wall's properties, which Mono's formatter has not filled in yet here).
		}

		/// <summary>
		/// The disposed flag makes repeated calls do nothing, and managed resources are released
		/// only when disposing is true.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!disposed)
				{
					if (disposing)
					{
                        DetachDocumentEvents();

						if (hullSolid != null)
							hullSolid.Dispose();
					}
					disposed = true;
				}
			}
			finally
			{
				// The finally block makes sure the base class is always disposed, even if
				// detaching events or disposing the hull solid throws.
				base.Dispose(disposing);
			}
		}

		/// <summary>
		/// Each property group is found by its type in objectProps; when no entry of that type
		/// exists, the as-cast returns null.
		/// </summary>
		[AssignableProperty(typeof(Brivelin.CyAEC.ResourceHelper), "strCommonProps", AssignablePropertyType.SettingsTab)]
		public BaseWallProperties Props
		{
			get { return objectProps.GetTypedObject(typeof(BaseWallProperties)) as BaseWallProperties; }
		}

		[AssignableProperty(typeof(Brivelin.CyAEC.ResourceHelper), "strLayoutProps", AssignablePropertyType.AnalysisTab,
		     OptionsControlType = typeof(WallThicknessOptionsControl))]
		public BaseLayoutProperties LayoutProps
		{
			get { return objectProps.GetTypedObject(typeof (BaseLayoutProperties)) as BaseLayoutProperties; }
		}

		[AssignableProperty(typeof(Brivelin.CyAEC.ResourceHelper), "strEnEV", AssignablePropertyType.SettingsTab)]
		public EnevWallProperties EnevProps
		{
			get { return objectProps.GetTypedObject(typeof(EnevWallProperties)) as EnevWallProperties; }
		}

		[AssignableProperty(typeof(Brivelin.CyAEC.ResourceHelper), "strEnEVSuperStructureWall", AssignablePropertyType.SettingsTab)]
		public EnevSuperstructureProperties EnevSuperStrucProps
		{
			get { return objectProps.GetTypedObject(typeof(EnevSuperstructureProperties)) as EnevSuperstructureProperties; }
		}

		public bool IntersectWithInserted
		{
			get { return intersectWithInserted;}
			set{ intersectWithInserted = value;}
		}
		
		public WallFaceLocation LayoutLocation
		{
			get { return layoutLocation;}
			set { layoutLocation = value; }
		}

		/// <summary>
		/// Thickness, Length and Height are stored in Props, so reading them when Props is null
		/// throws.
		/// </summary>
		public double Thickness
		{
            get { return Props.Thickness; }
            set { Props.Thickness = value; }
		}

		public double Length
		{
            get { return Props.Length; }
            set { Props.Length = value; }
		}

		public double LowerLevel
		{
			get { return this.lowerLevel; }
			set
			{
				// Only the field changes; the center line z and Props.Height are left as they
				// were.
				this.lowerLevel = value;
	}
		}

		public double UpperLevel
		{
			get { return upperLevel; }
			set { this.upperLevel = value; }
		}

		public Line3 CenterLine
		{
			get { return centerLine;}
			set
			{
				// Copies into the existing Line3 instance, so code holding a reference to
				// CenterLine sees the new values.
				this.centerLine.CopyValuesFrom(value);
            }
		}
		
		public Vector3 Direction
		{
			get { return direction;}
		}

		public double Height
		{
            get { return Props.Height; }
            set { Props.Height = value; }
		}
		
		public Poly2 TopViewEdges
		{
			get{ return topViewEdges;}
		}
		
		public Poly2 InnerPoly
		{
			get{ return innerPoly;}
		}
	
		public Poly2 TopViewEdgesIntersected
		{
			get { return topViewEdgesIntersected;}
		}
	
		public WallSideArray WallSides
		{
			get { return wallSides; }
		}
		
		public int LateralMatID
		{
			get{ return lateralMatID;}
		}

		public bool VisuObjectCreated
		{
			get{return this.visualizationObject != null;}
		}

		public bool IsDormerWall
		{
			// True only when the direct parent is a BaseDormer; a wall with no parent is not a
			// dormer wall.
			get { return this.Parent != null ? this.Parent is BaseDormer : false; }
		}

		public BStory ParentStory
		{
			get
			{
				// Without a foil of its own, the wall's story is looked up from the application's
				// active foil.
				if(this.Foil != null)
					return AECManager.GetStoryFromFoil(this.Document, this.Foil);

				return AECManager.GetStoryFromFoil(this.Document, Application.ActiveFoil);
			}
		}

		public bool IsInsertionWall
		{
			get
			{
				// The test relies on the WallType declaration order: any value from MasterExternal
				// to MasterInternal, both included, counts as an insertion wall.
				if ((Props.WallType >= WallType.MasterExternal) &&	(Props.WallType <= WallType.MasterInternal))                    
					return true;
				else
					return false;
			}
		}

		public bool IsInterim
		{
			get { return isInterim; }
			set { isInterim = value; }
		}

		public virtual Solid HullSolid
		{
			get
			{
				// Built on first access and cached; later calls return the same solid until it is
				// disposed.
				if (null == hullSolid)
					ConstructHullSolid();
				return hullSolid;
			}
		}

		public WallFaceLocation SelectedWallSide
		{
			get { return selectedWallSide; }
		}

		public WallSegment SelectedSegment
		{
			get { return selectedSegment; }
		}

		public IntersectionMode IntersectionMode
		{
			get { return Props.IntersectionMode; }
		}

		public bool GeometryChanged
		{
			get { return geometryChanged; }
		}

		public BaseWall FixedIntersectedWallBeginning
		{
			get { return fixedIntersectedWallBeginning; }
			set { fixedIntersectedWallBeginning = value; }
		}

		public BaseWall FixedIntersectedWallEnd
		{
			get { return fixedIntersectedWallEnd; }
			set { fixedIntersectedWallEnd = value; }
		}

		
		public bool ShowTopViewEdges
		{
			get { return showTopViewEdges; }
			set { showTopViewEdges = value; }
		}

        /// <summary>
        /// Runs two passes after an update. The first cuts this wall's story-crossing openings into
        /// the adjacent-story walls they reach; the second cuts into this wall the openings of
        /// adjacent-story walls that overlap this story and hit it.
        /// </summary>
        public override void FinalizeUpdate(bool initializeResult)
        {
            base.FinalizeUpdate(initializeResult);

			// Every view manager except visualization is paused, and the finally block re-enables
			// them only if this call disabled them.
			bool wasEnabled = this.Document.DisableAllViewMans(CyCore.ViewManEnableToggleFlags.All &
				~CyCore.ViewManEnableToggleFlags.Visualization);

            try
            {
                bool openingsFound = false;
                // handle update due to transform of openings of adjacent story
                BaseOpeningList openingsToCheck = new BaseOpeningList();

                // Openings are collected first and processed afterwards, so the Openings
                // collection is not modified while it is being enumerated.
                foreach (BaseOpening opening in this.Openings)
                {
                    if (AECManager.OpeningOverlapsStory(opening, this.Foil))
                    {
						openingsToCheck.Add(opening);
                        openingsFound = true;
                    }
                }
                if (openingsFound)
                {
                    foreach (BaseOpening opening in openingsToCheck)
                    {
                        // update all walls on lower story
                        BaseWallList wallsToUpdate = GetWallsFromAdjacentStory(opening, true);

                        if (null != wallsToUpdate)
                        {
                            if (wallsToUpdate.Count != 0)
                            {
                                foreach (BaseWall wall in wallsToUpdate)
                                {
                                    // Each affected wall is updated before the cut and taken out
                                    // of the view managers for the cut, then put back.
                                    AECManager.UpdateOneWall(wall, false);

                                    this.Document.ViewManRemove(wall, false);
                                    wall.CutOutOpening(opening);
                                    this.Document.ViewManInsert(wall, false);
                                }
                            }
                        }
                    }
                }

                // The list is reused for the second pass, so it must be cleared here or the first
                // pass's openings would be cut into this wall.
                openingsFound = false;
                openingsToCheck.Clear();

                // With a null opening and false, the query returns walls from the adjacent story
                // without restricting them to one opening.
                BaseWallList wallsFromAdjacentStory = GetWallsFromAdjacentStory(null, false);

                if (null != wallsFromAdjacentStory)
                {
                    if (wallsFromAdjacentStory.Count > 0)
                    {
                        foreach (BaseWall wallFromAdjacentStory in wallsFromAdjacentStory)
                        {
                            foreach (BaseOpening wallOpening in wallFromAdjacentStory.Openings)
                            {
                                if (AECManager.OpeningOverlapsStory(wallOpening, this.Foil))
                                {
                                    // An opening counts only if it overlaps this story and also
                                    // hits this wall.
                                    if (AECManager.OpeningHitsWall(wallOpening, this))
                                    {
                                        openingsToCheck.Add(wallOpening);
                                        openingsFound = true;
                                    }
                                }
                            }
                        }

                        if (openingsFound)
                        {
                            // All the collected openings are cut while this wall is out of the
                            // view managers, so it is reinserted once with the final shape.
                            this.Document.ViewManRemove(this, false);
                            foreach (BaseOpening wallOpening in openingsToCheck)
                                CutOutOpening(wallOpening);
                            this.Document.ViewManInsert(this, false);
                        }
                    }
                }
            }
			finally
			{
				if(wasEnabled)
					this.Document.EnableAllViewMans(true);
			}
        }

        /// <summary>
        /// After removal, only refreshes the adjacent-story walls reached by this wall's
        /// story-crossing openings; it neither cuts openings nor pauses view managers.
        /// </summary>
        public override void FinalizeRemove(BFoil foil)
        {
            base.FinalizeRemove(foil);

            bool openingsFound = false;
            BaseOpeningList openingsToCheck = new BaseOpeningList();

            foreach (BaseOpening opening in this.Openings)
            {
                if (AECManager.OpeningOverlapsStory(opening, this.Foil))
                {
                    openingsFound = true;
                    openingsToCheck.Add(opening);
                }
            }

            if (openingsFound)
            {
                foreach (BaseOpening opening in openingsToCheck)
                {
                    // update all walls on lower story
                    BaseWallList wallsToUpdate = GetWallsFromAdjacentStory(opening);
                    if (null != wallsToUpdate)
                    {
                        if (wallsToUpdate.Count > 0)
                        {
                            foreach (BaseWall wall in wallsToUpdate)
                                AECManager.UpdateOneWall(wall, false);
                        }
                    }
                }
            }
        }
		
		/// <summary>
		/// Same two passes as FinalizeUpdate. The only difference is that affected walls are
		/// updated with UpdateOneWall(wall, true, true) instead of UpdateOneWall(wall, false).
		/// </summary>
		public override void FinalizeTransform()
		{
			base.FinalizeTransform();

			bool wasEnabled = this.Document.DisableAllViewMans(CyCore.ViewManEnableToggleFlags.All &
				~CyCore.ViewManEnableToggleFlags.Visualization);
			try
			{
				bool openingsFound = false;
				// handle update due to transform of openings of adjacent story
				BaseOpeningList openingsToCheck = new BaseOpeningList();

				foreach (BaseOpening opening in this.Openings)
				{
					if (AECManager.OpeningOverlapsStory(opening, this.Foil))
					{
						openingsToCheck.Add(opening);
						openingsFound = true;
					}
				}
				if (openingsFound)
				{
					foreach (BaseOpening opening in openingsToCheck)
					{
						// update all walls on lower story
						BaseWallList wallsToUpdate = GetWallsFromAdjacentStory(opening, true);

						if (null != wallsToUpdate)
						{
							if (wallsToUpdate.Count > 0)
							{
								foreach (BaseWall wall in wallsToUpdate)
								{												  
									AECManager.UpdateOneWall(wall, true, true);
									
									this.Document.ViewManRemove(wall, false);	
									wall.CutOutOpening(opening);
									this.Document.ViewManInsert(wall, false);
								}
							}
						}
					}
				}

				openingsFound = false;
				openingsToCheck.Clear();

				BaseWallList wallsFromAdjacentStory = GetWallsFromAdjacentStory(null, false);
				
				if (null != wallsFromAdjacentStory)
				{
					if (wallsFromAdjacentStory.Count > 0)
					{
						foreach (BaseWall wallFromAdjacentStory in wallsFromAdjacentStory)
						{
							foreach (BaseOpening wallOpening in wallFromAdjacentStory.Openings)
							{
								if (AECManager.OpeningOverlapsStory(wallOpening, this.Foil))
								{
                                    if (AECManager.OpeningHitsWall(wallOpening, this))
                                    {
                                        openingsToCheck.Add(wallOpening);
                                        openingsFound = true;
                                    }										
								}
							}
						}

						if (openingsFound)
						{
							this.Document.ViewManRemove(this, false);
                            foreach (BaseOpening wallOpening in openingsToCheck)
                                CutOutOpening(wallOpening);
							this.Document.ViewManInsert(this, false);
						}
					}
				}
			}
			finally
			{
				if (wasEnabled)
					this.Document.EnableAllViewMans(true);
			}
		}
		
		/// <summary>
		/// Handles events from the parent and from child elements; events from any other sender get
		/// only the base handling.
		/// </summary>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);

			// Of the parent's events, only ElementModify sent by a BaseDormer re-runs the wall
			// change; any other parent event returns here.
			if (this.Parent == eventArgs.Sender)
			{
				if (eventArgs.Description == BaseObjectEventDescription.ElementModify)
				{
					if (eventArgs.Sender is BaseDormer)
						AECManager.ChangeElement(this, false);
				}
				return;
			}
			AECElement sender = eventArgs.Sender as AECElement;
			// From here on, only events sent by elements whose parent is this wall are handled.
			if(	(sender != null) && (this == sender.Parent))
			{
				if(eventArgs.Description == BaseObjectEventDescription.ObjectCreate)
					return;
				switch(eventArgs.Description)
				{
					case BaseObjectEventDescription.ElementModify:
					case BaseObjectEventDescription.ElementRefresh:
					case BaseObjectEventDescription.ElementRecalculate:
					case BaseObjectEventDescription.ElementLayout:
					case BaseObjectEventDescription.ElementExternalGeometry:

						// Reactive events are skipped, so a change that was itself caused by a
						// notification does not trigger another rebuild.
						if (!eventArgs.Reactive)
						{
							this.Document.ViewManRemove(this, false);

							UpdateChildElement(sender as IAECElement);

							ConstructSolidGeometry();
							
							RefreshWallSides();
							this.Document.ViewManInsert(this, false);
						
							// The event is re-sent with Reactive set to true, so walls receiving
							// it do not rebuild again in turn.
							base.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ElementModify, eventArgs.Sender, true);
						}
						break;

					// A variant change only forwards an ElementModify event and skips the geometry
					// rebuild.
					case BaseObjectEventDescription.ElementVariantChange:
						FireBaseObjectModifiedEvent(BaseObjectEventDescription.ElementModify, eventArgs.Sender, true);
						break;

					// Clears the geometry-changed flag before ChangeElement runs.
					case BaseObjectEventDescription.SecondActivationAcknowledged:
						{
							if (!eventArgs.Reactive)
							{
								geometryChanged = false;
								AECManager.ChangeElement(this, false);
							}
						}
						break;
				}
			}
		}
	}
}
