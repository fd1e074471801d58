/*
 * Builds the thin plate solids that lie on roof surfaces, and updates those plates when the roof
 * changes. The static helpers first clip a roof surface's 2D outline against the roof outline
 * contours (ClipOutline). BuildSurfacePlates then lifts each outer contour back onto the surface
 * plane as a plate with holes. UpdateSurfacePlates reuses existing child plates in order and
 * creates new ones for the rest, kind P as living surfaces and kind M as outer surfaces. Each
 * plate's ConstructSolidGeometry sweeps its polygon by the roof's visible thickness, and
 * GetVisualizationObject wraps those solids for Insert3DRep.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using GarmeZo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.BatiRoof;
namespace Brivelin.AECPlus.Elements.Roof {
	/// <summary>
	/// Roof plate element that stores no fields of its own, so serialization and copying just defer
	/// to the base surface.
	/// </summary>
	[Serializable]
	public class BaseRoofSurfacePlate: BaseRoofSurface, IAECTreeElement, ISerializable, ICustomTaskProvider {
		#region constructors
		public BaseRoofSurfacePlate(Document doc, RoofSurfacePlateProperties props, GarmeZoSurface surPoly)
			: base(doc, props, surPoly) {
		}
		/// <summary>
		/// Copy constructor shared by Clone and CloneUndo.
		/// </summary>
		public BaseRoofSurfacePlate(BaseRoofSurfacePlate src)
			: base(src) {
		}
		#endregion
		#region serialization
		// serialization
		public BaseRoofSurfacePlate(SerializationInfo info, StreamingContext context)
			: base(info, context) {
		}
		/// <summary>
		/// Only base data is written, matching the deserialization constructor above, which only
		/// reads base data.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
		}
		#endregion
		#region BConstructionalElement overrides
		/// <summary>
		/// A clone gets a fresh GUID so it is a separate element, whereas CloneUndo keeps the GUID
		/// so an undo snapshot still matches the live element.
		/// </summary>
		public override object Clone() {
			BaseRoofSurfacePlate clone = new BaseRoofSurfacePlate(this);
			clone.objectGuid = Guid.NewGuid();
			return clone;
		}
		public override object CloneUndo() {
			return new BaseRoofSurfacePlate(this);
		}
		public override void Insert3DRep(ViewMan3D viewMan) {
			try {
				// Under a roof shape, the plate is drawn in 3D only when IsFreeTimberWork is true;
				// a plate with no roof shape ancestor is always drawn.
				BaseRoofShape bs = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
				if (bs != null) {
					switch (bs.ShapeProps.IsFreeTimberWork) {
						case false:
							return;
					}
				}
				MeltaBex.Public.ISceneNode visObj = GetVisualizationObject();
				if (visObj != null) {
					// Selection state is copied onto the scene node before it is inserted, so the
					// view shows it highlighted straight away.
					visObj.Selected = objectSelected;
					viewMan.InsertVisualizationObject(this, visObj);
				}
			} catch (Exception e) {
				// Failures are logged with their stack trace rather than thrown, so one broken
				// plate does not stop the view from filling.
				Logging.Log(this, A.SL.L(208806), e.StackTrace, LoggingType.Unspecified);
			}
		}
		/// <summary>
		/// Adds no tasks and reports true.
		/// </summary>
		public override bool AddCustomTasks(CustomTaskList customTasks) {
			return true;
		}
		public override void Insert2DRep(ViewMan2D viewMan) {
			base.Insert2DRep(viewMan);
			if (viewMan != null) {
				// Only section views get the cut solid drawing, using default line properties and
				// a new fill.
				if (viewMan is ViewManSection) {
					InsertSolid2DRep(viewMan, LineProperties.Default, new FillProperties());
				}
			}
		}
		#endregion
		/// <summary>
		/// Always gypsum board here; the property is virtual so subclasses can return another
		/// material.
		/// </summary>
		public virtual RoofMaterial MatrialID {
			get {
				return RoofMaterial.GypsumBoard;
			}
		}
		#region geometry and visualization
		/// <summary>
		/// Rebuilds this plate's solids from mGarmeZoSurface: one swept solid with holes cut out,
		/// or one solid per rung, all raised by the roof's level height.
		/// </summary>
		public override void ConstructSolidGeometry() {
			try {
				if (visualizationObject != null) {
					// The cached scene node is dropped first, so the next GetVisualizationObject
					// call builds from the new solids rather than the old ones.
					DisposeVisualizationObject(false);
				}
				ClearSolidGeometry();
				// dz is the level Z of the nearest AECRoofElement ancestor and stays 0 without
				// one; iOff is passed as 0 to Sweep.
				double dz = 0;
				int iOff = 0;
				AECRoofElement aECRoofElement = FindParent(typeof(AECRoofElement)) as AECRoofElement;
				if (aECRoofElement != null) {
					dz = aECRoofElement.GetLevelZ();
					double dminZ = aECRoofElement.Roof.Min.z;
					double dmaxZ = aECRoofElement.Roof.Max.z;
				}
				if (this.mGarmeZoSurface != null) {
					// Surfaces with two points or fewer, or with area not above 0.001, yield no
					// solid, so solids stays empty after ClearSolidGeometry.
					if (this.mGarmeZoSurface.PointCount > 2 && this.mGarmeZoSurface.Area > 0.001) {
						double dThickess = aECRoofElement.RoofProps.dVisibleSurThickness;
						// The thickness is clamped to at least 0.001 so the sweep never has zero
						// length.
						dThickess = Util.Max(dThickess, 0.001);

						if (this.mGarmeZoSurface.Rungs == null) {
							Solid solid = new Solid();

							Vector3 refV = mGarmeZoSurface.GetPoint(0);
							Vector3 Normal = mGarmeZoSurface.GetPolygonPlane().Normal;

							// The plane offset by the thickness along the normal is intersected
							// with the vertical line through the first point, so the sweep becomes
							// vertical. For a unit normal its height is thickness divided by the
							// normal's z. For example, 0.02 with z = 0.5 gives a vertical sweep of
							// 0.04.
							Vector3 sweepV = Normal * dThickess;

							sweepV = new PlanePN(refV + sweepV, Normal).Intersection(refV, refV + new Vector3(0, 0, 1)) - refV;

							solid.Sweep(this.mGarmeZoSurface, sweepV, iOff, iOff, iOff);
							Matrix4 matTrans = Matrix4.Translation(sweepV * 0);
							// sweepV * 0 leaves the first factor as the identity, so the net move
							// is just the level height dz.
							matTrans = matTrans * Matrix4.Translation(0, 0, dz);
							solid.Transform(matTrans);

							//处理槽洞
							if (this.mGarmeZoSurface.Holes != null) {
								// Each hole is reversed when its normal differs from the surface's
								// (dot below 0.999). It is swept five times the plate's sweep and
								// moved back by half. With a sweep of 0.04 the cutter spans -0.1
								// to 0.1 around the surface and passes through the 0 to 0.04 plate
								// before it is subtracted.
								foreach (GarmeZoSurface item in this.mGarmeZoSurface.Holes) {
									Poly3 hole = new Poly3(item);
									Vector3 Normal1 = item.GetPolygonPlane().Normal;
									double iu = Vector3.DotProduct(Normal, Normal1);
									Solid holeSolid = new Solid();
									if (iu < 0.999)
										hole.Revert();
									Vector3 sweeptV = sweepV * 5;
									try {
										hole.RemoveDuplicates();
										hole.RemoveUnnecessaryPoints();
										if (hole.PointCount > 2) {
											holeSolid.Sweep(hole, sweeptV);
											holeSolid.Transform(Matrix4.Translation(sweeptV * -0.5) * Matrix4.Translation(0, 0, dz));
											solid.Difference(holeSolid);
										}
									} catch (Exception ex) {
										// A hole that fails to sweep or subtract is skipped, and
										// the plate keeps its solid without that opening.
										ex.ToString();
									}
								}

							}
							int num = this.solids.Add(solid);
						} else {
							// Each rung is swept along its own normal and then moved back by the
							// full sweep, so the solid lies on the far side of the rung polygon.
							// Holes are not cut on this path.
							foreach (GarmeZoSurface item in this.mGarmeZoSurface.Rungs) {

								Solid solid = new Solid();
								Vector3 sweepV = item.GetPolygonPlane().Normal * dThickess;
								solid.Sweep(item, sweepV);
								Matrix4 matTrans = Matrix4.Translation(sweepV * -1);
								matTrans = matTrans * Matrix4.Translation(0, 0, dz);
								solid.Transform(matTrans);

								int num = this.solids.Add(solid);
							}
						}
					}
				}
			} catch (Exception ex) {
				Logging.Log(this, ex.StackTrace);
			}
		}
		public override MeltaBex.Public.ISceneNode GetVisualizationObject() {
			// Built lazily and cached, with one child node per solid using VisualizationMaterials;
			// it is rebuilt only after ConstructSolidGeometry disposes it.
			if (this.visualizationObject == null) {
				if (this.Solids != null) {
					MeltaBex.Public.IGroupNode groupNode = MeltaBex.Public.SceneManager.CreateGroupNode();
					groupNode.GUID = this.ObjectGuid;

					foreach (Solid solid in this.Solids) {
						MeltaBex.Public.ISceneNode obj = solid.VisualizationObject(this.VisualizationMaterials);
						int num = groupNode.AddChild(obj);
					}
					this.visualizationObject = groupNode;
					groupNode.Selectable = true;
					groupNode.LockDispose = true;
				}
			}
			return this.visualizationObject;
		}
		#endregion
		#region 板 roof surface plate
		/// <summary>
		/// Turns one roof surface into plate polygons with holes, and returns null if anything
		/// throws. The surface's crease matrix gives the plane, and the surface's 2D outline is
		/// clipped by ClipOutline. Each counter-clockwise contour of the result becomes a plate
		/// lifted onto the plane, and the clockwise contours plus the roof surface holes become
		/// that plate's holes.
		/// </summary>
		internal static Poly3List BuildSurfacePlates(A.SurfacePlateKind type, Poly2List outSurPoly2, GarmeZoSurface roofSur, eVisibleSurfaceOptions options) {
			try {
				Poly3List rts = new Poly3List();
				Matrix34 mat34 = roofSur.Crease.ComputeMatrix();
				PlanePN mPlanePN = new PlanePN(mat34.Origin, mat34.MultNormalNotNormalize(new Vector3(0, 0, 1)));
				Poly2 surPoly2 = RoofSurfaceListData.GetPoly2FromPoly3(roofSur);

				PlanePN boundPlanePN = mPlanePN;
				//边界平面法向，应该与此屋面板所对应的parent，或grandparent平面的法向保持一致
				if (roofSur.IsRung) {
					Plane plane = roofSur.GetPolygonPlane();
					if (plane != null && plane.Normal.Length > 0.0001) {
						boundPlanePN.Normal.CopyValuesFrom(plane.Normal);
					}
				}

				Poly2ExList newPoly2ExList = ClipOutline(type, surPoly2, outSurPoly2, options);
				foreach (Poly2Ex item in newPoly2ExList) {
					foreach (Poly2 poly2 in item.Contours) {

						// Only counter-clockwise contours start a plate; clockwise contours in the
						// same group are treated as holes below.
						if (poly2.Winding == Util.WindingRule.CCW) {
							GarmeZoSurface new_plate = new GarmeZoSurface();
							foreach (Vector2 p in poly2.Points) {
								Vector3 p_3d = Vector3.PiercingVertialWidthPlane(new Vector3(p), boundPlanePN.Point, boundPlanePN.Normal);
								int num = new_plate.Points.Add(new GarmeZoEdge(p_3d.x, p_3d.y, p_3d.z, new GarmeZoEdgeInfo(roofSur)));
							}
							// The hole set takes every clockwise contour of the group that still
							// has more than two points after cleanup.
							Poly2List newPoly2List = new Poly2List();
							foreach (Poly2 item2 in item.Contours) {
								if (item2.Winding == Util.WindingRule.CW) {
									item2.RemoveDuplicates();
									item2.RemoveUnnecessaryPoints();
									if (item2.Points.Count > 2) {
										int num = newPoly2List.Add(item2);
									}
								}
							}
							// Each roof surface hole is unioned into the hole set in turn; the set
							// is replaced only when the union yields at least one contour.
							if (roofSur.Holes != null) {
								foreach (GarmeZoSurface item2 in roofSur.Holes) {
									Poly2 holePoly2 = RoofSurfaceListData.GetPoly2FromPoly3(item2);
									if (holePoly2 != null && holePoly2.Points.Count > 2) {
										Poly2Ex holePoly2Ex = new Poly2Ex(holePoly2);
										Poly2Ex clipPoly2Ex = new Poly2Ex(newPoly2List);
										Poly2Ex result = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, clipPoly2Ex, holePoly2Ex));
										if (result != null) {
											if (result.Contours.Count > 0) {
												newPoly2List = new Poly2List();
												newPoly2List.AddRange(result.Contours);
											}
										}
									}
								}
							}
							if (newPoly2List.Count > 0) {
								// hi is the hole's index in the set, counted even when no hole
								// plate results, and it is stored in the Tag of the hole plate's
								// first point.
								int hi = 0;
								foreach (Poly2 poly2Hole in newPoly2List) {
									// The plate contour is intersected with the hole, and the
									// points of every resulting piece are appended into one hole
									// plate.
									Poly2List newPoly2List2 = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, poly2, poly2Hole);

									if (newPoly2List2 != null) {
										GarmeZoSurface holePlate = new GarmeZoSurface();
										foreach (Poly2 item3 in newPoly2List2) {
											foreach (Vector2 h in item3.Points) {
												Vector3 p_3d = Vector3.PiercingVertialWidthPlane(new Vector3(h), boundPlanePN.Point, boundPlanePN.Normal);
												int num = holePlate.Points.Add(new GarmeZoEdge(p_3d.x, p_3d.y, p_3d.z, new GarmeZoEdgeInfo(roofSur)));
											}

										}
										if (holePlate.PointCount > 0) {
											holePlate[0].Tag = hi;
										}
										if (holePlate != null) {
											// Hole plates with fewer than three points or an area
											// not above 0.0001 are dropped.
											if (holePlate.PointCount > 2 && holePlate.Area > 0.0001) {
												new_plate.AddHole(holePlate);
											}
										}
									}
									hi++;
								}
							}

							//将板面加入到结果集
							if (new_plate != null) {
								// The same size thresholds decide whether a plate reaches the
								// result list.
								if (new_plate.PointCount > 2 && new_plate.Area > 0.0001) {
									int num = rts.Add(new_plate);
								}
							}
						}
					}
				}

				return rts;
			} catch (Exception ex) {
				Logging.Log(null, ex.StackTrace);
				// Callers test for null, so a failure yields no plates instead of an exception.
				return null;
			}

		}
		/// <summary>
		/// 将外表面与屋缝轮廓线相交
		/// </summary>
		internal static Poly2ExList ClipOutline(A.SurfacePlateKind type, Poly2 outPoly2, Poly2List soffitPoly2List, eVisibleSurfaceOptions options) {
			// Empty when either input is null; an unknown kind also returns this empty list.
			Poly2ExList poly3ExList = new Poly2ExList();
			if (outPoly2 == null || soffitPoly2List == null) {
				return poly3ExList;
			}
			try {
				switch (type) {
					// Kind M subtracts the roof outline contours from the surface outline unless
					// options is OuterRoof or there are no contours, in which case the outline is
					// copied. Pieces with more than two points and area above 0.001 are gathered
					// into one group: counter-clockwise pieces as outer contours and the rest as
					// holes.
					case A.SurfacePlateKind.M:
						if (outPoly2.PointCount > 0) {
							Poly2List outSoffitPoly2List = null;
							if (options != eVisibleSurfaceOptions.OuterRoof && soffitPoly2List.Count > 0) {
								outSoffitPoly2List = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(outPoly2), soffitPoly2List);
							} else {
								outSoffitPoly2List = new Poly2List();
								outSoffitPoly2List.Add((Poly2)outPoly2.Clone());
							}
							if (outSoffitPoly2List.Count > 0) {
								//边界为正
								Poly2Ex poly2Ex = null;
								foreach (Poly2 item in outSoffitPoly2List) {
									if (item.PointCount > 2 && item.Area > 0.001) {
										if (item.Winding == Util.WindingRule.CCW) {
											if (poly2Ex == null) {
												poly2Ex = new Poly2Ex(item);
											} else {
												poly2Ex.AddPoly(item);
											}
										} else {
											if (poly2Ex == null) {
												poly2Ex = new Poly2Ex();
											}
											poly2Ex.AddHole(item);
										}
									}
								}
								if (poly2Ex != null) {
									poly3ExList.Add(poly2Ex);
								}
							}
						}
						break;
					// Kind P intersects the surface outline with each contour separately, so two
					// overlapping contours give two groups; empty intersections are skipped.
					case A.SurfacePlateKind.P:
						if (outPoly2.PointCount > 0) {
							if (soffitPoly2List.Count > 0) {
								foreach (Poly2 item in soffitPoly2List) {
									Poly2Ex result = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(
										outPoly2), new Poly2Ex(item)));
									if (result != null) {
										if (result.Area > 0) {
											poly3ExList.Add(result);
										}
									}
								}

							}
						}
						break;
					default:
						break;
				}
				return poly3ExList;
			} catch (Exception ex) {
				Logging.Log(null, ex.StackTrace);
				// On an exception the groups gathered so far are still returned.
				return poly3ExList;
			}
		}
		internal static void RemoveSurfacePlates(BaseRoofSurface parent) {

			// Removes the children that FindChildren returns for the living-surface type, then
			// those it returns for the outer-surface type.
			BaseObjectCollList liveSurList = parent.FindChildren(typeof(BaseRoofLivingSurface), false);
			foreach (BaseRoofSurfacePlate item in liveSurList) {
				parent.RemoveChildElement(item, false);
			}

			BaseObjectCollList outerSurList = parent.FindChildren(typeof(BaseRoofOuterSurface), false);

			foreach (BaseRoofSurfacePlate item in outerSurList) {
				parent.RemoveChildElement(item, false);
			}
		}
		/// <summary>
		/// Plate properties come from the application defaults, with new ones created when none
		/// exist. Living-surface plates (kind P) are updated only when the roof shape's option is
		/// OnlySoffit, while outer plates (kind M) are always updated, once per rung or once for
		/// the whole surface.
		/// </summary>
		internal static void UpdateSurfacePlates(BaseRoofSurface par, BaseObjectCollList objList) {
			try {
				if (par.RoofSurface == null) {
					return;
				}
				RoofLivingSurfaceProperties liveProps = (RoofLivingSurfaceProperties)Application.BaseProps.FindBaseProperties(typeof(BaseRoofLivingSurface), 0, typeof(RoofLivingSurfaceProperties));
				if (liveProps == null) {
					liveProps = new RoofLivingSurfaceProperties(typeof(BaseRoofLivingSurface), 0);
				}
				RoofOuterSurfaceProperties outProps = (RoofOuterSurfaceProperties)Application.BaseProps.FindBaseProperties(typeof(BaseRoofOuterSurface), 0, typeof(RoofOuterSurfaceProperties));
				if (outProps == null) {
					outProps = new RoofOuterSurfaceProperties(typeof(BaseRoofOuterSurface), 0);
				}
				if (par.RoofSurface.Rungs != null) {
					foreach (GarmeZoSurface plate in par.RoofSurface.Rungs) {
						if (((BaseRoofShape)par.FindParent(typeof(BaseRoofShape))).ShapeProps.SurfacesOptions == eVisibleSurfaceOptions.OnlySoffit) {
							UpdateSurfacePlates(A.SurfacePlateKind.P, liveProps, par, plate, objList);
						}
						UpdateSurfacePlates(A.SurfacePlateKind.M, outProps, par, plate, objList);
					}
				} else {
					if (((BaseRoofShape)par.FindParent(typeof(BaseRoofShape))).ShapeProps.SurfacesOptions == eVisibleSurfaceOptions.OnlySoffit) {
						UpdateSurfacePlates(A.SurfacePlateKind.P, liveProps, par, par.RoofSurface, objList);
					}
					UpdateSurfacePlates(A.SurfacePlateKind.M, outProps, par, par.RoofSurface, objList);
				}
			} catch (Exception ex) {
				Logging.Log(null, ex.StackTrace);
			}
		}
		/// <summary>
		/// 板提取
		/// </summary>
		internal static void UpdateSurfacePlates(A.SurfacePlateKind type, RoofSurfacePlateProperties surProps, BaseRoofSurface par, GarmeZoSurface plate, BaseObjectCollList objList) {
			try {
				Poly2List outSurPoly2List = null;
				AECRoofElement parRoofElement = null;
				BaseRoofShape baseRShape = null;
				BaseDormerShape baseDShape = par.FindParent(typeof(BaseDormerShape)) as BaseDormerShape;
				if (baseDShape != null) {
					outSurPoly2List = new Poly2List();
					Poly3List polylist = baseDShape.GetBasePolygon(baseDShape.Roof, 0);
					if (polylist != null) {
						foreach (Poly3 item in polylist) {
							outSurPoly2List.Add(new Poly2(item));
						}
					}
					parRoofElement = baseDShape;
				} else {
					baseRShape = par.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
					outSurPoly2List = baseRShape.TempOutLineConturs;
					parRoofElement = baseRShape;
				}
				BaseObjectCollList bList = null;
				switch (type) {
					case A.SurfacePlateKind.P:
						bList = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(par, typeof(BaseRoofLivingSurface), false);
						break;
					case A.SurfacePlateKind.M:
						bList = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(par, typeof(BaseRoofOuterSurface), false);
						break;
				}
				// Neither kind matched, so there is nothing to update.
				if (bList == null) return;
				BaseObjectCollList baseObjList = new BaseObjectCollList(bList);

				// The options are read from the roof shape above the surface, which is also found
				// for dormer plates where baseRShape stays null.
				Poly3List poly3List = BuildSurfacePlates(type, outSurPoly2List, plate, ((BaseRoofShape)par.FindParent(typeof(BaseRoofShape))).ShapeProps.SurfacesOptions);

				if (poly3List != null && poly3List.Count > 0) {
					for (int i = 0; i < poly3List.Count; i++) {
						// With three polygons and two existing children, both children are reused
						// and one new child is added. Reused children are removed from objList, so
						// objList ends up holding only children that were not refreshed.
						if (i < baseObjList.Count) {
							if (type == A.SurfacePlateKind.P) {
								BaseRoofLivingSurface liveSurface = baseObjList[i] as BaseRoofLivingSurface;
								liveSurface.RoofSurface = poly3List[i] as GarmeZoSurface;
								// The crease is copied from the source plate so that later
								// rebuilds use the same plane.
								liveSurface.RoofSurface.Crease = plate.Crease;
								liveSurface.RoofSurface.RemoveDuplicates();
								liveSurface.RoofSurface.RemoveUnnecessaryPoints();
								liveSurface.ConstructSolidGeometry();
								objList.Remove(liveSurface);
							} else if (type == A.SurfacePlateKind.M) {
								BaseRoofOuterSurface outerSurface = baseObjList[i] as BaseRoofOuterSurface;
								outerSurface.RoofSurface = poly3List[i] as GarmeZoSurface;
								outerSurface.RoofSurface.Crease = plate.Crease;
								outerSurface.RoofSurface.RemoveDuplicates();
								outerSurface.RoofSurface.RemoveUnnecessaryPoints();
								outerSurface.ConstructSolidGeometry();
								objList.Remove(outerSurface);
							}
						} else {
							GarmeZoSurface newPlate = poly3List[i] as GarmeZoSurface;
							newPlate.Crease = plate.Crease;
							newPlate.RemoveDuplicates();
							newPlate.RemoveUnnecessaryPoints();
							if (type == A.SurfacePlateKind.P) {
								BaseRoofLivingSurface surface = new BaseRoofLivingSurface(parRoofElement.Document, surProps as RoofLivingSurfaceProperties, newPlate);
								int num = par.AddChildElement(surface, false);
								surface.ConstructSolidGeometry();
							} else if (type == A.SurfacePlateKind.M) {
								BaseRoofOuterSurface outer = new BaseRoofOuterSurface(parRoofElement.Document, surProps as RoofOuterSurfaceProperties, newPlate);
								int num = par.AddChildElement(outer, false);
								outer.ConstructSolidGeometry();
							}
						}
					}
				}



			} catch (Exception ex) {
				Logging.Log(null, ex.StackTrace);
			}
		}
		#endregion
		#region properties
		/// <summary>
		/// Copies the given material into this plate's own material, then rebuilds the
		/// visualization materials list from it; null input does nothing.
		/// </summary>
		public void CopyMaterialFrom(AECMaterial material) {
			if (material == null) {
				return;
			}
			try {
				if (material != null) {
					AECMaterial mine = SurfacePlateProperties.Material as AECMaterial;
					mine.CopyValuesFrom(material);
					mine.ResetVisuMaterialIndex();
					this.visualizationMaterials.Clear();
					mine.UpdateVisuMaterials(this.visualizationMaterials);
				}
			} catch (Exception ex) {
				Logging.Log(this, ex.StackTrace);
			}
		}

		/// <summary>
		/// Returns the first RoofSurfacePlateProperties among Properties, or null if there is none.
		/// </summary>
		public RoofSurfacePlateProperties SurfacePlateProperties {
			get {
				foreach (BaseProperties prop in Properties) {
					RoofSurfacePlateProperties myProps = prop as RoofSurfacePlateProperties;
					if (myProps != null) {
						return myProps;
					}
				}

				return null;
			}
		}
		#endregion
	}
}
