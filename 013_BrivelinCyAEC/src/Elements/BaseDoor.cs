/*
 * Builds a door that sits in an opening. It copies its door properties out of a list, loads a
 * scene file for the door leaf, sweeps a frame solid around the opening contour and joins both
 * into one group scene node for display. UpdateDoor is the central path: it corrects the height
 * against the foil's working plane, reloads the object file when asked, rebuilds the material
 * list, and then either rebuilds solid geometry or only reapplies the transform. The shared state
 * is visualizationMaterials, and doorFrameMatID records the frame's index in it; the frame sweep,
 * the solid group and the material pass all rely on that index. It also draws a 2D top-view symbol
 * of swing arcs or diagonals for single-leaf and double-leaf doors.
 */
using System;
using System.Runtime.Serialization;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using DColl = System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyAEC.Resources;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Materials;


namespace Brivelin.CyAEC.Elements
{
	[Serializable]
	public class BaseDoor : BaseOpeningObject
	{
		#region Member Variables

		/// <summary>
		/// Door leaf node loaded from the object file. LockDispose stays set while it is held and
		/// is cleared just before SceneManager disposes it.
		/// </summary>
		ISceneNode	loadedObject = null;
		/// <summary>
		/// Materials extracted from or reassigned to loadedObject. They are copied into
		/// visualizationMaterials ahead of the frame material.
		/// </summary>
		MaterialList	loadedMaterials = null;
		/// <summary>
		/// Group node holding one visualization node per entry in solids. It is rebuilt by
		/// ConstructOpeningSolid.
		/// </summary>
		ISceneNode	solidObject = null;
		
		#endregion

		#region Construction / Destruction 

		/// <summary>
		/// The base gets a null contour; the real contour is read from the loaded file inside
		/// UpdateDoor. Preview objects share the property instances from propsList, while real
		/// doors get clones so that edits don't reach the shared list.
		/// </summary>
		public BaseDoor( Document doc, AECElement insertionParent, Transform3D transformation, Vector3 referenceNormal, IList propsList, bool previewObject )
			: base(doc, (BaseOpeningElementContour)null, transformation, referenceNormal )
		{

			#region Create object props

			Type tDoor = typeof(BaseDoor);

			foreach( object o in propsList )
			{	
				BaseProperties prop = o as BaseProperties;
		
				if ( prop != null )
				{
					// The check is an exact type comparison, so properties whose BaseObjectType
					// names a subclass are skipped.
					if ( prop.BaseObjectType == tDoor )
					{
						if ( prop.BaseObjectSubType == 0 )
						{
							if ( previewObject )
							{
								objectProps.Add( (BaseProperties) prop );
							}
							else
							{
								// This assumes every matching property is a CyDialogData, since
								// the cast is needed to clone it.
								objectProps.Add( (BaseProperties) ( ( (CyDialogData)prop ).Clone() ) );
							}
						}
					}
				}
			}

			// propsList must hold a BaseDoorProperties of subtype 0, or currentDoorProps is null
			// here.
			BaseDoorProperties currentDoorProps = DoorProps;

			// init materials
			if ( previewObject )
			{
				currentDoorProps.Materials.InstantiateVisuMaterials( true );
			}
			else
			{
				currentDoorProps.Materials.CloneOrInstantiateVisuMaterials();
			}

			#endregion

			// The insertion parent is set only while OnParentChanged and the first UpdateDoor run,
			// and it is reset to null at the end.
			this.SetInsertionParent( insertionParent );
			OnParentChanged();

			// Reloads the object file and builds the solid geometry, keeping loaded materials as
			// extracted from the file.
			UpdateDoor( true, true, false );

			this.SetInsertionParent( null );
		}

		/// <summary>
		/// Deep-clones both scene nodes and stamps them with this element's GUID. loadedMaterials
		/// is re-extracted from the cloned node rather than shared with the source.
		/// </summary>
		public BaseDoor( BaseDoor source )
			: base( source )
		{
			if ( source.loadedObject != null )
			{
				loadedObject = source.loadedObject.Clone(true, false);
				loadedObject.GUID		= ObjectGuid;
				loadedObject.Selectable	= true;
				loadedObject.LockDispose= true;
			}
			else
			{
				loadedObject		= null;
			}

			loadedMaterials	= new MaterialList();

			if ( loadedObject != null )
			{
				loadedObject.ExtractMaterials( loadedMaterials );
			}

			if ( source.solidObject != null )
			{
				solidObject = source.solidObject.Clone(true, false);
				solidObject.GUID		= ObjectGuid;
				solidObject.Selectable	= true;
				solidObject.LockDispose= true;
			}
			else
			{
				solidObject		= null;
			}

			// Rebuilds visualizationMaterials from this copy's lists, so doorFrameMatID refers to
			// this copy's list.
			UpdateVisualizationMaterials();
		}

		/// <summary>
		/// Only the base restores state here; the three scene-node fields stay null until an update
		/// or reconstruction fills them.
		/// </summary>
		protected BaseDoor( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
		}

		#endregion

