/*
 * Previews one or more objects being placed so that they follow the cursor in both 3D and 2D
 * views. The constructors collect the objects and record a reference point, which is the part of
 * the objects held under the cursor. When the tool is a ToolPlaceObject, mesh objects are cloned
 * and each clone is rotated by the tool's angle. Draw3D builds one group scene node on first use,
 * then moves it on each call and snaps it to nearby snap points. DrawLines2D builds each 2D view's
 * outline lines once and caches them per view manager. OnAngleChanged rotates the cached node,
 * meshes and lines by the angle delta and drops the caches that must be rebuilt instead.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Cursors
{
	public class CursorBaseObject : CursorStandard
	{
		/// <summary>
		/// The objects being previewed; mesh objects here may be rotated clones rather than the
		/// objects passed in.
		/// </summary>
		protected BaseObjectCollList baseObjects = new BaseObjectCollList();

		/// <summary>
		/// Scene nodes whose subtree holds snap points, passed to SnapToSnapPoints; it is created
		/// only when such a node is found and otherwise stays null.
		/// </summary>
		protected SceneNodeList snapIgnores;

		/// <summary>
		/// Maps a view manager to its Line2List, or to null when that view produced no lines, so
		/// the lines are never rebuilt for a view already seen.
		/// </summary>
		protected Hashtable viewManLineMap = new Hashtable();

		/// <summary>
		/// Drawing is offset by the cursor point minus this point plus the tool's ToggleOffset;
		/// reference (1,1,0), cursor (5,3,0) and a zero toggle give offset (4,2,0).
		/// </summary>
		protected Vector3 referencePoint = new Vector3();

		/// <summary>
		/// SnapToSnapPoints fills this with the snap displacement, which is then reused as the
		/// ghost offset.
		/// </summary>
		protected Vector3 snapDir = new Vector3();

		/// <summary>
		/// Two-level cache: the view manager GUID string maps to a dictionary, which maps a mesh
		/// filename to its V2DMeshObject.
		/// </summary>
		protected StringObjectDictionary meshObjectCache = new StringObjectDictionary();

		public Vector3 ReferencePoint
		{
			get
			{
				return this.referencePoint;
			}
		}

		public StringObjectDictionary MeshObjectCache
		{
			get
			{
				return this.meshObjectCache;
			}
		}

		public CursorBaseObject(Tool tool, BaseObject baseObject, Vector3 refPoint) : base(tool, CursorStandard.CursorType.None)
		{
			if (baseObject == null)
			{
				// A null object throws instead of creating an empty preview.
				throw new BaseArgumentNullException(A.UA.L(4099));
			}
			BaseObject baseObject2 = baseObject;
			if (baseObject2 is BMeshObject)
			{
				ToolPlaceObject toolPlaceObject = tool as ToolPlaceObject;
				if (toolPlaceObject != null)
				{
					double angle = toolPlaceObject.Angle;
					// The rotation is applied to the clone, not to the object that was passed in.
					baseObject2 = (BaseObject)baseObject.Clone();
					if (!Util.NearZero(angle))
					{
						// The rotation is about the object's own origin around world Z, and it is
						// skipped for a near-zero angle.
						baseObject2.Rotate(baseObject2.Transformation.Matrix.Origin, Vector3.unitZ, angle, false);
					}
				}
			}
			this.baseObjects.Add(baseObject2);
			// A null refPoint leaves the reference point at its initial value.
			if (refPoint != null)
			{
				this.referencePoint.CopyValuesFrom(refPoint);
			}
		}

		public CursorBaseObject(Tool tool, BaseObjectCollList baseObjects, Vector3 refPoint) : base(tool, CursorStandard.CursorType.None)
		{
			if (baseObjects == null)
			{
				throw new BaseArgumentNullException(A.UA.L(127793));
			}
			// The angle is read once and applied to every mesh clone; non-mesh objects are added
			// as given.
			ToolPlaceObject toolPlaceObject = tool as ToolPlaceObject;
			double num = 0.0;
			if (toolPlaceObject != null)
			{
				num = toolPlaceObject.Angle;
			}
			foreach (BaseObject current in baseObjects)
			{
				BaseObject baseObject = current;
				if (toolPlaceObject != null && baseObject is BMeshObject)
				{
					baseObject = (BaseObject)current.Clone();
					if (!Util.NearZero(num))
					{
						baseObject.Rotate(baseObject.Transformation.Matrix.Origin, Vector3.unitZ, num, false);
					}
				}
				this.baseObjects.Add(baseObject);
			}
			if (refPoint != null)
			{
				this.referencePoint.CopyValuesFrom(refPoint);
			}
		}

		~CursorBaseObject()
		{
			// Releases the preview scene node if Draw3D built one.
			if (this.visuObject != null)
			{
				SceneManager.DisposeSceneNode(this.visuObject);
			}
		}

		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			// The group node is built only once; later calls only move it.
			if (this.visuObject == null)
			{
				IGroupNode groupNode = SceneManager.CreateGroupNode();
				ViewMan3D viewMan3D = viewMap.ViewMan as ViewMan3D;
				foreach (IBaseObject current in this.baseObjects)
				{
					BaseObject baseObject = (BaseObject)current;
					ISceneNode sceneNode = null;
					if (viewMan3D != null)
					{
					    // The 3D view manager's cursoring node is preferred; construction elements
					    // fall back to their own visualization object.
					    sceneNode = viewMan3D.GetCursoringObject(baseObject);
					}
					if (sceneNode != null)
					{
						groupNode.AddChild(sceneNode);
						if (CursorBaseObject.CheckSnapPoints(sceneNode))
						{
							if (this.snapIgnores == null)
							{
								this.snapIgnores = new SceneNodeList();
							}
							this.snapIgnores.Add(sceneNode);
						}
					}
					else if (baseObject is BConstructionalElement)
					{
						ISceneNode visualizationObject = (baseObject as BConstructionalElement).GetVisualizationObject();
						if (visualizationObject != null)
						{
							if (CursorBaseObject.CheckSnapPoints(visualizationObject))
							{
								if (this.snapIgnores == null)
								{
									this.snapIgnores = new SceneNodeList();
								}
								// The source visualization node is recorded for snapping, while a
								// clone of it goes into the group.
								this.snapIgnores.Add(visualizationObject);
							}
							sceneNode = (ISceneNode)((ICloneable)visualizationObject).Clone();
							groupNode.AddChild(sceneNode);
						}
					}
				}
				// An empty group is disposed and visuObject stays null, so the next call tries to
				// build the node again.
				if (groupNode.ChildCount > 0)
				{
					this.visuObject = groupNode;
				}
				else
				{
					SceneManager.DisposeSceneNode(groupNode);
				}
			}
			if (this.visuObject != null)
			{
				ViewMap3D viewMap3D = viewMap as ViewMap3D;
				if (viewMap3D != null)
				{
					// Each call moves the node to the cursor, offset by the reference point and
					// the tool's toggle offset.
					this.visuObject.TransformControl.MoveTo(point - this.referencePoint + base.tool.ToggleOffset);
					viewMap3D.AddVisuObject(this.visuObject);
					if (this.snapIgnores != null)
					{
						// On a snap, the ghost is displaced by snapDir and the tool's
						// ExternalOffset is set to its negation. Otherwise both are reset to zero
						// so that an earlier snap does not persist. Without recorded snap nodes,
						// no snapping is tried.
						if (viewMap3D.SnapToSnapPoints(this.visuObject, this.snapIgnores, Application.Settings.Snap.SnapRadius, this.snapDir))
						{
							this.visuObject.HasGhost = true;
							this.visuObject.GhostOffset = this.snapDir;
							base.tool.ExternalOffset = -this.snapDir;
						}
						else
						{
							this.visuObject.HasGhost = false;
							this.visuObject.GhostOffset.SetValues(0.0, 0.0, 0.0);
							base.tool.ExternalOffset.SetValues(0.0, 0.0, 0.0);
						}
					}
				}
			}
		}

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			// The outline lines are drawn before the base cursor draw.
			this.DrawLines2D(graphics, viewMap, point);
			base.Draw(graphics, viewMap, point);
		}

		public virtual void DrawLines2D(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			ViewMan2D viewMan2D = viewMap.ViewMan as ViewMan2D;
			if (viewMan2D == null)
			{
				return;
			}
			Line2List line2List = null;
			ToolPlaceObject toolPlaceObject = this.Tool as ToolPlaceObject;
			double num = 0.0;
			if (toolPlaceObject != null)
			{
				num = toolPlaceObject.Angle;
			}
			// Lines are built the first time a view manager is seen; later calls only reuse the
			// cached list at a new offset.
			if (!this.viewManLineMap.ContainsKey(viewMan2D))
			{
				string viewManKey = viewMan2D.ViewManGuid.ToString();
				Line2List line2List2 = new Line2List();
				foreach (BaseObject current in this.baseObjects)
				{
					// The view manager's own cursor lines come first; the mesh and symbol
					// fallbacks run only when it returns none.
					Line2List line2List3 = viewMan2D.GetCursorLines(current);
					if (line2List3 == null || line2List3.Count == 0)
					{
						if (current is BMeshObject)
						{
							BMeshObject bMeshObject = current as BMeshObject;
							V2DMeshObject v2DMeshObject = null;
							// An existing 2D representation is preferred. Otherwise a
							// V2DMeshObject is generated from the visualization node using the
							// inverse view transform, and if that throws, this object contributes
							// no lines.
							V2DObjectList v2DObjectList = bMeshObject.Get2DRep(viewMan2D);
							if (v2DObjectList != null && v2DObjectList.Count > 0)
							{
								line2List3 = v2DObjectList.GetLines();
								// Only a representation that is a single V2DMeshObject is kept for
								// the cache.
								if (v2DObjectList.Count == 1 && v2DObjectList[0] is V2DMeshObject)
								{
									v2DMeshObject = (v2DObjectList[0] as V2DMeshObject);
								}
							}
							else
							{
								Matrix4 matrix;
								try
								{
									matrix = viewMan2D.Transform.Inverse();
									v2DMeshObject = new V2DMeshObject(bMeshObject.GetVisualizationObject(), this.tool.CurrentPoint, matrix, LineProperties.Default, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable, viewMan2D.RepresentationFlags);
								    line2List3 = v2DMeshObject.GetLines();
                                }
								catch
								{
									line2List3 = null;
								}
							}
							// The per-view dictionary is created when missing, and an entry with
							// the same filename has its value replaced.
							if (this.meshObjectCache != null && v2DMeshObject != null)
							{
								StringObjectPair stringObjectPair;
								if (!this.meshObjectCache.ContainsKey(viewManKey))
								{
									stringObjectPair = new StringObjectPair(viewMan2D.ViewManGuid.ToString(), new StringObjectDictionary());
									this.meshObjectCache.Add(stringObjectPair);
								}
								else
								{
									int num2 = this.meshObjectCache.IndexOfKey(viewManKey);
									stringObjectPair = this.meshObjectCache[num2];
								}
								StringObjectDictionary stringObjectDictionary = stringObjectPair.Value as StringObjectDictionary;
								if (stringObjectDictionary != null)
								{
									if (!stringObjectDictionary.ContainsKey(bMeshObject.Filename))
									{
										StringObjectPair stringObjectPair2 = new StringObjectPair(bMeshObject.Filename, v2DMeshObject);
										stringObjectDictionary.Add(stringObjectPair2);
									}
									else
									{
										int num3 = stringObjectDictionary.IndexOfKey(bMeshObject.Filename);
										if (num3 >= 0)
										{
											StringObjectPair stringObjectPair3 = stringObjectDictionary[num3];
											stringObjectPair3.Value = v2DMeshObject;
										}
									}
								}
							}
						}
						else if (current is BSymbol)
						{
							// Symbol lines come from a clone of its 2D objects, rotated about the
							// origin by the tool angle, then shifted by where the world origin
							// falls in view-manager coordinates.
							V2DObjectList v2DObjectList2 = (current as BSymbol).V2DObjects.Clone() as V2DObjectList;
							if (v2DObjectList2 != null)
							{
								if (!Util.NearZero(num))
								{
									Matrix4 matrix4 = new Matrix4();
									matrix4.InitAxisRotated(new Vector3(0.0, 0.0, 1.0), num);
									v2DObjectList2.Transform(matrix4);
								}
								line2List3 = v2DObjectList2.GetLines();
								Vector2 vector = new Vector2(viewMan2D.WCtoViewManC(new Vector3()));
								if (!vector.NearEqual(new Vector2()))
								{
									Matrix4 matrix5 = new Matrix4();
									matrix5.InitTranslated(vector.x, vector.y, 0.0);
									line2List3.Transform(matrix5);
								}
							}
						}
					}
					if (line2List3 != null && line2List3.Count > 0)
					{
						// Above MaxCursorLineCount, the object's lines are replaced by the closed
						// outline of the convex hull of all line endpoints. The closing edge is
						// added only when the hull reports Closed.
						if (line2List3.Count > Application.Settings.Common.MaxCursorLineCount)
						{
							Vector2List vector2List = new Vector2List();
							foreach (Line2 current2 in line2List3)
							{
								vector2List.Add(current2.p1);
								vector2List.Add(current2.p2);
							}
							Poly2 poly = Poly2.ConvexHull(vector2List);
							line2List3.Clear();
							for (int i = 1; i < poly.PointCount; i++)
							{
								line2List3.Add(new Line2(poly.Points[i - 1], poly.Points[i]));
							}
							if (poly.Closed)
							{
								line2List3.Add(new Line2(poly.Points[poly.PointCount - 1], poly.Points[0]));
							}
							line2List2.AddRange(line2List3);
						}
						else
						{
							line2List2.AddRange(line2List3);
						}
					}
				}
				if (line2List2.Count > 0)
				{
					line2List = line2List2;
				}
				// The entry is stored even when it is null, so a view without lines is not rebuilt
				// on every mouse move.
				this.viewManLineMap.Add(viewMan2D, line2List);
			}
			Vector3 vector3 = point - this.referencePoint + base.tool.ToggleOffset;
			line2List = (this.viewManLineMap[viewMan2D] as Line2List);
			if (line2List != null)
			{
				this.DrawViewManLines2D(graphics, viewMap, vector3, line2List);
			}
		}

		public void OnAngleChanged(double angle, double deltaAngle)
		{
			// A near-zero delta changes nothing and skips both view updates.
			if (Util.NearZero(deltaAngle))
			{
				return;
			}
			try
			{
				// The cursor is cleared in all views before anything is rotated, and redrawn at
				// the end.
				base.tool.Document.UpdateAllViews(ViewUpdateReason.ClearCursor, null);
				if (this.visuObject != null)
				{
					this.visuObject.TransformControl.RotateZ(deltaAngle);
				}
				bool flag = false;
				foreach (BaseObject current in this.baseObjects)
				{
					if (current is BMeshObject)
					{
						// Mesh objects are rotated in place, and the flag records that at least
						// one mesh was rotated.
						current.Rotate(current.Transformation.Matrix.Origin, Vector3.unitZ, deltaAngle, false);
						flag = true;
					}
				}
				List<ViewMan> list = new List<ViewMan>();
				IEnumerator enumerator = this.viewManLineMap.Keys.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						ViewMan viewMan = enumerator.Current as ViewMan;
						if (viewMan != null)
						{
							// When meshes rotated, section views are queued for removal from the
							// line map and their mesh cache entry is dropped, so the next
							// DrawLines2D rebuilds them.
							if (flag && viewMan is ViewManSection)
							{
								list.Add(viewMan);
								if (this.meshObjectCache != null && this.meshObjectCache.ContainsKey(viewMan.ViewManGuid.ToString()))
								{
									int num = this.meshObjectCache.IndexOfKey(viewMan.ViewManGuid.ToString());
									if (num >= 0)
									{
										StringObjectPair stringObjectPair = this.meshObjectCache[num];
										this.meshObjectCache.Remove(stringObjectPair);
									}
								}
							}
							else
							{
								// In top views, cached mesh representations are rotated about Z by
								// the same delta.
								if (flag && viewMan is ViewManTopView && this.meshObjectCache != null && this.meshObjectCache.ContainsKey(viewMan.ViewManGuid.ToString()))
								{
									StringObjectDictionary stringObjectDictionary = this.meshObjectCache.GetByKey(viewMan.ViewManGuid.ToString()) as StringObjectDictionary;
									if (stringObjectDictionary != null)
									{
										foreach (object value in stringObjectDictionary.Values)
										{
											V2DMeshObject current2 = value as V2DMeshObject;
											if (current2 != null)
											{
												Matrix4 matrix = new Matrix4();
												matrix.InitAxisRotated(new Vector3(0.0, 0.0, 1.0), deltaAngle);
												current2.Transform(matrix);
											}
										}
									}
								}
								Line2List line2List = this.viewManLineMap[viewMan] as Line2List;
								if (line2List != null)
								{
									ViewMan2D viewMan2D = viewMan as ViewMan2D;
									if (viewMan2D != null)
									{
										Matrix4 matrix2;
										// Top-view lines are rotated about the view-manager
										// origin. Other 2D views rotate about the point where the
										// world origin maps, by translating it to the origin,
										// rotating, then translating back.
										if (viewMan is ViewManTopView)
										{
											matrix2 = new Matrix4();
											matrix2.InitAxisRotated(new Vector3(0.0, 0.0, 1.0), deltaAngle);
										}
										else
										{
											Matrix4 matrix3 = new Matrix4();
											matrix3.InitAxisRotated(new Vector3(0.0, 0.0, 1.0), deltaAngle);
											Vector3 vector = viewMan2D.WCtoViewManC(new Vector3(0.0, 0.0, 0.0));
											matrix2 = new Matrix4();
											matrix2.PostTranslate(vector.Inverted());
											matrix2.PostConcat(matrix3);
											matrix2.PostTranslate(vector);
										}
										line2List.Transform(matrix2);
									}
								}
							}
						}
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
				// Removal happens after enumeration because a Hashtable cannot be modified while
				// its keys are being enumerated.
				if (list.Count > 0)
				{
					for (int i = list.Count - 1; i >= 0; i--)
					{
						this.viewManLineMap.Remove(list[i]);
					}
				}
				list.Clear();
			    base.tool.Document.UpdateAllViews(ViewUpdateReason.DrawCursor, null);
			}
			catch (Exception exception)
			{
				// Any exception is logged at debug level and swallowed, which also skips the final
				// DrawCursor update.
				Logging.Log(this, A.UA.L(127764), exception, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Searches depth-first and returns true once the node or any descendant has snap points; a
		/// null node returns false.
		/// </summary>
		private static bool CheckSnapPoints(ISceneNode sceneNode)
		{
			if (sceneNode == null)
			{
				return false;
			}
			if (sceneNode.HasSnapPoints)
			{
				return true;
			}
			for (int i = 0; i < sceneNode.ChildCount; i++)
			{
				if (CursorBaseObject.CheckSnapPoints(sceneNode.GetChild(i)))
				{
					return true;
				}
			}
			return false;
		}
	}
}
