using System;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Collections;
using Util = Brivelin.CyMath.Util;

namespace Brivelin.CyCore.Graphics3D
{
	/// <summary>
	/// Objects of this class represent users mesh objects as they are defined in the CAD application.
	/// </summary>
	[Serializable]
	public class BMeshObject : BConstructionalElement, IItemTextProvider
	{
		public static readonly LineProperties meshLineProps = new LineProperties(0.01f, Color.Black);

		protected string fileName = "";

		// represents a replacement for "Hint" - 3.0 is using the sceneTr4 bb
		// thus don't have the bb left and right in XY, but the whole geometry
		private V2DObjectList replacement2D = null;
		private Vector3 replacementDim = null;
		private bool useReplacement2D = true;
		private Transform3D replacementTransformation = new Transform3D();
		private string itemText = null;

		/// <summary>
		/// A class to emulate the material transfer proxy object of cycad.
		/// </summary>
		public class MaterialProxy : ICopyable<MaterialProxy>
		{
			private MaterialList theMats = null;

			/// <summary>
			/// Constructs a new instance of MaterialProxy.
			/// </summary>
			/// <param name="materials"></param>
			public MaterialProxy(MaterialList materials)
			{
				theMats = materials;
			}

			#region MaterialProxy Properties

			/// <summary>
			/// Gets or sets materials.
			/// </summary>
			public MaterialList Materials
			{
				get { return theMats; }
				set { theMats = value; }
			}

			#endregion MaterialProxy Properties

			#region MaterialProxy Methods

			/// <summary>
			/// Copies the data represented by this instance to the specified destination object.
			/// </summary>
			/// <param name="destination">The object will receive the data which are represented by this instance.</param>
			/// <exception cref="CyUtil.BaseArgumentNullException"></exception>
			public void CopyValuesTo(MaterialProxy destination)
			{
				// Values go from this proxy's materials into the destination's materials. Only
				// indices present in both lists are copied, and null entries are skipped.
				if (destination == null || destination.theMats == null)
				{
					throw new BaseArgumentNullException("destination");
				}

				MaterialList l = theMats;
				MaterialList r = destination.theMats;

				int min = System.Math.Min(l.Count, r.Count);
				for (int i = 0; i < min; ++i)
				{
					if (l[i] != null && r[i] != null)
					{
						l[i].CopyTo(r[i], false);
					}
				}
			}

			/// <summary>
			/// Copies the data represented by the specified sourceobject to this instance.
			/// </summary>
			/// <param name="source">The instance represented by source provide the data representaed come BMeshObject element.</param>
			/// <exception cref="CyUtil.BaseArgumentNullException"></exception>
			public void CopyValuesFrom(MaterialProxy source)
			{
				if (source == null || source.theMats == null)
				{
					throw new BaseArgumentNullException("source");
				}

				MaterialList l = source.theMats;
				MaterialList r = theMats;

				// Same pairwise copy in the other direction. The shorter list sets the count, so
				// extra materials on either side are left alone.
				int min = System.Math.Min(l.Count, r.Count);
				for (int i = 0; i < min; ++i)
				{
					if (l[i] != null && r[i] != null)
					{
						l[i].CopyTo(r[i], false);
					}
				}
			}

			#endregion MaterialProxy Methods
		}

		#region Dtor

		/// <summary>
		/// The finalizer clears LockDispose first, because a locked node is not disposed by the
		/// scene manager.
		/// </summary>
		~BMeshObject()
		{
			//
			// release the visualization object (if possible)
			//
			if (visualizationObject != null)
			{
				visualizationObject.LockDispose = false;
				SceneManager.DisposeSceneNode(visualizationObject);
				visualizationObject = null;
			}
		}

		#endregion Dtor

		#region BMeshObject Ctors

		/// <summary>
		/// Constructs a new instance of BMeshObject.
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="objectFileName">File name of scenetracker mesh object file.</param>
		/// <exception cref="CyUtil.BaseInvalidOperationException" />
		public BMeshObject(Document doc, string objectFileName)
			: base(doc)
		{
			//
			// This constructor is used if no mesh object to use is specified!
			//
			// So we load the mesh object from the specified file and use this
			// as visualization object.

			//
			// load the geometry from the specified file
			//
			visualizationObject = SceneManager.LoadSceneNode(objectFileName);
			if (visualizationObject == null)
			{
				throw new BaseInvalidOperationException();
			}

			// Make sure that a group node owns the IStlGeometryNode as child!
			if (!(visualizationObject is IGroupNode))
			{
				IGroupNode groupNode = SceneManager.CreateGroupNode();
				visualizationObject.Parent = groupNode;
				visualizationObject = groupNode;
			}
			// Centering must come before the extents are read and the world transform is copied,
			// or both would include the file's own offset.
			visualizationObject.HardCenterObject();

			// := invers matrix of the current stl center transformation...
			replacementDim = visualizationObject.GetWorldExtends();

			// Now get the transformation from the imported geometry
			transformation.CopyValuesFrom(visualizationObject.WorldTransform);

			// extract the relative file path from the absolute one
			fileName = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetRelativePath(objectFileName);
			// If the file is not under a default mesh path, the absolute path is stored instead.
			if (string.IsNullOrEmpty(fileName))
			{
				// no relative path - use the full name
				fileName = objectFileName;
			}

			// Set a new guid in the visualization object.
			visualizationObject.GUID = ObjectGuid;

			// Enable selection or querying in 3D scenes.
			visualizationObject.Selectable = true;

			// Prevent scene manager from disposing the visualization object.
			visualizationObject.LockDispose = true;

			// At the end create properties.
			InitProperties();

			// load 2d replacement
			InitNon3DRep();

			ClearVisualizationMaterials();
			visualizationObject.ExtractMaterials(visualizationMaterials);

			itemText = String.Empty;
		}

