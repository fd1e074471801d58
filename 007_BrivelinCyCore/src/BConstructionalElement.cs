using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore
{
	/// <summary>
	/// Base class for constructional elements (which use the Solid capabilities of cyStructure).
	/// This base class provides all functionality which is needed to create various new bar types.
	/// </summary>
	[Serializable]
	public abstract class BConstructionalElement : BaseObject, IToggleOffsetProvider
	{
		#region fields
		/// <summary>
		/// Every solid listed here is disposed together with this element and by
		/// ClearSolidGeometry, so the list owns its solids.
		/// </summary>
		protected SolidCollList solids;    // one bar can consist of multiple solids, e.g. the haunch construction
		/// <summary>
		/// Cached face outlines for non-section 2D views. They are filled lazily from the solids
		/// and kept in step by Move, Rotate and Transform.
		/// </summary>
		protected Poly3ExList solidFacePolys;
		protected ISceneNode visualizationObject;
		protected MaterialList visualizationMaterials;

		private EventHandler _transparentVisualizationChanged;
		// Serializable field
		private GuidCollList materialGuids;
		private bool disposed = false;
		#endregion

		#region construction
		public BConstructionalElement(Document doc)
			: base(doc)
		{
			solids = new SolidCollList();
			solidFacePolys = new Poly3ExList();
			visualizationMaterials = new MaterialList();
		}

		/// <summary>
		/// The scene node is not copied. The copy builds its own node on first use, so disposing
		/// one element never disposes the other's node.
		/// </summary>
		public BConstructionalElement(BConstructionalElement source)
			: base(source)
		{
			if (source.solids != null)
				solids = source.solids.Copy();

			if (source.solidFacePolys != null)
				solidFacePolys = source.solidFacePolys.Copy();

			if (source.visualizationMaterials != null)
				visualizationMaterials = source.visualizationMaterials.Copy();

			visualizationObject = null;
		}

		/// <summary>
		/// visualizationMaterials stays unset here. It is built from materialGuids in
		/// OnReconstructReferences, which must run before any material or visualization access.
		/// </summary>
		protected BConstructionalElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			solids = new SolidCollList();
			solidFacePolys = new Poly3ExList();

			// cannot reference the visualization here as it is put in the manager and cannot be persisted separately
            materialGuids = (GuidCollList)info.GetValue("materialGuids", typeof(GuidCollList));
            visualizationObject = null;
		}
		#endregion

		#region methods
		public event EventHandler TransparentVisualizationChanged
		{
			add { _transparentVisualizationChanged += value; }
			remove { _transparentVisualizationChanged -= value; }
		}

		/// <summary>
		/// The disposed flag is set on every call, even when disposing is false, so a later call
		/// never releases the scene objects a second time.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!this.disposed)
				{
					if (disposing)
					{
						// dispose embedded visualization and all referring materials
						this.DisposeVisualizationObject(true /* dispose referring visualization materials */);

						// dispose visualization materials
						if (this.visualizationMaterials != null)
						{
							for (int i = 0; i < this.visualizationMaterials.Count; i++)
							{
								// the objects are created by the factory method so don't lock it for the first dispose
								if (this.visualizationMaterials[i] != null)
								{
									// Materials are held with LockDispose true while this element
									// uses them. It must be reset, or DisposeMaterial would leave
									// them alive.
									this.visualizationMaterials[i].LockDispose = false;
									SceneManager.DisposeMaterial(this.visualizationMaterials[i]);
									this.visualizationMaterials[i] = null;
								}
							}
							this.visualizationMaterials = null;
						}

						foreach (Solid solid in this.solids)
							solid.Dispose();
					}
				}
				this.disposed = true;
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		/// <summary>
		/// Performs necessary tasks after the BConstructionalElement has been modified.
		/// </summary>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>
		/// Performs necessary tasks before an object is deleted.
		/// </summary>
		/// <param name="createUndoEntry">If true, the deletion is registered for undo.</param>
		public override void Delete(bool createUndoEntry)
		{
			base.Delete(createUndoEntry);

			// The solids are disposed after the base deletion. The cached face outlines and the
			// scene node are left as they are.
			ClearSolidGeometry();
		}

		public override bool IsMutableBy(Modifications modification)
		{
			bool ok = true; // default, there are special cases (e.g. a separated fixed element) where this is not acceptable
			return ok;
		}

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// The base object moves first. The solids, the cached outlines and the scene node then
			// get the same offset, so all four stay aligned.
			base.Move(translation, createUndoEntry);

			foreach (Solid solid in this.solids)
				solid.Translate(translation);

			foreach (Poly3Ex poly in this.solidFacePolys)
				poly.Translate(translation);

			if (this.visualizationObject != null)
				this.visualizationObject.TransformControl.MoveBy(translation);
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);

			foreach (Solid solid in this.solids)
				solid.Rotate(center, axis, angle);

			foreach (Poly3Ex poly in this.solidFacePolys)
				poly.Rotate(center, axis, angle);

			if (this.visualizationObject != null)
				this.visualizationObject.TransformControl.Rotate(center, axis, angle);
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			base.Mirror(center, axis, createUndoEntry);
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			base.Mirror(plane, createUndoEntry);
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);

			foreach (Solid solid in this.solids)
				solid.Transform(matrix);

			foreach (Poly3Ex poly in this.solidFacePolys)
				poly.Transform(matrix);

			if (this.visualizationObject != null)
			{
				// The node's transform is read, combined with the matrix and written back through
				// SetTransform.
				Transform3D trans = this.visualizationObject.TransformControl.GetTransform();
				trans.Transform(matrix);
				this.visualizationObject.TransformControl.SetTransform(trans);
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// Plan views get a hatched fill. Every other view uses the default fill.
				FillProperties fillProperties =  viewMan is ViewManTopView ?
					FillProperties.DefaultHatch : FillProperties.Default;

				this.InsertSolid2DRep(
					viewMan,
					LineProperties.Default,
					fillProperties);
			}
			catch (Exception error)
			{
				Logging.Log(this, ">>> BConstructionalElement.Insert2DRep", error.StackTrace, LoggingType.ExceptionCaught);
			}
		}

		/// <summary>
		/// Fügt alle Linien der Seite- bzw. Ansichts-Projektion als 2D-Rep in den übergebenen ViewMan ein.
		/// </summary>
		/// <param name="viewMan">2D ViewManager, der die Geometrie aufnimmt</param>
		/// <param name="lineProperties">Linienmerkmale für die 2D-Repräsentation</param>
		/// <param name="fillProperties">Füllmerkmale für die 2D-Repräsentation</param>
		/// <remarks>
		/// Soll die 2D-Repräsentation als Ganzes ausgegeben werden, so wird ein ViewManTopView bzw. ein ViewManSection
		/// oder ViewManElevation benötigt. Normale 2D-ViewManager behandeln jede eingefügte Linie oder Polygon als eine
		/// eigenständige graphische Entität. Ein ViewManSection dagegen verwaltet die einzelnen Linien in einem Solid
		/// als eine Gruppe.
		/// </remarks>
		public virtual void InsertSolid2DRep(ViewMan2D viewMan, LineProperties lineProperties, FillProperties fillProperties)
		{
			try
			{
				// A section manager groups each solid's lines as one entity and takes a per-solid
				// fill from its material. Other managers get the individual face outlines.
				ViewManSection section = viewMan as ViewManSection;

				if (section != null)
				{
					foreach (Solid solid in this.solids)
					{
						FillProperties fillProps;
						this.GetSolidFillProperties(solid, out fillProps);
						section.InsertSolid(this,
							solid,
							lineProperties,
							fillProps,
							V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
					}
				}
				else
				{
					// The outlines are built only when the cache is empty. After any geometry
					// change the cache must be cleared, or stale outlines are drawn.
					if (this.solidFacePolys.Count <= 0)
					{
						foreach (Solid solid in this.solids)
							this.solidFacePolys.AddRange(solid.FacesPolys());
					}

					foreach (Poly3Ex polyEx in this.solidFacePolys)
					{						
						viewMan.InsertPoly3Ex(this,
							polyEx,
							lineProperties,
							fillProperties,
							V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
					}
				}
			}
			catch (Exception error)
			{
				Logging.Log(this, ">>> Beam.Insert2DRep", error.StackTrace, LoggingType.ExceptionCaught);
			}
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
			try
			{
				// Without solids, no scene node is created or inserted, so no empty group node
				// ends up in the scene.
				if (this.solids == null || this.solids.Count < 1)
					return;

				ISceneNode visuObj = this.GetVisualizationObject();
				if (visuObj != null)
				{
					visuObj.Selected = this.objectSelected;
					visuObj.Highlighted = this.objectHighlighted;
					viewMan.InsertVisualizationObject(this, visuObj);
				}
			}
			catch (Exception error)
			{
				Logging.Log(this, ">>> BConstructionalElement.Insert3DRep", error.StackTrace, LoggingType.ExceptionCaught);
			}
		}

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            this.visualizationMaterials = new MaterialList();
            // GUIDs whose material is no longer found are skipped, so the list can be shorter than
            // the saved one. With no saved GUIDs, exactly one base material is created instead.
            if (this.materialGuids.Count > 0)
            {
                foreach (Guid guid in this.materialGuids)
                {
                    IMaterial mat = SceneManager.FindMaterial(guid);
                    if (mat != null)
                    {
                        // The material is locked so that disposing a scene node does not release
                        // it while this element still refers to it.
                        mat.LockDispose = true;
                        this.visualizationMaterials.Add(mat);
                    }
                }
            }
            else
            {
                // create default material
                IMaterial mat = SceneManager.CreateBaseMaterial();
                mat.LockDispose = true;
                this.visualizationMaterials.Add(mat);
            }
        }

		/// <summary>
		/// Creates the visualization object.
		/// </summary>
		public virtual ISceneNode CreateVisualizationObject()
		{
			// The old node is dropped but the materials stay locked and listed, so the rebuilt
			// node reuses them.
			this.DisposeVisualizationObject(false);
			return this.GetVisualizationObject();
		}

		public virtual ISceneNode GetVisualizationObject()
		{
			// The node is built once and cached. Later calls return the same node until
			// DisposeVisualizationObject clears it.
			if (this.visualizationObject == null)
			{
				IGroupNode root = SceneManager.CreateGroupNode();
				// The group node carries this element's GUID, so the node can be traced back to
				// its element.
				root.GUID = this.ObjectGuid; // so that the visualization object can be inquired by the BConstructionalElement set into the GUID

				foreach (Solid solid in this.solids)
				{
					ISceneNode child = solid.VisualizationObject(this.VisualizationMaterials);
					root.AddChild(child);
				}

				this.visualizationObject = root;

				root.Selectable = true;
				// Locked so the scene manager does not dispose it on its own. Only
				// DisposeVisualizationObject unlocks and releases it.
				root.LockDispose = true;
			}
			return this.visualizationObject;
		}

		public virtual void DisposeVisualizationObject(bool disposeVisualizationMaterials)
		{
			if (this.visualizationObject != null)
			{
				// With false, the materials stay locked and survive the node's disposal. With
				// true, they are unlocked so they are released with it.
				foreach (IMaterial material in this.visualizationMaterials)
					material.LockDispose = !disposeVisualizationMaterials;

				this.visualizationObject.LockDispose = false;
				SceneManager.DisposeSceneNode(this.visualizationObject);
				this.visualizationObject = null;

				// The materials are only cleared, not disposed here, once they have been unlocked
				// above.
				if (disposeVisualizationMaterials)
					this.visualizationMaterials.Clear();
			}
		}

		/// <summary>
		/// Must be implemented to generate the solid geometry.
		/// </summary>
		public virtual void ConstructSolidGeometry()
		{
		}

		/// <summary>
		/// Für die Konsistentmachung von Referenz-Onjekten ggf abzuleitende vollständige Klasse soll die Basis-Geometrie
		/// mit Solids vervollständigen
		/// </summary>
		public virtual void OnReconstructSolidGeometry()
		{
		}

		/// <summary>
		/// The solids are disposed and removed. The cached face outlines and the scene node are not
		/// touched.
		/// </summary>
		public void ClearSolidGeometry()
		{
			foreach (Solid solid in this.solids)
				solid.Dispose();

			this.solids.Clear();
		}

		public void ClearVisualizationMaterials()
		{
			this.visualizationMaterials.ClearAndDispose();
		}

		public virtual void GetSolidFillProperties(Solid solid, out FillProperties fillProps)
		{
			if (solid != null)
			{
				IMaterialInfo matInfo = solid.MaterialInfo as IMaterialInfo;
				if (matInfo != null)
				{
					fillProps = matInfo.FillStyle;
					if (fillProps != null)
						return;
				}
			}
			// This fallback applies when there is no solid, when the solid has no IMaterialInfo,
			// or when its FillStyle is null.
			fillProps = FillProperties.Empty;
		}
		#endregion

		#region properties
		public IMaterialList VisualizationMaterials
		{
			// Callers get a read-only wrapper, so materials can only be added or removed through
			// this class.
			get { return MaterialList.ReadOnly(this.visualizationMaterials); }
		}

		public virtual SolidCollList Solids
		{
			get { return this.solids; }
		}

		public virtual Poly3ExList FacesPolys
		{
			get { return this.solidFacePolys; }
		}

		public bool TransparentVisualization
		{
			get
			{
				if (this.visualizationObject != null)
					return this.visualizationObject.Transparent;
				// Without a scene node, the element always reports that it is not transparent.
				return false;
			}
			set
			{
				// The event fires only when a node exists and the value actually changes. It
				// passes null as event args.
				bool changed = false;
				if (this.visualizationObject != null)
				{
					changed = this.visualizationObject.Transparent != value;
					this.visualizationObject.Transparent = value;
				}

				if (changed && this._transparentVisualizationChanged != null)
					this._transparentVisualizationChanged(this, null);
			}
		}
		#endregion

		#region serialization
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

            // we need custom serialization here, since these materials are owned by the SceneManager not
            // by this class but will be disposed with this class (LockDispose);
            // therefore only the GUIDs of these materials are saved

            // needs to be filled on serialization (e.g. in IfcPlate)
            if (this.materialGuids == null)
                this.materialGuids = new GuidCollList();
            else
                this.materialGuids.Clear();

            foreach (IMaterial mat in this.visualizationMaterials)
                this.materialGuids.Add(mat.GUID);

            info.AddValue("materialGuids", this.materialGuids);
		}
		#endregion

		#region IToggleOffsetProvider Members
		#region methods
		public virtual bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			ISceneNode visuObj = this.GetVisualizationObject();
			if (visuObj != null)
			{
				IBounds bounds = visuObj.WorldBounds;

				Vector3 scale = new Vector3();
				Vector3 translation = new Vector3();
				Vector3 shear = new Vector3();
				Vector3 perspective = new Vector3();
				// Only the translation part of the element's transformation is used below.
				bool ok = Matrix4.Decompose(this.transformation.Matrix, scale, translation, shear, perspective);

				Transform3D trans = new Transform3D();
				trans.Move(translation);
				// The world bounds are shifted back by the element's translation, so the offsets
				// are relative to the element's origin.
				bounds.InverseTransform(trans);

				Vector3 min = bounds.BoxMin;
				Vector3 max = bounds.BoxMax;
				Vector3 center = bounds.SphereCenter;

				// Fourteen points are added: eight box corners (bottom four, then top four), then
				// six face centres on the bounding sphere's centre lines. For example, a box from
				// 0,0,0 to 2,4,6 with centre 1,2,3 gives 1,2,0 as the bottom face centre.
				toggleOffsets.Add(new Vector3(min.x, min.y, min.z));
				toggleOffsets.Add(new Vector3(max.x, min.y, min.z));
				toggleOffsets.Add(new Vector3(max.x, max.y, min.z));
				toggleOffsets.Add(new Vector3(min.x, max.y, min.z));
				toggleOffsets.Add(new Vector3(min.x, min.y, max.z));
				toggleOffsets.Add(new Vector3(max.x, min.y, max.z));
				toggleOffsets.Add(new Vector3(max.x, max.y, max.z));
				toggleOffsets.Add(new Vector3(min.x, max.y, max.z));
				toggleOffsets.Add(new Vector3(center.x, center.y, min.z));
               	toggleOffsets.Add(new Vector3(center.x, center.y, max.z));
               	toggleOffsets.Add(new Vector3(center.x, min.y, center.z));
               	toggleOffsets.Add(new Vector3(center.x, max.y, center.z));
               	toggleOffsets.Add(new Vector3(min.x, center.y, center.z));
               	toggleOffsets.Add(new Vector3(max.x, center.y, center.z));

				// The node's own snap points are appended after the fourteen box points.
				visuObj.ExtractSnapPoints(toggleOffsets, false);
				return true;
			}
			// Returns false when no scene node exists, in which case no offsets are added.
			return false;
		}

		public virtual void TransformToggleOffset(Vector3 toggleOffset)
		{
			// not implemented here
		}
		#endregion
		#endregion
	}
}
