/*
 * Base for roof sub-elements that keeps their solid geometry, scene-graph visualization and
 * materials in step with property edits and with the roof tree above them. Dialog changes arrive
 * in OnAppliedData, which refreshes the shared visualizationMaterials list and then either
 * rebuilds the solids and the visualization object or only repaints the existing scene nodes
 * through ApplyPropertiesToSceneNode. RebuildTree climbs to the enclosing BaseRoofShape and
 * rebuilds surfaces there, or in its merge group, before rebuilding this element's solids. Move,
 * Rotate, Transform and RebuildTree log exceptions instead of passing them on, and view insertion
 * is skipped while no solids exist.
 */
using System;
using System.Diagnostics;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.AECPlus.Elements.Common;


using Brivelin.PrilaZo;
using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.Elements.Roof
{ 
	/// <summary>
	/// Concrete subclasses must supply Clone and CloneUndo. Properties are not held in a field;
	/// they are found by scanning the inherited property collections each time they are read.
	/// </summary>
	[Serializable]
	public abstract class AECRoofPartialElement : AECElement, IAECTreeElement, ISerializable
	{	
		public ToolMulti3D          multiTool3D          = null;	
		
		#region ctor/dtor

		public AECRoofPartialElement( Document doc) : base(doc)
		{
		}
		// Copy Constructor
		public AECRoofPartialElement(AECRoofPartialElement src) : base(src)
		{
		}

		// Used for deserialization
		public AECRoofPartialElement(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{ 
		}

		#endregion ctor/dtor

		#region operations

		/// <summary>
		/// Writes nothing beyond the base data, which matches the deserialization constructor
		/// reading nothing extra.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{				
			base.GetObjectData (info, context);
		}

		// no undo-entry necessary
		public override bool IsMutableBy(Modifications modification)
		{
			return false;
		}
		
		
		public abstract override object Clone();
		
		public abstract override object CloneUndo();

		/// <summary>
		/// Runs after dialog data is applied. Materials are refreshed first so that both the full
		/// rebuild and the repaint-only path use the current visualizationMaterials.
		/// </summary>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);


			// The refresh happens only when the roof partial properties are also AECProperties
			// with at least one material; otherwise the previous visualization materials stay in
			// place.
			AECProperties aecProps = BaseProps as AECProperties;
			if(aecProps != null)
				if(aecProps.Materials.Count>0)
					(aecProps).Materials.UpdateVisuMaterials(visualizationMaterials);

			// With no dialog arguments there is no reason to branch on, so the element takes the
			// full path: solids are rebuilt before the visualization object, because the new scene
			// node is created from those solids.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
			}
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
					// Apply keeps the current geometry and scene node and only pushes the material
					// and texture settings onto it; UpdateVisuObject does nothing if no scene node
					// exists yet.
					case Brivelin.CyGUI.Base.DialogChangeReason.Apply:
						UpdateVisuObject();
						break;

					// Ok rebuilds the geometry and replaces the scene node, so geometric property
					// changes also become visible.
					case Brivelin.CyGUI.Base.DialogChangeReason.Ok:
					{
						ConstructSolidGeometry();
						visualizationObject = CreateVisualizationObject();
					}
						break;

					// Defaults loading changes nothing visible, and any reason not listed here
					// also falls through the switch without a rebuild.
					case Brivelin.CyGUI.Base.DialogChangeReason.DefaultsLoading:
						break;
				}
			}
		}
		
		/// <summary>
		/// After the base restores references, the visualization materials are rebuilt from the AEC
		/// material list. Any exception is logged with its stack trace and swallowed, so a failed
		/// reconstruction leaves the old materials in place.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try 
			{
			base.OnReconstructReferences();
			AECProperties aecProps = this.GetAECProperties;
			if(aecProps != null)
				aecProps.Materials.UpdateVisuMaterials(visualizationMaterials);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}   
		}
		
		public override void OnReconstructSolidGeometry()
		{			
			base.OnReconstructSolidGeometry();
		}				
		
		/// <summary>
		/// The base move is wrapped so that a failure is logged and not thrown to the caller;
		/// Rotate and Transform follow the same pattern.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{	
			try
			{
				base.Move(translation,createUndoEntry);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}   
		}
		
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			try
			{
				base.Rotate(center, axis, angle, createUndoEntry);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}   
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			try 
			{
			base.Transform(matrix, createUndoEntry);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}   
		}
		
		/// <summary>
		/// The base insertion runs only when at least one solid and the face polygons exist;
		/// otherwise the element adds nothing to the 2D view. Insert3DRep uses the same guard.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (this.solids == null)
				return;
			if (solids.Count < 1)
				return;
			if (this.solidFacePolys == null)
				return;
			base.Insert2DRep (viewMan);
		}
		
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			if (this.solids == null)
				return;
			if (solids.Count < 1)
				return;
			if (this.solidFacePolys == null)
				return;
			base.Insert3DRep (viewMan);
		}

		/// <summary>
		/// Does nothing unless an ancestor is a BaseRoofShape. The data argument is only used to
		/// find a beam area that must be rebuilt as well.
		/// </summary>
		public virtual void RebuildTree(AECElement sender, object data)
		{
			try
			{
				BaseRoofShape shape = this.FindParent(  typeof(BaseRoofShape)) as BaseRoofShape;
				if (shape != null)
				{
					// When the shape's direct parent is a merge group, the whole group rebuilds
					// its surfaces so merged shapes stay consistent; otherwise only this shape
					// rebuilds.
					BaseRoofMergeGroup mergeGroup = shape.Parent as BaseRoofMergeGroup;
					if(mergeGroup != null)
						mergeGroup.RebuildSurfaces(false, true);
					else
						shape.RebuildSurfaces( false ); 

					BaseBeamArea beamArea;
					if((beamArea = data as BaseBeamArea) != null)
						beamArea.RebuildTree(null,null);

					// Solids are rebuilt last because they are built from the surfaces and beam
					// area that were just updated.
					ConstructSolidGeometry();	
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}		

	

		protected virtual void UpdateVisuObject()
		{
			if (visualizationObject == null)
				return;
			ApplyPropertiesToSceneNode(visualizationObject);
		}
	
		/// <summary>
		/// Walks the scene node and all its descendants, copying the material at each node's index
		/// together with this element's texture transform. A negative index or one past the list
		/// end leaves that node as it is; for example, index 2 with two materials is skipped, but
		/// its children are still visited.
		/// </summary>
		protected virtual void ApplyPropertiesToSceneNode(ISceneNode sceneNode)
		{
			if (sceneNode == null)
				return;
			if (sceneNode.SolidMaterialIndex >= 0)
			{
				if (sceneNode.SolidMaterialIndex < this.visualizationMaterials.Count)
				{
					sceneNode.Material.CopyFrom(visualizationMaterials[sceneNode.SolidMaterialIndex], false);
					sceneNode.TextureTransform.CopyValuesFrom(this.BaseProps.TextureTransform);
				}
			}
			for (int i = 0; i < sceneNode.ChildCount; ++i)
				this.ApplyPropertiesToSceneNode(sceneNode.GetChild(i));
		}
	
		#endregion

		#region visible properties
		/// <summary>
		/// Hides the base BaseProps and returns the first entry in objectProps that is roof partial
		/// properties, or null if there is none.
		/// </summary>
		public new AECRoofPartialProperties BaseProps
		{ 
			get {
				foreach (BaseProperties prop in this.objectProps)
				{
					AECRoofPartialProperties rfProps = prop as AECRoofPartialProperties;
					if (rfProps != null)
						return rfProps;
				}
				return null;
			}
		}

		/// <summary>
		/// Scans Properties, not objectProps, and returns the first AECProperties found, or null.
		/// </summary>
		public AECProperties GetAECProperties
		{ 
			get {
				foreach (BaseProperties prop in this.Properties)
				{
					AECProperties rfProps = prop as AECProperties;
					if (rfProps != null)
						return rfProps;
				}
				return null;
			}
		}
		

		#endregion visible properties
		
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);
		}
	}
}
