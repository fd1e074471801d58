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
	/// Summary description for TerrainElementBed.
	/// </summary>
	[Serializable]
	public class TerrainElementBed : BaseTerrainElement
	{
		/// <summary>
		/// Outline in counter-clockwise order, derived from Props.Poly by ConstructSolidGeometry;
		/// it may be the properties' own polygon rather than a copy when that was already
		/// counter-clockwise.
		/// </summary>
		private Poly3 outerPoly;
		/// <summary>
		/// Constructor for TerrainElementBed
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="defaultProperties">Default Properties</param>
		public TerrainElementBed(Document doc, TerrainElementBedProperties defaultProperties) : base(doc)
		{
			// The element works on a clone, so later edits to the dialog defaults do not reach
			// this element and the reverse.
			TerrainElementBedProperties properties = (TerrainElementBedProperties)defaultProperties.Clone();
			int index = objectProps.Add(properties);
			// The clone's materials get their own visualization materials before the first
			// material is pushed into this element's visualization set.
			properties.Materials.CloneOrInstantiateVisuMaterials();
			properties.Material.UpdateVisuMaterials(visualizationMaterials);
			ConstructSolidGeometry();
		}		
		
		/// <summary>
		/// Takes the properties object itself without cloning; the dialog preview uses this so the
		/// preview follows the live dialog data.
		/// </summary>
		internal TerrainElementBed(TerrainElementBedProperties properties) : base((Brivelin.CyCore.Document)null) 
		{
			int index = objectProps.Add(properties);
			// The preview path instantiates visualization materials with true, while the path
			// element's matching constructor passes false.
			properties.Materials.InstantiateVisuMaterials(true);
			properties.Material.UpdateVisuMaterials(visualizationMaterials);
			ConstructSolidGeometry();
		}

		/// <summary>
		/// Copy constructor for TerrainElementBed.
		/// </summary>
		/// <param name="source">Source to copy data</param>
		public TerrainElementBed(TerrainElementBed source) : base(source)
		{
			// The outline is copied so that moving or reverting one element's polygon leaves the
			// source untouched; a null source outline stays null.
			outerPoly = source.outerPoly == null ? null : new Poly3(source.outerPoly);
			Props.Material.UpdateVisuMaterials(visualizationMaterials);
		}

		/// <summary>
		/// Overridden constructor for serialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainElementBed(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}

		#region Public Methods
		/// <summary>
		/// 2D Representation of TerrainElementBed.
		/// </summary>
		/// <param name="viewMan">ViewManager to insert.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (viewMan is ViewManTopView)
			{
				// Insert the top view.
				Poly3 poly3 = new Poly3(ElementPolygon);
				// Set on a copy so the stored outline keeps its own Closed flag; the plan always
				// shows the bed as a closed area.
				poly3.Closed = true;
				viewMan.InsertPoly3(this, poly3, 
					Props.LineProps, Props.FillProps,
					V2DObjectBehaviorFlags.CanMove |
					V2DObjectBehaviorFlags.CanResize |
					V2DObjectBehaviorFlags.CanSnap);
			}
			else base.Insert2DRep(viewMan);
		}

		/// <summary>
		/// 3D Representation of TerrainElementBed.
		/// </summary>
		/// <param name="viewMan">ViewManager to insert.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// MFC clone function for TerrainElementBed.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			TerrainElementBed cln = new TerrainElementBed(this);
			// A copy placed in the document needs its own identity, unlike CloneUndo, which keeps
			// the GUID so undo can match the object again.
			cln.objectGuid = Guid.NewGuid();

			return cln;
		}

		/// <summary>
		/// Undo/Redo clone function for TerrainElementBed
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			TerrainElementBed cln = new TerrainElementBed(this);
			return cln;
		}

		/// <summary>
		/// OnAppliedData and visualization and geometry updates.
		/// </summary>
		/// <param name="eventArgs">Event args from event.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);
			// Material is refreshed on every apply, whatever the reason, before any geometry or
			// visualization is rebuilt.
			Props.Material.UpdateVisuMaterials(visualizationMaterials);

			// No dialog event data is treated as a full create, so geometry and the visualization
			// object are always rebuilt in that case.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				// createObject
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
				return;
			}

			switch (eventArgs.EventArgs.Reason)
			{	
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
				// Any other reason changes neither geometry nor visualization beyond the material
				// refresh above.
				case DialogChangeReason.Any:
				default:
				{
					break;
				}
			}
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
				return ResourceHelper.GetString("STR_COMELEM_BED");
			}
			else
			{
				return base.GetTypeName(nameCase);
			}
		}
		#endregion //Public Methods

		#region Public Property Page Methods and Events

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

		#endregion //Public Property Page Methods and Events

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
				// Disposed before the outline changes, so an old scene node never shows outdated
				// geometry.
				DisposeVisualizationObject(true);
			}
			
			TerrainElementBedProperties props = Props as TerrainElementBedProperties;
			
			// Without bed properties the old outline stays in place.
			if (props == null) return;
			
			Poly3 outerPoly3 = props.Poly;
			
			// Ensure correct winding for planar poly3
			if ( outerPoly3.Winding == Brivelin.CyMath.Util.WindingRule.Clockwise)
			{
				// The properties polygon is cloned before reverting so the user's stored point
				// order is left unchanged; only the element's copy is flipped.
				outerPoly3 = outerPoly3.Clone() as Poly3;
				outerPoly3.Revert();
			}

			// A polygon that is already counter-clockwise is stored by reference and shared with
			// the properties.
			this.outerPoly = outerPoly3;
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
			// The outline is not serialized with the element, so it is rebuilt from the properties
			// after loading.
			ConstructSolidGeometry();
		}
		#endregion //Geometry

		#region Properties
		/// <summary>
		/// Retrieves the current properties object for this document element.
		/// </summary>
		public TerrainElementBedProperties Props
		{
			get
			{
				return objectProps.GetTypedObject(typeof(TerrainElementBedProperties)) as TerrainElementBedProperties;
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
		public override Poly3 ElementPolygon
		{
			get
			{
				// Built lazily on first use so callers never get null while properties are
				// present.
				if (outerPoly == null)
					ConstructSolidGeometry();
				return outerPoly;
			}
		}
		#endregion //ElementPolygon
		
		#region TextureTransform
		public override Transform3D TextureTransform 
		{
			get 
			{
				return Props.TextureTransform;
			}
		}
		#endregion //TextureTransform
		#endregion //Public Properties
	}
}
