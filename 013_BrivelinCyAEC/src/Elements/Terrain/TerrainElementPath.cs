using System;
using System.Collections;
using System.Windows.Forms;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;
using Brivelin.CyAEC.Materials;
using System.Runtime.Serialization;
using System.Collections.Generic;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Summary description for TerrainElementPath.
	/// </summary>
	[Serializable]
	public class TerrainElementPath : BaseTerrainElement
	{
        /// <summary>
        /// Polygon produced by sweeping the path line to its width; rebuilt from properties and not
        /// serialized.
        /// </summary>
        private Poly3 outerPoly;
		/// <summary>
		/// Constructor for TerrainElementPath
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="defaultProperties">Default Properties</param>
		public TerrainElementPath(Document doc, TerrainElementPathProperties defaultProperties) : base(doc)
		{
			TerrainElementPathProperties properties = (TerrainElementPathProperties)defaultProperties.Clone();
			int index = objectProps.Add(properties);
			properties.Materials.CloneOrInstantiateVisuMaterials();
			properties.Material.UpdateVisuMaterials(visualizationMaterials);
			ConstructSolidGeometry();
		}		
		
		internal TerrainElementPath(TerrainElementPathProperties properties) : base((Brivelin.CyCore.Document)null) 
		{
			int index = objectProps.Add(properties);
			// Passes false, unlike the bed's matching constructor which passes true.
			properties.Materials.InstantiateVisuMaterials(false);
			properties.Material.UpdateVisuMaterials(visualizationMaterials);
			ConstructSolidGeometry();
		}

		/// <summary>
		/// Copy constructor for TerrainElementPath.
		/// </summary>
		/// <param name="source">Source to copy data</param>
		public TerrainElementPath(TerrainElementPath source) : base(source)
		{
			// Copied so geometry edits on the clone never touch the source; a null source outline
			// stays null.
			outerPoly = source.outerPoly == null ? null : new Poly3(source.outerPoly);
			Props.Material.UpdateVisuMaterials(visualizationMaterials);
		}

		/// <summary>
		/// Overridden constructor for serialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainElementPath(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}

		#region Public Methods

		/// <summary>
		/// OnAppliedData and visualization and geometry updates.
		/// </summary>
		/// <param name="eventArgs">Event args from event.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);
			// Material is refreshed on every apply, before geometry or visualization work.
			Props.Material.UpdateVisuMaterials(visualizationMaterials);

			// No dialog event data is treated as a full create.
			if( eventArgs == null || eventArgs.EventArgs == null )
			{
				// createObject
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
				return;
			}

			switch (eventArgs.EventArgs.Reason)
			{	
				// Incremental changes only update the existing visualization object and leave the
				// swept outline as it is.
				case DialogChangeReason.IncrementalAppliedData:
				{
					// Update
					UpdateVisualizationObject();
					break;
				}
				case DialogChangeReason.CreateObject:
				{
					// createObject
					ConstructSolidGeometry();
					visualizationObject = CreateVisualizationObject();
					break;
				}
				// Any other reason leaves geometry and visualization unchanged apart from the
				// material refresh.
				case DialogChangeReason.Any:
				default:
				{
					break;
				}
			}
		}

		/// <summary>
		/// 2D Representation of TerrainElementPath.
		/// </summary>
		/// <param name="viewMan">ViewManager to insert.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (viewMan is ViewManTopView)
			{
				// Insert the top view.
				Poly2 poly2 = new Poly2(ElementPolygon);
				// Closed is set on the 2D copy only, so outerPoly itself is left unchanged.
				poly2.Closed = true;
				// The outline is built in local coordinates, so the element transform is applied
				// to it for the plan; the bed inserts its Poly3 without doing this.
				poly2.Transform( transformation.Matrix );
				viewMan.InsertPoly2(this, poly2, 
					Props.LineProps, Props.FillProps,
					V2DObjectBehaviorFlags.CanMove |
					V2DObjectBehaviorFlags.CanResize |
					V2DObjectBehaviorFlags.CanSnap);				
			}
			else base.Insert2DRep(viewMan);
		}
		#endregion

		#region Public Property Page methods and Events

		/// <summary>
		/// 3D Representation of TerrainElementPath.
		/// </summary>
		/// <param name="viewMan">ViewManager to insert.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// MFC clone function for TerrainElementPath.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			TerrainElementPath cln = new TerrainElementPath(this);
			// A document copy needs a new identity, while CloneUndo keeps the GUID for undo
			// matching.
			cln.objectGuid = Guid.NewGuid();

			return cln;
		}

		/// <summary>
		/// Undo/Redo clone function for TerrainElementPath
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			TerrainElementPath cln = new TerrainElementPath(this);
			return cln;
		}

		/// <summary>
		/// Gets the type name of the object.
		/// </summary>
		/// <param name="nameCase">Name case for the type name.</param>
		/// <returns>Type name string.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Singular)
			{
				return ResourceHelper.GetString("STR_ELEM_TERRAIN_PATH");
			}
			else
			{
				return base.GetTypeName(nameCase);
			}
		}

		/// <summary>
		/// Prepares all property pages for the editbox
		/// </summary>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null) return null;
			args.PageDialog.Text = ResourceHelper.GetString("STR_COM_PROPDIALOG_PROPERTIES");

			IList list = AddDialogPages(args);
			args.PageDialog.DataEventHandling =
				PageEventHandlingType.ExternallyHandled |
				PageEventHandlingType.ForActiveObjectProperty;

			return list;
		}

		#endregion //Public Property Page methods and Events

		#region Update/Create/Destroy Visualization Object
		/// <summary>
		/// Gets the 3D visualization object.
		/// </summary>
		public override ISceneNode GetVisualizationObject()
		{
			return base.GetVisualizationObject();
		}
		#endregion //Update/Create/Destroy Visualization Object

		#region Geometry
		/// <summary>
		/// Construct the solid geometry that represents this object.
		/// </summary>
		public override void ConstructSolidGeometry ()
		{
			// Clear old geometry.
			ClearSolidGeometry();
			
			// discard visualization object since it will be re-created.
			if (visualizationObject != null)
			{
				// Passes false, where the bed passes true when disposing.
				DisposeVisualizationObject(false);
			}
			
			TerrainElementPathProperties props = Props as TerrainElementPathProperties;
			
			// Without path properties the previous outline stays in place.
			if (props == null) return;
			
			// Construct a polygon based on the poly3 path.
			this.outerPoly = TerrainMath.ExtrudePathToPolygon( Props.Poly, props.Width );
		}

		/// <summary>
		/// Resynchronize any transient individual references that may have become invalidated
		/// due the deserialization.
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}

		/// <summary>
		/// Resynchronize BaseSolid member references that may have been invalidated due to
		/// deserialization. (another extremely important method)
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			// The outline is not stored, so it is recomputed after loading.
			ConstructSolidGeometry();
		}
		#endregion //Geometry

		#region Properties
		/// <summary>
		/// Retrieves the current properties object for this document element.
		/// </summary>
		public TerrainElementPathProperties Props
		{
			get
			{
                return objectProps.GetTypedObject(typeof(TerrainElementPathProperties)) as TerrainElementPathProperties;
			}
		}
		#endregion //Properties

		#region ISerializable Members

		/// <summary>
		/// Serializes object to stream.
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		#endregion //ISerializable Members

		#region Public Properties
		
		#region ElementPolygon
		/// <summary>
		/// Gets the outline polygon of the path.
		/// </summary>
		public override Poly3 ElementPolygon
		{
			get
			{
				// Built lazily so callers get an outline on first access.
				if (outerPoly == null)
					ConstructSolidGeometry();
				return outerPoly;
			}
		}
		#endregion //ElementPolygon
		
		#region IArchHasTextureTransform implementation.
		/// <summary>
		/// Gets the floor texture transform.
		/// </summary>
		public override Transform3D TextureTransform 
		{
			get {return Props.TextureTransform;} 
		}

		#endregion //IArchHasTextureTransform implementation.

		#endregion //Public Properties
	}
}