		/// <summary>
		/// Constructs a new instance of BMeshObject.
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="sceneNode">A scene node (normally containing the geometry.</param>
		/// <param name="objectFileName">Filename will be remembered by default, null for external cots.</param>
		/// <exception cref="CyUtil.BaseInvalidOperationException" />
		public BMeshObject(Document doc, ISceneNode sceneNode, string objectFileName)
			: base(doc)
		{
			visualizationObject = sceneNode;
			if (visualizationObject == null)
			{
				throw new BaseInvalidOperationException();
			}

      // Make sure that a group node owns the IStlGeometryNode as child!
      if (!(visualizationObject is IGroupNode))
      {
        IGroupNode groupNode = SceneManager.CreateGroupNode();
        visualizationObject.Parent = groupNode;
        visualizationObject = groupNode;
      }
      visualizationObject.HardCenterObject();

      // := invers matrix of the current stl center transformation...
      replacementDim = visualizationObject.GetWorldExtends();

			// Now get the transformation from the imported geometry
			transformation.CopyValuesFrom(visualizationObject.WorldTransform);

			// extract the relative file path from the absolute one
			if (String.IsNullOrEmpty(objectFileName))
			{
				fileName = "";
			}
			else
			{
				fileName = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetRelativePath(objectFileName);
				if (string.IsNullOrEmpty(fileName))
				{
					// no relative path - use the full name
					fileName = objectFileName;
				}
			}

			// Set a new guid in the visualization object.
			visualizationObject.GUID = ObjectGuid;

			// Enable selection or querying in 3D scenes.
			visualizationObject.Selectable = true;

			// Prevent scene manager from disposing the visualization object.
			visualizationObject.LockDispose = true;

			// At the end create properties.
			InitProperties();

      // load 2d replacement
      InitNon3DRep();

			ClearVisualizationMaterials();
			visualizationObject.ExtractMaterials(visualizationMaterials);

			itemText = String.Empty;
		}

		/// <summary>
		/// Constructs a new instance of BMeshObject.
		/// </summary>
		public BMeshObject(BMeshObject source)
			: base(source)
		{
			fileName = source.fileName;

			// If possible use a cloned instance of the stl geometry for visualization.
			visualizationObject = source.visualizationObject.Clone(true, false);
			if (visualizationObject == null)
			{
				//
				// fail
				//
				throw new BaseInvalidOperationException();
			}
			visualizationObject.GUID = ObjectGuid; // just for safety
			visualizationObject.Selectable = true; // just for safety
			visualizationObject.LockDispose = true; // just for safety

			//
			// make sure that the transformation is the one in this cloned bmesh object,
			// not the one in the cloned visualization object!!!
			//
			visualizationObject.TransformControl.SetTransform(transformation);

			//
			// transfer values
			//
			MeshObjectProperties p = Props;
			if (p == null)
			{
				throw new BaseInvalidOperationException();
			}
			visualizationObject.Name = p.ObjectName;
			UpdateGeometryProperties();
			visualizationObject.DropMode = p.DropMode;
			visualizationObject.DefaultZ = p.HeightFloor;
			p.ObjectInfo = visualizationObject.NonVisualChunks;

			useReplacement2D = source.useReplacement2D;
			replacementTransformation = new Transform3D(source.replacementTransformation);
			if (source.replacement2D != null)
			{
				replacement2D = new V2DObjectList(source.replacement2D);
			}

			ClearVisualizationMaterials();
			visualizationObject.ExtractMaterials(visualizationMaterials);

			itemText = source.itemText;
		}

		#endregion BMeshObject Ctors

		#region BMeshObject Methods
    
		#region IObjectProperties methods

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			ISceneNodeList lightSources = new SceneNodeList();
			visualizationObject.ExtractLights(lightSources);

			foreach (BaseProperties current in objectProps)
			{
				if (current is MeshObjectProperties)
				{
					// It seems to be necessary to invalidate bounds because SetTransform()
					// or PreScale() might not invalidate the bounds in some scene nodes!
          visualizationObject.InvalidateBounds(true);

					MeshObjectProperties p = (MeshObjectProperties)current;

					visualizationObject.Name = p.ObjectName;
					visualizationObject.DropMode = p.DropMode;
					visualizationObject.DefaultZ = p.HeightFloor;

					// calculate current dims and scale factors to the new dims...
					Vector3 dims = visualizationObject.GetWorldExtends();
					// Each factor is the requested size over the current world extent. Example: an
					// extent of 2.0 and a new Width of 3.0 give scaleX 1.5. A near-zero extent
					// keeps factor 1 so a flat mesh is never divided by zero.
					double scaleX = Util.NearZero(dims.x) ? 1.0 : p.Width / dims.x;
					double scaleY = Util.NearZero(dims.y) ? 1.0 : p.Depth / dims.y;
					double scaleZ = Util.NearZero(dims.z) ? 1.0 : p.Height / dims.z;

					// apply new dims...
					visualizationObject.TransformControl.PreScaleBy(scaleX, scaleY, scaleZ);
					// The same pre-scale goes to the scene node and to the stored transformation,
					// so both describe the same geometry. Scaling only one of them would make the
					// saved transform differ from what is drawn.
					transformation.PreScale(scaleX, scaleY, scaleZ);

					// translate to new heightFloor...
					double minZ = visualizationObject.WorldBounds.BoxMin.z;
					double heightZ = 0.0;

					double gridHeightZ = 0.0;
					double backHeightZ = 0.0;
					if (Foil != null)
					{
						Vector3 pos = visualizationObject.GetWorldPosition();
						gridHeightZ = Foil.GetDropLevel(pos.x, pos.y, true);
						// The backdrop level is queried with x and y and the flag false, unlike
						// the grid level, which uses x and y with true.
						backHeightZ = Foil.GetDropLevel(pos.x, pos.y, false);
					}

					// move height depending on the drop mode...
					double dh = 0.0;
					// dh is the vertical move that puts the box on its reference level. Example
					// for FixedLevel: a grid at 0, HeightFloor 1.5 and a current minZ of 0.2 give
					// dh = 1.3. ToBackdrop aligns the top of the box instead of the bottom.
					switch (p.DropMode)
					{
						case DropMode.Ceiling: // lift to backdrop
							dh = backHeightZ - visualizationObject.WorldBounds.BoxMax.z;
							break;
						case DropMode.Floor: // settle hanging
							dh = gridHeightZ - minZ;
							break;
						case DropMode.Fixed: // place at a fixed height
							dh = gridHeightZ + p.HeightFloor - minZ;
							break;
						case DropMode.None: // free placement
							break;
					}

					Move(new Vector3(0.0, 0.0, dh), false);

				}
				else if (current is LightSourceProperties)
				{
					LightSourceProperties p = (LightSourceProperties)current;

					// update a light node
					if (p.PreviewIndex >= 0)
					{
						// PreviewIndex is checked against the current light list. A stale or
						// negative index is skipped rather than throwing.
						if (p.PreviewIndex < lightSources.Count)
						{
							p.CopyValuesTo((ILightNode)lightSources[p.PreviewIndex]);
						}
					}
				}
			}
		}

