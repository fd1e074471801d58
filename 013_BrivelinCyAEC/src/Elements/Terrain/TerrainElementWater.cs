/*
 * Models a water terrain element, either a lake or a river, together with the properties object
 * that holds its editable data. The element registers a properties instance in objectProps and
 * derives its outline, outerPoly, from it. A lake uses the properties polygon itself, reoriented
 * if it is clockwise, and a river extrudes that polygon as a path by Width. The properties class
 * serializes its fields, reads and writes dialog defaults from a config category and the user
 * material store, and drives a 3D preview through an element that shares the properties object.
 * The properties must be registered before ConstructSolidGeometry runs, because BuildOuterPoly
 * reads Props and leaves outerPoly untouched when Props is null.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex;
using Brivelin.CyAEC.Materials;


namespace Brivelin.CyAEC.Elements.Terrain
{
	#region TerrainElementWater
	/// <summary>
	/// Terrain element whose only 2D top-view representation is its outline polygon; it inserts
	/// nothing in 3D views.
	/// </summary>
	[Serializable()]
	public class TerrainElementWater : BaseTerrainElement
	{
		#region Fields
		/// <summary>
		/// Cached outline, null until BuildOuterPoly runs; for a non-clockwise lake this is the
		/// very Poly3 instance held by the properties, not a copy.
		/// </summary>
		private Poly3 outerPoly;
		#endregion Fields



		#region Constructors
		public TerrainElementWater( Document doc, TerrainElementWaterProperties defaultProperties ) : base( doc ) 
		{
			// The defaults are cloned so the new element does not share them; its materials are
			// cloned or instantiated before the element's visualization materials are filled from
			// them.
			TerrainElementWaterProperties properties = (TerrainElementWaterProperties)defaultProperties.Clone();
			int index = objectProps.Add( properties );

			properties.Materials.CloneOrInstantiateVisuMaterials();
			properties.Material.UpdateVisuMaterials( visualizationMaterials );

			// Called only after the properties are registered, since BuildOuterPoly reads Props.
			ConstructSolidGeometry();
		}

		/// <summary>
		/// For internal (i.e. AEC library) use only! The new object contains a reference to
		/// the specified properties, which are probably a 'default properties' object.
		/// </summary>
		/// <param name="defaultProperties"></param>
		internal TerrainElementWater( TerrainElementWaterProperties defaultProperties ) : base((Brivelin.CyCore.Document)null)
		{
			// The passed object itself is registered, not a copy, so later edits to it are seen by
			// this element; CreatePreviewObject uses this path with its own properties.
			int index = objectProps.Add( defaultProperties );

			defaultProperties.Materials.InstantiateVisuMaterials( true );
			defaultProperties.Material.UpdateVisuMaterials( visualizationMaterials );

			ConstructSolidGeometry();
		}

		public TerrainElementWater( TerrainElementWater source ) : base( source )
		{
			// The outline is copied into a new Poly3 so the clone's cached geometry is independent
			// of the source.
			outerPoly = source.outerPoly == null ? null : new Poly3( source.outerPoly );
			Props.Material.UpdateVisuMaterials( this.visualizationMaterials );
		}
		#endregion Constructors



		#region Serialization
		/// <summary>
		/// The constructor required for serialization. If a class is made serializable, its subclasses
		/// have to be made serializable, too. One way to do this is to implement a constructor with the
		/// serialization parameters.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainElementWater( SerializationInfo info, StreamingContext context ) : base( info, context ) { }
		#endregion Serialization



		#region 2D stuff
		public override void Insert2DRep( ViewMan2D viewMan )
		{
			//--- TopView ------------------------------------------ 
			if( viewMan is ViewManTopView )
			{
				// ElementPolygon builds the outline on demand; the copy is closed and moved to
				// world space by the element's transformation before insertion.
				Poly2 poly2D = new Poly2( ElementPolygon );
				poly2D.Closed = true;
				poly2D.Transform( transformation.Matrix );
				viewMan.InsertPoly2( this, poly2D, Props.LineProps, Props.FillProps, V2DObjectBehaviorFlags.HasDimensions|V2DObjectBehaviorFlags.IsDynamic|V2DObjectBehaviorFlags.IsSnappable );
			}
			else
			//--- Other 2D views ----------------------------------- 
			{
				base.Insert2DRep( viewMan );
			}
		}
		#endregion 2D stuff



		#region 3D stuff
		/// <summary>
		/// No 3D representation is added for water elements.
		/// </summary>
		public override void Insert3DRep( ViewMan3D viewMan ) { }
		#endregion 3D stuff


		#region Internal properties and methods
		/// <summary>
		/// Lake treats the properties polygon as the outline; River treats it as a path that is
		/// widened by Width.
		/// </summary>
		public enum Style { Lake = 0, River = 1 }
		public TerrainElementWaterProperties Props
		{
			// Returns null when no TerrainElementWaterProperties object is registered;
			// BuildOuterPoly guards against that.
			get{ return objectProps.GetTypedObject( typeof( TerrainElementWaterProperties ) ) as TerrainElementWaterProperties; }
		}
		#endregion Internal properties and methods



		#region BodyObject overrides
		public override object Clone()
		{
			// Unlike CloneUndo, a copy made through Clone is given a fresh objectGuid.
			return new TerrainElementWater( this ){ objectGuid=Guid.NewGuid() };
		}

		public override object CloneUndo()
		{
			return new TerrainElementWater( this );
		}

		/// <summary>
		/// With no change reason the geometry and visualization are fully rebuilt; ApplyData only
		/// rebuilds the outline and updates the existing visualization; CreateObject rebuilds
		/// fully; Cancel and other reasons do nothing beyond refreshing materials.
		/// </summary>
		protected override void OnAppliedData( AppliedDataEventArgs eventArgs )
		{
			base.OnAppliedData( eventArgs );

			//--- Update visualization materials ------------------- 
			Props.Material.UpdateVisuMaterials( visualizationMaterials );

			//--- Reconstruct solid geometry if needed ------------- 
			if( eventArgs == null || eventArgs.EventArgs == null )
			{
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
			}
			else
			{
				switch( eventArgs.EventArgs.Reason )
				{
					// Applying data rebuilds outerPoly and updates the existing visualization.
					case DialogChangeReason.ApplyData:
						BuildOuterPoly();
						UpdateVisualizationObject();
						break;

					case DialogChangeReason.Cancel:
						break;

					case DialogChangeReason.CreateObject:
						ConstructSolidGeometry();
						visualizationObject = CreateVisualizationObject();
						break;

					default:
						break;
				}
			}
		}

		public override string GetTypeName( TypeNameCase nameCase )
		{
			if( nameCase == TypeNameCase.Title )
				return ResourceHelper.GetString( ResourceTable.Ids.TerrainElementWater );

			return base.GetTypeName( nameCase );
		}

		public override IList PreparePageDialog( CyDialogPageArgs args )
		{
			// Without arguments no dialog pages are prepared and null is returned.
			if( args == null ) return null;

			args.PageDialog.Text = ResourceHelper.GetString( ResourceTable.Ids.EditKindOfBody );

			// Prepare internal page
			IList internalPages = AddDialogPages( args );

			// Handled event types
			args.PageDialog.DataEventHandling = PageEventHandlingType.ApplyDataChanged|PageEventHandlingType.Visibility;

			// Return base list of page dialogs
			return internalPages;
		}

		public override ISceneNode GetVisualizationObject()
		{
			return base.GetVisualizationObject();
		}
		#endregion BodyObject overrides



		#region AECHandler overrides
		//================================================================= 
		// AECHandler overrides 
		//================================================================= 
		public override void ConstructSolidGeometry()
		{
			// ConstructSolidGeometry is called from the constructor
			// so we have to check if visObj is initialized yet.
			base.ClearSolidGeometry();
			// The visualization is disposed here because it would no longer match the rebuilt
			// outline; callers that need one create it again afterwards.
			if( visualizationObject != null )
				DisposeVisualizationObject( true );

			BuildOuterPoly();
		}

		private void BuildOuterPoly()
		{
			TerrainElementWaterProperties properties = Props;
			// With no registered properties the previous outerPoly is kept unchanged.
			if( properties == null ) return;
			if( Props.Style == TerrainElementWater.Style.Lake )
			{
				Poly3 poly3 = properties.Poly;
				// A clockwise polygon is reversed on a clone so the polygon in the properties
				// keeps its winding.
				if( poly3.Winding == Brivelin.CyMath.Util.WindingRule.Clockwise ) 
				{ 
					poly3 = (Poly3)poly3.Clone();
					poly3.Revert();
				}
				outerPoly = poly3;
			}
			else
			{
				// For a river the path is extruded by properties.Width into a closed outline; for
				// example, the default width is 1.0.
				outerPoly = TerrainMath.ExtrudePathToPolygon( Props.Poly, properties.Width );
			}
		}
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			
			// Runs after the base reconstruction so the outline is rebuilt last.
			ConstructSolidGeometry();
		}
		#endregion AECHandler overrides

		#region ISerializable Members
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );
		}
		#endregion ISerializable Members

		#region ITerrainElement Members
		public override Poly3 ElementPolygon
		{
			get
			{
				// den polygon konstruieren falls er null ist
				if( outerPoly == null )
				{
					// Lazy rebuild; note that ConstructSolidGeometry also disposes any current
					// visualization, and the result can still be null if no properties are
					// registered.
					ConstructSolidGeometry();
				}

				return outerPoly;
			}
		}

		public override Transform3D TextureTransform
		{
			get
			{
				// The texture transform is owned by the properties, so changes there apply
				// immediately.
				return Props.TextureTransform;
			}
		}
		#endregion ITerrainElement Members
	}
	#endregion TerrainElementWater



	#region TerrainElementWaterProperties
	/// <summary>
	/// Editable data of a water element: polygon, style, width, line and fill styling, texture
	/// transform and the dialog preview state.
	/// </summary>
	[Serializable()]
	public class TerrainElementWaterProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Fields
		private Poly3 poly;
		private TerrainElementWater.Style style;
		private double width;
		/// <summary>
		/// The preview fields are neither serialized nor copied by the copy constructor, so each
		/// properties object keeps its own preview.
		/// </summary>
		private Preview.BrivelinPreview preview3D;
		private TerrainElementWater previewObject;

		private LineProperties lineProps;
		private FillProperties fillProps;
		
		/// <summary>
		/// Copied by the copy constructor and CopyValuesTo but not written by GetObjectData, so it
		/// is false after deserialization.
		/// </summary>
		private bool editInDialog;
		private Transform3D texTransform;
		#endregion Fields



		#region Constructors
		/// <summary>
		/// Default shape is a rectangle 2 units wide and 3 units tall centred on the origin, with
		/// no default materials because it chains to this(false).
		/// </summary>
		public TerrainElementWaterProperties() : this( false )
		{
			// Create inital rectangle in local coordinates.
			poly.Points.Add( new Vector3( -1, 1.5, 0 ) ); 
			poly.Points.Add( new Vector3(  1, 1.5, 0 ) );
			poly.Points.Add( new Vector3(  1,-1.5, 0 ) );
			poly.Points.Add( new Vector3( -1,-1.5, 0 ) );
		}

		/// <summary>
		/// Defaults: a Lake of width 1.0 with default line style and empty fill; texTransform is
		/// added to texTransformList so TextureTransformList exposes it.
		/// </summary>
		public TerrainElementWaterProperties( bool createDefaultMaterials ) : base( typeof( TerrainElementWater ), 0 )
		{
			poly = new Poly3();
			style = TerrainElementWater.Style.Lake;
			width = 1.0;
			preview3D = null;
			previewObject = null;

			lineProps = new LineProperties( LineProperties.Default );
			fillProps = new FillProperties( FillProperties.Empty );

			editInDialog = false;

        	texTransform = new Transform3D();
			// texTransformList is a field initializer, so it already exists when any constructor
			// body runs.
			texTransformList.Add(texTransform);

            if( createDefaultMaterials ) 
				CreateDefaultMaterials();
		}

		public TerrainElementWaterProperties( TerrainElementWaterProperties source ) : base( source )
		{
			if( source == null )
				throw new BaseArgumentNullException( "source", "TerrainElementProperties.Constructors.1" );

			// Polygon, styling and texture transform are deep-copied; preview3D and previewObject
			// stay null in the copy.
			poly = (Poly3)source.poly.Clone();
			style = source.style;
			width = source.width;

			lineProps = new LineProperties( source.lineProps );
			fillProps = new FillProperties( source.fillProps );

			editInDialog = source.editInDialog;

			texTransform = new Transform3D(source.texTransform);
			texTransformList.Add(texTransform);
		}

		#endregion Constructors



		#region Serialization
		/// <summary>
		/// The constructor required for serialization. If a class is made serializable, its subclasses
		/// have to be made serializable, too. One way to do this is to implement a constructor with the
		/// serialization parameters.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainElementWaterProperties( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			// Keys must match those written in GetObjectData; editInDialog and the preview fields
			// are not restored here.
			poly = (Poly3)				info.GetValue( "poly", typeof( Poly3 ) );
			style = (TerrainElementWater.Style)	info.GetValue( "style", typeof( TerrainElementWater.Style ) );
			width = (double)			info.GetValue( "width", typeof( double ) );
			
			lineProps = (LineProperties)		info.GetValue( "lineProps", typeof( LineProperties ) );
			fillProps = (FillProperties)		info.GetValue( "fillProps", typeof( FillProperties ) );

			// Load textransform from stream and add it
            texTransform = (Transform3D)info.GetValue("texTransform", typeof(Transform3D));
            // The deserialized transform is registered in the list just as in the other
            // constructors.
            texTransformList.Add(texTransform);
		}
		#endregion Serialization



		#region CyDialog overrides
		public override void CopyValuesTo( CyDialogData destination )
		{
			if( destination == null )
				throw new BaseArgumentNullException( "destination" );
			// Copying onto itself is a no-op.
			if( destination == this )
				return;
			
			TerrainElementWaterProperties targetProperties = destination as TerrainElementWaterProperties;
			// Only another TerrainElementWaterProperties is accepted as a target.
			if( targetProperties == null )
				throw new BaseArgumentException( "TerrainElementWaterProperties.CopyValuesTo.1", "destination" );

			base.CopyValuesTo( destination );

			// Line, fill and texture values are copied into the target's existing objects rather
			// than replacing them, so the entry in its texTransformList stays the same instance.
			targetProperties.poly = (Poly3)poly.Clone();
			targetProperties.style = style;
			targetProperties.width = width;

			lineProps.CopyValuesTo( targetProperties.lineProps );
			fillProps.CopyValuesTo( targetProperties.fillProps );

			targetProperties.editInDialog = editInDialog;
            texTransform.CopyValuesTo(targetProperties.texTransform );
        }
		#endregion CyDialog overrides



		#region ICyDialogPageProvider Members
		/// <summary>
		/// Contributes no pages of its own; it only fires the adding and added events with the same
		/// arguments and always returns true.
		/// </summary>
		public bool AddDialogPages( CyDialogPageArgs args )
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs( args );

			// Add 'before' pages
			FireAddingDialogPages( eventArgs );

			// Add 'after' pages
			FireAddedDialogPages( eventArgs );

			return true;
		}
		#endregion ICyDialogPageProvider Members



		#region IDialogDefaultsProvider Members
		/// <summary>
		/// Missing options fall back to the identity matrix and a width of 1.0; the material comes
		/// from the user store or else the default empty material. A null category returns false,
		/// but a default material is still created when the list is empty.
		/// </summary>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			bool returnValue = true;

			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category != null )
			{
				// Texture transformation
				CyConfigOption option = category.Options[ "texTransform" ];
                if (option != null && option.Value != null)
                {
                    // The stored option value is cast directly to Matrix4.
                    Matrix4 m = (Matrix4)option.Value;
                    texTransform.Matrix = m;
                }
                else
                {
                    texTransform.Matrix = Matrix4.identityMatrix;
                }

                
				// Width
				option = category.Options[ "width" ];
				if( option != null && option.Value != null ) width = (double)option.Value;
				else width = 1.0;

				// Line properties
				lineProps.ReadDefaults( eventArgs );

				// Fill properties
				fillProps.ReadDefaults( eventArgs );

				// Materials
				AECMaterial material = AECManager.UserMaterials[ UniqueTypeDescription, 0, 0 ];
				if( material == null ) // read some other user element settings
					material = AECManager.MaterialDatabase.CreateMaterial( AECManager.MaterialDatabase.GetDefaultMaterialName( "EmptyAECMaterial.1" ), false, true ); 							
				// A found material replaces all current materials, whose visualization materials
				// are disposed first.
				if( material != null ) 
				{
					DisposeAndClearMaterials();
					int index = materials.Add( material );
				}
			}
			else returnValue = false;

			// if there are no defaults create some test material since we need there at least one
			if( materials.Count == 0 ) CreateDefaultMaterials();

			return returnValue;
		}

		/// <summary>
		/// Stores texture matrix, width, line and fill styles, and the first material under the
		/// same key ReadDefaults looks up; the result is whether the configuration persisted its
		/// changes.
		/// </summary>
		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category == null ) return false;

			// Texture transformation
            CyConfigOption option = category.Options["texTransform", true];
			if( option != null ) option.Value = texTransform.Matrix;
           
			
			// Width
			option = category.Options[ "width", true ];
			if( option != null ) option.Value = width;

			// Line properties
			lineProps.WriteDefaults( eventArgs );

			// Fill properties
			fillProps.WriteDefaults( eventArgs );

			// Materials
			AECManager.UserMaterials.Add( new AECMaterialContainerElement( UniqueTypeDescription, 0, 0, materials[ 0 ] as AECMaterial ) );
			AECManager.UserMaterials.Write();

			return category.Configuration.PersistChanges();
		}
		#endregion IDialogDefaultsProvider Members



		#region IDialogPreviewProvider Members
		/// <summary>
		/// Set by the dialog; the preview methods do nothing while it is null.
		/// </summary>
		public Preview.BrivelinPreview Preview3D
		{
			get{ return preview3D; }
			set{ preview3D = value; }
		}
		public object PreviewObject
		{
			get{ return previewObject; }
		}
		#endregion IDialogPreviewProvider Members
		/// <summary>
		/// Returns the same instance that is registered in TextureTransformList.
		/// </summary>
		public Transform3D TextureTransform
		{
			get{ return texTransform; }
		}
		#region Internal properties and methods
		/// <summary>
		/// Each constructor adds its texTransform, so the list holds that one transform.
		/// </summary>
		private CyMath.Collections.Transform3DList texTransformList = new CyMath.Collections.Transform3DList();
		/// <summary>
		/// Replacing the polygon does not update an element's outline until its geometry is
		/// rebuilt.
		/// </summary>
		public Poly3 Poly
		{
			get{ return poly; }
			set{ poly = value; }
		}
		public TerrainElementWater.Style Style
		{
			get{ return style; }
			set{ style = value; }
		}
		public double Width
		{
			get{ return width; }
			set{ width = value; }
		}

		public LineProperties LineProps
		{
			get{ return lineProps; }
		}
		public FillProperties FillProps
		{
			get{ return fillProps; }
		}

		public bool EditInDialog
		{
			get{ return editInDialog; }
			set{ editInDialog = value; }
		}

		public override CyMath.Collections.Transform3DList TextureTransformList
		{
			get{ return texTransformList; }
		}

		/// <summary>
		/// Falls back to AECMaterial.Default when the list is empty, so callers never get null from
		/// an empty list.
		/// </summary>
		public IAECMaterial Material
		{
			get
			{
				if( Materials.Count > 0 ) return Materials[0];
				else return AECMaterial.Default;
			}
		}

		/// <summary>
		/// The preview element is built once from this object itself and so follows later edits; on
		/// each call the scene is cleared and a fresh visualization added.
		/// </summary>
		public void CreatePreviewObject()
		{
			if( preview3D != null )
			{
				if( previewObject == null ) 
					previewObject = new TerrainElementWater( this );

				// Ensure all controls are visible for proper resulution calculation; needs
				// to be done in this way because Show()/Hide() might check visibility of other parents
				// or controls. Otherwise there could be crashes due to field assertion.
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject( previewObject.CreateVisualizationObject() );
				preview3D.ShowAll();
			}
		}
		/// <summary>
		/// An existing preview element is updated through ApplyDataToObject; the scene itself is
		/// only replaced when the change reason is CreateObject.
		/// </summary>
		public void UpdatePreviewObject( CyDialogChangeEventArgs eventArgs )
		{
			if( preview3D != null )
			{
				if( previewObject == null ) previewObject = new TerrainElementWater( this );
				else
				{
					bool handled = previewObject.ApplyDataToObject( this, eventArgs );
				}

				if( eventArgs.Reason == DialogChangeReason.CreateObject )
				{
					// Preview renders only when it is visible; so for the moment added scene will appear in preview when the dialog
					// is initialized; workaround needed for proper initial update
					preview3D.Scene.ClearScene();
					preview3D.Scene.AddObject( previewObject.GetVisualizationObject() );
					preview3D.ShowAll();  // Needed to 'update' the visible area to fit the preview window
					preview3D.Refresh();
				}
			}
		}
		#endregion Internal properties and methods



		#region ICloneable Members
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone has no preview.
			return new TerrainElementWaterProperties( this );
		}
		#endregion ICloneable Members



		#region ISerializable Members
		/// <summary>
		/// Writes the keys read by the serialization constructor; editInDialog and the preview are
		/// not stored.
		/// </summary>
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );

			info.AddValue( "poly", poly );
			info.AddValue( "style", style );
			info.AddValue( "width", width );

			info.AddValue( "lineProps", lineProps );
			info.AddValue( "fillProps", fillProps );

            info.AddValue("texTransform", texTransform);
		}
		#endregion ISerializable Members

		/// <summary>
		/// Existing materials have their visualization materials disposed before the list is
		/// cleared; if the database returns no material the list stays empty.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			if( materials.Count > 0 )
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

			AECMaterial material = AECManager.MaterialDatabase.CreateMaterial( AECManager.MaterialDatabase.GetDefaultMaterialName("EmptyAECMaterial.1"), false, true );
			if( material != null )
			{
				int index = materials.Add( material );
			}
		}
	}
	#endregion TerrainElementWaterProperties
}
