/*
 * Works out which parts of a set of 3D faces stay uncovered when seen along the Z axis, by
 * comparing their projections on the XY plane. AddFace stores each face with its plane and a
 * caller tag. Compute then splits every face into triangles, flattens each triangle to z = 0 and
 * sorts the triangles by top height. For each triangle it subtracts the overlapping triangles that
 * are nowhere higher than its plane over the overlap. The surviving pieces are gathered on the
 * owning face, united per face in 2D and lifted back onto that face's plane along Z, each returned
 * with the face's tag.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;

// 实现功能:使用按高度排序的方法实现快速地可见性检测算法。
namespace Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection
{
	//////////////////////////////////////////////////////////////////////////
	// Class VisibleSurfaceDetectionCpp
	//
	public class VisibleSurfaceDetectionCpp
	{
		/// <summary>
		/// Tolerance for both the XY box test and the above-the-plane test; for example, boxes that
		/// overlap by less than 1e-6 in x or y are treated as separate.
		/// </summary>
		private const double hz = 1e-6;

		public VisibleSurfaceDetectionCpp ()
		{
		}

		// 添加一个空间面
		public void AddFace(Poly3Ex polyEx,object tag)
		{
			// The face plane is derived from the polygon itself, and no global plane is stored.
			this.m_facelist.Add(new EZL(polyEx,polyEx.GetPolygonPlane(),null,tag));
		}

		// 添加一个空间面
		public void AddFace(Poly3Ex polyEx,Plane plane,Plane planeGlobal,object tag)
		{
			// Lets the caller supply the plane used to lift the visible pieces back into 3D,
			// instead of deriving it from the polygon.
			this.m_facelist.Add(new EZL(polyEx,plane,planeGlobal,tag));
		}

		// 计算可见面
		// 遍历所有面片，逐个小三角形计算可见的面（使用布尔运算）。
		public List<VisibleSurface> Compute()
		{
			try
			{
				List<VisibleSurface> visiblePolygonFaces = new List<VisibleSurface>();

				// 初始化准备
				List<VZL> VZLList = new List<VZL>();
				#region Block {

				// All faces are triangulated first. Triangulate tags each kept triangle with its
				// face, which VZL.vol later uses to find where the visible pieces are stored.
				foreach(EZL eZL in this.m_facelist)
				{
					eZL.Triangulate();
				}
				foreach(EZL eZL in this.m_facelist)
				{
					// Each triangle becomes a VZL that holds its XY projection and its 3D bounding
					// box; a face whose triangulation failed contributes nothing.
					foreach(Triangle3 triangle3D in eZL.m_tris3D)
					{
						// 已转换为VZL数据格式，减小程序内存。
						VZLList.Add(new VZL(triangle3D));
					}
				}
				#endregion } Block

				#region Block {
				// 将这些数据片按最大高度值进行升序排序
				int n = VZLList.Count;
				// Start with a big gap, then reduce the gap
				for (int gap = n/2; gap > 0; gap /= 2)
				{
					// Do a gapped insertion sort for this gap size.
					for (int i = gap; i < n; i++)
					{
						// Shell sort on maxZ with gaps n/2, n/4, down to 1, which leaves the list
						// in ascending order of each triangle's highest z; with n = 5 the gaps are
						// 2 and then 1, and the gap-1 pass is a plain insertion sort.
						int j = i - gap;
						// Shift earlier gap-sorted elements up until
						// the correct location for a[i] is found
						while (j >= 0 && VZLList[j].maxZ > VZLList[j+gap].maxZ)
						{
							int next = j + gap;
							VZL swap = VZLList[j];
							VZLList[j] = VZLList[next];
							VZLList[next] = swap;
							j -= gap;
						}
					}
				}
				#endregion } Block

				#region Block {
				// 逐片检测每个小块的空间可见性
				for (int i = 0; i < n; i++)
				{					
					VZL aVZL = VZLList[i];
					if (aVZL.visible) continue;
					// mosList gathers overlap regions that become holes in this triangle's pieces,
					// and leftList gathers whole projected triangles to subtract from it.
					Poly3List mosList = new Poly3List();
					Poly3List leftList = new Poly3List();
					for (int j = 0; j < n; j++)
					{
						VZL aVZLtemp = VZLList[j];
						if (aVZLtemp.visible) continue;
						if (i == j) continue;
						// A cheap XY bounding-box rejection runs before the costly polygon
						// intersection.
						if (!IntersectBox(aVZL,aVZLtemp))
							continue;

						Poly3List polyList = GarmeZo.C1Poly3W.Intersection(aVZL.polyList,aVZLtemp.polyList);
						if (polyList != null)
						{
							if (polyList.Count > 0)
							{
								// The overlap equals the other triangle's projected area (within
								// 1e-12) only when that triangle lies wholly inside this one in
								// XY. If it is also nowhere higher than this triangle's plane, the
								// overlap is kept as a hole candidate. Only the first overlap
								// polygon is tested here.
								if (Math.Abs(polyList[0].Area - aVZLtemp.polys.Area) < 1e-12)
								{
									if (!CheckPolyIn(aVZL.vol.plane, aVZLtemp.vol.plane,polyList[0]))  // 完全覆盖
										mosList.Add(polyList[0]);
								}
								foreach(Poly3 aPoly3 in polyList)
								{
									// CheckPolyIn lifts the overlap onto the other triangle's
									// plane and reports whether any vertex sits more than hz above
									// this triangle's plane. The first overlap piece with no such
									// vertex queues the other triangle's whole projection, and the
									// break keeps it from being queued twice.
									if (!CheckPolyIn(aVZL.vol.plane, aVZLtemp.vol.plane,aPoly3)) // 完全覆盖
									{
										// Projections with an area of at most 1e-12, such as that
										// of a triangle whose plane contains the Z direction, are
										// not queued.
										if(Math.Abs(aVZLtemp.polys.Area)>1e-12) leftList.Add(aVZLtemp.polys);
										break;
									}
								}
							}
						}
					}
					
					// With nothing to subtract, the else branch keeps the whole projected
					// triangle.
					if(leftList.Count>0)
					{
						// Union
						if (leftList.Count > 1) leftList = GarmeZo.C1Poly3W.Union(leftList);
						// Boolean operation
						if ( leftList != null )
						{

							foreach(Poly3 aPoly3 in leftList)
							{
								// Using the boolean difference obtains the split output polygon
                                Poly3List polyList = GarmeZo.C1Poly3W.Difference(aVZL.polys,leftList);
								// Each piece that remains after the united leftList is subtracted
								// from this triangle's projection is handled below.
								if ( polyList != null )
								{
									if (polyList.Count > 0)
									{
										// Process each polygon in turn
										if(mosList.Count>0)
										{
											// A piece that fully contains a mosList region gets
											// that region as a hole, and the piece is then
											// tessellated so that only hole-free triangles are
											// stored.
											foreach(Poly3 polyTemp in polyList)
											{
												if(Math.Abs(polyTemp.Area)>1e-12)
												{
													int iloop = 0;
                                                    Poly3Ex newPolyEx = new Poly3Ex(polyTemp);
													foreach(Poly3 aPolyIn in mosList)
													{
														Poly3List polyInList = new Poly3List();
														polyInList.Add(polyTemp);
														Poly3List polyInList2 = new Poly3List();
														polyInList2.Add(aPolyIn);
														Poly3List polyInListTemp = GarmeZo.C1Poly3W.Intersection(polyInList,polyInList2);
														if(polyInListTemp != null)
														{
															if(polyInListTemp.Count>0)
															{
																// A region is contained when its overlap with the
																// piece has the region's full area, within 1e-12.
																if (Math.Abs(polyInListTemp[0].Area - aPolyIn.Area) < 1e-12)
																{
																	newPolyEx.AddHole(aPolyIn);
																	iloop++;
																}
															}
														}
													}
													// Pieces without holes are stored as they are; every
													// piece goes into the owning face's polys list, not
													// into the triangle.
													if(iloop==0)
														aVZL.vol.polys.Add(newPolyEx);
													else
													{
														Triangle3List triresult = Tesselator.Tesselate(newPolyEx);
														if (triresult != null)
														{
															if (triresult.Count > 0)
															{
																foreach(Triangle3 tri in triresult)
																{
																	// Slivers from tessellation with an area of at most
																	// 1e-10 are dropped.
																	if (Math.Abs(tri.Area) > 1e-10)
																		aVZL.vol.polys.Add(new Poly3Ex(tri.CreatePolygon()));
																}
															}
														}
													}
												}
											}
										}
										else
										{
											foreach(Poly3 polyTemp in polyList)
											{
												// Without hole candidates, each non-degenerate piece
												// is stored directly.
												if(Math.Abs(polyTemp.Area)>1e-12)
													aVZL.vol.polys.Add(new Poly3Ex(polyTemp));
											}
										}
									}
								}
							}
						}
					}
					else
					{
						// The triangle keeps its whole projection, with any mosList regions cut
						// out as holes and tessellated in the same way as above.
						Poly3Ex newPolyEx = new Poly3Ex(aVZL.polys);
						if(mosList.Count>0)
						{
							foreach(Poly3 aPolyIn in mosList)
							{
								newPolyEx.AddHole(aPolyIn);
							}
							Triangle3List triresult = Tesselator.Tesselate(newPolyEx);
							if (triresult != null)
							{
								if (triresult.Count > 0)
								{
									foreach(Triangle3 tri in triresult)
									{
										if (Math.Abs(tri.Area) > 1e-10)
											aVZL.vol.polys.Add(new Poly3Ex(tri.CreatePolygon()));
									}
								}
							}
						}
						else
							aVZL.vol.polys.Add(newPolyEx);
					}
				}
				#endregion } Block

				// 合并每个空间面的可见部分，并投影回该面所在平面
				foreach(EZL eZL in this.m_facelist)
				{
					// A face with no stored pieces produces no VisibleSurface.
					if(eZL.polys.Count < 1) continue;
					List<Poly2Ex> poly2List = new List<Poly2Ex>();
					foreach(Poly3Ex poly in eZL.polys)
					{
						// Only the first contour's area is tested; pieces with an area of at most
						// 1e-10 are left out of the union.
						if (Math.Abs(poly.Contours[0].Area) > 1e-10)
							poly2List.Add(new Poly2Ex(poly));
					}
					// Uniting in 2D joins the per-triangle pieces of a face into larger polygons,
					// and each one becomes a single VisibleSurface.
					List<Poly2Ex> poly2Ex = Poly2Ex.Union(poly2List);
					if (poly2Ex != null)
					{
						if (poly2Ex.Count>0)
						{
							foreach(Poly2Ex poly2 in poly2Ex)
							{
								// Project back onto the face plane
								Poly3Ex poly3Ex = getPolyEXFinalIntersected(eZL.plane, poly2);
								if (poly3Ex != null)
								{
									visiblePolygonFaces.Add(new VisibleSurface(eZL.tag, poly3Ex));
								}
							}
						}
					}
				}

				return visiblePolygonFaces;
			}
			catch
			{
				// An exception in triangulation, the Boolean operations or the projection ends
				// here, so one failing face empties the whole result instead of only its own part.
				return new List<VisibleSurface>();
			}
		}

		// Storage the original polygon data.
		private class EZL
		{
			/// <summary>
			/// The caller's tag, copied to every VisibleSurface produced for this face.
			/// </summary>
			public object tag = null;															
			public Poly3Ex poly3Ex = null;
			public PlanePN plane = null;
			public Plane planeGlobal = null;
			/// <summary>
			/// The face's triangles, minus those with an edge shorter than 1e-5 in XY; each one
			/// carries this EZL as its Tag.
			/// </summary>
			public Triangle3List m_tris3D = new Triangle3List();
			public Triangle2List m_tris2D = new Triangle2List();
			/// <summary>
			/// Visible pieces from all of this face's triangles, at z = 0. Compute appends to this
			/// list without clearing it, so a second Compute on the same instance adds to the
			/// earlier pieces.
			/// </summary>
			public List<Poly3Ex> polys = new List<Poly3Ex>();					// Sub polys

			// Constructor function
			public EZL (Poly3Ex poly3Ex,Plane plane,Plane planeGlobal,object tag)
			{
				this.tag = tag;
				this.poly3Ex = poly3Ex;
				// The plane is kept in point-normal form, with Normal scaled by D as the point on
				// the plane.
				this.plane = new PlanePN(plane.Normal*plane.D,plane.Normal);
				this.planeGlobal = planeGlobal;
			}

			/// <summary>
			/// The distance is measured in the XY plane only; z is ignored.
			/// </summary>
			private double GetDistance(Vector3 from, Vector3 to)
			{
				double dx = to.x - from.x;
				double dy = to.y - from.y;
				return Math.Sqrt(dx*dx + dy*dy);
			}

			// Trangle polys
			public void Triangulate()
			{
				try
				{
					Triangle3List array2 = Tesselator.Tesselate(this.poly3Ex);

					this.m_tris3D = new Triangle3List();
					foreach (Triangle3 p in array2)
					{
						// A triangle is dropped when any edge is shorter than 1e-5 in XY, which
						// also drops edges that are short only because they run nearly parallel to
						// Z.
						if ((this.GetDistance(p.p1, p.p2) < 1E-5) || (this.GetDistance(p.p2, p.p3) < 1E-5))
						{
							continue;
						}
						if (this.GetDistance(p.p3, p.p1) < 1E-5)
						{
							continue;
						}
						p.Tag = this;
						this.m_tris3D.Add(p);
					}
				}
				catch
				{
					// If tessellation throws, or returns null so that the loop fails, the face
					// keeps no triangles.
					this.m_tris3D.Clear();
				}
			}
		}

		// Process the polygon
		private class VZL
		{
			public Triangle3 tri3D = null;				// 3D data
			public BBox3 vol_BBox = null;
			public bool visible = false;
			/// <summary>
			/// The triangle's vertices with z set to 0; all Boolean operations in Compute work on
			/// this projection.
			/// </summary>
			public Poly3 polys = null;				// 2D projection

			// Constructor
			public VZL (Triangle3 tri3D)
			{
				this.tri3D = tri3D;
				vol_BBox = tri3D.GetBBox();
				polys = new Poly3();
				int vid = polys.Points.Add(new Vector3(tri3D.p1.x,tri3D.p1.y,0));
				vid = polys.Points.Add(new Vector3(tri3D.p2.x,tri3D.p2.y,0));
				vid = polys.Points.Add(new Vector3(tri3D.p3.x,tri3D.p3.y,0));
			}

			// MaxZ      
			public double maxZ
			{
				get
				{
					// The highest z of the 3D triangle, which is the sort key in Compute.
					return vol_BBox.max.z;
				}
			}

			// EZL Information
			public EZL vol
			{
				get
				{
					// The owning face, read from the Tag set in Triangulate; it is null if the tag
					// is not an EZL.
					return tri3D.Tag as EZL;
				}
			}

			// PolygonList
			public Poly3List polyList
			{
				get
				{
					// A new single-element list is built on each access, because the Boolean
					// operations take lists.
					Poly3List polyList = new Poly3List();
					polyList.Add(polys);
					return polyList;
				}
			}
		}

		// 输入的空间面列表
		private List<EZL> m_facelist = new List<EZL>();

		// Project the polygon onto the source plane and check it against the focus plane
		private static bool CheckPolyIn(PlanePN focus,PlanePN source,Poly3 poly)
		{
			
			// The flat polygon is lifted onto the source plane first, so the height test compares
			// the source triangle's real heights with the focus plane.
			Poly3 polyTemp = getPolyFinalIntersected(source,poly);
			return isFocusHaveHeight(focus,polyTemp);
		}

		/// <summary>
		/// Returns true when the XY boxes overlap by at least hz on both axes; z is ignored because
		/// only the projections are compared.
		/// </summary>
		private bool IntersectBox(VZL VZL_a,VZL VZL_b)
		{
			// Check overlap of BBoxes in 2D - so no z dimension
			if ( !(VZL_a.vol_BBox.max.x < VZL_b.vol_BBox.min.x+hz ||
				VZL_a.vol_BBox.max.y < VZL_b.vol_BBox.min.y+hz ||
				VZL_a.vol_BBox.min.x > VZL_b.vol_BBox.max.x-hz ||
				VZL_a.vol_BBox.min.y > VZL_b.vol_BBox.max.y-hz) )
			{
				return true;
			}
			return false;
		}

		// Projection face
		private static Poly3 getPolyFinalIntersected(PlanePN PlaneZero,Poly3 poly)
		{
			Poly3 newPoly3 = new Poly3();
			foreach (Vector3 point in poly.Points)
			{
				// Each point is moved along Z onto the plane by intersecting the vertical line
				// through it with the plane.
				int num = newPoly3.Points.Add(PlaneZero.Intersection(point, point + Vector3.unitZ));
			}
			newPoly3.Closed = poly.Closed;
			return newPoly3;
		}

		// Projection 2D face 
		private static Poly3Ex getPolyEXFinalIntersected(PlanePN PlaneZero, Poly2Ex poly2EX)
		{
			Poly3Ex newPoly3EX = new Poly3Ex();
			foreach (Poly2 poly2 in poly2EX.Contours)
			{
				Poly3 newPoly3 = new Poly3();
				foreach (Vector2 point2 in poly2.Points)
				{
					var point = new Vector3(point2);
					// Intersecting the vertical line through the point with the plane gives the
					// point the height it has on that face.
					point = PlaneZero.Intersection(point, point + Vector3.unitZ);
					int num = newPoly3.Points.Add(point);
				}
				newPoly3.Closed = poly2.Closed;
				newPoly3EX.Contours.Add(newPoly3);
			}
			return newPoly3EX;
		}

		// Check whether any point of the polygon lies above the plane
		// 判断多边形是否有点高于平面
		private static bool isFocusHaveHeight(PlanePN PlaneZero, Poly3 poly)
		{
			foreach (Vector3 point in poly.Points)
			{
				Vector3 vector = PlaneZero.Intersection(point, point + Vector3.unitZ);
				// A point counts as above the plane only when it lies more than hz higher than the
				// plane at the same x and y; a null intersection is skipped.
				if (!(vector == null) && (point.z > vector.z + hz))
				{
					return true;
				}
			}
			return false;
		}
	}
}
