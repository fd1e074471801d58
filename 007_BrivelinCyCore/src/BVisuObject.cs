using System;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	/// <summary>
	/// Base class for visualization representation.
	/// Visualization objects are BaseObject objects that can be presented in 3D views
	/// using MeltaBex SceneNodes. Visualization objects have a reference to a scene node
	/// representing their visualization appearance in 3D views. This scene node is lazily
	/// initialized with the deserialized information related to the visualization appearance,
	/// such as the .X or .3DS path of the 3D file representation. Apart from this information
	/// the base class stores the GUIDs of the materials of the visualization object. 
	/// <para>
	/// When subclassing BVisuObject, the visualizion object information must be provided either
	/// by the deserialized information or by explicit setting of attributes before hitting
	/// the visualization object the first time (or calling the <see cref="GetVisualizationObject"/> method).
	/// </para>
	/// </summary>
	[Serializable] 
	public abstract class BVisuObject : BaseObject
	{
		// visualization object provided by MeltaBex scene node
		protected Brivelin.MeltaBex.Public.ISceneNode visualizationObject;
		// the visualization materials of the visualization representation
		protected Brivelin.MeltaBex.Collections.MaterialList visualizationMaterials;

		// stores the GUIDs of the visualization materials, is deserialized after the materials are available
		private Brivelin.CyCore.Collections.GuidCollList materialGuids;
		// filename of the represented visualization file
		protected string fileName;

		/// <summary>
		/// This decides whether material GUIDs are written and read. Files from before version 2
		/// have no such entry and are read as if it were true.
		/// </summary>
		private bool serializeMaterials;

		private bool disposed;

		/// <summary>
		/// Creates a new visualization object.
		/// </summary>
		public BVisuObject(Document doc, bool serializeMaterials)
			: base(doc)
		{ 
			this.serializeMaterials = serializeMaterials;
			// A new object starts with an empty material list and no scene node, which is loaded
			// on first use.
			this.visualizationMaterials = new MaterialList();
			// Version 2 marks that the SerializeMaterials entry is present.
			this.ObjectVersion = 2;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">source</param>
		public BVisuObject(BVisuObject source)
			: base(source)
		{
			// The source must already have a scene node. The copy gets its own clone of it, not a
			// shared reference.
			this.visualizationObject = source.visualizationObject.Clone(true,false);
			this.fileName = source.fileName;
			this.serializeMaterials = source.serializeMaterials;
			if (source.visualizationMaterials != null)
			{
				// The copy owns its own material list, so disposing one object does not clear the
				// other's list.
				this.visualizationMaterials = source.visualizationMaterials.Copy();
			}
		}

		/// <summary>
		/// Serialization constructor. First reconstructs this BaseObject's reference to its visualization
		/// material and sets the reference to the visualization object to null in order to lazily create
		/// the visualization object during the first hit (the file name of the visualization object is
		/// also deserialized and used by later hit).
		/// </summary>
		protected BVisuObject(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Version 2 files carry the flag. A read failure falls back to true, the behaviour of
			// files without it.
			if (this.ObjectVersion >= 2)
			{
				try
				{
					serializeMaterials = (bool)info.GetValue("SerializeMaterials", typeof(bool));
				}
				catch
				{
					serializeMaterials = true;
				}
			}
			else
			{
				serializeMaterials = true;
			}
			if (this.serializeMaterials)
			{
				materialGuids = (Brivelin.CyCore.Collections.GuidCollList)info.GetValue("MaterialGuids",typeof(GuidCollList));
			}
			// An empty list is guaranteed, so OnReconstructReferences can read Count without a
			// null check.
			if (materialGuids == null)
			{
				materialGuids = new GuidCollList();
			}
			// The scene node is never serialized. It is reloaded from fileName the first time it
			// is needed.
			visualizationObject = null;
		}

		protected override void Dispose(bool disposing)
		{
			try
			{
				// The disposed flag makes repeated Dispose calls do nothing here, while the base
				// is still called each time.
				if (disposed == false)
				{
					if (disposing)
					{
						if (visualizationObject != null)
						{
							// Materials go through the loop below, so the scene node is released
							// while its materials are still listed.
							visualizationObject.IsInternal = false;
							// disposing of visu materials must have been an explicit decision on the caller side
							DisposeVisualizationObject(true);
						}

						if (visualizationMaterials != null)
						{
							for (int i = 0; i < visualizationMaterials.Count; i++)
							{
								// dispose of materials and remove from collection
								if (visualizationMaterials[i] != null)
								{
									// The lock is released first. Otherwise DisposeMaterial would
									// leave the material alive.
									visualizationMaterials[i].LockDispose = false;
									SceneManager.DisposeMaterial(visualizationMaterials[i]);
									visualizationMaterials[i] = null;
								}
							}
							visualizationMaterials = null;
						}
					}
					// no extra dispose code required here
					disposed = true;
				}
			}
			finally
			{
				// The base cleanup runs even if releasing scene data throws.
				base.Dispose (disposing);
			}
		}

		#region BaseObject overrides
		/// <summary>Test if the object can be modified by the given modification.</summary>
		/// <param name="modification">Modification, which should be tested.</param>
		/// <returns>true if the object can perform the given modification.</returns>
		/// <remarks><b>Claim:</b><para>(public)</para>Examples for modifications are Move, Rotate and Mirror.</remarks>
		public override bool IsMutableBy(Modifications modification)
		{
			return true;
		}
		/// <summary>Defines the mechanism, how to update a modified object.</summary>
		/// <param name="eventArgs">Eventargs provided by the event clause. Can contain data about the type of the event.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>Visualization objects do not react on modifications.</remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.UpdateModified">BaseObject.UpdateModified</seealso>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>Translates the object by the translation vector and creates a undo entry object if wanted.</summary>
		/// <param name="translation">The translation vector, with which the object has to be translated.</param>
		/// <param name="createUndoEntry">If true, the object must be the clone of the object before.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>Moves the object to a new location.</remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.Move">BaseObject.Move</seealso>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// The undo copy is recorded before the move, so it keeps the old position.
			if (createUndoEntry)
				this.Document.DocUndoManager.AddElement(this);
			// move visualization object relative to its position (as this is the interface intention)
			if (this.visualizationObject != null)
			{
				// The live node moves by the offset from where it is. The stored transformation
				// gets the same offset, so a reload puts the node in the same place.
				visualizationObject.TransformControl.MoveBy(translation);
			}
			// we call move to store transformation data as well (transformation data is serialized and the
			// transformations are the visualization appearance after deserialization)
			this.transformation.Move(translation);
		}

		/// <summary>Rotation around an center by a given axis and angle.</summary>
		/// <param name="center">Rotationcenter.</param>
		/// <param name="axis">Rotationaxis.</param>
		/// <param name="angle">Rotationangle.</param>
		/// <param name="createUndoEntry">If true, the object must itself be the undo copy.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>This method is used especially in 3D Rotation and Mirroring.</remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.Rotate">BaseObject.Rotate</seealso>
		/// <seealso cref="Brivelin.CyCore.BaseObject.IsMutableBy">BaseObject.IsMutableBy</seealso>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			// The success result of AddElement is not used.
			if (createUndoEntry)
			{
				bool ok = this.Document.DocUndoManager.AddElement(this);
			}
			// rotate visualization object relative to its position
			if (this.visualizationObject != null)
			{
				visualizationObject.TransformControl.Rotate(center, axis, angle);
			}
			// we call rotate to store transformation data as well (transformation data is serialized and the
			// transformations are the visualization appearance after deserialization)
			this.transformation.Rotate(center, axis, angle);
		}

		/// <summary>
		/// Mirroring with respect to a plane.
		/// </summary>
		/// <param name="center">Center of mirroring.</param>
		/// <param name="axis">Axis of mirroring.</param>
		/// <param name="createUndoEntry">If true, the object must itself be the undo copy.</param>
		/// <remarks><para>(public)</para>Visualization objects cannot be mirrored; the call is ignored.</remarks>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			// not supported
		}
		/// <summary>
		/// Mirroring.
		/// </summary>
		/// <param name="plane">Plane for mirroring.</param>
		/// <param name="createUndoEntry">If true, the object must be the clone of the object before.</param>
		/// <remarks><b>Claim:</b><para>(public).</para>Visualization objects cannot be mirrored; the call is ignored.</remarks>
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			// not supported
		}

		/// <summary>
		/// Transformation with a transformation matrix.
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		/// <param name="createUndoEntry">If true, the object must be the clone of the object before.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>This method is in use for 3D rotation, translation, scaling and mirror.</remarks>
		public override void Transform(Brivelin.CyMath.Matrix4 matrix, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				bool ok = this.Document.DocUndoManager.AddElement(this);
			}
			// transform visualization object relative to its position
			if (this.visualizationObject != null)
			{
				// The node's current transform is combined with the matrix and written back.
				// Changing only the returned value would not move the node.
				Transform3D transform = visualizationObject.TransformControl.GetTransform();
				transform.Transform(matrix);
				visualizationObject.TransformControl.SetTransform(transform);
			}
			// we call transform to store transformation data as well (transformation data is serialized and the
			// transformations are the visualization appearance after deserialization)
			this.transformation.Transform(matrix);
		}

		/// <summary>Inserts the object's representation (in this case 2D) into a given ViewMan2D.</summary>
		/// <param name="viewMan">ViewMan2D, into which the object's representation must be appended.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>This method is usually used by Document.</remarks>
		/// <seealso cref="Brivelin.CyCore.V2D"></seealso>
		/// <seealso cref="Brivelin.CyCore.BaseObject.Insert2DRep"/>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Section views take the mesh directly, with an empty fill and without the snap flag.
			if (viewMan is ViewManSection)
			{
				((ViewManSection)viewMan).InsertMeshObject(this, visualizationObject, LineProperties.Default, 
						FillProperties.Empty, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
				return;
			}
			// The manager's transform maps view space to world space, so its inverse projects
			// world geometry into the 2D view.
			Matrix4 asWorldToViewMatrix = viewMan.Transform.Inverse();
			// The node is loaded if needed. If it cannot be loaded, nothing is inserted.
			ISceneNode visu2D = GetVisualizationObject();
			if (visu2D == null)
				return;
			V2DMeshObject v2dObj = new V2DMeshObject(visu2D,
				visu2D.GetWorldPosition(), asWorldToViewMatrix, LineProperties.Default, 
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable, viewMan.RepresentationFlags);
			viewMan.InsertV2DObject(this, v2dObj);
		}

		/// <summary>Inserts 3D representation into the viewman3D.</summary>
		/// <param name="viewMan">3d view man</param>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.Insert2DRep"/>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// This call loads the node if needed and can return null if the file is missing or
			// fails to load.
			ISceneNode visu = GetVisualizationObject();
			if (visu == null)
				return;
			// The selection and highlight state is copied onto the node on every insert, so a
			// reused node shows the current state.
			visu.Selected = this.objectSelected; // if set explicitly or kept alive, selection and highlighting states are maintained accross operations
			visu.Highlighted = this.objectHighlighted;
			viewMan.InsertVisualizationObject(this, visu);
		}
		#endregion BaseObject overrides
		#region AbstractProperties - Visualization
		/// <summary>
		/// Called after the binary deserialization is completed
		/// </summary>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
			// The list is rebuilt from the GUIDs. Materials the scene manager cannot find are
			// dropped without notice.
			this.visualizationMaterials = new MaterialList();
			if (this.materialGuids.Count > 0)
			{
				// add the materials of this representation to its material collection in case 
				// they have been filled on deserialization
				foreach (Guid matGuid in materialGuids)
				{
					IMaterial mat = SceneManager.FindMaterial(matGuid);
					if (mat != null)
						this.visualizationMaterials.Add(mat);
				}
			}
			// visualization object is created lazily
		}

		//--- visualization object

		/// <summary>
		///  Recreates the visualization object. Lazily if not yet created, eagerly
		/// if a visualization object had been created before. For recreation disposes
		/// of the old visualization instance.
		/// </summary>
		public virtual ISceneNode CreateVisualizationObject()
		{
			// creating an instance means that visual information is not yet computed:
			// instances occur on document load and after creation of new runtime representations
			DisposeVisualizationObject(false);
			// This returns null if the file cannot be loaded.
			return GetVisualizationObject();
		}

		/// <summary>
		/// Gets the visualization object of this BVisuObject instance. The visualization
		/// object is created lazily, i.e., it will be created on the first call
		/// to this method. One subtle effect is an eagerly created view (on application
		/// startup and document loading) where the first usage of the instance is at a
		/// later time after intermediate changes. Because lazy initialization is used
		/// the views can contain different contents.
		/// </summary>
		public virtual ISceneNode GetVisualizationObject()
		{
			// lazy loading, used for document load scenario  
			if (this.visualizationObject == null)
			{
				// A missing file or a failed load leaves the node null, and a later call tries
				// again.
				LoadVisuObject();
			}
			return visualizationObject;
		}

		/// <summary>
		/// Disposes the visualization object and/or its visualization materials.
		/// </summary>
		/// <param name="disposeVisualizationMaterials">whether the visualization materials should be removed as well</param>
		public virtual void DisposeVisualizationObject(bool disposeVisualizationMaterials)
		{
			// guard against multiple calls, ensure drop of visualization cache, allow deep disposal of materials etc.
			// (note that dispose of material has no effect as long as material is hold by visual cache data
			if(this.visualizationObject != null)
			{
				// When the materials are kept, they are locked so that disposing the node does not
				// free them. When they are released, they are unlocked and the list is cleared.
				IMaterialEnumerator enumMat = visualizationMaterials.GetEnumerator();
				while (enumMat.MoveNext())
					enumMat.Current.LockDispose = !disposeVisualizationMaterials;
				// The node is locked on load, so it has to be unlocked before the scene manager
				// can dispose of it.
				visualizationObject.LockDispose = false;
				SceneManager.DisposeSceneNode(visualizationObject);
				visualizationObject = null;
				if (disposeVisualizationMaterials)
					visualizationMaterials.Clear();
			}
		}

		/// <summary>
		/// Loads the visual representation from the 3D file in fileName and extracts its materials.
		/// </summary>
		protected void LoadVisuObject()
		{
			string filePath;
			// A relative name is resolved against the default paths for 3D files, and an absolute
			// name is used as it is.
			if (PathListItem.IsRelativePath(fileName))
				filePath = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetAbsolutePath(fileName);
			else
				filePath = fileName;
			if (File.Exists(filePath))
			{
				try
				{
					this.visualizationObject = MeltaBex.Public.SceneManager.LoadSceneNode(filePath);
					this.visualizationObject.LockDispose = true; // dispose through explicit methods or destructor only
					// The old materials are freed before the new file's materials fill the list,
					// so reloading does not pile up materials.
					this.visualizationMaterials.ClearAndDispose();
					this.visualizationObject.ExtractMaterials(this.visualizationMaterials);
				}
				catch (System.Exception e)
				{
					Brivelin.PrilaZo.Logging.Log(this, "CyABaseSolid.LoadVisualization", e.ToString(), LoggingType.Error);
					// On failure the node is reset to null, even if loading had succeeded before
					// ExtractMaterials failed.
					visualizationObject = null;
					return;
				}				
			}
		}

		/// <summary>
		/// Gets a read-only view of the visualization materials of the object's visual representation
		/// (usually taken from a 3D file, or explicitly set after creation).
		/// </summary>
		public IMaterialList VisualizationMaterials
		{
			//Claim: (public)
			get
			{
				// Callers get a read-only wrapper and cannot change the list this object owns.
				return MaterialList.ReadOnly(this.visualizationMaterials);
			}
		}

		/// <summary>
		/// Gets or sets if the visualization is transparent (shows entities behind it) or
		/// hides them.
		/// </summary>
		public bool TransparentVisualization
		{
			//Claim: (public)
			set
			{
				// Before the node is loaded, setting this does nothing and reading it gives false.
				// The value is not kept for later.
				if (visualizationObject != null)
					visualizationObject.Transparent = value;
			}
			get
			{
				if (visualizationObject != null)
					return visualizationObject.Transparent;
				else
					return false;
			}
		}

		#endregion AbstractProperties

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The version is set before the base writes it, so the reader knows SerializeMaterials
			// follows.
			this.ObjectVersion = 2; // object version 2 introduces already serialized material flag
			base.GetObjectData (info, context);
			info.AddValue("SerializeMaterials", this.serializeMaterials);
			if (this.serializeMaterials)
			{
				// updates the GUIDs of the materials
				if (materialGuids == null)
				{
					materialGuids = new GuidCollList();
				}
				else
				{
					// The GUIDs are rebuilt from the current materials on every save, so materials
					// added or removed since loading are recorded.
					materialGuids.Clear();
				}
				IMaterialEnumerator enumMat = visualizationMaterials.GetEnumerator();
				while(enumMat.MoveNext())
				{
					IMaterial mat = enumMat.Current;
					this.materialGuids.Add(mat.GUID);
				}
				info.AddValue("MaterialGuids", this.materialGuids);
			}
		}
	}
}