		#endregion IObjectProperties methods

		#region BObject methods

		/// <summary>
		/// Gets the working plane of the the object which is in focus at the moment.
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override Vector3 GetMutationOrigin(Modifications modification)
		{
			Vector3 origin = base.GetMutationOrigin(modification);

			// For moves, the snap origin height is the top of the box for ToBackdrop and the
			// bottom otherwise. This matches how OnAppliedData drops the object.
			if (FlagSet.AnyFlagsSet(modification, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ))
			{
				// Set the drop height.
				if (Props != null)
				{
					if (Props.DropMode == DropMode.Ceiling)
					{
						origin.z = visualizationObject.WorldBounds.BoxMax.z;
					}
					else
					{
						origin.z = visualizationObject.WorldBounds.BoxMin.z;
					}
				}
			}

			return origin;
		}

		/// <summary>
		/// Gets the constraint for the given tool and object modification.
		/// </summary>
		/// <param name="tool"></param>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override ToolConstraint GetMutationConstraint(Tool tool, Modifications modification)
		{
			MeshObjectProperties p = Props;
			if (p != null)
			{
				switch (p.DropMode)
				{
					case DropMode.Ceiling:
						{
							// move the snap plane to the backdrop
							ToolConstraintDropLevel xSnapping = new ToolConstraintDropLevel(false);
							return xSnapping;
						}
					case DropMode.Fixed:
						{
							// move the snap plane to the fixed height level
							ToolConstraintFixedLevel xSnapping = new ToolConstraintFixedLevel(p.HeightFloor);
							return xSnapping;
						}
					case DropMode.Floor:
						{
							// move the snap plane next to the grid plane
							ToolConstraintDropLevel xSnapping = new ToolConstraintDropLevel(true);
							return xSnapping;
						}
					case DropMode.None:
						{
							// the snap plane don't have to be moved because this is free placement
							return null;
						}
				}
			}

			return base.GetMutationConstraint(tool, modification);
		}

		/// <summary>
		/// Moves the object by the specified translation vector.
		/// </summary>
		/// <param name="translation"></param>
		/// <param name="createUndoEntry"></param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
		}

		/// <summary>
		/// Rotates an object around the specified center if this is allowed.
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="angle"></param>
		/// <param name="createUndoEntry"></param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);

