/*
 * Wraps an NC tree node, the Bough, which lives in this element's NC beam properties, and turns it
 * into solids for the 2D and 3D views. Geometry runs from the properties and Bough, through
 * NcTree.CreateSolids, into the inherited solids collection. GetVisualizationObject then builds on
 * those solids and adds black lines taken from polyline clients. Move, rotate and transform calls
 * change the Bough matrix, while data-apply and modify events rebuild the solids. Edits also set
 * "manuel" flags on the element's own component properties or on a parent BaseBeamArea.
 * ConstructSolidGeometry relies on the properties and Bough being in place, and it discards the
 * current visualization object before it rebuilds.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.AECPlus.NcStruct.Solids;

using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Tools;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;

namespace Brivelin.AECPlus.Elements.Beams
{
	/// <summary>
	/// Abstract base for beam-like elements. Subclasses supply the cross-section size, the drawing
	/// type, the texture transform and cloning, and this class drives tree insertion, solid
	/// building, transformations and manual-change tracking.
	/// </summary>
	[Serializable]
	public abstract class AECNcNodeElement : AECElement, IAECTreeElement, ICustomTaskProvider, IToggleOffsetProvider
	{
		#region FIELDS

		public ToolMulti3D multiTool3D;

		/// <summary>
		/// Bit flags read by ConstructSolidGeometry. Bit 1 keeps the tree's solids out of the
		/// solids collection, and bit 4 adds a connection-pivot cylinder. The constructor starts it
		/// at 0.
		/// </summary>
		public int viewTypeFlags;

		/// <summary>
		/// only for export/import: solid geometry
		/// </summary>
		protected SolidObjCollection mExternResultObjs;

		/// <summary>
		/// Backing value for IsManualPossible. While it is false, the property falls back to the
		/// geometrical manuel flag.
		/// </summary>
		internal bool isManualPossible;

		#endregion FIELDS

		#region abstract members

		public abstract override object Clone();

		public abstract override object CloneUndo();

		public abstract eBeamDrawingType BeamDrawingType { get; }

		public abstract double CrossSectionHeight { get; }

		public abstract double CrossSectionWidth { get; }

		public abstract Transform3D TextureTransform { get; }

		#endregion abstract members

		#region Constructor, Destructor

		/// <summary>
		/// With null properties the element gets no properties at all, and any later
		/// NcBeamProperties access falls into that getter's fallback path.
		/// </summary>
		public AECNcNodeElement(Document doc, AECProperties properties, bool cloneVisuMat)
			: base(doc)
		{
			isManualPossible = false;
			viewTypeFlags = 0;
			if (properties == null)
				return;

			int index = objectProps.Add(properties);
			if (cloneVisuMat)
				properties.Materials.CloneOrInstantiateVisuMaterials();
			// When the visualization material list exists but is empty, each material's visu index
			// is reset first. UpdateVisuMaterials then fills the list from those materials.
			if (visualizationMaterials != null && visualizationMaterials.Count < 1)
			{
				foreach (AECMaterial mat in properties.Materials)
					mat.ResetVisuMaterialIndex();
			}
			properties.Materials.UpdateVisuMaterials(visualizationMaterials);
		}

		//copy constructor
		public AECNcNodeElement(AECNcNodeElement src) : base(src) { }

		public AECNcNodeElement(SerializationInfo info, StreamingContext context): base(info, context)
		{
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		#endregion Constructor, Destructor

		#region Implementation of ICustomTaskProvider

		/// <summary>
		/// Throws on a null list. The 3D-parameters task is offered only when an ancestor
		/// BaseBeamArea exists. Listeners of the select-change event may then add further tasks,
		/// and the method returns true in every non-throwing case.
		/// </summary>
		public bool AddCustomTasks(CustomTaskList customTasks)
		{
			if (customTasks == null)
				throw new BaseArgumentNullException(A.SL.L(211037));
			if (FindParent(typeof(BaseBeamArea)) is BaseBeamArea)
				customTasks.Add(new CustomTask(ResourceHelper.GetString(A.SL.L(189813)), new EventHandler(this.ShowParameters3D_Clicked), Shortcut.None));

			AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(customTasks, eAECEventArgsDescription.eAddCustomTask));
			return true;
		}

		/// <summary>
		/// Looks the parent area up again at click time, so nothing opens if the element no longer
		/// sits under a BaseBeamArea.
		/// </summary>
		private void ShowParameters3D_Clicked(Object sender, System.EventArgs e)
		{
			BaseBeamArea parent = FindParent(typeof(BaseBeamArea)) as BaseBeamArea;
			if (parent != null)
			{
				DialogResult dr = parent.ShowDialog();
			}
		}

		#endregion

		#region implementation of IAECTreeElement

		public override void InitDelegates(TreeMutationReason reason)
		{
			base.InitDelegates(reason);
		}

		/// <summary>
		/// For ExChanged no update data is handed on. For every other reason the element itself is
		/// returned.
		/// </summary>
		public override Object GetUpdateData(TreeMutationReason reason)
		{
			if (reason == TreeMutationReason.ExChanged)
				return null;
			return this;
		}

		/// <summary>
		/// Rebuilds only the solids. The element is not removed from or re-inserted into the views
		/// here.
		/// </summary>
		public virtual void RebuildTree(AECElement sender, Object data)
		{
			ConstructSolidGeometry();
		}

		#endregion implementation of IAECTreeElement

		/// <summary>
		/// Returns the first AECNcNodeElementProperties in the list. It returns null when the list
		/// is null or holds none.
		/// </summary>
		private AECNcNodeElementProperties GetNcBeamProperty(IList dataObjects)
		{
			if (dataObjects == null)
				return null;
			foreach (object obj in dataObjects)
				if (obj is AECNcNodeElementProperties)
					return (obj as AECNcNodeElementProperties);
			return null;
		}

		/// <summary>
		/// removes the attribute from all clients of the node
		/// </summary>
		/// <param name="topPtr"></param>
		internal static void CorectAburg(NcNode topPtr)
		{
			// Only the direct clients of topPtr are visited. The node itself and deeper
			// descendants keep the attribute.
			foreach (NcBaseNode clt in topPtr.Clients)
			{
				NcAttribute attPtr = clt.Attributes.Find(A.SL.L(50));
				if (attPtr != null)
					clt.Attributes.Remove(attPtr);
			}
		}

		#region core methods

		protected override void OnApplyingData(ApplyingDataCancelEventArgs cancelEventArgs)
		{
			// The base handler runs first. The client-count check below is skipped while a 3D
			// preview is open.
			base.OnApplyingData(cancelEventArgs);
			// this should happen only in 3dbeam, not in preview3d dialog
			if (NcBeamProperties.Preview3D != null)
				return;

			// check if there's a diff. in the clients, if yes set the manuel status
			AECNcNodeElementProperties oState = GetNcBeamProperty(cancelEventArgs.DataObjects);
			// oState is the incoming data and cState the element's current properties. If either
			// is missing, nothing is flagged.
			AECNcNodeElementProperties cState = GetNcBeamProperty(objectProps);
			if (oState == null || cState == null)
				return;
			// A different client count means CNC operations were added or removed by hand, for
			// example 3 current clients against 2 incoming. Both states get the geometrical and
			// removed_CNC flags, so the flags survive whichever state ends up applied.
			if (oState.Bough.Clients.Count != cState.Bough.Clients.Count)
			{
				oState.SetManuelFlag(ComponentManuelFlags.geometrical);
				oState.SetManuelFlag(ComponentManuelFlags.removed_CNC);
				cState.SetManuelFlag(ComponentManuelFlags.geometrical);
				cState.SetManuelFlag(ComponentManuelFlags.removed_CNC);
			}
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			// Visualization materials are refreshed before any rebuild, so new scene nodes pick up
			// the current materials.
			AECProperties aecProps = GetAECProperties;
			if (aecProps != null)
				aecProps.Materials.UpdateVisuMaterials(visualizationMaterials);
			// Without dialog event data, a full rebuild of the solids and the visualization object
			// is done.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
				return;
			}
			switch (eventArgs.EventArgs.Reason)
			{
				// A material change only recolours the existing scene nodes, with no new solids.
				// Reasons other than the two handled here do no geometry work.
				case DialogChangeReason.MaterialChanged:
					UpdateMaterials();
					break;
				case DialogChangeReason.DefaultsLoading:
					ConstructSolidGeometry();
					visualizationObject = CreateVisualizationObject();
					break;
			}
		}

		#endregion core methods

		#region transformations

		/// <summary>
		/// The relative transform is applied after the Bough's current matrix (Bough.Matrix *
		/// relTrans). Listeners then receive relTrans through the box-element event. When the Bough
		/// has no matrix, nothing happens and no event fires.
		/// </summary>
		public virtual void TransformCoordinates(Matrix4 relTrans)
		{
			if (Bough.Matrix == null)
				return;
			Matrix34 newMatrix = Bough.Matrix * relTrans.GetMatrix34();
			bool isTransformed = Bough.TransformCoordinates(true, newMatrix);
			AECEvents.FireOnCreateBoxElement(this, new AECEventArgs(relTrans));
		}

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// The base class moves the element first, and then the Bough follows with a pure
			// translation matrix built from the same vector.
			base.Move(translation, createUndoEntry);
			TransformCoordinates(Matrix4.Translation(translation.x, translation.y, translation.z));
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			// The rotation matrix is built from the same centre, axis and angle that the base call
			// used, so the Bough turns with the element.
			Matrix4 rot = Matrix4.Rotation(center, axis, angle);
			TransformCoordinates(rot);
		}

		/// <summary>
		/// NOT USED
		/// </summary>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
		}

		/// <summary>
		/// Like the other Mirror overload, this does not call the base class, so neither the
		/// element nor its Bough changes.
		/// </summary>
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		/// <summary>
		/// Applies the same post-multiplication as TransformCoordinates, but it raises no
		/// box-element event.
		/// </summary>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			Matrix34 newMatrix = Bough.Matrix * matrix.GetMatrix34();
			bool isTransformed = Bough.TransformCoordinates(true, newMatrix);
		}

		#endregion transformations

		#region Reconstruction

		/// <summary>
		/// Resynchronises visualization materials and then inserts the Bough under the root of a
		/// fresh NcTree. The node returned by InsertBough replaces the old reference. Any exception
		/// is logged at debug level and swallowed, so reconstruction can leave the Bough outside a
		/// tree.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();
				AECProperties aecProps = GetAECProperties;
				if (aecProps != null)
					aecProps.Materials.UpdateVisuMaterials(visualizationMaterials);
				if (Bough != null)
				{
					NcTree tree = new NcTree();
					Bough = tree.Root.InsertBough(Bough);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Solids are rebuilt only after the base reconstruction has finished.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			ConstructSolidGeometry();
		}

		#endregion Reconstruction

		#region others

		/// <summary>
		/// Returns true if the modification carries any of the listed flags: move, rotate, split,
		/// object altering, the two outset kinds, or resizing in X or Y. Any other combination
		/// returns false.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			if (FlagSet.AnyFlagsSet(modification, Modifications.Move))
				return true;
			if (FlagSet.AnyFlagsSet(modification, Modifications.Rotate))
				return true;
			if (FlagSet.AnyFlagsSet(modification,
				Modifications.Split | Modifications.ObjectAltering | Modifications.UniformOutset | Modifications.VariableOutset))
				return true;
			if (FlagSet.AnyFlagsSet(modification,
				Modifications.ResizeX | Modifications.ResizeY))
				return true;
			return false;
		}

		/// <summary>
		/// getter for the relative transformation origin (used as reference-point in the modifications)
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override Vector3 GetMutationOrigin(Modifications modification)
		{
			// The box origin, from a brick page or the Bough matrix, is preferred, with the Bough
			// matrix origin as fallback. Any exception yields a new zero vector.
			try
			{
				Matrix34 matrix;
				Vector3 boxSize;
				if (GetBoxParameter(out matrix, out boxSize))
					return matrix.Origin;
				return Bough.Matrix.Origin;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return new Vector3();
			}
		}

		/// <summary>
		/// getter for the origins list (used as helper for translation in move modification)
		/// </summary>
		/// <param name="toggleOffsets"></param>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{ 
			// When box parameters exist, the caller's list is replaced by one zero offset.
			// Otherwise the list is left untouched and false is returned.
			Matrix34 matrix;
			Vector3 boxSize;
			if (GetBoxParameter(out matrix, out boxSize))
			{
				toggleOffsets.Clear();
				toggleOffsets.Add(new Vector3());
				return true;
			}
			return false;
		}

		#endregion others

		#region misc-methods

		/// <summary>
		/// Timber means Bough type 10000 to 10199 inclusive. A failure, for example a missing
		/// Bough, reads as false.
		/// </summary>
		public bool IsTimber
		{
			get
			{
				try
				{
					return (Bough.Typ >= 10000 && Bough.Typ <= 10199);
				}
				catch
				{
					return false;
				}
			}
		}
		/// <summary>
		/// Panel means type 10401 to 10499. Unlike IsTimber, there is no exception guard here.
		/// </summary>
		public bool IsPanel
		{
			get { return (Bough.Typ >= 10401 && Bough.Typ <= 10499); }
		}

		/// <summary>
		/// Get RayXYZ based on Upper face of page
		/// </summary>
		/// <returns></returns>
		public virtual RayXYZ GetMeasurementLineOnTop()
		{
			try
			{
				// The ray sits at half the page's Y size and half its Z size. For sizeY 0.2 and
				// sizeZ 0.3 that is (0.1, 0.15). GetMeasurementLineOnBot uses (0.1, -0.15).
				NcPage page = new NcPage(Bough, eRefPageTyp.eNULL, true);
				return page.GetRay(page.sizeY * 0.5, page.sizeZ * 0.5);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.Message, LoggingType.Debug);
				return null;
			}
		}
		/// <summary>
		/// Get RayXYZ based on Bot face of page
		/// </summary>
		/// <returns></returns>
		public virtual RayXYZ GetMeasurementLineOnBot()
		{
			try
			{
				NcPage page = new NcPage(Bough, eRefPageTyp.eNULL, true);
				return page.GetRay(page.sizeY * 0.5, -page.sizeZ * 0.5);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.Message, LoggingType.Debug);
				return null;
			}
		}

		/// <summary>
		/// Places a saw cut on the Bough between the two planes. It returns true whenever
		/// CNC_PlaceSaw does not throw.
		/// </summary>
		public bool TrimmCut(PlanePN pl1, PlanePN pl2, Vector3 refPt, double distance, bool addCut)
		{
			try
			{
				NcNode cutNode = CncSaws.CNC_PlaceSaw(Bough, refPt, pl1, pl2, distance, addCut);
				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		/// <summary>
		/// Casts a ray from p1 towards p2 against the visualization object. A hit counts only if
		/// its distance along the normalized direction lies strictly between 0.00001 and the line
		/// length minus 0.00001. For a line of length 2, a hit at 1.0 gives true, and hits at the
		/// endpoints give false. On success piercingPoint is overwritten in place, and any
		/// exception gives false.
		/// </summary>
		public bool IsPiercing(Line3 line, ref Vector3 piercingPoint)
		{
			try
			{
				Ray ray = new Ray(line.p1, line.p2 - line.p1);
				double fLenth = line.Length;
				ISceneNode visu = GetVisualizationObject();
				if (visu != null)
				{
					ISceneNode pickedSceneNode = null;
					Vector3 pickPoint = new Vector3();
					Vector3 pickedFaceNormal = new Vector3();
					Vector2 pickPoint2D = new Vector2();
					int pickedPrimitiveIndex = -1;
					Vector3 axis = Vector3.Normalize(ray.direction);
					if (visu.GetRayIntersection(ray, ref pickedSceneNode, pickPoint, pickedFaceNormal, pickPoint2D, out pickedPrimitiveIndex))
					{
						// Rejects a zero-length direction, where p1 equals p2, before the distance
						// is measured.
						if (Vector3.DotProduct(axis, axis) > 1e-8)
						{
							double dLen = Vector3.DotProduct(axis, pickPoint - ray.origin);
							if (dLen > 0.00001 && dLen < fLenth - 0.00001)
							{
								piercingPoint.CopyValuesFrom(pickPoint);
								return true;
							}
						}
					}
				}
				return false;
			}
			catch { return false; }
		}

		#endregion misc-methods

		#region 2D/3D

		/// <summary>
		/// Draws nothing when there are no solids. Top views draw every face polygon that has at
		/// least one contour. Section views draw the solids' 2D rep, and every other view falls
		/// back to the base class.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan)
	    {
			try
			{
						if (solids == null)
							return;
						if(solids.Count<1)return;
						if (viewMan is ViewManTopView)
						{
							// Geometrically manual beams are drawn with a 0.25 royal-blue line so
							// they stand out from generated ones.
							bool isManuel = this.NcBeamProperties.IsManuel(ComponentManuelFlags.geometrical);
							LineProperties topLineType = null;
							if (isManuel)
								topLineType = new LineProperties(0.25f, Color.RoyalBlue);
							else
								topLineType = new LineProperties();
							foreach (Brivelin.CySolid.Solid solid in solids)
							{
								foreach (Poly3Ex poly in solid.FacesPolys())
									if (poly.Contours.Count >= 1)
										viewMan.InsertPoly3Ex(this, poly, topLineType, new FillProperties(), V2DObjectBehaviorFlags.UnsuitableForDistanceCalculation | V2DObjectBehaviorFlags.UnsuitableForBroken | V2DObjectBehaviorFlags.UnsuitableForMirenboy);
							}
						}
						else if (viewMan is ViewManSection)
						{
							// The section branch reads the geometrical bit straight from
							// ManuelStatus, where the top-view branch used IsManuel.
							bool isManuel = FlagSet.AnyFlagsSet(NcBeamProperties.ManuelStatus, (int)ComponentManuelFlags.geometrical);
							AECEventArgs e = new AECEventArgs(viewMan, eAECEventArgsDescription.eInsertedRep2D);
							// An external handler may place a LineProperties in returnedData to
							// override the section line style.
							AECEvents.FireOnLineStyleChangeBaseObject(this, e);// external change2d
							if (e.returnedData is LineProperties)
							{
								LineProperties lt = e.returnedData as LineProperties;
								if (isManuel)
								{
									// The width is increased by 0.2 on a clone, so the style
									// object returned by the handler is not changed.
									LineProperties clone = lt.Clone() as LineProperties;
									clone.Width = lt.Width + 0.2f;
									lt = clone;
								}
								InsertSolid2DRep(viewMan, lt, FillProperties.Default);
							}
							else
							{
								LineProperties lt = null;
								if (isManuel)
									lt = new LineProperties(0.25f, Color.RoyalBlue);
								else
									lt = new LineProperties();
								InsertSolid2DRep(viewMan, lt, FillProperties.Default);
							}
						}
						else
							base.Insert2DRep(viewMan);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
	    }


		public override void Insert3DRep(ViewMan3D viewMan)
		{
			
				// A failure in the base 3D insert is only logged, so one bad element does not
				// interrupt the view.
				try
				{
					base.Insert3DRep(viewMan);
				}
				catch (Exception ex)
				{
					Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				}
		}

		// get visuObj.. should add 'SolidLine' elements
		public override ISceneNode GetVisualizationObject()
		{
			// The base call prepares visualizationObject. The loop then appends a black
			// ColoredLine3 for each SolidLine found, searching through the subtree, under every
			// polyline-type direct client of the Bough.
			base.GetVisualizationObject();
			try
			{
				foreach (NcNode child in Bough.Clients)
				{
					if (child.Typ == (int)NcBaseObj.etBaseType.Polyline)
					{
						NcBaseObjCollection coll = new NcBaseObjCollection();
						child.FindObjects(ref coll, typeof(SolidLine), true);
						foreach (SolidLine l in coll)
						{
							Line3 line = l.GetLine();
							if (line != null)
							{
								ColoredLine3 specialLn = new ColoredLine3();
								specialLn.Color = new MeltaBex.Color4(Color.Black);
								specialLn.Line.p1.CopyValuesFrom(line.p1);
								specialLn.Line.p2.CopyValuesFrom(line.p2);
								specialLn.ParentNode = visualizationObject;
								int index = visualizationObject.Lines3D.Add(specialLn);
							}
						}
					}
				}
			}
			catch { }
			return visualizationObject;
		}

		public void CreateAECNcNodeElementViewObject()
		{
			try
			{
				// Removal, rebuild and reinsert happen in this order, so the views release the old
				// geometry before the new solids exist.
				Document.ViewManRemove(this, true);
				ConstructSolidGeometry();
				Document.ViewManInsert(this, true);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		public override object GetRebuildElement(object sender, TreeMutationReason reason)
		{
			// An external change marks the parent beam area as geometrically manual before the
			// base class decides what to rebuild.
			if (reason == TreeMutationReason.ExChanged)
			{
				BaseBeamArea bea = Parent as BaseBeamArea;
				if (bea != null)
					bea.SetManuel(ComponentManuelFlags.geometrical);
			}
			return base.GetRebuildElement(sender, reason);
		}

		public void CallUpdateModifiedObjectChanged()
		{
			// Routes an ObjectChanged event through UpdateModified, which rebuilds the solids and
			// refreshes the views.
			this.UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectChanged, null));
		}

		#endregion 2D/3D

		#region events

	    public override void OnPastedObject(CopyObjectsEventArgs eventArgs)
		{
			base.OnPastedObject(eventArgs);
			// Pasted copies carry the copied flag on their first component properties.
			SetManuel(ComponentManuelFlags.copied);
		}

		/// <summary>
		/// rebuilds the beam on changes and marks the parent beam area as manually changed
		/// </summary>		
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			try
			{
				// Only events whose sender is an AECNcNodeElement are handled here. The base
				// handler still runs afterwards, even after an exception.
				if (eventArgs.Sender is AECNcNodeElement)
				{
					switch (eventArgs.Description)
					{
						case BaseObjectEventDescription.ObjectChanged:
							// Discards the old scene node, rebuilds the solids, and then removes
							// and reinserts the element so the views show the new geometry.
							if (visualizationObject != null)
								DisposeVisualizationObject(false);
							ConstructSolidGeometry();
							Document.ViewManRemove(this, true);
							Document.ViewManInsert(this, true);
							if (!eventArgs.Reactive)
							{
								BaseBeamArea ba = Parent as BaseBeamArea;
								if (ba != null)
									ba.DivideProperties.ManuelStatus |= (int)ComponentManuelFlags.geometrical;
							}
							break;
						case BaseObjectEventDescription.ObjectDetached:
							AECElement pp = Parent as AECElement;
							// Only a non-reactive detach marks the parent and removes this element
							// from a tree parent.
							if (!eventArgs.Reactive)
							{
								if ((Parent as BaseBeamArea) != null)
								{
									(Parent as BaseBeamArea).SetManuel(ComponentManuelFlags.geometrical);
								}
								if (pp != null && pp.IsTreeElement)
								pp.RemoveChildElement(this, false);
							}
							break;
						case BaseObjectEventDescription.ObjectAddedTo:
						case BaseObjectEventDescription.PropertiesAdded:
						case BaseObjectEventDescription.PropertiesRemoved:
							if (!eventArgs.Reactive)
							{
								BaseBeamArea ba = Parent as BaseBeamArea;
								if (ba != null)
									ba.SetManuel(ComponentManuelFlags.geometrical);
							}
							break;
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
			base.UpdateModified(eventArgs);
		}

		#endregion events
		#region common

		public override void ConstructSolidGeometry()
		{
			try
			{
				// The old scene node and solids are cleared first. If the method returns early
				// below, the element is left with no solids.
				if (visualizationObject != null)
					DisposeVisualizationObject(false);
				ClearSolidGeometry();
				AECProperties aecProps = GetAECProperties;
				if (aecProps == null)
					return;
				int materialID = -1;
				// The first material's visu index becomes the Bough's material. It stays -1 when
				// there are no materials.
				if (aecProps.Materials.Count > 0)
					materialID = aecProps.Materials[0].VisuMaterialIndex;
				// map external beam's solids, e.g. for import/export
				if (mExternResultObjs != null)
				{
					// Imported solids are taken as they are. No tree is built, no pivot cylinder
					// is added and no event fires.
					foreach (SolidObj so in mExternResultObjs)
					{
						Brivelin.CySolid.Solid solid = so.mCySolid;
						solids.Add(solid);
					}
					return;
				}
				// init
				NcTree tree = Bough.GetParentTree() as NcTree;
				// A Bough that is not in a tree is attached to the root of a new NcTree, and the
				// returned client node replaces it.
				if (tree == null)
				{
					tree = new NcTree();
					Bough = tree.Root.AddClient(Bough);
				}
				NcBaseObj bs = Bough;
				bs.MaterialID = materialID;
				// The cross-section width and height from the subclass are written as Bough
				// parameters before the tree computes its solids.
				NcPara parameter = bs.Parameter.Set(new NcPara(A.SL.L(199125), CrossSectionWidth));
				parameter = bs.Parameter.Set(new NcPara(A.SL.L(199130), CrossSectionHeight));
				// calc
				SolidObjCollection result = tree.CreateSolids(null);
				if (!FlagSet.AnyFlagsSet(viewTypeFlags, 1) && result != null)
				{
					foreach (SolidObj so in result)
					{
						Brivelin.CySolid.Solid solid = so.mCySolid;
						// Each solid's texture matrix is set to the inverse of its placement
						// matrix.
						solid.TextureMatrixInverted = Matrix34.Invert(so.mMatrix);
						solids.Add(solid);
					}
					AECEvents.FireOnCreateBoxElement(this, new AECEventArgs(result));
				}
				if (FlagSet.AnyFlagsSet(viewTypeFlags, 4)) // connectionpivot
				{
					Matrix34 matrix;
					Vector3 boxParam;
					GetBoxParameter(out matrix, out boxParam);
					// Pivot diameter is min(0.01, min(width, height) / 3). A section of 0.12 by
					// 0.2 gives min(0.01, 0.04) = 0.01, and a width of 0.024 gives 0.008.
					double connectionPivotRadius = Brivelin.CyMath.Util.Min(CrossSectionWidth, CrossSectionHeight);
					double minDia = Brivelin.CyMath.Util.Min(0.01, connectionPivotRadius / 3.0);
					Brivelin.CySolid.Solid cylinder = new Solid();
					// The cylinder is 0.02 longer than the box length and is shifted back by 0.01,
					// so it sticks out 0.01 at each end. The quarter-turn rotation and the box
					// matrix then place it along the beam.
					cylinder.Cylinder(minDia, boxParam.x + 0.02);
					cylinder.Translate(0, 0, -0.01);
					cylinder.Rotate(0, -Math.PI / 2.0, 0);
					cylinder.Transform(new Matrix4(matrix));
					solids.Add(cylinder);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		public bool IsManuel(ComponentManuelFlags flag)
		{
			try
			{
				// Only the first ComponentBaseProperties is checked. Having none, or any
				// exception, gives false.
				ComponentBaseProperties prop = null;
				foreach (BaseProperties propB in this.Properties)
				{
					prop = propB as ComponentBaseProperties;
					if (prop != null)
						break;
				}
				if (prop != null)
					if (FlagSet.AnyFlagsSet(prop.ManuelStatus, (int)flag))
						return true;
				return false;
			}
			catch { return false; }
		}

		/// <summary>
		/// sets the manuel flag on the first component properties
		/// </summary>
		/// <param name="flag"></param>
		public virtual void SetManuel(ComponentManuelFlags flag)
		{
			// The flag is set only on the first ComponentBaseProperties. Nothing happens when
			// there is none.
			try
			{
				ComponentBaseProperties prop = null;
				foreach (BaseProperties propB in this.Properties)
				{
					prop = propB as ComponentBaseProperties;
					if (prop != null)
						break;
				}
				if (prop != null)
					prop.SetManuelFlag(flag);
			}
			catch { }
		}

		private bool GetBrickBoxParameter(ref Matrix34 matrix, ref Vector3 boxSize)
		{
			try
			{
				// Only a Bough whose first solid is a SolidBrick uses the front-page box. An empty
				// solid list throws, which is logged and gives false.
				if (!(Bough.Solids[0] is SolidBrick))
				{
					return false;
				}
				NcPage page = new NcPage(Bough, eRefPageTyp.eFront, true);
				matrix = page.matrix;
				boxSize = new Vector3(page.sizeX, page.sizeY, page.sizeZ);
				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		/// <summary>
		/// get beam origin 
		/// </summary>
		/// <returns></returns>
		public bool GetBoxParameter(out Matrix34 matrix, out Vector3 boxSize)
		{
			// Both outputs start as null, so callers that get false must not use them.
			matrix = null;
			boxSize = null;
			try
			{
				if (GetBrickBoxParameter(ref matrix, ref boxSize))
					return true;
                // Fallback box: a clone of the Bough matrix, with the length parameter as X and
                // the cross-section width and height as Y and Z.
                matrix = Bough.Matrix.Clone() as Matrix34;
				boxSize = new Vector3(Bough.GetParaDouble(A.SL.L(199092)), CrossSectionWidth, CrossSectionHeight);
				return matrix != null;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		/// <summary>
		/// getter for the beam (x-k) boundaries 
		/// </summary>
		/// <param name="matrix"></param>
		/// <param name="boxSize"></param>
		/// <param name="refPoint"></param>
		/// <param name="onBegin"></param>
		/// <returns></returns>
		public bool GetBoxParameter(out Matrix34 matrix, out Vector3 boxSize, Vector3 refPoint, ref bool onBegin)
		{
			// A null refPoint gives false even though matrix and boxSize are already set.
			if (!GetBoxParameter(out matrix, out boxSize))
				return false;
			if (refPoint == null)
				return false;
			// The end point lies boxSize.x along local X from the origin. For a length of 4 and a
			// point 1 from the start (3 from the end), onBegin is true. A tie gives false.
			double distToStartPt = refPoint.GetDistanceTo(matrix.Origin);
			double distToEndPt = refPoint.GetDistanceTo(matrix.MultPointX(boxSize.x));
			onBegin = distToStartPt < distToEndPt;
			return true;
		}

		/// <summary>
		/// getter for the size of the beam's local box
		/// </summary>
		/// <returns></returns>
		public Vector3 GetBBoxSize()
		{
			try
			{
				NcNode node = Bough;
				// Only types 10000 to 11000 are measured. The size is the local box's max minus
				// min, and every other case returns null.
				if (node.Typ >= 10000 && node.Typ <= 11000)
				{
					Vector3 minP = null;
					Vector3 maxP = null;
					Matrix34 mtx = null;
					if (node.BeamGetLocalBox(node.SolidObject == null, out minP, out maxP, out mtx))
						return maxP - minP;
				}
				return null;
			}
			catch { return null; }
		}

		public List<NcNode> GetCncOperationList()
		{
			try
			{
				// get cnctyp node
				List<NcNode> cncNodes = new List<NcNode>();
				// Collects the direct clients typed 0 to 9999. It returns an empty list when there
				// are none and null on an exception.
				foreach (NcNode c in Bough.Clients)
				{
					if (c.Typ >= 0 && c.Typ <= 9999)
					{
						cncNodes.Add(c);
					}
				}
				return cncNodes;
			}
			catch { return null; }
		}

		/// <summary>
		/// getter for the position number attribute of the given type
		/// </summary>
		/// <param name="type"></param>
		/// <returns></returns>
		public string GetPostitionNumber(eBeamPositionType type)
		{
			// Two position types map to attribute keys on the Bough, and every other type returns
			// null. A missing attribute also gives null.
			try
			{
				string attKey = null;
				switch (type)
				{
					case eBeamPositionType.eJobCardMeasurements:
						attKey = A.SL.L(216227);
						break;
					case eBeamPositionType.eTimberJoineryMachineList:
						attKey = A.SL.L(216212);
						break;
					default:
						return null;
				}
				NcAttribute att = Bough.Attributes.Find(attKey);
				if (att == null)
					return null;
				return att.mVal;
			}
			catch { return null; }
		}

		/// <summary>
		/// moves the axis of the first solid to the given reference point
		/// </summary>
		/// <param name="node"></param>
		/// <param name="refPoint"></param>
		/// <returns></returns>
		public static bool MoveAxis(NcNode node, int refPoint)
		{
			try
			{
				// The first solid is tried as a SolidBrick and then as a SolidPolyAlongSpline. Any
				// other solid type returns false.
				NcBaseSolid solid = node.Solids[0] as SolidBrick;// get first solid
				if (solid == null)
				{
					solid = node.Solids[0] as SolidPolyAlongSpline;
				}
				if (solid != null)
				{
					// Movements are cleared before each call, so only one translation is ever
					// active. An unrecognised refPoint leaves the solid with no movement.
					solid.Movements.Clear();// Always reset for more deterministic behaviour
					switch (refPoint)
					{
						case (int)eRefPoint.TopCenter:
							int ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(199122), A.SL.L(216261));
							break;
						case (int)eRefPoint.FrontLeft:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203892), A.SL.L(216261));
							break;
						case (int)eRefPoint.FrontCenter:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203823), A.SL.L(216261));
							break;
						case (int)eRefPoint.MiddleCenter:
							solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(199122), A.SL.L(202326));
							break;
						case (int)eRefPoint.MiddleLeft:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203892), A.SL.L(202326));
							break;
						case (int)eRefPoint.MiddleFront:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203823), A.SL.L(202326));
							break;
						case (int)eRefPoint.BottomLeft:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203892), A.SL.L(199122));
							break;
						case (int)eRefPoint.BottomFront:
							ipos = solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(203823), A.SL.L(199122));
							break;
						case (int)eRefPoint.BottomCenter:
							solid.Movements.AddTranslation(A.SL.L(216246), A.SL.L(199122), A.SL.L(199122));
							break;
					}
					// The node is recomputed after the movement change. The method reports true
					// whatever this call returns.
					bool res = node.ComputeMovementsAndParameter();
					return true;
				}
				return false;
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}
		public bool MoveAxis(int refPoint)
		{
			// On success the solids are rebuilt and the element is flagged geometrically manual.
			// The views are not refreshed here.
			if (MoveAxis(Bough, refPoint))
			{
				ConstructSolidGeometry();
				SetManuel(ComponentManuelFlags.geometrical);
				return true;
			}
			return false;
		}

		public Matrix34 GetMatrixFromAxis(Vector3 axP1, Vector3 axP2)
		{
			Matrix34 res = Matrix34.FromTwoPoints(axP1, axP2);
			return res;
		}

		public void CopyMaterialFrom(AECMaterial material)
		{
			if (material==null)
				return;
			try
			{
				if (material != null)
				{
					// Copies the values into the beam's existing material and resets its visu
					// index. The visualization material list is then rebuilt so it holds just this
					// material. The solids are not rebuilt here.
					AECMaterial newMat = NcBeamProperties.Material as AECMaterial;
					newMat.CopyValuesFrom(material);
					newMat.ResetVisuMaterialIndex();
					visualizationMaterials.Clear();
					newMat.UpdateVisuMaterials(visualizationMaterials);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		#endregion common
		#region properties
		/// <summary>
		/// The base class exposes no edge line and ignores assignments.
		/// </summary>
		public virtual Line3 EdgeCoords
		{
			get { return null; }
			set { }
		}
		public virtual bool IsManualPossible
		{
			// True when explicitly allowed. Otherwise it mirrors the geometrical manuel flag.
			get
			{
				if (!isManualPossible)
				{
					if (IsManuel(ComponentManuelFlags.geometrical))
						return true;
					return false;
				}
				return isManualPossible;
			}
			set
			{
				isManualPossible = value;
			}
		}
		public AECProperties GetAECProperties
        {
            get
            {
				// Returns the first AECProperties entry, or null when there is none.
				foreach (BaseProperties basProp in Properties)
					if (basProp is AECProperties)
						return basProp as AECProperties;
                return null;
            }
        }
        public AECNcNodeElementProperties NcBeamProperties
        {
            get
            {
				// If none of the properties is an AECNcNodeElementProperties, a FreeTimber
				// BaseNcBeamProperties is created and appended, and a warning is logged. Reading
				// this getter, or Bough, can therefore change Properties.
				if (Properties[0] is AECNcNodeElementProperties)
					return Properties[0] as AECNcNodeElementProperties;
				foreach (BaseProperties basProp in Properties)
                    if (basProp is AECNcNodeElementProperties)
                        return basProp as AECNcNodeElementProperties;
                // Old Documents need this
                Logging.Log(this, A.SL.L(216203), LoggingType.Warning);
                BaseNcBeamProperties beamProp = new BaseNcBeamProperties(GetType(), eNcBeamTypes.FreeTimber, true);
                Properties.Add(beamProp);
                return beamProp;
            }
        }
        public NcNode Bough
		{
			// The Bough is held by the NC beam properties, so replacing those properties also
			// replaces the node.
			get { return NcBeamProperties.Bough; }
			set { NcBeamProperties.Bough = value; }
		}

	    public override string ItemDescription
        {
            get
            {
				// Width and height are each multiplied by 100 before formatting. A width of 0.12
				// is formatted from 12.
				return NcBeamProperties.Name + A.SL.L(216278) +
					String.Format(A.SL.L(216281), NcBeamProperties.Width * 100) + A.SL.L(216292) +
					String.Format(A.SL.L(216281), NcBeamProperties.Height * 100);
			}
		}

		public IAECMaterial Material
		{
			get
			{
				AECProperties aecProps = GetAECProperties;
				if (aecProps == null)
					return null;
				// Returns the first material of the AEC properties, or null when the element has
				// no AECProperties.
				return aecProps.Materials[0];
			}
		}

		private void UpdateMaterials()
		{
			// Without a scene node there is nothing to recolour.
			if (visualizationObject == null)
				return;
			UpdateNodeMaterials(visualizationObject);
		}
		
		private void UpdateNodeMaterials(ISceneNode node)
		{
			try
			{
				if (node == null)
					return;
				// A node whose material index is negative or outside the visualization material
				// list keeps its material, but its children are still visited. An exception is
				// logged and stops only the current subtree.
				if (node.SolidMaterialIndex >= 0)
				{
					if (node.SolidMaterialIndex < visualizationMaterials.Count)
					{
						node.Material.CopyFrom(visualizationMaterials[node.SolidMaterialIndex], false);
						node.TextureTransform.CopyValuesFrom(NcBeamProperties.TextureTransform);
					}
				}
				for (int i = 0; i < node.ChildCount; i++)
					UpdateNodeMaterials(node.GetChild(i));
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		#endregion
	}
}