		#region Public Properties

	
		/// <summary>
		/// Returns null when objectProps holds no BaseDoorProperties. Width, Height, Level and
		/// ConstructFrameSolid dereference it without a check.
		/// </summary>
		[ AssignableProperty( typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Input ) ]
		public BaseDoorProperties DoorProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseDoorProperties)) as BaseDoorProperties;
			}
		}

		/// <summary>
		/// Same lookup as DoorRepresentationProps, exposed through the base's more general type.
		/// </summary>
		public override OpeningRepresentationProperties RepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(DoorRepresentationProperties)) as OpeningRepresentationProperties;
			}
		}

		[ AssignableProperty( typeof(ResourceHelper), "strRepresentationProps", AssignablePropertyType.Link ) ]
		public DoorRepresentationProperties DoorRepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(DoorRepresentationProperties)) as DoorRepresentationProperties;
			}
		}

		#endregion

		/// <summary>
		/// Refuses a modification if its flags include Rotate or Mirror, even when other flags are
		/// set too; every other modification is allowed.
		/// </summary>
		public override bool IsMutableBy( Brivelin.CyCore.Modifications modification )
		{
			if ( FlagSet.AnyFlagsSet( modification, Modifications.Rotate | Modifications.Mirror ) )
				return false;
				
			return true;
		}

		/// <summary>
		/// Inside a wall, edits are constrained by a WallElementToolConstraint bound to that wall.
		/// Any other parent, or no parent, falls back to the base.
		/// </summary>
		public override Brivelin.CyCore.Tools.ToolConstraint GetMutationConstraint( Brivelin.CyCore.Tools.Tool tool, Modifications modification )
		{
			if ( this.Parent != null )
			{
				if ( this.Parent is BaseWall )
				{
					return new WallElementToolConstraint( tool, this, this.Parent as BaseWall );
				}
			}
			return base.GetMutationConstraint( tool, modification );
		}

		/// <summary>
		/// The copy constructor keeps the source GUID, so Clone gives the element and every node it
		/// finds a new GUID, letting scene picks resolve to the copy. CloneUndo keeps the GUID so
		/// the undo copy stands for the same element.
		/// </summary>
		public override object Clone()
		{
			BaseDoor clone = new BaseDoor( this );
			clone.objectGuid = Guid.NewGuid();

			if ( clone.loadedObject != null )
			{
				clone.loadedObject.GUID	= clone.objectGuid;
			}
			if ( clone.solidObject != null )
			{
				clone.solidObject.GUID = clone.objectGuid;
			}

			if ( clone.visualizationObject != null )
			{
				clone.visualizationObject.GUID = clone.objectGuid;
			}
			return clone;
		}

		public override object CloneUndo()
		{
			return new BaseDoor( this );
		}

		public override string GetTypeName( TypeNameCase nameCase )
		{
			switch ( nameCase )
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("strDoorSingular");
					
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("strDoorPlural");
					
				case TypeNameCase.MultiSelection:
					return ResourceHelper.GetString("strDoorMultiSel");
					
				default:
					return base.GetTypeName( nameCase );
			}
		}

		/// <summary>
		/// With no event data everything is rebuilt. DataChanged never reloads the file and
		/// rebuilds solids only when UpdateLevel is at least 300, so level 300 rebuilds while 299
		/// only updates the transform. Reset rebuilds fully, material and texture changes only push
		/// materials into the existing node, and other reasons do nothing.
		/// </summary>
		protected override void OnAppliedData( Brivelin.CyCore.AppliedDataEventArgs eventArgs )
		{
			base.OnAppliedData( eventArgs );

			if ( eventArgs == null || eventArgs.EventArgs == null )
			{
				// don't know what has been applied, so rebuild all
				// but don't fail when no props were applied
				UpdateDoor( true, true, false );
			}
			else
			{
				switch ( eventArgs.EventArgs.Reason )
				{
					default:
						break;

					case DialogChangeReason.DataChanged:
					{
						UpdateDoor( false, ( eventArgs.EventArgs.UpdateLevel >= 300 ), false );
					}
					break;

					case DialogChangeReason.Reset:
					{
						UpdateDoor( true, true, false );
					}
					break;

					case DialogChangeReason.MaterialChanged:
					{
						// Writes the frame material into visualizationMaterials before the
						// existing nodes copy from that list.
						DoorProps.FrameMaterial.UpdateVisuMaterials( visualizationMaterials );
					
						// update materials immediately
						UpdateVisualizationObjectMaterials();
					}
					break;

					case DialogChangeReason.TextureChanged:
					{
						// update materials immediately
						UpdateVisualizationObjectMaterials();
					}
					break;

					case DialogChangeReason.TextureTransformChanged:
					break;
				}
			}
		}
			
		#region DialogPage Setup

		/// <summary>
		/// Returns null for null args. Otherwise the dialog preview is set to UpdateFull so each
		/// preview redraws the whole door.
		/// </summary>
		public override IList PreparePageDialog( CyDialogPageArgs args )
		{
			if ( args == null )
			{
				return null;
			}

			IList pages = this.AddDialogPages( args );

			args.PageDialog.PreviewEventHandling = PageEventHandlingType.UpdateFull;

			return pages;
		}
			
		#endregion

		#region Visualization

		/// <summary>
		/// Runs a full rebuild, which disposes the old visualization object, so
		/// GetVisualizationObject then assembles a new group.
		/// </summary>
		public override ISceneNode CreateVisualizationObject()
		{
			UpdateDoor( true, true, false );
			return GetVisualizationObject();
		}

		/// <summary>
		/// Builds the group lazily and caches it. Returns null while neither the leaf nor the solid
		/// node exists; materials and transform are applied once, when the group is created.
		/// </summary>
		public override ISceneNode GetVisualizationObject()
		{
			if ( visualizationObject == null )
			{
				if ( loadedObject == null && solidObject == null )
				{
					return visualizationObject;
				}

				visualizationObject = SceneManager.CreateGroupNode();		
				visualizationObject.GUID = ObjectGuid;

				if ( loadedObject != null )
				{
					int a = visualizationObject.AddChild( loadedObject );
				}

				if ( solidObject != null )
				{
					int b = visualizationObject.AddChild( solidObject );
				}

				visualizationObject.Selectable = true;
				visualizationObject.LockDispose= true;

				UpdateVisualizationObjectMaterials();
				UpdateVisualizationObjectTransform();

			}

			return visualizationObject;
		}

		#endregion

		#region Construct Solid Geometry

		/// <summary>
		/// A single-leaf contour is mirrored when the hinge side in the props disagrees with the
		/// contour type. For example, LeftHinge false with a SingleLeafLeftHinge contour mirrors
		/// the solid. The flag is reset first so a stale value doesn't survive missing props or a
		/// missing contour.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			mirrorOpeningSolid = false;
			BaseDoorProperties doorProps = DoorProps;
			if ( doorProps != null && ElementContour != null )
			{
                if ((!doorProps.LeftHinge && ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafLeftHinge) || (doorProps.LeftHinge && ElementContour.ElementType == BaseOpeningObject.OpeningObjectType.SingleLeafRightHinge))
                {
					mirrorOpeningSolid = true;
				}
			}			

			base.ConstructSolidGeometry();

			if ( solidObject != null )
			{
				// Unlocks the previous solid group before the visualization group is disposed and
				// the solids are cleared.
				solidObject.LockDispose = false;
			}

			DisposeVisualizationObject( false );
			ClearSolidGeometry();

			// The frame solid must be in solids before ConstructOpeningSolid turns the solids into
			// the solid group. The transform comes last so the new node gets placed.
			ConstructFrameSolid();

			ConstructOpeningSolid();
			UpdateVisualizationObjectTransform();
		}			
			
		#endregion

		#region Interface Implementation : IOpening

		/// <summary>
		/// Width and Height read and write the door properties directly.
		/// </summary>
		public override double Width
		{
			get
			{
				return DoorProps.Width;
			}
			set
			{
				DoorProps.Width = value;
			}
		}	

		public override double Height
		{
			get
			{
				return DoorProps.Height;
			}
			set
			{
				DoorProps.Height = value;
			}
		}
			
		/// <summary>
		/// Overridden only to attach the assignable-property attribute; the value comes from the
		/// base.
		/// </summary>
		[ AssignableProperty( typeof(ResourceHelper), "strOpeningProps", AssignablePropertyType.Input ) ]
		public override BaseOpeningProperties OpeningProps
		{
			get	{ return base.OpeningProps; }
		}

		#endregion
		
		#region Interface Implementation : IOpeningObject

		/// <summary>
		/// Returns the same BaseDoorProperties instance as DoorProps, typed as
		/// OpeningObjectProperties.
		/// </summary>
		public override OpeningObjectProperties OpeningObjectProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseDoorProperties)) as OpeningObjectProperties;
			}
		}

		/// <summary>
		/// Null when objectProps holds no EnevWindowsProperties.
		/// </summary>
		[ AssignableProperty( typeof(ResourceHelper), "strEnEVWindows", AssignablePropertyType.Input ) ]
		public EnevWindowsProperties EnevWindowsProps
		{
			get
			{
				return objectProps.GetTypedObject( typeof(EnevWindowsProperties) ) as EnevWindowsProperties; 
			}
		}

		#endregion

		#region Interface Implementation : IConstructionalElement
		
		/// <summary>
		/// Returns early when reconstructedSolidGeometry is set. Otherwise it refreshes the parent
		/// data and reloads the file with its materials rebuilt from visualizationMaterials; solids
		/// are left for the base call to handle.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			if ( reconstructedSolidGeometry )
			{
				return;
			}

			OnParentChanged();
		
			UpdateDoor( true, false, true );

			base.OnReconstructSolidGeometry();
		}

		/// <summary>
		/// Makes sure the visualization group exists before the base handles the new story.
		/// </summary>
		public override void OnNewStoryInserted( Brivelin.CyAEC.Model.BStory story, double offset )
		{
			visualizationObject = GetVisualizationObject();
				
			base.OnNewStoryInserted( story, offset );
		}

		#endregion

		#region Interface Implementation : IFoilElement
		
		/// <summary>
		/// The foil level is stored as the door's ParapetHeight.
		/// </summary>
		public override double Level
		{
			get
			{
				BaseDoorProperties doorProps = DoorProps;
				return doorProps.ParapetHeight;
			}
			set
			{
				BaseDoorProperties doorProps = DoorProps;
				doorProps.ParapetHeight = value;
			}
		}

		#endregion
		#region Private Methods

		/// <summary>
		/// The order is: height correction, optional file reload with material handling, then
		/// either a full solid rebuild or only a transform update. Returns at once when there are
		/// no door props.
		/// </summary>
		public void UpdateDoor( bool reloadObjectFile, bool constructSolidGeometry, bool rebuildLoadedMaterials )
		{
			BaseDoorProperties doorProps = DoorProps;
			if ( doorProps == null ) return;

			//Correct Level if wall level update;
			if( Foil != null )
			{
				// Treats the translation z as the door's mid-height. For example, z 1.05, Height
				// 2.1 and plane z 0 give a current level of 0; if Level is 0.1, the door moves up
				// by 0.1.
				double currentLevel = transformation.ExtractTranslate().z - ( 0.5 * Height ) 
									- Foil.WorkingPlane.PlanePoint.z;
				if( ! Util.NearEqual( currentLevel, Level ) )
				{
					transformation.Move( 0, 0, Level - currentLevel );  
				}
			}

			#region Load Object File

			string fileName = null;

			if ( reloadObjectFile )
			{
				// verify source file
				fileName = doorProps.ObjectFile;
				// With no file name or a missing file, the current leaf node is kept and only the
				// material list is rebuilt.
				if ( String.IsNullOrEmpty( fileName ) || !File.Exists( fileName ) )
				{
					reloadObjectFile = false;
					UpdateVisualizationMaterials();
				}
			}

			if ( reloadObjectFile )
			{
				bool changedMats = true;
				// changedMats stays true only when the same file (compared case-insensitively) is
				// reloaded, so the kept loadedMaterials are reassigned to the new node. A new file
				// or a first load releases the old materials and extracts fresh ones.
				if ( String.IsNullOrEmpty( latestObjectFile ) || String.Compare( latestObjectFile, fileName, true ) != 0 )
				{
					// check for different source files
					changedMats = false;
				}
				if ( rebuildLoadedMaterials )
				{
					changedMats = true;
				}

				// cleanup
				if ( loadedObject != null )
				{
					if ( !changedMats )
					{
						// Old materials are unlocked only when they will be dropped, so disposing
						// the old node can release them. Kept materials stay locked for reuse.
						foreach ( IMaterial m in loadedMaterials )
						{
							m.LockDispose = false;
						}
					}

					loadedObject.LockDispose = false;
					SceneManager.DisposeSceneNode( loadedObject );
					loadedObject = null;

					if ( !changedMats )
					{
						loadedMaterials.Clear();
					}
				}				

				// objectSize, read later from this node's world extents, is the base for the
				// scaling in UpdateVisualizationObjectTransform.
				loadedObject = SceneManager.LoadSceneNode( fileName );
				loadedObject.HardCenterObject();
				loadedObject.GUID = ObjectGuid;
				loadedObject.Selectable = true;

				loadedObject.LockDispose = true;

				latestObjectFile = fileName;

				// The opening contour and the 2D symbol come from chunks stored in the loaded
				// file. A file without a symbol chunk leaves the previous elementSymbol in place.
				elementContour = ReadOpeningElementChunkFromSceneNode( loadedObject );

				// A freshly loaded node has its original face orientation, so the flag is reset; a
				// mirrored transform will revert the faces again.
				objectReverted = false;

				PersistentSymbol symbolChunk = SymbolLoader.ReadSymbolChunkFromSceneNode( loadedObject );
				if ( symbolChunk != null )
				{
					elementSymbol = symbolChunk.V2DObjects;
				}

				objectSize = loadedObject.GetWorldExtends();

				// assign materials
				if ( rebuildLoadedMaterials )
				{
					if ( loadedMaterials == null )
					{
						loadedMaterials = new MaterialList();
					}
					loadedMaterials.Clear();

					// Keeps only the visualization materials that the door props don't own, which
					// drops the frame material, and assigns them to the new node in the same
					// order.
					foreach ( IMaterial vM in visualizationMaterials )
					{
						if ( !doorProps.Materials.ContainsVisuMaterial( vM ) )
						{
							loadedMaterials.Add( vM );
						}
					}
					loadedObject.ReassignMaterials( loadedMaterials );
				}
				else if ( !changedMats )
				{
					if ( loadedMaterials == null )
					{
						loadedMaterials = new MaterialList();
					}

					loadedObject.ExtractMaterials( loadedMaterials );
				}
				else
				{
					loadedObject.ReassignMaterials( loadedMaterials );
				}

				UpdateVisualizationMaterials();
			}

			#endregion

			if ( constructSolidGeometry )
			{
				ConstructSolidGeometry();
			}
			else
			{
				// Without a solid rebuild, only the placement of the existing nodes is refreshed.
				UpdateVisualizationObjectTransform();
			}
		}			

		/// <summary>
		/// Draws in local coordinates: x runs along the opening centred on 0, the wall face is at y
		/// = -0.5 * parentDepth, and the swing opens toward negative y. Returns an empty list when
		/// props are missing or the type is None.
		/// </summary>
		public override V2DObjectList CreateDefaultTopViewRepresentation( Poly3 topViewPoly )
		{
			V2DObjectList tempList = new V2DObjectList();
			BaseDoorProperties baseDoorProps = DoorProps;
			DoorRepresentationProperties doorRepresentationProps = DoorRepresentationProps;
			if ( baseDoorProps == null || doorRepresentationProps == null || doorRepresentationProps.DefaultRepresentationType == DoorRepresentationProperties.DoorRepresentationType.None )
			{
				return tempList;
			}

			double width = Width;
			BaseOpeningProperties baseOpeningProps = OpeningProps;
			if ( baseOpeningProps != null )
			{
				// With an outside rabbet the swing uses the clear width. For example, 1.01 minus
				// rabbets of 0.02 and 0.02 gives 0.97.
				if ( baseOpeningProps.RabbetType == RabbetType.Outside )
				{
					width -= baseOpeningProps.RabbetLeft;
					width -= baseOpeningProps.RabbetRight;
				}
			}

			if ( elementContour != null )
			{
				// Each leaf of a double door spans half the width. The simplified form draws a
				// diagonal from the centre to each open leaf tip; otherwise it draws two arcs of
				// radius width/2, one centred on each jamb.
				if ( elementContour.ElementType == BaseOpeningObject.OpeningObjectType.DoubleLeaf )
				{
					if ( doorRepresentationProps.DefaultRepresentationType == DoorRepresentationProperties.DoorRepresentationType.Simplified )
					{
						V2DLine line1 = new V2DLine( new Line2( 0, -0.5 * parentDepth, 0.5 * width, -( 0.5 * parentDepth  + 0.5 * width ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( line1 );

						line1 = new V2DLine( new Line2( 0, -0.5 * parentDepth, -0.5 * width, -( 0.5 * parentDepth  + 0.5 * width ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( line1 );
					}
					else
					{
						Arc2 arc = new Arc2( 0.5 * width, Math.PI, Math.PI / 2 );
						arc.Center.x = 0.5 * width;
						arc.Center.y = -0.5 * parentDepth;
						V2DPolygon arcPolygon = new V2DPolygon( arc.Discretize( false ), FillProperties.Empty, doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( arcPolygon );

						arc.Center.x -= width;
						arc.StartAngle += Math.PI / 2;
						arcPolygon = new V2DPolygon( arc.Discretize( false ), FillProperties.Empty, doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( arcPolygon );								
					}

					// The open leaves are drawn perpendicular to the wall at each jamb, each half
					// the width long.
					V2DLine jambLine = new V2DLine( new Line2( 0.5 * width, -0.5 * parentDepth, 0.5 * width, -( 0.5 * parentDepth + 0.5 * width ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
					tempList.Add( jambLine );

					jambLine = new V2DLine( new Line2( -0.5 * width, -0.5 * parentDepth, -0.5 * width, -( 0.5 * parentDepth + 0.5 * width ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
					tempList.Add( jambLine );

					// A second line is drawn LineDistance inside each leaf line, plus short
					// connectors along the wall face. In the arc case, r - (r - L/tan(asin(L/r)))
					// equals sqrt(r² - L²), where the inner line meets the arc. For example, r 0.5
					// and L 0.05 give 0.4975.
					if ( doorRepresentationProps.DoubleLineDoor )
					{
						double yValue = 0.5 * width;
						if ( doorRepresentationProps.DefaultRepresentationType == DoorRepresentationProperties.DoorRepresentationType.Simplified )
						{
							yValue -= doorRepresentationProps.LineDistance;
						}
						else
						{
							yValue -= ( 0.5 * width - doorRepresentationProps.LineDistance / Util.Tan( Util.ASin( doorRepresentationProps.LineDistance / ( 0.5 * width ) ) ) );
						}
						jambLine = new V2DLine( new Line2( 0.5 * width - doorRepresentationProps.LineDistance, -0.5 * parentDepth, 0.5 * width - doorRepresentationProps.LineDistance, -( 0.5 * parentDepth + yValue ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( jambLine );

						jambLine = new V2DLine( new Line2( -0.5 * width + doorRepresentationProps.LineDistance, -0.5 * parentDepth, -0.5 * width + doorRepresentationProps.LineDistance, -( 0.5 * parentDepth + yValue ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( jambLine );

						jambLine = new V2DLine( new Line2( 0.5 * width, -0.5 * parentDepth, 0.5 * width - doorRepresentationProps.LineDistance, -0.5 * parentDepth ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( jambLine );

						jambLine = new V2DLine( new Line2( -0.5 * width, -0.5 * parentDepth, -0.5 * width + doorRepresentationProps.LineDistance, -0.5 * parentDepth ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
						tempList.Add( jambLine );
					}

					return tempList;
				}
			}

			// A single leaf swings the full width. The simplified form is one diagonal across the
			// opening; otherwise a quarter arc of radius width is centred on the right jamb, or
			// moved to the left jamb and turned a quarter when LeftHinge is set.
			if ( doorRepresentationProps.DefaultRepresentationType == DoorRepresentationProperties.DoorRepresentationType.Simplified )
			{
				V2DLine line1 = new V2DLine( baseDoorProps.LeftHinge ? new Line2( -0.5 * width, -( 0.5 * parentDepth + width ), 0.5 * width, -0.5 * parentDepth ) : new Line2( -0.5 * width, -0.5 * parentDepth, 0.5 * width, -( 0.5 * parentDepth + width )), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
				tempList.Add( line1 );
			}
			else
			{
				Arc2 arc = new Arc2( width, Math.PI, Math.PI / 2 );
				arc.Center.x = 0.5 * width;
				arc.Center.y = -0.5 * parentDepth;
				if ( baseDoorProps.LeftHinge )
				{
					arc.Center.x -= width;
					arc.StartAngle += Math.PI / 2;
				}
				V2DPolygon arcPolygon = new V2DPolygon( arc.Discretize( false ), FillProperties.Empty, doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
				tempList.Add( arcPolygon );				
			}

			// refValue is the x of the hinge jamb, where the open leaf line is drawn.
			double refValue = 0.5 * width;
			if ( baseDoorProps.LeftHinge )
			{
				refValue = -0.5 * width;
			}
			V2DLine line2 = new V2DLine( new Line2( refValue, -0.5 * parentDepth, refValue, -( 0.5 * parentDepth + width ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
			tempList.Add( line2 );

			if ( doorRepresentationProps.DoubleLineDoor )
			{
				double yValue = width;
				if ( doorRepresentationProps.DefaultRepresentationType == DoorRepresentationProperties.DoorRepresentationType.Simplified )
				{
					yValue -= doorRepresentationProps.LineDistance;
				}
				else
				{
					yValue -= ( width - doorRepresentationProps.LineDistance / Util.Tan( Util.ASin( doorRepresentationProps.LineDistance / width ) ) );
				}

				// Moves the inner line LineDistance away from the hinge jamb toward the opening
				// centre.
				refValue += ( ( baseDoorProps.LeftHinge == true ) ? doorRepresentationProps.LineDistance : -doorRepresentationProps.LineDistance );
				line2 = new V2DLine( new Line2( refValue, -0.5 * parentDepth, refValue, -( 0.5 * parentDepth + yValue ) ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
				tempList.Add( line2 );

				line2 = new V2DLine( baseDoorProps.LeftHinge ? new Line2( -0.5 * width, -0.5 * parentDepth, -0.5 * width + doorRepresentationProps.LineDistance, -0.5 * parentDepth ) : new Line2( 0.5 * width, -0.5 * parentDepth, 0.5 * width - doorRepresentationProps.LineDistance, -0.5 * parentDepth ), doorRepresentationProps.TopViewLineProps, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Highlightable );
				tempList.Add( line2 );
			}
     
			return tempList;
		}

		/// <summary>
		/// Fits the loaded leaf into the clear opening of the frame plus the overlap. Mirroring
		/// flips x across the YZ plane and reverts the faces once; objectReverted tracks the state
		/// so faces flip only when the mirror state changes.
		/// </summary>
		private void UpdateVisualizationObjectTransform()
		{			
			if ( loadedObject != null )
			{
				BaseOpeningProperties baseOpeningProps = OpeningProps;

				BaseDoorProperties baseDoorProps = DoorProps;

				if ( baseDoorProps != null && objectSize != null && elementContour != null )
				{
					Matrix4 m;
					if( mirrorOpeningSolid )
					{
						m = Matrix4.Mirror( Plane.planeYZ );
						if( !objectReverted )
						{
							loadedObject.RevertFaces();
							objectReverted = true;
						}
					}
					else
					{
						m = new Matrix4();
						if( objectReverted )
						{
							loadedObject.RevertFaces();
							objectReverted = false;
						}
					}
					double totalWidth;
					double totalHeight;
					double zCorrection;

                    switch (baseDoorProps.FrameType)
                    {
                        case DoorFrameType.None:
                        default:
                            {
                                totalWidth = baseDoorProps.Width + 2 * baseDoorProps.DoorOverlap;
                                totalHeight = baseDoorProps.Height + baseDoorProps.DoorOverlap;
                                zCorrection = .5 * baseDoorProps.DoorOverlap;
                            } break;
                        // With Block, Width 1.01, FrameWidth 0.05 and DoorOverlap 0.01 give width
                        // 1.01 - 0.1 + 0.02 = 0.93. The height loses only one frame width, at the
                        // top, so the centre drops by half of it.
                        case DoorFrameType.Block:
                            {
                                totalWidth = baseDoorProps.Width - 2 * baseDoorProps.FrameWidth + 2 * baseDoorProps.DoorOverlap;
                                totalHeight = baseDoorProps.Height - baseDoorProps.FrameWidth + baseDoorProps.DoorOverlap;
                                zCorrection = -.5 * baseDoorProps.FrameWidth + .5 * baseDoorProps.DoorOverlap;
                            } break;
                        case DoorFrameType.Enclosing:
                            {
                                totalWidth = baseDoorProps.Width - 2 * baseDoorProps.RevealDepth + 2 * baseDoorProps.DoorOverlap;
                                totalHeight = baseDoorProps.Height - baseDoorProps.RevealDepth + baseDoorProps.DoorOverlap;
                                zCorrection = -.5 * baseDoorProps.RevealDepth + .5 * baseDoorProps.DoorOverlap;

                            } break;
                    }

					// floorOffset shortens the leaf from the bottom and raises its centre by half
					// that amount.
					totalHeight -= floorOffset;
					zCorrection += .5 * floorOffset;

					// Only x and z are scaled, so the modelled leaf thickness is kept. objectSize
					// x and z must be non-zero.
					m.PostScale( totalWidth / objectSize.x, 1, totalHeight / objectSize.z );

					m.PostConcat( transformation.Matrix );

					// Offset across the wall: half the wall depth, minus the contour depth
					// correction and half the element thickness, then minus the rebate and rabbet
					// depth. An outside rabbet adds the element thickness back.
					double xCorrection = 0.5 * parentDepth - ( elementContour.DepthCorrection + 0.5 * elementContour.ElementThickness ); 
					xCorrection -= baseDoorProps.DoorRebate;

					if ( baseOpeningProps != null )
					{
						switch ( baseOpeningProps.RabbetType )
						{
							case RabbetType.None:
							case RabbetType.Inside:
							default:
							{
								xCorrection -= baseOpeningProps.RabbetDepth;
							}
							break;

							case RabbetType.Outside:
							{
								xCorrection -= baseOpeningProps.RabbetDepth - elementContour.ElementThickness;
							}
							break;
						}
					}

					// Moves along the reversed reference normal; its z is replaced by the vertical
					// correction.
					Vector3 trans = refNormal * -xCorrection;
					trans.z = zCorrection;
					m.PostTranslate( trans );

					loadedObject.TransformControl.SetTransform( m );
				}
				else
				{
					// Without props, size or contour, the leaf is placed with the raw
					// transformation and no scaling.
					loadedObject.TransformControl.SetTransform( transformation );
				}
			}

			if ( solidObject != null )
			{
				solidObject.TransformControl.SetTransform( transformation );
			}
		}

		/// <summary>
		/// Rebuilds the list with loaded materials first and then the frame material, recording the
		/// frame's index. doorFrameMatID keeps its old value, -1 at first, when the frame material
		/// is not an AECMaterial.
		/// </summary>
		private void UpdateVisualizationMaterials()
		{
			BaseDoorProperties doorProps = DoorProps;
			if ( doorProps == null ) return;

			visualizationMaterials.Clear();

			if ( loadedMaterials != null )
			{
				visualizationMaterials.AddRange( loadedMaterials );
			}

			AECMaterial aM = doorProps.FrameMaterial as AECMaterial;
			if ( aM != null )
			{
				aM.ResetVisuMaterialIndex();
				aM.UpdateVisuMaterials( visualizationMaterials );

				doorFrameMatID = aM.VisuMaterialIndex;
			}
		}

		/// <summary>
		/// Material id for the frame sweep faces and the match that gives nodes the frame texture
		/// transform. It stays -1 until a frame material is indexed.
		/// </summary>
		int doorFrameMatID = -1;

		/// <summary>
		/// Sweeps a frame profile along the opening contour, scaled to the current Width and
		/// Height. Does nothing for DoorFrameType.None or without a contour. Adds the result to
		/// solids.
		/// </summary>
		private void ConstructFrameSolid()
		{
			BaseDoorProperties doorProps = DoorProps;
			if ( doorProps.FrameType ==  DoorFrameType.None || elementContour == null )
			{
				return;
			}
			BaseOpeningProperties opProps = OpeningProps;
			double xTrans = 0;
			// A block frame is shifted across the wall to sit at the rabbet. For example, depth
			// 0.3, RabbetDepth 0.05 and FrameDepth 0.1 give 0.15 - 0.1 = 0.05 for an inside
			// rabbet.
			if ( doorProps.FrameType == DoorFrameType.Block && opProps != null )
			{
				switch ( opProps.RabbetType )
				{
					case RabbetType.None:
					case RabbetType.Inside:
					default:
					{
						xTrans = .5 * parentDepth - ( opProps.RabbetDepth + .5 * doorProps.FrameDepth );
					}
					break;

					case RabbetType.Outside:
					{
						xTrans = .5 * parentDepth - opProps.RabbetDepth + .5 * doorProps.FrameDepth;
					}
					break;
				}
			}

			BaseOpeningElementContour b = (BaseOpeningElementContour)elementContour.Clone();
			
			b.ScaleTo( Width, Height );

			Poly2 opProfile = b.GetPolygon();
			opProfile.Winding = Util.WindingRule.NegPositive;
		
			if ( !Util.NearZero( refNormalRotation ) )
			{
				opProfile.Rotate( refNormalRotation );
			}

			// Leaves the sweep path open by dropping edges that run toward negative x.
			RemoveReverseEdges( opProfile );

			Poly3 sweepPath = opProfile.Raise( Util.AxisType.Y, Plane.planeXZ );
			sweepPath.Closed = false;

			Poly3 opFrame = new Poly3();
			opFrame.Closed = true;
			switch ( doorProps.FrameType )
			{
				// Block profile: a FrameWidth by FrameDepth rectangle centred across the wall
				// axis.
				case DoorFrameType.Block:
				default:
				{
					int i = opFrame.Points.Add( new Vector3 (0, -0.5 * doorProps.FrameDepth, 0 ) );
					int j = opFrame.Points.Add( new Vector3 (doorProps.FrameWidth, -0.5 * doorProps.FrameDepth, 0 ) );
					int k = opFrame.Points.Add( new Vector3 (doorProps.FrameWidth, 0.5 * doorProps.FrameDepth, 0 ) );
					int l = opFrame.Points.Add( new Vector3 (0, 0.5 * doorProps.FrameDepth, 0 ) );
				}
				break;

				// Enclosing profile: a C shape spanning the wall depth plus FrameDepth on each
				// face. It reaches RevealDepth to one side of the path and FrameWidth to the
				// other.
				case DoorFrameType.Enclosing:
				{
					int i = opFrame.Points.Add( new Vector3 (0, -0.5 * parentDepth, 0 ) );
					int j = opFrame.Points.Add( new Vector3 (-doorProps.FrameWidth, -0.5 * parentDepth, 0 ) );
					int k = opFrame.Points.Add( new Vector3 (-doorProps.FrameWidth, -0.5 * parentDepth - doorProps.FrameDepth, 0 ) );
					int l = opFrame.Points.Add( new Vector3 (doorProps.RevealDepth, -0.5 * parentDepth - doorProps.FrameDepth, 0 ) );

					int m = opFrame.Points.Add( new Vector3 (doorProps.RevealDepth, 0.5 * parentDepth + doorProps.FrameDepth, 0 ) );
					int n = opFrame.Points.Add( new Vector3 (-doorProps.FrameWidth, 0.5 * parentDepth + doorProps.FrameDepth, 0 ) );
					int o = opFrame.Points.Add( new Vector3 (-doorProps.FrameWidth, 0.5 * parentDepth, 0 ) );
					int p = opFrame.Points.Add( new Vector3 (0, 0.5 * parentDepth, 0 ) );
				}
				break;
			}

			Solid opFrameSolid = new Solid();
			opFrameSolid.Sweep( opFrame, sweepPath, doorFrameMatID, doorFrameMatID, doorFrameMatID, -1 );
			// The texture orientation is taken from the first segment of the sweep path.
			opFrameSolid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers( sweepPath.Points[ 0 ], sweepPath.Points[ 1 ] );

			opFrameSolid.Translate( 0, xTrans, 0 );

			int index = solids.Add( opFrameSolid );
		}
		
		/// <summary>
		/// Replaces the solid group with new nodes built from every entry in solids. The frame
		/// material is locked first so disposing the old group doesn't release a material still in
		/// visualizationMaterials.
		/// </summary>
		private void ConstructOpeningSolid()
		{
			if ( solidObject != null )
			{
				if ( doorFrameMatID >= 0 )
				{
					if ( doorFrameMatID < visualizationMaterials.Count )
					{
						visualizationMaterials[doorFrameMatID].LockDispose = true;
					}
				}
				solidObject.LockDispose = false;
				SceneManager.DisposeSceneNode( solidObject );
				solidObject = null;
			}

			solidObject = SceneManager.CreateGroupNode();
			solidObject.GUID = ObjectGuid;

			foreach ( Solid vSolid in solids )
			{
				ISceneNode entityNode = vSolid.VisualizationObject( VisualizationMaterials );
				solidObject.AddChild( entityNode );
			}

			solidObject.Selectable = true;
			solidObject.LockDispose = true;
		}

		
		/// <summary>
		/// Removes every edge whose end x is below its start x; for a rectangular contour that is
		/// one of the two horizontal edges. The polygon is left unchanged when it has no edges or
		/// when no edge would remain.
		/// </summary>
		private void RemoveReverseEdges( Poly2 polygon )
		{
			if ( polygon.EdgeCount < 1 )
			{
				return;
			}
			Line2List lines = polygon.GetEdges();
			Line2List linesToBeRemoved = new Line2List();
			
			for ( int i = 0; i < lines.Count; i++ )
			{
				if ( lines[ i ].p2.x - lines[ i ].p1.x < 0 )
				{
					linesToBeRemoved.Add( lines[ i ] );
				}
			}
			foreach ( Line2 gL in linesToBeRemoved )
			{
				lines.Remove( gL );
			}
			Poly2 poly2WithoutLinesInReverseX = new Poly2( lines );
			if ( poly2WithoutLinesInReverseX.EdgeCount > 0 )
			{
				polygon.CopyValuesFrom( poly2WithoutLinesInReverseX );
			}
		}

		/// <summary>
		/// Does nothing before the visualization group exists; a new group gets its materials when
		/// GetVisualizationObject creates it.
		/// </summary>
		private void UpdateVisualizationObjectMaterials()
		{
			if ( visualizationObject == null )
			{
				return;
			}

			ApplyVisualizationMaterials( visualizationObject );
		}

		/// <summary>
		/// Walks the node tree depth-first. Each node whose SolidMaterialIndex lies inside
		/// visualizationMaterials copies that material; nodes using the frame index also take the
		/// frame texture transform. Indices out of range are skipped.
		/// </summary>
		private void ApplyVisualizationMaterials( ISceneNode node )
		{
			if ( node == null )
			{
				return;
			}

			if( node.SolidMaterialIndex >= 0 )
			{
				if ( node.SolidMaterialIndex < visualizationMaterials.Count )
				{
					node.Material.CopyFrom( visualizationMaterials[ node.SolidMaterialIndex ], false );
					if( node.SolidMaterialIndex == doorFrameMatID )
					{
						node.TextureTransform.CopyValuesFrom( DoorProps.FrameTexTransform );
					}
				}
			}

			for( int i = 0; i < node.ChildCount; i++ )
			{
				ApplyVisualizationMaterials( node.GetChild( i ) );
			}

		}

		#endregion

	}
}