			if (visualizationObject != null)
			{
				MeshObjectProperties p = Props;

				Vector3 dims = visualizationObject.GetWorldExtends();
				p.Width = dims.x;
				p.Height = dims.z;
				p.Depth = dims.y;

				double minZ = visualizationObject.WorldBounds.BoxMin.z;
				double gridHeightZ = 0.0;
				if (Foil != null)
				{
					Vector3 pos = visualizationObject.GetWorldPosition();
					gridHeightZ = Foil.GetDropLevel(pos.x, pos.y);
				}

				// recalculate height floor (as replacement on failure)...
				if (p.DropMode == DropMode.None)
				{
					p.HeightFloor = minZ - gridHeightZ;
				}
				else
				{
					// A zero move on a non-free object lets the move logic reapply its drop level.
					Move(new Vector3(0.0, 0.0, 0.0), false);
				}
			}
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);

			if (visualizationObject != null)
			{
				MeshObjectProperties p = Props;

				Vector3 dims = visualizationObject.GetWorldExtends();
				p.Width = dims.x;
				p.Height = dims.z;
				p.Depth = dims.y;

				double minZ = visualizationObject.WorldBounds.BoxMin.z;
				double gridHeightZ = 0.0;
				if (Foil != null)
				{
					Vector3 pos = visualizationObject.GetWorldPosition();
					gridHeightZ = Foil.GetDropLevel(pos.x, pos.y);
				}

				// recalculate height floor (as replacement on failure)...
				if (p.DropMode == DropMode.None)
				{
					p.HeightFloor = minZ - gridHeightZ;
				}
				else
				{
					Move(new Vector3(0.0, 0.0, 0.0), false);
				}
			}
		}
		#endregion BObject methods

		#region BConstructionalElement methods

		#region V2DObject replacement methods

		/// <summary>
		/// Gets a V2DObjectList which represents the BMeshObject in the CadView.
		/// </summary>
		/// <param name="viewMan"></param>
		/// <returns></returns>
		public virtual V2DObjectList Get2DRep(ViewMan2D viewMan)
		{

			V2DObjectList result = null;

			if (viewMan == null)
			{
				return result;
			}

			try
			{
				//
				// top view with replacement
				//
				if (viewMan is ViewManTopView && replacement2D != null && useReplacement2D)
				{
					result = new V2DObjectList(replacement2D);
					Vector3 scale = new Vector3();
					Vector3 trans = new Vector3();
					Vector3 rot = new Vector3();
					Vector3 shear = new Vector3();
					// Only the Z rotation of the object transform is applied to the replacement.
					// Translation and scale are not applied on this path.
					bool ok = Matrix4.Decompose(transformation.Matrix, scale, trans, rot, shear);

					Matrix4 m2 = new Matrix4();
					m2.InitAxisRotated(new Vector3(0.0, 0.0, 1.0), rot.z);
					result.Transform(m2);
				}
				else
				{
					result = new V2DObjectList();

					V2DMeshObject plane = new V2DMeshObject(visualizationObject, visualizationObject.GetWorldPosition(),
						viewMan.Transform.Inverse(), BMeshObject.meshLineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable, viewMan.RepresentationFlags);

					int i = result.Add(plane);
				}
			}
			catch
			{
				// ignore ...
			}

			return result;
		}

		/// <summary>
		/// Inserts the 2D representation of this instance into the specified ViewMan object.
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (viewMan == null)
			{
				return;
			}
      
			if (viewMan is ViewManTopView && replacement2D != null && useReplacement2D)
			{
				// The stored replacement is copied before being transformed, so the cached symbol
				// is never changed in place.
				V2DObjectList clonedReplacement = new V2DObjectList(replacement2D);
				clonedReplacement.Transform(transformation.Matrix);

				foreach (V2DObject currentObj in clonedReplacement)
				{
					viewMan.InsertV2DObject(this, currentObj);
				}
			}
			else
			{
				V2DMeshObject viewManMesh = null;
				Matrix4 inverseMat = viewMan.Transform.Inverse();

				// cache for subsequent inserts of the same mesh...
				if (viewMan is ViewManTopView)
				{
					if (Document != null && Document.ToolStack != null)
					{
						Tool currentTool = Document.ToolStack.Peek();
						if (currentTool is ToolPlaceObject)
						{
							CursorBaseObject currentCursor = currentTool.Cursor as CursorBaseObject;
							if (currentCursor != null && currentCursor.MeshObjectCache != null)
							{
								StringObjectDictionary bmeshObjectPerView = currentCursor.MeshObjectCache;
								if (bmeshObjectPerView.ContainsKey(viewMan.ViewManGuid.ToString()) && visualizationObject != null)
								{
									StringObjectDictionary cache = bmeshObjectPerView.GetByKey(viewMan.ViewManGuid.ToString()) as StringObjectDictionary;
									if (cache != null && cache.ContainsKey(fileName))
									{
										V2DMeshObject mo = cache.GetByKey(fileName) as V2DMeshObject;
										if (mo != null)
										{
											viewManMesh = (V2DMeshObject)mo.Clone();

											// The cached mesh is shifted by the object translation
											// mapped through the inverse view transform. Rotation
											// and scale are not applied to it.
											Vector3 trans = transformation.ExtractTranslate();
											trans.Transform(inverseMat);
											Matrix4 mt = new Matrix4();
											mt.InitTranslated(trans.x, trans.y, trans.z);
											viewManMesh.Transform(mt);

											viewMan.InsertV2DObject(this, viewManMesh);
											return;
										}
									}
								}
							}
						}
					}
				}

				// Section views cut the mesh themselves instead of projecting it.
				if (viewMan is ViewManSection)
				{
					((ViewManSection)viewMan).InsertMeshObject(this, visualizationObject, meshLineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
					return;
				}

				//
				// no 2d representation found, fallback...
				//
				viewManMesh = new V2DMeshObject(visualizationObject, visualizationObject.GetWorldPosition(), inverseMat, BMeshObject.meshLineProps,
					V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable, viewMan.RepresentationFlags);

				viewMan.InsertV2DObject(this, viewManMesh);
			}
		}

		#endregion V2DObject replacement methods

		#region V3DObject methods

		/// <summary>
		/// Inserts the 3D representation of this instance into the specified ViewMan object.
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			ISceneNode visualization = GetVisualizationObject();
			visualization.Selected = this.objectSelected;
			visualization.Highlighted = this.objectHighlighted;
			viewMan.InsertVisualizationObject(this, visualization);
		}

		#endregion V3DObject methods

		public override ObjectToolTipInfo GetToolTipInfo()
		{
			ObjectToolTipInfo result = null;

			if (visualizationObject != null)
			{
				if (visualizationObject.NonVisualChunks != null)
				{
					foreach (FileChunk current in visualizationObject.NonVisualChunks)
					{
						if (current.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO)
						{
							CygFileInfo infoChunk = CygFile.DecodeInfoChunk(current);
							if (infoChunk != null)
							{
								result = new ObjectToolTipInfo();
								result.ToolTipTitle = infoChunk.ToolTipTitle;
								result.ToolTipText = infoChunk.ToolTipText;
								if (infoChunk.ToolTipImage != null)
								{
									result.ToolTipImage = (Image)infoChunk.ToolTipImage.Clone();
								}
								infoChunk.Dispose();
							}
						}
					}
				}
			}

			if (result == null || result.IsEmpty)
			{
				result = base.GetToolTipInfo();
			}

			return result;
		}

		public override string GetToolTipInfoObjectText()
		{
			return string.Format("{0} (CAD Name: {1})", base.GetToolTipInfoObjectText(), Props.ObjectName);
		}

		#region ISceneTrackerSerializable Members

		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();

			if (visualizationObject != null)
			{
				// Materials are reassigned first so that saved material edits apply to the loaded
				// geometry before the lights are updated.
				visualizationObject.ReassignMaterials(visualizationMaterials);

				ISceneNodeList lightSources = new SceneNodeList();
				visualizationObject.ExtractLights(lightSources);

				foreach (BaseProperties current in objectProps)
				{
					if (current is LightSourceProperties)
					{
						LightSourceProperties p = (LightSourceProperties)current;

						// update a light node
						if (p.PreviewIndex >= 0)
						{
							// Same bounds check as in OnAppliedData. Lights whose index is no
							// longer present are left unchanged.
							if (p.PreviewIndex < lightSources.Count)
							{
								p.CopyValuesTo((ILightNode)lightSources[p.PreviewIndex]);
							}
						}
					}
				}
			}
		}

		#endregion ISceneTrackerSerializable Members

		/// <summary>
		/// Clones (creates a second reference) of itself.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			return new BMeshObject(this);
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Singular) return ResourceHelper.GetString("strMeshObjectReadable");
			if (nameCase == TypeNameCase.Plural) return ResourceHelper.GetString("strMeshObjectCapReadable");
			if (nameCase == TypeNameCase.Genitive) return ResourceHelper.GetString("strMeshObjectManyReadable");
			else return base.GetTypeName(nameCase);
		}

		#region page dialog stuff

		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args.PageDialog == null)
			{
				return null;
			}

			args.PageDialog.Text = Props.ObjectName;

			System.Collections.IList pages = AddDialogPages(args);

			args.PageDialog.DataEventHandling = PageEventHandlingType.AllPages;
			return pages;
		}

		#endregion  page dialog stuff

		#endregion BConstructionalElement methods

		#region BaseObject methods

		/// <summary>
		/// Reurns the root node of the scene node tree which contains the visualization object.
		/// </summary>
		/// <returns></returns>
		public override ISceneNode GetVisualizationObject()
		{
			return visualizationObject;
		}

		/// <summary>
		/// Clones the data represented by this instance (don't copy the connections!).
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BMeshObject result = new BMeshObject(this);
			// CloneUndo keeps the GUID so the undo copy stays the same object. A real clone needs
			// a fresh GUID on both the object and its scene node, or picking in 3D would match the
			// wrong object.
			result.objectGuid = System.Guid.NewGuid();
			// assign a new guid also to the visualization object!!!!!
      if(result.visualizationObject != null)
      {
        result.visualizationObject.GUID = result.objectGuid;
      }

			return result;
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("mFileName", fileName);

			info.AddValue("mUseReplacement2D", useReplacement2D);
			info.AddValue("mReplacementTransformation", replacementTransformation);
			info.AddValue("mItemText", itemText);

			bool embedded = false;

			SerializationContext sc = context.Context as SerializationContext;
			if (sc != null)
			{
				if (sc.CurrentWriter is DocumentWriter)
				{
					FileEmbeddingType embeddingType = (FileEmbeddingType)(((DocumentWriter)sc.CurrentWriter).WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.IncludeObjectsKey]);

					if (embeddingType == FileEmbeddingType.Always)
					{
						// embed all
						embedded = true;
					}
					else if (embeddingType == FileEmbeddingType.Never)
					{
						// embed nothing
						embedded = false;
					}
					else if (embeddingType == FileEmbeddingType.OnlyIfNotFound || embeddingType == FileEmbeddingType.OnlyIfNotLocal)
					{
						// embed only if the object is not in a default path
						embedded = (IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetAbsolutePath(fileName) == null);
					}

					if (embedded)
					{
						// Embedded geometry is always written as ".dae" to match the loader lookup
						// in the serialization constructor.
						ISceneNodeWriter writer = IOManager.IORegistry[CyFileType.Object].FindWriterByExtension(".dae") as ISceneNodeWriter;
						if (writer != null)
						{
							MemoryStream ms = new MemoryStream();
							if (writer.Write(visualizationObject, ms, null))
							{
								info.AddValue("mVisualizationObjectStream", ms.ToArray());
							}
							else
							{
								// failed... embed with the filename only
								embedded = false;
							}
						}
						else
						{
							// failed... embed with the filename only
							embedded = false;
						}
					}
				}
			}


			// This flag is always written last, even without a DocumentWriter context, and then it
			// stays false.
			info.AddValue("mVisualizationStoredInStream", embedded);
		}

		/// <summary>
		/// Serialization constructor.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected BMeshObject(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Get the file name of the CAD mesh geometry.
			string cadMeshFileName = (string)info.GetValue("mFileName", typeof(string));
			// The stored name is converted before it is used for both loading and remembering.
			BaseObject.ConvertToCaadOne(ref cadMeshFileName);

			bool embedded = false;
			try
			{
				// Older files have no embedding flag and load as linked. A failed read falls back
				// to the same behavior.
				if (DocumentLoader.CheckFileVersion(context, 0, 5))
				{
					embedded = (bool)info.GetValue("mVisualizationStoredInStream", typeof(bool));
				}
			}
			catch
			{
				// Legacy
			}

			if (embedded)
			{
				byte[] world = (byte[])info.GetValue("mVisualizationObjectStream", typeof(byte[]));
				if (world == null)
				{
					throw new ObjectFileNotFoundException("strVisualizationObjectNotAvailableDueToErrorTitle", cadMeshFileName);
				}
				ISceneNodeLoader loader = IOManager.IORegistry[CyFileType.Object].FindLoaderByExtension(".dae") as ISceneNodeLoader;
				if (loader == null)
				{
					throw new ObjectFileNotFoundException("strVisualizationObjectNotAvailableDueToErrorTitle", cadMeshFileName);
				}

				MemoryStream ms = new MemoryStream(world);
				visualizationObject = loader.Load(ms);
				if (visualizationObject == null)
				{
					throw new ObjectFileNotFoundException("strVisualizationObjectNotAvailableDueToErrorTitle", cadMeshFileName);
				}
			}
			else
			{
				//
				// load the geometry from the specified file
				//
				if (cadMeshFileName == null || cadMeshFileName == string.Empty)
				{
					throw new BaseInvalidOperationException();
				}
				visualizationObject = SceneManager.LoadSceneNode(cadMeshFileName);
				if (visualizationObject == null)
				{
					throw new ObjectFileNotFoundException("strVisualizationObjectNotAvailableDueToErrorTitle", cadMeshFileName);
				}

				// Make sure that a group node owns the IStlGeometryNode as child!
				if (!(visualizationObject is IGroupNode))
				{
					IGroupNode groupNode = SceneManager.CreateGroupNode();
					visualizationObject.Parent = groupNode;
					visualizationObject = groupNode;
				}
				visualizationObject.HardCenterObject();
			}

			// := invers matrix of the current stl center transformation...
			replacementDim = visualizationObject.GetWorldExtends();

			// remember the file name...
			fileName = cadMeshFileName;

			// Set a new guid in the visualization object.
			visualizationObject.GUID = ObjectGuid;

			// Enable selection or querying in 3D scenes.
			visualizationObject.Selectable = true;

			// Prevent scene manager from disposing the visualization object.
			visualizationObject.LockDispose = true;
      
			// The loaded geometry was hard-centered, so the deserialized transformation from the
			// base class is reapplied to place it back in the scene.
			visualizationObject.TransformControl.SetTransform(transformation);

			//
			// transfer values
			//
			MeshObjectProperties p = this.Props;
			if (p == null)
			{
				throw new BaseInvalidOperationException();
			}
			visualizationObject.Name = p.ObjectName;
			UpdateGeometryProperties();
			visualizationObject.DropMode = p.DropMode;
			visualizationObject.DefaultZ = p.HeightFloor;
			p.ObjectInfo = visualizationObject.NonVisualChunks;

			// load 2d replacement
			useReplacement2D = info.GetBoolean("mUseReplacement2D");
			replacementTransformation = (Transform3D)info.GetValue("mReplacementTransformation", typeof(Transform3D));

			InitNon3DRep();

			// The item text only exists from file version 0.4 on. Older files get an empty string.
			if (DocumentLoader.CheckFileVersion(context, 0, 4))
			{
				itemText = info.GetString("mItemText");
			}
			else
			{
				itemText = String.Empty;
			}
		}

		#endregion BaseObject methods
    
		/// <summary>
		/// Checks if a given bounding box is inside the area of the detail.
		/// </summary>
		/// <param name="clippingPlanes"></param>
		/// <returns></returns>
		/// <exception cref="CyUtil.BaseArgumentNullException"></exception>
		protected bool InsideClipPlanes(Plane[] clippingPlanes)
		{
			if (clippingPlanes == null)
			{
				throw new BaseArgumentNullException("clippingPlanes");
			}

			if (visualizationObject == null)
			{
				return false;
			}

			// Create a box by extracting the eight corners of the given bounding box.
			IBounds bdBox = visualizationObject.WorldBounds;

			Vector3 min = bdBox.BoxMin;
			Vector3 max = bdBox.BoxMax;

			/*
			 * Now construct a box with eight points.
			 */
			Vector3 A = new Vector3(min.x, min.y, min.z);
			Vector3 B = new Vector3(min.x, max.y, min.z);
			Vector3 C = new Vector3(max.x, max.y, min.z);
			Vector3 D = new Vector3(max.x, min.y, min.z);
			Vector3 E = new Vector3(min.x, min.y, max.z);
			Vector3 F = new Vector3(min.x, max.y, max.z);
			Vector3 G = new Vector3(max.x, max.y, max.z);
			Vector3 H = new Vector3(max.x, min.y, max.z);

			// An object counts as outside only when all eight corners are outside a single plane.
			// Corners spread across different planes still count as inside, so this test is
			// conservative.
			foreach (Plane current in clippingPlanes)
			{
				if (current != null)
				{
					// ATTENTION: It's not enough to determine the if both bounding box
					// lies inside the halfspace represented by the detail, because the box
					// could lie complete outside (in some dimensions)!
					Util.PlaneSide side = current.GetPlaneSide(A);
					if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
					{
						side = current.GetPlaneSide(B);
						if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
						{
							side = current.GetPlaneSide(C);
							if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
							{
								side = current.GetPlaneSide(D);
								if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
								{
									side = current.GetPlaneSide(E);
									if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
									{
										side = current.GetPlaneSide(F);
										if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
										{
											side = current.GetPlaneSide(G);
											if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
											{
												side = current.GetPlaneSide(H);
												if (side != Util.PlaneSide.Positive && side != Util.PlaneSide.Coplanar)
												{
													return false;
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}

			return true;
		}

		#region mesh object special stuff

		void ExtractPolysFromSceneNode(ISceneNode sceneNode)
		{
			if (sceneNode == null)
			{
				return;
			}

			if (solidFacePolys == null)
			{
				solidFacePolys = new Poly3ExList();
			}

			IDisplayList displayList = sceneNode.DisplayList;

			//
			// 1. This node has a display list - draw the faces...
			//
			if (displayList != null)
			{
				// Vertices are transformed by the node's full world matrix. The inverse-transposed
				// matrix built here is computed but never applied to the vertices.
				Matrix4 mat = new Matrix4(sceneNode.WorldTransform.Matrix);
				Matrix4 matInverse = new Matrix4(mat);
				matInverse[3, 0] = 0;
				matInverse[3, 1] = 0;
				matInverse[3, 2] = 0;
				matInverse = matInverse.Inverse();
				Matrix4 matInverseTransposed = matInverse.Transposed();
        
				Vector3 a = new Vector3();
				Vector3 b = new Vector3();
				Vector3 c = new Vector3();

				for (int i = 0; i < displayList.FaceCount; ++i)
				{
					int a_index = 0;
					int b_index = 0;
					int c_index = 0;
					displayList.GetFace(i, ref a_index, ref b_index, ref c_index);
					displayList.GetVertex(a_index, a);
					displayList.GetVertex(b_index, b);
					displayList.GetVertex(c_index, c);

					Vector3 ta = a.Transformed(mat);
					Vector3 tb = b.Transformed(mat);
					Vector3 tc = c.Transformed(mat);

					Poly3 poly = new Poly3();
					Poly3Ex polyEx = new Poly3Ex();

					poly.Points.Add(ta);
					int tbIndex = poly.Points.Add(tb);
					int tcIndex = poly.Points.Add(tc);

					polyEx.AddPoly(poly);

					int polyExIndex = solidFacePolys.Add(polyEx);
				}
			}

			for (int i = 0; i < sceneNode.ChildCount; ++i)
			{
				ExtractPolysFromSceneNode(sceneNode.GetChild(i));
			}
		}

		#endregion mesh object special stuff

		// the list of polys which are now part of this object (for pick ray stuff, output)
		// the list consists of objects of type Poly3ExList...
		private void CalculateSolidFacePolysFromScene()
		{
			//
			// if already loaded... return
			//
			if (solidFacePolys.Count > 0)
			{
				return;
			}

			if (visualizationObject == null)
			{
				return;
			}

			// extract the polys...
			ExtractPolysFromSceneNode(visualizationObject);
		}

		private void UpdateProperties(ISceneNode node, IMaterialList materialList, ITextureList textureList)
		{
			if (node == null)
			{
				return;
			}

			// at the beginning evalutae all materials (and textures) contained in this node and its children...
			MeshObjectProperties p = Props;
			if (p == null)
			{
				return;
			}

			IDisplayList displayList = node.DisplayList;
			if (displayList != null)
			{
				p.AreaCount = p.AreaCount + displayList.FaceCount;
				p.PointCount = p.PointCount + displayList.VertexCount;
				// A material is counted only once across the node tree. Its base texture and
				// normal map are counted only when the material is first seen.
				if (materialList.IndexOf(displayList.Material) < 0)
				{
					p.MaterialCount = p.MaterialCount + 1;
					int matIndex = materialList.Add(displayList.Material);
					if (displayList.Material.BaseTexture != null)
					{
						if (textureList.IndexOf(displayList.Material.BaseTexture) < 0)
						{
							p.TextureCount = p.TextureCount + 1;
							textureList.Add(displayList.Material.BaseTexture);
						}
					}
					if (displayList.Material.NormalMap != null)
					{
						if (textureList.IndexOf(displayList.Material.NormalMap) < 0)
						{
							p.TextureCount = p.TextureCount + 1;
							int texIndex = textureList.Add(displayList.Material.NormalMap);
						}
					}
				}
			}
      
			for (int i = 0; i < node.ChildCount; ++i)
			{
				ISceneNode child = node.GetChild(i);
				if (child != null)
				{
					// Every non-null child at any depth counts as a subobject.
					p.SubobjectCount = p.SubobjectCount + 1;
					UpdateProperties(node.GetChild(i), materialList, textureList);
				}
			}
		}

		private void UpdateGeometryProperties()
		{
			MeshObjectProperties p = Props;
			if (p == null)
			{
				return;
			}

			// first reset all values...
			p.SubobjectCount = 0;
			p.AreaCount = 0;
			p.PointCount = 0;
			p.MaterialCount = 0;
			p.TextureCount = 0;
			// then init base values (e.g. subobjects and materials)
			IMaterialList materialList = new MaterialList();
			ITextureList textureList = new TextureList();
			UpdateProperties(visualizationObject, materialList, textureList);
		}

		private void InitNon3DRep()
		{
			try
			{
				ISceneNode obj = visualizationObject;
				// If the root has no symbol chunks but wraps exactly one child, the symbol is read
				// from that child. This matches the group wrapping done on load.
				if (obj.NonVisualChunks == null || obj.NonVisualChunks.Count < 1)
				{
					// no symbol chunks in the root - use the only child if there is one
					IGroupNode grpnd = obj as IGroupNode;
					if (grpnd != null)
					{
						if (grpnd.ChildCount == 1)
						{
							obj = grpnd.GetChild(0);
						}
					}
				}

				PersistentSymbol ps = SymbolLoader.ReadSymbolChunkFromSceneNode(obj);
				if (ps == null)
				{
					return;
				}

				replacement2D = ps.V2DObjects;
				if (replacement2D != null)
				{
					if (replacement2D.Count > 0)
					{
						// The symbol's own transformation is applied before scaling, so scaling
						// sees the final box.
						if (ps.Transformation != null && ps.Transformation != Matrix4.identityMatrix)
						{
							replacement2D.Transform(ps.Transformation);
						}
						if (ps.ScaleToObject)
						{
							V2DBoundingBox repBox = replacement2D.GetBoundingBox();
							if (replacementDim != null)
							{
								// Stretches the symbol so its bounding box matches the mesh
								// extents in X and Y. Example: a mesh 4 wide and 2 deep with a
								// symbol box of 2 by 1 gives scale factors 2 and 2. A symbol box
								// of zero width or height keeps factor 1 on that axis.
								double scaleX = Util.NearZero(repBox.Width) ? 1.0 : replacementDim.x / repBox.Width;
								double scaleY = Util.NearZero(repBox.Height) ? 1.0 : replacementDim.y / repBox.Height;

								Matrix4 mat = new Matrix4();
								mat.InitScaled(scaleX, scaleY, 1.0);
								replacement2D.Transform(mat);
							}
						}
					}
				}
			}
			catch
			{
				replacement2D = null;
				Logging.Log(this, "BMeshObject", "Symbolfile can't be read. Choose another one or produce a new file with CyCad", LoggingType.Error);
			}
		}

		private void InitProperties()
		{
			MeshObjectProperties p = new MeshObjectProperties();

			p.FileName = fileName;
			p.ObjectName = visualizationObject.Name;
			Vector3 size = visualizationObject.GetWorldExtends();
			p.Width = size.x;
			p.Height = size.z;
			p.Depth = size.y;
			p.DropMode = visualizationObject.DropMode;
			// HeightFloor is measured to the bottom of the box, so half the height is taken off
			// DefaultZ. Example: DefaultZ 2.0 and a height of 1.0 give HeightFloor 1.5.
			p.HeightFloor = visualizationObject.DefaultZ - size.z * 0.5;
			p.ObjectInfo = visualizationObject.NonVisualChunks;
			p.ScaleDistorted = false;

			objectProps.Add(p);

			// Add light properties...
			ISceneNodeList lightSources = new SceneNodeList();
			visualizationObject.ExtractLights(lightSources);

			if (lightSources.Count > 0)
			{
				int i = 0;
				foreach (ISceneNode current in lightSources)
				{
					ILightNode light = (ILightNode)current;
					// PreviewIndex is the light's position in ExtractLights order. OnAppliedData
					// and OnDeserializationFinished rely on that same order to find the matching
					// light node again.
					LightSourceProperties lp = new LightSourceProperties(typeof(BMeshObject), 0);
					lp.CopyValuesFrom(light);
					lp.PreviewIndex = i;

					int lpIndex = objectProps.Add(lp);

					++i;
				}
			}

			UpdateGeometryProperties();
		}
    #endregion BMeshObject Methods

    #region BMeshObject public Props

		/// <summary>
		/// Gets or sets a string provided to be played with by users.
		/// </summary>
		public string ItemText
		{
			get { return itemText; }
			set { itemText = value; }
		}

		/// <summary>
		/// Gets the SolidCollList of Solids that this object holds.
		/// </summary>
		public override SolidCollList Solids
		{
			get { return solids; }
		}
  
		/// <summary>
		/// Lists the polys of the geometry of this object.
		/// </summary>
		public override Poly3ExList FacesPolys
		{
			get
			{
				CalculateSolidFacePolysFromScene();
				return solidFacePolys;
			}
		}
    
		/// <summary>
		/// Gets the BMeshObject properties, if not exists returns null.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectDimensions", AssignablePropertyType.Container)]
		public MeshObjectProperties Props
		{
			get { return objectProps.GetTypedObject(typeof(MeshObjectProperties)) as MeshObjectProperties; }
		}

		/// <summary>
		/// Gets materials.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strMeshObjectMaterials", AssignablePropertyType.PageDialog)]
		public MaterialProxy TransferMaterials
		{
			get
			{
				return new MaterialProxy(visualizationMaterials);
			}
		}

		/// <summary>
		/// Gets the filename property.
		/// </summary>
		public string Filename
		{
			get 
			{
				return fileName;
			}
		}

		#endregion BMeshObject public Props
	}
}
