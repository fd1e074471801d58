/*
 * Builds a terrace element whose outline comes from a TerrainElementTerraceProperties object held
 * in the inherited property collection. ConstructSolidGeometry derives the outer polygon from that
 * outline, reversing a counter-clockwise outline on a copy, and ElementPolygon rebuilds it on
 * demand. Applying dialog data refreshes the visual materials, then rebuilds geometry or visuals
 * depending on the change reason. In the top view the outline is drawn as a closed, transformed 2D
 * polygon using the properties' line and fill styles.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Summary description for TerrainElementTerrace.
	/// </summary>
	[Serializable]
	public class TerrainElementTerrace : BaseTerrainElement
	{
		/// <summary>
		/// Derived from the properties polygon and not written by GetObjectData, so it is null
		/// after deserialization until the geometry is rebuilt.
		/// </summary>
		private Poly3		outerPoly;

		/// <summary>
		/// Clones the defaults so the element does not share them with the caller, then prepares
		/// the visual materials and builds the outline.
		/// </summary>
		public TerrainElementTerrace(Document doc, TerrainElementTerraceProperties defaultProperties) : base(doc)
		{
			TerrainElementTerraceProperties newProps	= (TerrainElementTerraceProperties) defaultProperties.Clone();
			int index																	= this.objectProps.Add(newProps);

			newProps.Materials.CloneOrInstantiateVisuMaterials();
			newProps.Material.UpdateVisuMaterials(this.visualizationMaterials);

			this.ConstructSolidGeometry();
		}

		/// <summary>
		/// Used by the properties' preview: the given object itself is added, not a clone as in the
		/// public constructor, and no document is attached.
		/// </summary>
		internal TerrainElementTerrace(TerrainElementTerraceProperties properties) : base((Brivelin.CyCore.Document)null)
		{
			int index	= this.objectProps.Add(properties);

			// use the already instantiated visual materials
			properties.Materials.InstantiateVisuMaterials(true);
			properties.Material.UpdateVisuMaterials(this.visualizationMaterials);
			this.ConstructSolidGeometry();
		}

		public TerrainElementTerrace(TerrainElementTerrace source) : base(source)
		{
			// A null source outline stays null; otherwise the copy gets its own polygon.
			this.outerPoly			= source.outerPoly == null ? null : new Poly3(source.outerPoly);
			this.Props.Material.UpdateVisuMaterials(this.visualizationMaterials);
		}

		protected TerrainElementTerrace(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}



		///////////////////////////////////////////////////////////////////////////
		// MeltaBexObject implementation ////////////////////////////////////////////

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			this.Props.Material.UpdateVisuMaterials(this.visualizationMaterials);

			// Without change details, geometry and visualization are both rebuilt. VisualsChanged
			// only updates the existing visualization, ValueChanged rebuilds both, and Reset or
			// any other reason does nothing beyond the material update above.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				this.ConstructSolidGeometry();
				this.visualizationObject	= this.CreateVisualizationObject();
			}
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
				case DialogChangeReason.VisualsChanged:
					this.UpdateVisualizationObject();
					break;
				case DialogChangeReason.ValueChanged:
					this.ConstructSolidGeometry();
					this.visualizationObject	= this.CreateVisualizationObject();
					break;
				case DialogChangeReason.Reset:
					break;
				}
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (viewMan is ViewManTopView)
			{
				// Works on a closed copy, so the element polygon itself is neither closed nor
				// moved by the element transformation.
				Poly2 tmpPoly	= new Poly2(this.ElementPolygon);
				tmpPoly.Closed	= true;
				tmpPoly.Transform(this.transformation.Matrix);

				viewMan.InsertPoly2(this, tmpPoly, this.Props.LineProps, this.Props.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Deletable | V2DObjectBehaviorFlags.Floor);
			}
			else
				base.Insert2DRep(viewMan);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override object Clone()
		{
			TerrainElementTerrace newTerrace	= new TerrainElementTerrace(this);
			// A normal clone gets a fresh GUID; CloneUndo below assigns none, so the undo copy
			// keeps whatever the copy constructor gives it.
			newTerrace.objectGuid							= Guid.NewGuid();

			return newTerrace;
		}

		public override object CloneUndo()
		{
			TerrainElementTerrace newTerrace	= new TerrainElementTerrace(this);

			return newTerrace;
		}



		///////////////////////////////////////////////////////////////////////////
		// ICyTypedName implementation ////////////////////////////////////////////

		public override string GetTypeName(TypeNameCase nameCase)
		{
			// Only the capitalized form is read from the resources; every other case uses the base
			// name.
			if (nameCase == TypeNameCase.Capitalized)
				return ResourceHelper.GetString(A.PP.L(23608));

			return base.GetTypeName(nameCase);
		}



		///////////////////////////////////////////////////////////////////////////
		// Dialog and visualization implementation ////////////////////////////////

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null)
				return null;

			// for overriden behavior
			args.PageDialog.Text				= ResourceHelper.GetString(A.PP.L(23487));
			IList dataPageInterfaces	= this.AddDialogPages(args);

			// Selects which page-dialog changes are passed on as data events.
			args.PageDialog.DataEventHandling	= PageEventHandlingType.NextChange | PageEventHandlingType.PreviousChange | PageEventHandlingType.ValueChanged | PageEventHandlingType.CustomDataEvents;

			return dataPageInterfaces;
		}

		public override ISceneNode GetVisualizationObject()
		{
			ISceneNode node = base.GetVisualizationObject();
			return node;
		}
		
		public override void ConstructSolidGeometry()
		{
			// Old geometry and the old visualization are discarded first. If no properties object
			// is found, the method stops and outerPoly keeps its previous value.
			this.ClearSolidGeometry();

			// dispose old visual representation first
			if (this.visualizationObject != null)
				this.DisposeVisualizationObject(true);

			TerrainElementTerraceProperties props	= this.Props;
			if (props == null)
				return;

			Poly3 poly		= props.Poly;
			// The clone keeps the properties polygon unchanged. For any other winding, outerPoly
			// is the properties instance itself, so later edits to that polygon show through.
			if (poly.Winding == Brivelin.CyMath.Util.WindingRule.CounterClockwise)
			{
				poly								= (Poly3) poly.Clone();
				poly.Revert();
			}

			this.outerPoly		= poly;
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			
			this.ConstructSolidGeometry();			
		}

		



		///////////////////////////////////////////////////////////////////////////
		// Properties /////////////////////////////////////////////////////////////

		public TerrainElementTerraceProperties Props
		{
			// Null when the collection holds no TerrainElementTerraceProperties object.
			get {return this.objectProps.GetTypedObject(typeof(TerrainElementTerraceProperties)) as TerrainElementTerraceProperties;}
		}



		///////////////////////////////////////////////////////////////////////////
		// ISerializable interface implementation /////////////////////////////

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		public override Poly3 ElementPolygon
		{
			get
			{
				// Built on first access when it is missing, for example after deserialization,
				// because outerPoly is not stored.
				if (this.outerPoly == null)
					this.ConstructSolidGeometry();

				return this.outerPoly;
			}
		}

		public override Transform3D TextureTransform
		{
			get
			{
				return this.Props.TextureTransform;
			}
		}
	}
}
