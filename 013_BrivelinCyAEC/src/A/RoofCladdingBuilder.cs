/*
 * Builds a roof element's cladding solids and the parts placed along its edges: gutters, ridge
 * tiles, verge tiles and valley boards. BuildCladdingSolids extrudes each top cladding polygon
 * down to a matching bottom polygon, or down by a vertical thickness when none matches. It then
 * cuts out roof-window openings and adds each solid to the roof's solid list and to
 * CladdingSolids. BuildCladdingComponents walks every edge of the top cladding polygons and
 * branches on the edge's type ID to create gutter rays, ridge tiles, verge tiles or valley boards
 * under the given parent node. It then trims and places the gutters and places mitre saws, and
 * finally cuts the valley boards. Each ray's Tag carries state between these steps: first the
 * source edge, then the placed node, whose own Tag is that edge or a page linked to it. The trim,
 * saw and valley steps read that chain, so they must run in the order BuildCladdingComponents
 * calls them.
 */
using System;
using System.Diagnostics;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using GarmeZo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
	/// <summary>
	/// Holds one roof element and the results of its build calls. CladdingSolids is set only by
	/// BuildCladdingSolids. CladdingTree is replaced by BuildCladdingComponents, and replaced again
	/// by ProcessValleyBoards when valley flashing is on.
	/// </summary>
	internal class RoofCladdingBuilder
	{
		/// <summary>
		/// Static counter shared by every instance, raised once on each ComputeValleyJointPlanes
		/// call.
		/// </summary>
		private static int valleyJointCount;

		private AECRoofElement roofElement;

		/// <summary>
		/// Half the gutter diameter, copied when the builder is created, so later changes to
		/// GutterDiameter do not reach it. The verge trim and the gutter saws use it as the upper
		/// limit for the height drop between neighbouring corners.
		/// </summary>
		private double gutterRadius;

		/// <summary>
		/// Stays null until BuildCladdingSolids creates a fresh list.
		/// </summary>
		private SolidCollList claddingSolids;

		private NcTree claddingTree;

		internal NcTree CladdingTree
		{
			get
			{
				return this.claddingTree;
			}
		}

		internal SolidCollList CladdingSolids
		{
			get
			{
				return this.claddingSolids;
			}
		}

		static RoofCladdingBuilder()
		{
		}

		/// <summary>
		/// Reads RoofProps.CladdingProps at once, so the roof element and its properties must
		/// already be set up.
		/// </summary>
		public RoofCladdingBuilder(AECRoofElement roofElement)
		{
			this.roofElement = roofElement;
			// For example, a gutter diameter of 0.12 gives a radius of 0.06.
			this.gutterRadius = 0.5 * this.roofElement.RoofProps.CladdingProps.GutterDiameter;
		}

		/// <summary>
		/// Returns the index j of the first edge of other (point j to point j+1, wrapping at the
		/// end) that lies on one line with some edge of surface, or -1 if none does. Edges no
		/// longer than 0.001 are skipped on both polygons.
		/// </summary>
		private int FindMatchingEdgeIndex(GarmeZoSurface surface, GarmeZoSurface other)
		{
			int count = surface.Points.Count;
			// Edges of this length or shorter are treated as degenerate and take no part in the
			// match.
			double minLength = 0.001;
			RayXYZArray edgeRays = new RayXYZArray();
			for (int i = 0; i < count; i++)
			{
				// The last point pairs with the first, so a 4-point polygon yields edges 0-1, 1-2,
				// 2-3 and 3-0.
				int next = i + 1;
				if (next >= count)
				{
					next = 0;
				}
				RayXYZ edgeRay = new RayXYZ(true, surface.Points[i], surface.Points[next]);
				if (edgeRay.Dir.Length > minLength)
				{
					edgeRays.Add(edgeRay);
				}
			}
			// Passed by ref to LineAboutLine; its value is not read here after the call.
			double distance = 1E+99;
			// Iterates other's points using surface's point count, which is why the callers first
			// check that both polygons have the same number of points.
			for (int j = 0; j < count; j++)
			{
				int next = j + 1;
				if (next >= count)
				{
					next = 0;
				}
				RayXYZ candidate = new RayXYZ(true, other.Points[j], other.Points[next]);
				if (candidate.Dir.Length > minLength)
				{
					foreach (object obj in edgeRays.Rays)
					{
						RayXYZ edgeRay = (RayXYZ)obj;
						// The candidate edges come from the other surface, so a match means an edge
						// of both surfaces lies on one line.
						if (RayXYZ.LineAboutLine(candidate, edgeRay, 0.0005, ref distance))
						{
							return j;
						}
					}
				}
			}
			return -1;
		}

		/// <summary>
		/// Finds the bottom-layer polygon that pairs with topSurface for the same crease. With a
		/// single bottom surface it takes that surface, or for a rung surface the rung at
		/// topSurface.RungIndex. With several bottom surfaces it takes the first one that has the
		/// same point count and shares an edge line with the top surface shifted down by thickness.
		/// It returns null on any mismatch or exception.
		/// </summary>
		private Poly3 FindBottomSurface(RoofCrease crease, double thickness, GarmeZoSurface topSurface)
		{
			Poly3 result;
			try
			{
				GarmeZoSurface alignedSurface = null;
				GarmeZoSurface bottomSurface = null;
				Poly3List surfaces = crease.GetSurfaces(this.roofElement.RoofCladdingBottom);
				// With one bottom surface no edge match is tried yet; a rung index past the end,
				// or a different point count, gives null.
				if (surfaces.Count == 1)
				{
					if (!topSurface.IsRung)
					{
						bottomSurface = (surfaces[0] as GarmeZoSurface);
					}
					else
					{
						bottomSurface = (surfaces[0] as GarmeZoSurface);
						if (topSurface.RungIndex >= bottomSurface.Rungs.Count)
						{
							Poly3 result2 = null;
							return result2;
						}
						bottomSurface = (bottomSurface.Rungs[topSurface.RungIndex] as GarmeZoSurface);
					}
					if (bottomSurface.Points.Count != topSurface.Points.Count)
					{
						Poly3 result2 = null;
						return result2;
					}
				}
				else
				{
					// A copy of the top surface moved down by thickness (the caller's vertical
					// thickness), so that its edges lie on the bottom surface's edges when the two
					// layers are parallel.
					GarmeZoSurface shiftedTop = new GarmeZoSurface();
					shiftedTop.CopyValuesFrom(topSurface);
					shiftedTop.Translate(0.0, 0.0, -thickness);
					foreach (GarmeZoSurface candidate in surfaces)
					{
						if (candidate.Points.Count == shiftedTop.Points.Count && this.FindMatchingEdgeIndex(shiftedTop, candidate) >= 0)
						{
							bottomSurface = candidate;
							break;
						}
					}
				}
				// A swept crease returns the found surface as it is, which may be null. The caller
				// reads only its crease's CurvePoints.
				if (topSurface.Crease.SweepVector != null)
				{
					result = bottomSurface;
				}
				else if (bottomSurface != null && bottomSurface.PointCount == topSurface.PointCount)
				{
					GarmeZoSurface shiftedTop = new GarmeZoSurface();
					shiftedTop.CopyValuesFrom(topSurface);
					shiftedTop.Translate(0.0, 0.0, -thickness);
					// Compared with 1 minus the dot product of unit edge directions. 1E-05 allows
					// about 0.26 degrees between matching edges, and the rung value 0.1 allows
					// about 25.8 degrees.
					double tolerance = 1E-05;
					if (bottomSurface.IsRung)
					{
						tolerance = 0.1;
					}
					// Also checks the single-surface case, which reaches this point with no edge
					// match so far.
					if (this.FindMatchingEdgeIndex(shiftedTop, bottomSurface) < 0)
					{
						result = null;
					}
					else
					{
						alignedSurface = new GarmeZoSurface();
						int pointCount = topSurface.PointCount;
						for (int i = 0; i < pointCount; i++)
						{
							int next = i + 1;
							if (next >= pointCount)
							{
								next = 0;
							}
							Vector3 topEdge = topSurface.Points[next] - topSurface.Points[i];
							Vector3 bottomEdge = bottomSurface.Points[next] - bottomSurface.Points[i];
							// Each top edge must run the same way as the bottom edge with the same
							// index. A reversed edge gives a dot product near -1, which fails, so
							// the two polygons must share start point and winding.
							if (Math.Abs(Vector3.DotProduct(topEdge.Normalized(), bottomEdge.Normalized()) - 1.0) > tolerance)
							{
								result = null;
								return result;
							}
							// Copies each point into a new polygon, so the caller's later Reverse
							// of the point list does not reorder the bottom layer's own surface.
							alignedSurface.Points.Add(new Vector3(bottomSurface.Points[i]));
						}
						result = alignedSurface;
					}
				}
				else
				{
					result = null;
				}
			}
			catch (Exception ex)
			{
				// Only the stack trace is logged; the caller gets null and falls back to its own
				// bottom face.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		private int GetCladdingMaterial(RoofCrease crease)
		{
			int result;
			try
			{
				result = this.roofElement.mMatRoofCladding;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = this.roofElement.mMatRoofCladding;
			}
			return result;
		}

		/// <summary>
		/// Makes a vertex polygon for a side face. Each vertex keeps its 3D position and the face
		/// normal, and also gets the x and y of the point after a transform that turns the face's
		/// plane by its own normal. Side faces therefore get coordinates tied to their own
		/// orientation rather than to the crease frame.
		/// </summary>
		private VertexPoly3 CreateProjectedVertexPoly(Poly3 polygon)
		{
			Matrix34 matrix = new Matrix34();
			Vector3 normal = polygon.GetPolygonPlane().Normal;
			Vector3 origin = polygon.Points[0];
			// Length of the normal's horizontal part. At or below 1e-12 the face is taken as
			// horizontal.
			double horizontalLength = Math.Sqrt(normal.x * normal.x + normal.y * normal.y);
			if (horizontalLength > 1E-12)
			{
				// For a wall with normal (0,1,0): the horizontal length is 1, tiltAngle =
				// atan2(0,1) - π/2 = -π/2, and rotationAngle = atan2(1,0) - π/2 = 0. Both angles
				// are passed as cosine and sine pairs to RotationZ and RotationX.
				double tiltAngle = Math.Atan2(normal.z, horizontalLength) - 1.5707963267948966;
				double rotationAngle = Math.Atan2(normal.y, normal.x) - 1.5707963267948966;
				double sinTilt = Math.Sin(tiltAngle);
				double cosTilt = Math.Cos(tiltAngle);
				double sinRotation = Math.Sin(rotationAngle);
				Matrix34 rotationZ = Matrix34.RotationZ(Math.Cos(rotationAngle), sinRotation);
				matrix *= rotationZ;
				Matrix34 rotationX = Matrix34.RotationX(cosTilt, sinTilt);
				matrix *= rotationX;
			}
			else
			{
				// A horizontal face is only moved to its first point; a downward face is flipped
				// by RotationX(-1,0).
				matrix = Matrix34.Translation(-origin.x, -origin.y, -origin.z);
				if (normal.z < -1E-12)
				{
					Matrix34 rotationX = Matrix34.RotationX(-1.0, 0.0);
					matrix *= rotationX;
				}
			}
			// Any normal with negative y adds RotationZ(-1, 0), which is cosine -1 and sine 0, a
			// half turn about Z, applied after either branch.
			if (normal.y < -1E-12)
			{
				Matrix34 rotationZ = Matrix34.RotationZ(-1.0, 0.0);
				matrix *= rotationZ;
			}
			VertexPoly3 vertexPoly = new VertexPoly3();
			foreach (Vector3 point in polygon.Points)
			{
				Vector3 projected = matrix.MultPoint(point);
				// Position and normal stay in world coordinates; only the two projected values
				// come from the matrix.
				vertexPoly.Points.Add(new Vertex3(point.x, point.y, point.z, projected.x, projected.y, normal.x, normal.y, normal.z));
			}
			return vertexPoly;
		}

		/// <summary>
		/// Like CreateProjectedVertexPoly, but with the normal and matrix given by the caller. Top
		/// and bottom faces pass the crease's inverse matrix, so both share the crease's frame.
		/// </summary>
		private VertexPoly3 CreateVertexPoly(Poly3 polygon, Vector3 normal, Matrix34 textureMatrix)
		{
			VertexPoly3 vertexPoly = new VertexPoly3();
			foreach (Vector3 point in polygon.Points)
			{
				Vector3 projected = textureMatrix.MultPoint(point);
				vertexPoly.Points.Add(new Vertex3(point.x, point.y, point.z, projected.x, projected.y, normal.x, normal.y, normal.z));
			}
			return vertexPoly;
		}

		/// <summary>
		/// Builds a solid for the internal cladding material from one polygon. A thickness whose
		/// magnitude is below 0.0001 gives a two-sided sheet: the polygon and a reversed copy. Any
		/// other thickness gives a prism whose top is the polygon moved along its plane normal.
		/// Hole solids are subtracted in both cases, and exceptions give null.
		/// </summary>
		private Solid CreateInternalCladdingSolid(Poly3 polygon, double thickness)
		{
			Solid result;
			try
			{
				Poly3List faces = new Poly3List();
				if (Util.Abs(thickness) < 0.0001)
				{
					Solid solid = new Solid();
					faces.Add(polygon);
					Poly3 reversed = new Poly3(polygon);
					reversed.Points.Reverse();
					faces.Add(reversed);
					solid.Construct(faces, this.roofElement.mMatInternalCladding);
					AECRoofElement.DiffHoleSolids(polygon, this.roofElement.mMatInternalCladding, ref solid);
					result = solid;
				}
				else
				{
					RoofCrease.GetCreaseDataRef(polygon);
					Plane polygonPlane = polygon.GetPolygonPlane();
					Vector3 offset = polygonPlane.Normal * thickness;
					// The offset is turned to point upward whatever the polygon's winding. For
					// example, normal (0,0,-1) with thickness 0.02 gives (0,0,-0.02), flipped to
					// (0,0,0.02), so the top lies 0.02 above the original.
					if (polygonPlane.Normal.z < 0.0)
					{
						offset *= -1.0;
					}
					Poly3 bottom = new Poly3();
					// The bottom face is the original polygon in reversed order, so it faces away
					// from the top.
					for (int i = polygon.Points.Count - 1; i >= 0; i--)
					{
						Vector3 point = polygon.Points[i];
						bottom.Points.Add(new Vector3(point.x, point.y, point.z));
					}
					Poly3 top = new Poly3();
					for (int j = 0; j < polygon.Points.Count; j++)
					{
						Vector3 point = polygon.Points[j];
						top.Points.Add(point + offset);
					}
					faces.Add(top);
					faces.Add(bottom);
					int count = top.Points.Count;
					for (int k = 0; k < count; k++)
					{
						int next = k + 1;
						if (next >= count)
						{
							next = 0;
						}
						// Each side quad runs following, current, then both moved back by offset,
						// which puts it on the original polygon's edge.
						Vector3 current = top.Points[k];
						Vector3 following = top.Points[next];
						Poly3 side = new Poly3();
						side.Points.Add(new Vector3(following));
						side.Points.Add(new Vector3(current));
						side.Points.Add(current - offset);
						side.Points.Add(following - offset);
						faces.Add(side);
					}
					if (faces.Count > 0)
					{
						Solid solid2 = new Solid();
						solid2.Construct(faces, this.roofElement.mMatInternalCladding);
						AECRoofElement.DiffHoleSolids(polygon, this.roofElement.mMatInternalCladding, ref solid2);
						result = solid2;
					}
					else
					{
						result = null;
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Builds the cladding solid for one top surface through CreateCladdingSolid, then
		/// subtracts the opening solid of each roof window on the surface's crease. A null solid is
		/// returned as it is, without touching the windows.
		/// </summary>
		private Solid CreateCladdingSolidWithOpenings(GarmeZoSurface surface)
		{
			Solid result;
			try
			{
				RoofCrease crease = RoofCrease.GetCreaseDataRef(surface);
				Solid solid = this.CreateCladdingSolid(crease, surface);
				if (solid != null)
				{
					if (crease.RoofWindowList != null)
					{
						foreach (BaseRoofWindow roofWindow in crease.RoofWindowList)
						{
							if (roofWindow != null)
							{
								// A window with no opening solid is asked to rebuild its geometry
								// once. If it still has none, it is skipped.
								if (roofWindow.OpeningSolid == null)
								{
									roofWindow.OnReconstructSolidGeometry();
								}
								if (roofWindow.OpeningSolid != null)
								{
									// Works on a clone, so the translation does not move the
									// window's own opening solid.
									Solid opening = roofWindow.OpeningSolid.Clone() as Solid;
									if (opening != null)
									{
										// The clone is moved down by the crease's level height
										// before the difference.
										opening.Translate(0.0, 0.0, -crease.GetLevelZ());
										solid.Difference(opening);
									}
								}
							}
						}
					}
				}
				result = solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Rebuilds a solid from its face outlines. Each outline is mapped by toLocal, a new solid
		/// is constructed with the given material, and the result is transformed by toGlobal. If
		/// any face has more than one contour, the method returns null and the caller keeps the
		/// solid it passed in.
		/// </summary>
		internal static Solid RebuildTransformedSolid(Matrix34 toLocal, Matrix34 toGlobal, Solid solid, int material)
		{
			Solid result;
			try
			{
				bool allSimple = true;
				Poly3ExList faces = solid.FacesPolys();
				Poly3List polygons = new Poly3List();
				foreach (Poly3Ex face in faces)
				{
					// A face with holes stops the rebuild. The partly filled polygon list is then
					// dropped.
					if (face.Contours.Count > 1)
					{
						allSimple = false;
						break;
					}
					Poly3 contour = face.Contours[0];
					Poly3 transformed = new Poly3();
					foreach (Vector3 point in contour.Points)
					{
						transformed.Points.Add(toLocal.MultPoint(point));
					}
					polygons.Add(transformed);
				}
				if (allSimple)
				{
					Solid rebuilt = new Solid();
					rebuilt.Construct(polygons, material);
					rebuilt.Transform(new Matrix4(toGlobal));
					result = rebuilt;
				}
				else
				{
					result = null;
				}
			}
			catch (Exception ex)
			{
				// Logged with no owner because the method is static.
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Builds the cladding prism for one top surface. A swept crease sweeps a profile made of
		/// the top and bottom curve points, clips it to the surface's footprint and rebuilds it in
		/// the crease frame. Any other crease joins the top polygon to its matching bottom polygon,
		/// or to the top moved straight down when none matches. Hole solids are then subtracted.
		/// Exceptions give null.
		/// </summary>
		private Solid CreateCladdingSolid(RoofCrease crease, GarmeZoSurface surface)
		{
			Solid result;
			try
			{
				Poly3List faces = new Poly3List();
				Matrix34 matrix = crease.GetMatrix();
				Matrix34 inverse = Matrix34.Invert(matrix);
				// Thickness is floored at 0.001, so the extrusion never collapses to zero height.
				double claddingThickness = Util.Max(0.001, this.roofElement.RoofProps.CladdingProps.CladdingThickness);
				int material = this.GetCladdingMaterial(crease);
				if (crease == null)
				{
					Solid solid = new Solid();
					AECRoofElement.AddFacePoly(faces, surface);
					Poly3 reversed = new Poly3(surface);
					reversed.Points.Reverse();
					AECRoofElement.AddFacePoly(faces, reversed);
					solid.Construct(faces, material);
					solid.Tag = new SolidObj(matrix, null, solid, crease.ParentSection);
					solid.TextureMatrixInverted = new Matrix34(inverse);
					AECRoofElement.DiffHoleSolids(surface, material, ref solid);
					result = solid;
				}
				else
				{
					// Converts thickness measured across the slope into a vertical drop. A
					// thickness of 0.02 at a pitch of π/4 radians gives 0.02 / 0.7071 ≈ 0.0283.
					double verticalThickness = claddingThickness / Math.Cos(crease.Pitch);
					GarmeZoSurface bottomSurface = this.FindBottomSurface(crease, verticalThickness, surface) as GarmeZoSurface;
					if (surface.Crease.SweepVector != null)
					{
						if (bottomSurface != null)
						{
							// The diagonal of the roof's bounding box, so a sweep of this length
							// in both directions spans the whole roof.
							double length = (this.roofElement.Roof.Max - this.roofElement.Roof.Min).Length;
							Vector3 sweepDirection = surface.Crease.SweepVector.Normalized();
							Vector3 sweep = sweepDirection * length;
							Solid solid = new Solid();
							// The profile is the top curve in order followed by the bottom curve
							// reversed, which closes the loop. Every point is moved back by one
							// sweep length, so sweeping 2 * sweep covers both sides of the curve.
							Poly3 profile = new Poly3();
							Vector3List curvePoints = surface.Crease.CurvePoints;
							foreach (Vector3 point in curvePoints)
							{
								profile.Points.Add(point - sweep);
							}
							curvePoints = bottomSurface.Crease.CurvePoints;
							for (int i = curvePoints.Count - 1; i >= 0; i--)
							{
								profile.Points.Add(curvePoints[i] - sweep);
							}
							// The profile is reversed when the sweep direction, taken into the
							// crease frame, has an x component above 0.0001. Its winding thus
							// depends on which side the sweep points to.
							if (inverse.MultNormalNotNormalize(sweepDirection).x > 0.0001)
							{
								profile.Revert();
							}
							solid.Sweep(profile, sweep * 2.0, material, material, material);
							Poly2 outline = new Poly2();
							foreach (Vector3 point in surface.Points)
							{
								outline.Points.Add(new Vector2(point.x, point.y));
							}
							// A vertical prism over the surface's XY outline, reaching from 1
							// below the roof's lowest Z to 1 above its highest. For a roof from z
							// = 3 to z = 8 it runs from 2 to 9. Intersecting with it trims the
							// long sweep to this surface's footprint.
							double z = this.roofElement.Roof.Min.z - 1.0;
							Vector3 height = new Vector3(0.0, 0.0, this.roofElement.Roof.Max.z - this.roofElement.Roof.Min.z + 2.0);
							Solid outlineSolid = new Solid();
							outlineSolid.Sweep(new Poly3(outline, z), height, material, material, material);
							solid.Intersection(outlineSolid);
							// The rebuild maps into the crease frame combined with a half turn
							// about Z, then maps back with the exact inverse.
							Matrix34 toLocal = inverse * Matrix34.RotationZ(Math.PI);
							Solid rebuilt = RoofCladdingBuilder.RebuildTransformedSolid(toLocal, Matrix34.Invert(toLocal), solid, material);
							if (rebuilt != null)
							{
								result = rebuilt;
							}
							else
							{
								// Fallback when the swept solid has faces with holes: it keeps the
								// swept solid and tags it the same way as the prism path.
								solid.Tag = new SolidObj(matrix, null, solid, crease.ParentSection);
								solid.TextureMatrixInverted = new Matrix34(inverse);
								result = solid;
							}
						}
						else
						{
							result = null;
						}
					}
					else
					{
						if (bottomSurface == null)
						{
							// No matching bottom surface was found, so the top points are moved
							// down by verticalThickness in reverse order, which makes the bottom
							// face point down.
							bottomSurface = new GarmeZoSurface();
							for (int j = surface.Points.Count - 1; j >= 0; j--)
							{
								Vector3 point = surface.Points[j];
								bottomSurface.Points.Add(new Vector3(point.x, point.y, point.z - verticalThickness));
							}
							AECRoofElement.AddFacePoly(faces, surface);
							AECRoofElement.AddFacePoly(faces, bottomSurface);
							int count = surface.Points.Count;
							for (int k = 0; k < count; k++)
							{
								int next = k + 1;
								if (next >= count)
								{
									next = 0;
								}
								Vector3 current = surface.Points[k];
								Vector3 following = surface.Points[next];
								Poly3 side = new Poly3();
								side.Points.Add(new Vector3(following));
								side.Points.Add(new Vector3(current));
								side.Points.Add(new Vector3(current.x, current.y, current.z - verticalThickness));
								side.Points.Add(new Vector3(following.x, following.y, following.z - verticalThickness));
								AECRoofElement.AddFacePoly(faces, side);
							}
						}
						else
						{
							// bottomSurface is FindBottomSurface's copy with the same point
							// indices as the top, so side k joins top edge k to bottom edge k.
							AECRoofElement.AddFacePoly(faces, surface);
							int count = surface.Points.Count;
							for (int k = 0; k < count; k++)
							{
								int next = k + 1;
								if (next >= count)
								{
									next = 0;
								}
								Vector3 current = surface.Points[k];
								Vector3 following = surface.Points[next];
								Vector3 bottomCurrent = bottomSurface.Points[k];
								Vector3 bottomFollowing = bottomSurface.Points[next];
								Poly3 side = new Poly3();
								side.Points.Add(new Vector3(following));
								side.Points.Add(new Vector3(current));
								side.Points.Add(new Vector3(bottomCurrent));
								side.Points.Add(new Vector3(bottomFollowing));
								AECRoofElement.AddFacePoly(faces, side);
							}
							// Reversed only after the sides are built, because the side loop
							// relies on bottom index k matching top index k.
							bottomSurface.Points.Reverse();
							AECRoofElement.AddFacePoly(faces, bottomSurface);
						}
						if (faces.Count > 0)
						{
							Solid cladding = new Solid();
							cladding.Construct(faces, material);
							// The tag keeps the crease matrix and section. TextureMatrixInverted
							// holds its inverse.
							cladding.Tag = new SolidObj(matrix, null, cladding, crease.ParentSection);
							cladding.TextureMatrixInverted = new Matrix34(inverse);
							AECRoofElement.DiffHoleSolids(surface, material, ref cladding);
							result = cladding;
						}
						else
						{
							result = null;
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Builds the same top, bottom and side prism as the non-swept path of CreateCladdingSolid,
		/// but from vertex polygons carrying normals and projected coordinates. Its thickness comes
		/// from crease.RoofCladdingThickness. It adds the solid straight to the roof's solids and
		/// to claddingSolids, and returns true once it is added. It subtracts no holes or openings.
		/// </summary>
		private bool AddTexturedCladdingSolid(Poly3 polygon)
		{
			bool result;
			try
			{
				RoofCrease crease = RoofCrease.GetCreaseDataRef(polygon);
				Matrix34 matrix = crease.GetMatrix();
				Matrix34 inverse = Matrix34.Invert(matrix);
				// The crease's local +Z taken into world space, not normalised. It is the normal
				// for the top face, and its negation is the normal for the bottom face.
				Vector3 upNormal = matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
				Vector3 downNormal = upNormal * -1.0;
				VertexPoly3List faces = new VertexPoly3List();
				int material = this.GetCladdingMaterial(crease);
				if (crease == null)
				{
					Solid solid = new Solid();
					faces.Add(this.CreateVertexPoly(polygon, upNormal, inverse));
					Poly3 reversed = new Poly3(polygon);
					reversed.Points.Reverse();
					faces.Add(this.CreateVertexPoly(reversed, downNormal, inverse));
					solid.ConstructEx(faces, material);
					solid.Tag = new SolidObj(matrix, null, solid, crease.ParentSection);
					AECRoofElement.AddSolid(this.roofElement.Solids, solid);
					AECRoofElement.AddSolid(this.claddingSolids, solid);
					result = true;
				}
				else
				{
					double verticalThickness = crease.RoofCladdingThickness / Math.Cos(crease.Pitch);
					Poly3 bottom = this.FindBottomSurface(crease, verticalThickness, polygon as GarmeZoSurface);
					if (bottom == null)
					{
						bottom = new Poly3();
						for (int i = polygon.Points.Count - 1; i >= 0; i--)
						{
							Vector3 point = polygon.Points[i];
							bottom.Points.Add(new Vector3(point.x, point.y, point.z - verticalThickness));
						}
						faces.Add(this.CreateVertexPoly(polygon, upNormal, inverse));
						faces.Add(this.CreateVertexPoly(bottom, downNormal, inverse));
						int count = polygon.Points.Count;
						for (int j = 0; j < count; j++)
						{
							int next = j + 1;
							if (next >= count)
							{
								next = 0;
							}
							Vector3 current = polygon.Points[j];
							Vector3 following = polygon.Points[next];
							Poly3 side = new Poly3();
							side.Points.Add(new Vector3(following));
							side.Points.Add(new Vector3(current));
							side.Points.Add(new Vector3(current.x, current.y, current.z - verticalThickness));
							side.Points.Add(new Vector3(following.x, following.y, following.z - verticalThickness));
							// Side faces take their coordinates from their own plane through
							// CreateProjectedVertexPoly; top and bottom faces use the crease
							// frame.
							faces.Add(this.CreateProjectedVertexPoly(side));
						}
					}
					else
					{
						faces.Add(this.CreateVertexPoly(polygon, upNormal, inverse));
						int count = polygon.Points.Count;
						for (int i = 0; i < count; i++)
						{
							int next = i + 1;
							if (next >= count)
							{
								next = 0;
							}
							Vector3 current = polygon.Points[i];
							Vector3 following = polygon.Points[next];
							Vector3 bottomCurrent = bottom.Points[i];
							Vector3 bottomFollowing = bottom.Points[next];
							Poly3 side = new Poly3();
							side.Points.Add(new Vector3(following));
							side.Points.Add(new Vector3(current));
							side.Points.Add(new Vector3(bottomCurrent));
							side.Points.Add(new Vector3(bottomFollowing));
							faces.Add(this.CreateProjectedVertexPoly(side));
						}
						// Reversed after the side loop, for the same index reason as in
						// CreateCladdingSolid.
						bottom.Points.Reverse();
						faces.Add(this.CreateVertexPoly(bottom, downNormal, inverse));
					}
					if (faces.Count > 0)
					{
						Solid solid = new Solid();
						solid.ConstructEx(faces, material);
						solid.Tag = new SolidObj(matrix, null, solid, crease.ParentSection);
						AECRoofElement.AddSolid(this.roofElement.Solids, solid);
						AECRoofElement.AddSolid(this.claddingSolids, solid);
						result = true;
					}
					else
					{
						result = false;
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Adds a two-sided zero-thickness sheet for every polygon of the roof itself, not the
		/// cladding layers. Each sheet is tagged with its crease matrix, has its hole solids
		/// subtracted and is added only to the roof's solids. There is no try block here, so an
		/// exception reaches the caller; otherwise it returns true.
		/// </summary>
		internal bool BuildRoofSurfaceSolids()
		{
			foreach (GarmeZoSurface surface in this.roofElement.GetRoofPolygons(this.roofElement.Roof))
			{
				RoofCrease crease = RoofCrease.GetCreaseDataRef(surface);
				Poly3List faces = new Poly3List();
				Matrix34 matrix = crease.GetMatrix();
				Matrix34 inverse = Matrix34.Invert(matrix);
				int material = this.GetCladdingMaterial(crease);
				Solid solid = new Solid();
				AECRoofElement.AddFacePoly(faces, surface);
				Poly3 reversed = new Poly3(surface);
				reversed.Points.Reverse();
				AECRoofElement.AddFacePoly(faces, reversed);
				solid.Construct(faces, material);
				solid.Tag = new SolidObj(matrix, null, solid, crease.ParentSection);
				solid.TextureMatrixInverted = new Matrix34(inverse);
				AECRoofElement.DiffHoleSolids(surface, material, ref solid);
				AECRoofElement.AddSolid(this.roofElement.Solids, solid);
			}
			return true;
		}

		/// <summary>
		/// Rebuilds CladdingSolids from scratch on every call. Each top cladding surface whose
		/// solid builds is added to the roof's solids, to claddingSolids and to the chimney
		/// clipping list. Surfaces that give null are skipped. It returns false only when the roof
		/// returns no top cladding polygon list.
		/// </summary>
		internal bool BuildCladdingSolids()
		{
			this.claddingSolids = new SolidCollList();
			Poly3List polygons = null;
			polygons = this.roofElement.GetRoofPolygons(this.roofElement.RoofCladdingTop);
			if (polygons != null)
			{
				foreach (GarmeZoSurface surface in polygons)
				{
					Solid solid = this.CreateCladdingSolidWithOpenings(surface);
					if (solid != null)
					{
						AECRoofElement.AddSolid(this.roofElement.Solids, solid);
						AECRoofElement.AddSolid(this.claddingSolids, solid);
						this.roofElement.TempChimneyClippSolidList.Add(solid);
					}
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Places the gutter template along the ray. The node's Tag takes the edge from ray.Tag,
		/// and ray.Tag then becomes the node. After this call FindRayByEdge no longer finds the ray
		/// and FindRayByNodeEdge does.
		/// </summary>
		private NcNode PlaceGutter(RayXYZ ray, NcNode template, NcNode parent)
		{
			try
			{
				NcNode node = parent.PlaceTemplateNode(true, template, ray, 0.0);
				node.Tag = (ray.Tag as GarmeZoEdge);
				ray.Tag = node;
				return node;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns null when guttering is off. Otherwise it returns a ray along the edge, shifted
		/// sideways by the gutter radius plus 0.01 and down by GutterOffset, with the edge kept in
		/// Tag.
		/// </summary>
		private RayXYZ CreateGutterRay(GarmeZoEdge edge)
		{
			RayXYZ result;
			try
			{
				if (!this.roofElement.RoofProps.CladdingProps.WithGuttering)
				{
					result = null;
				}
				else
				{
					RayXYZ ray = new RayXYZ(true, edge, edge.P2);
					// (-dy, dx, 0) is the horizontal perpendicular to the edge. For an edge along
					// +x with diameter 0.12 and GutterOffset 0.05, the offset is (0, 0.07, 0.05);
					// subtracting it moves the ray by (0, -0.07, -0.05) while its direction stays
					// the same.
					Vector3 offset = Vector3.Normalize(new Vector3(-ray.Dir.y, ray.Dir.x, 0.0)) * (0.5 * this.roofElement.RoofProps.CladdingProps.GutterDiameter + 0.01);
					offset.z += this.roofElement.RoofProps.CladdingProps.GutterOffset;
					ray.Org -= offset;
					ray.Tag = edge;
					result = ray;
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Finds the first ray whose placed node is tagged with this edge, or null. It only works
		/// after PlaceGutter or PlaceValleyBoard has replaced the ray's Tag with the node.
		/// </summary>
		private RayXYZ FindRayByNodeEdge(GarmeZoEdge edge, RayXYZArray rays)
		{
			if (edge == null)
			{
				return null;
			}
			foreach (RayXYZ ray in rays.Rays)
			{
				NcNode node = ray.Tag as NcNode;
				if (node != null && edge.Equals(node.Tag))
				{
					return ray;
				}
			}
			return null;
		}

		/// <summary>
		/// Finds the first ray still tagged with the edge itself, which is the case for gutter rays
		/// before PlaceGutter runs.
		/// </summary>
		private RayXYZ FindRayByEdge(GarmeZoEdge edge, RayXYZArray rays)
		{
			if (edge == null)
			{
				return null;
			}
			foreach (RayXYZ ray in rays.Rays)
			{
				if (edge.Equals(ray.Tag))
				{
					return ray;
				}
			}
			return null;
		}

		/// <summary>
		/// The roof element computes the plane between the two rays. Callers skip the saw when it
		/// is null.
		/// </summary>
		private PlanePN GetMitrePlane(RayXYZ first, RayXYZ second)
		{
			return this.roofElement.GetInterpolatedPlane(first, second);
		}

		/// <summary>
		/// At each end of the gutter's edge, shortens the gutter ray to where it crosses a
		/// neighbouring gutter. This happens only when the adjacent edge on the same surface is
		/// type 6, the matching edge on the neighbour surface is type 4, and the neighbour's corner
		/// sits slightly lower. The ray is changed in place.
		/// </summary>
		private void TrimGutterAtVerges(RayXYZ ray, RayXYZArray rays, double accuracy)
		{
			try
			{
				GarmeZoEdge edge = ray.Tag as GarmeZoEdge;
				GarmeZoEdgeInfo info = edge.Info;
				Vector3 corner = null;
				for (int i = 0; i < 2; i++)
				{
					if (i == 0)
					{
						corner = new Vector3(edge);
					}
					else
					{
						corner = new Vector3(edge.P2);
					}
					GarmeZoEdge adjacentEdge = info.ParentSurface.FindEdge(edge, corner, accuracy);
					if (!(adjacentEdge == null))
					{
						GarmeZoEdgeInfo adjacentInfo = adjacentEdge.Info;
						int typeID = adjacentInfo.TypeID;
						// The chain is edge type 6 on this surface, then a type 4 edge on the
						// neighbour surface at the same corner, then the neighbour's type 1 edge
						// at the neighbour's corner.
						if (typeID == 6)
						{
							GarmeZoSurface neighbourSurface = adjacentInfo.NeighbourSurface;
							if (!(neighbourSurface == null))
							{
								GarmeZoEdge neighbourEdge = neighbourSurface.FindEdge(adjacentEdge.Info.NeighbourEdge, corner, accuracy);
								if (!(neighbourEdge == null))
								{
									GarmeZoEdgeInfo neighbourInfo = neighbourEdge.Info;
									if (neighbourInfo != null)
									{
										typeID = neighbourInfo.TypeID;
										if (typeID == 4)
										{
											Vector3 neighbourCorner = null;
											if (i == 0)
											{
												neighbourCorner = new Vector3(neighbourEdge);
											}
											else
											{
												neighbourCorner = new Vector3(neighbourEdge.P2);
											}
											double drop = corner.z - neighbourCorner.z;
											// The drop must lie between 0.001 and the gutter
											// radius. With radius 0.06 and corner heights 5.00 and
											// 4.97, the drop of 0.03 trims the gutter; a drop of
											// 0.08 would not.
											if (drop > 0.001 && drop < this.gutterRadius)
											{
												GarmeZoEdge eaveEdge = neighbourSurface.FindEdge(1, neighbourCorner, accuracy);
												if (!(eaveEdge == null))
												{
													// Looks the ray up by edge, which is why trimming
													// has to run before PlaceGutter retags the rays.
													RayXYZ eaveRay = this.FindRayByEdge(eaveEdge, rays);
													if (eaveRay != null)
													{
														double parameter = 0.0;
														Vector3 intersection = RayXYZ.InterSectionTwoRays(eaveRay, ray, ref parameter);
														if (intersection != null)
														{
															RayXYZ trimmed = null;
															// At the first corner (i = 0) the origin moves to
															// the crossing and the end stays; at the second
															// corner the end moves and the origin stays.
															if (i == 0)
															{
																trimmed = new RayXYZ(true, intersection, ray.End);
															}
															else
															{
																trimmed = new RayXYZ(true, ray.Org, intersection);
															}
															// Writing Org and Dir back into the same ray object
															// means the second corner, later rays and
															// PlaceGutter all see the trimmed ray.
															ray.Org = trimmed.Org;
															ray.Dir = trimmed.Dir;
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
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Trims every gutter ray once, in list order. A ray can also be trimmed a second time
		/// before its turn, if an earlier ray's trim reads it.
		/// </summary>
		private void TrimGutters(RayXYZArray rays, double accuracy)
		{
			foreach (RayXYZ ray in rays.Rays)
			{
				this.TrimGutterAtVerges(ray, rays, accuracy);
			}
		}

		/// <summary>
		/// For each end of a placed gutter, decides from the adjacent edge's type whether to place
		/// a mitre saw, and against which other ray. It reads ray.Tag as the placed node, so it
		/// must run after PlaceGutter. Exceptions are logged and the gutter keeps whatever saws
		/// were placed before the failure.
		/// </summary>
		private void PlaceGutterSaws(RayXYZ ray, RayXYZArray rays, double accuracy)
		{
			try
			{
				NcNode node = ray.Tag as NcNode;
				GarmeZoEdge edge = node.Tag as GarmeZoEdge;
				GarmeZoEdgeInfo info = edge.Info;
				GarmeZoEdge adjacentEdge = null;
				Vector3 corner = null;
				for (int i = 0; i < 2; i++)
				{
					if (i == 0)
					{
						corner = new Vector3(edge);
					}
					else
					{
						corner = new Vector3(edge.P2);
					}
					adjacentEdge = info.ParentSurface.FindEdge(edge, corner, accuracy);
					if (!(adjacentEdge == null))
					{
						GarmeZoEdgeInfo adjacentInfo = adjacentEdge.Info;
						int typeID = adjacentInfo.TypeID;
						switch (typeID)
						{
						case 4:
							break;
						case 5:
							break;
						// Type 6 looks through the neighbour surface at this corner. A type 1 edge
						// there mitres against that edge's gutter; a type 4 edge with a small drop
						// mitres against the neighbour's type 1 gutter at the lower corner.
						case 6:
						{
							GarmeZoSurface neighbourSurface = adjacentInfo.NeighbourSurface;
							if (!(neighbourSurface == null))
							{
								GarmeZoEdge neighbourEdge = neighbourSurface.FindEdge(adjacentEdge.Info.NeighbourEdge, corner, accuracy);
								if (!(neighbourEdge == null))
								{
									GarmeZoEdgeInfo neighbourInfo = neighbourEdge.Info;
									if (neighbourInfo != null)
									{
										typeID = neighbourInfo.TypeID;
										switch (typeID)
										{
										case 1:
										{
											RayXYZ otherRay = this.FindRayByNodeEdge(neighbourEdge, rays);
											PlanePN plane = this.GetMitrePlane(ray, otherRay);
											if (plane != null)
											{
												CncSaws.CNC_PlaceSaw(node, corner, plane, null, 0.0, false);
											}
											break;
										}
										case 4:
										{
											Vector3 neighbourCorner = null;
											if (i == 0)
											{
												neighbourCorner = new Vector3(neighbourEdge);
											}
											else
											{
												neighbourCorner = new Vector3(neighbourEdge.P2);
											}
											double drop = corner.z - neighbourCorner.z;
											if (drop > 0.001 && drop < this.gutterRadius)
											{
												GarmeZoEdge eaveEdge = neighbourSurface.FindEdge(1, neighbourCorner, accuracy);
												if (!(eaveEdge == null))
												{
													RayXYZ eaveRay = this.FindRayByNodeEdge(eaveEdge, rays);
													if (eaveRay != null)
													{
														PlanePN plane = this.GetMitrePlane(ray, eaveRay);
														if (plane != null)
														{
															// This case cuts both this gutter and the
															// neighbour's gutter with the same plane.
															CncSaws.CNC_PlaceSaw(node, corner, plane, null, 0.0, false);
															NcNode eaveNode = eaveRay.Tag as NcNode;
															if (eaveNode != null)
															{
																CncSaws.CNC_PlaceSaw(eaveNode, corner, plane, null, 0.0, false);
															}
														}
													}
												}
											}
											break;
										}
										}
									}
								}
							}
							break;
						}
						case 7:
							// The switch is the last statement in the loop body, so continue and
							// break both move on to the next corner.
							continue;
						case 8:
						{
							GarmeZoSurface valleySurface = adjacentInfo.NeighbourSurface;
							if (!(valleySurface == null))
							{
								GarmeZoEdge eaveEdge = valleySurface.FindEdge(1, corner, accuracy);
								RayXYZ eaveRay = this.FindRayByNodeEdge(eaveEdge, rays);
								PlanePN plane = this.GetMitrePlane(ray, eaveRay);
								if (plane != null)
								{
									CncSaws.CNC_PlaceSaw(node, corner, plane, null, 0.0, true);
								}
							}
							break;
						}
						default:
							continue;
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		private void PlaceAllGutterSaws(RayXYZArray rays, double accuracy)
		{
			foreach (RayXYZ ray in rays.Rays)
			{
				this.PlaceGutterSaws(ray, rays, accuracy);
			}
		}

		/// <summary>
		/// Places a ridge tile along an edge between two flat surfaces and returns its ray, or null
		/// when ridge tiles are off, either surface is missing or curved, or the edge is too short.
		/// The ray always runs from the lower to the higher end.
		/// </summary>
		private RayXYZ PlaceRidgeTile(GarmeZoEdge edge, NcNode template, NcNode parent)
		{
			RayXYZ result;
			try
			{
				if (!this.roofElement.RoofProps.CladdingProps.WithRidgeTiles)
				{
					result = null;
				}
				else
				{
					GarmeZoEdgeInfo info = edge.Info;
					GarmeZoSurface parentSurface = info.ParentSurface;
					GarmeZoSurface neighbourSurface = info.NeighbourSurface;
					if (parentSurface == null || neighbourSurface == null)
					{
						result = null;
					}
					else if (parentSurface.IsCurved || neighbourSurface.IsCurved)
					{
						result = null;
					}
					else
					{
						Vector3 start = new Vector3(edge);
						Vector3 end = new Vector3(edge.P2);
						if (start.z > end.z)
						{
							Vector3 swap = start;
							start = end;
							end = swap;
						}
						RayXYZ ray = new RayXYZ(true, start, end);
						// Types 6 and 7 need at least 1.2 tile diameters of length and start 0.4
						// diameters up the edge. With a diameter of 0.3 the minimum length is 0.36
						// and the start moves by 0.12.
						if (info.TypeID == 6 || info.TypeID == 7)
						{
							if (ray.Dir.Length < 1.2 * this.roofElement.RoofProps.CladdingProps.RidgeTilesDiameter)
							{
								result = null;
								return result;
							}
							Vector3 shift = Vector3.Normalize(ray.Dir) * (0.4 * this.roofElement.RoofProps.CladdingProps.RidgeTilesDiameter);
							ray = new RayXYZ(true, ray.Org + shift, ray.End);
						}
						else
						{
							if (ray.Dir.Length < 0.01)
							{
								result = null;
								return result;
							}
							// Other types are extended by 0.4 diameters past each end where the
							// parent surface has a type 6 edge. With d = 0.3 and a 4.0 edge
							// matched at both ends, the tile starts 0.12 lower and is 4.24 long.
							Vector3 extension = Vector3.Normalize(ray.Dir) * (0.4 * this.roofElement.RoofProps.CladdingProps.RidgeTilesDiameter);
							if (parentSurface.FindEdge(edge, 6, ray.Org, 0.001) != null)
							{
								// Moving Org back while adding the same vector to Dir keeps End
								// fixed. The second test then reads the unchanged End.
								ray.Org -= extension;
								ray.Dir += extension;
							}
							if (parentSurface.FindEdge(edge, 6, ray.End, 0.001) != null)
							{
								ray.Dir += extension;
							}
						}
						NcNode node = parent.PlaceTemplateNode(true, template, ray, 0.0);
						if (node == null)
						{
							result = null;
						}
						else
						{
							node.Tag = edge;
							ray.Tag = node;
							result = ray;
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Places a verge tile along the edge, choosing the rising template when the edge's end is
		/// not lower than its start and the falling template otherwise. At each end it cuts a mitre
		/// against an adjoining type 4 edge reached through a type 2 or 5 edge. It returns the ray
		/// tagged with the node, or null.
		/// </summary>
		private RayXYZ PlaceVergeTile(GarmeZoEdge edge, NcNode fallingTemplate, NcNode risingTemplate, NcNode parent)
		{
			RayXYZ result;
			try
			{
				GarmeZoSurface parentSurface = edge.Info.ParentSurface;
				if (parentSurface == null)
				{
					result = null;
				}
				else if (parentSurface.IsCurved)
				{
					result = null;
				}
				else
				{
					int direction = 1;
					Vector3 start = new Vector3(edge);
					Vector3 end = new Vector3(edge.P2);
					if (end.z < start.z)
					{
						direction = 0;
					}
					// The ray runs from P2 back to the edge's start, so corner i = 0 is P2.
					RayXYZ ray = new RayXYZ(true, end, start);
					NcNode node;
					if (direction == 1)
					{
						node = parent.PlaceTemplateNode(true, risingTemplate, ray, 0.0);
					}
					else
					{
						node = parent.PlaceTemplateNode(true, fallingTemplate, ray, 0.0);
					}
					if (node == null)
					{
						result = null;
					}
					else
					{
						for (int i = 0; i < 2; i++)
						{
							Vector3 corner = null;
							if (i == 0)
							{
								corner = ray.Org;
							}
							else
							{
								corner = ray.End;
							}
							GarmeZoEdge adjacentEdge = parentSurface.FindEdge(edge, corner, 0.001);
							if (adjacentEdge != null)
							{
								GarmeZoEdgeInfo info = adjacentEdge.Info;
								if (info.TypeID == 2 || info.TypeID == 5)
								{
									GarmeZoEdge vergeEdge = info.NeighbourSurface.FindEdge(4, corner, 0.001);
									if (vergeEdge != null)
									{
										Vector3 vergeStart = new Vector3(vergeEdge);
										Vector3 vergeEnd = new Vector3(vergeEdge.P2);
										RayXYZ vergeRay = null;
										// The other verge's ray is made to run from the point
										// shared with this edge's start, so both rays leave that
										// corner the same way.
										if (vergeStart.GetDistanceTo(start) < 0.001)
										{
											vergeRay = new RayXYZ(true, vergeStart, vergeEnd);
										}
										else
										{
											vergeRay = new RayXYZ(true, vergeEnd, vergeStart);
										}
										PlanePN plane = this.GetMitrePlane(ray, vergeRay);
										if (plane != null)
										{
											CncSaws.CNC_PlaceSaw(node, corner, plane, null, 0.0, true);
										}
									}
								}
							}
						}
						node.Tag = edge;
						ray.Tag = node;
						result = ray;
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Returns a direction perpendicular to the crease line of two surfaces. It intersects
		/// their planes, intersects the same planes moved 1 along their normals, and takes the foot
		/// of the perpendicular from the first line's origin onto the second line. The result is
		/// the cross product of the line direction with the unit vector toward that foot.
		/// Exceptions give null.
		/// </summary>
		private Vector3 ComputeCreaseSideDirection(GarmeZoSurface first, GarmeZoSurface second)
		{
			Vector3 result;
			try
			{
				PlanePN firstPlane = new PlanePN(first.Points[0], first.GetPolygonPlane().Normal);
				PlanePN secondPlane = new PlanePN(second.Points[0], second.GetPolygonPlane().Normal);
				PlanePN firstOffset = PlanePN.CloneParallel(firstPlane, 1.0);
				PlanePN secondOffset = PlanePN.CloneParallel(secondPlane, 1.0);
				RayXYZ interRay = RayXYZ.GetInterRay(firstPlane, secondPlane);
				RayXYZ offsetRay = RayXYZ.GetInterRay(firstOffset, secondOffset);
				Vector3 plumbPoint = new Vector3();
				bool parallelOrLine = false;
				double distance = 0.0;
				RayXYZ.GetPlumbPoint(offsetRay, interRay.Org, 1E-08, ref plumbPoint, ref distance, ref parallelOrLine);
				result = Vector3.CrossProduct(interRay.Dir.Normalized(), Vector3.Normalize(plumbPoint - interRay.Org));
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Creates a valley board beam node along a valley edge, lowered by ValleyFlushingOffset,
		/// and returns its ray from the lower to the higher end. It returns null when flashing is
		/// off, either surface is curved, the edge is shorter than 0.01, or the node is not
		/// created.
		/// </summary>
		private RayXYZ PlaceValleyBoard(GarmeZoEdge edge, NcNode parent, Poly3List polygons)
		{
			RayXYZ result;
			try
			{
				if (!this.roofElement.RoofProps.CladdingProps.WithValleyFlashing)
				{
					result = null;
				}
				else if (edge.Info.ParentSurface.IsCurved)
				{
					result = null;
				}
				else if (edge.Info.NeighbourSurface.IsCurved)
				{
					result = null;
				}
				else
				{
					Vector3 start = new Vector3(edge);
					Vector3 end = new Vector3(edge.P2);
					if (start.z > end.z)
					{
						Vector3 swap = start;
						start = end;
						end = swap;
					}
					RayXYZ ray = new RayXYZ(true, start, end);
					if (ray.Dir.Length < 0.01)
					{
						result = null;
					}
					else
					{
						GarmeZoEdgeInfo info = edge.Info;
						GarmeZoSurface parentSurface = info.ParentSurface;
						GarmeZoSurface neighbourSurface = info.NeighbourSurface;
						PlanePN parentPlane = new PlanePN(parentSurface.Points[0], parentSurface.GetPolygonPlane().Normal);
						PlanePN neighbourPlane = new PlanePN(neighbourSurface.Points[0], neighbourSurface.GetPolygonPlane().Normal);
						parentPlane.InParallelDisplace(-this.roofElement.RoofProps.CladdingProps.ValleyFlushingOffset);
						neighbourPlane.InParallelDisplace(-this.roofElement.RoofProps.CladdingProps.ValleyFlushingOffset);
						// Both planes move by the same amount, so their crossing line stays
						// parallel to the edge. The start is dropped onto that line, and adding
						// the edge's own Dir keeps the end on it too.
						start = RayXYZ.GetInterRay(parentPlane, neighbourPlane).GetPlumbPoint(start);
						end = start + ray.Dir;
						Matrix34 boardMatrix = Matrix34.FromTwoPoints(start, end);
						Matrix34 inverse = Matrix34.Invert(boardMatrix);
						Vector3 firstNormal = inverse.MultNormalNotNormalize(parentPlane.Normal);
						Vector3 secondNormal = inverse.MultNormalNotNormalize(neighbourPlane.Normal);
						// Orders the two normals so that the first has a y component of 0 or less
						// in the board's frame. PlaceValleySaws and ComputeValleyJointPlanes use
						// the same order.
						if (firstNormal.y > 0.0)
						{
							Vector3 swap = firstNormal;
							firstNormal = secondNormal;
							secondNormal = swap;
						}
						// Each side's width is the flashing width times the absolute z of that
						// side's normal. With width 0.25 and |z| values of 0.8 and 0.6 the sides
						// are 0.2 and 0.15, totalWidth is 0.35, and the shift is 0.2 - 0.175 =
						// 0.025.
						double firstWidth = this.roofElement.RoofProps.CladdingProps.ValleyFlushingWidth * Util.Abs(firstNormal.z);
						double totalWidth = this.roofElement.RoofProps.CladdingProps.ValleyFlushingWidth * Util.Abs(secondNormal.z) + firstWidth;
						double shift = firstWidth - 0.5 * totalWidth;
						boardMatrix = Matrix34.Translation(0.0, shift, 0.0) * boardMatrix;
						// Board length is the edge length, width is totalWidth, and height is
						// cladding thickness plus flashing thickness.
						NcNode node = parent.CreateBeamNode(true, PP.L(54562), boardMatrix, eAxisPosture.XL, ray.Dir.Length, totalWidth, this.roofElement.RoofProps.CladdingProps.CladdingThickness + this.roofElement.RoofProps.CladdingProps.ValleyFlushingThickness, this.roofElement.mMatValleyBoard);
						if (node == null)
						{
							result = null;
						}
						else
						{
							node.Typ = 10305;
							// Links ray to node, node to page, page to edge, and
							// edge.Info.NcComponent back to page. The saw and joint steps follow
							// this chain in both directions.
							NcPage page = new NcPage(node, eRefPageTyp.SOLIDBOARD, true);
							page.Tag = edge;
							edge.Info.NcComponent = page;
							node.Tag = page;
							ray.Tag = node;
							result = ray;
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Where this valley meets another type 8 or 9 valley at point through adjacentEdge,
		/// computes up to two cut planes for the joint and writes them from planes[0] on. It sets
		/// jointNode to the other board's node if it is still null. It returns true when at least
		/// one plane was made; a false return can still leave planeCount reset to zero and
		/// jointNode set.
		/// </summary>
		private bool ComputeValleyJointPlanes(GarmeZoEdge edge, Vector3 point, GarmeZoEdge adjacentEdge, ref NcNode jointNode, ref int planeCount, ref PlanePN[] planes)
		{
			valleyJointCount++;
			bool result;
			try
			{
				planeCount = 0;
				double outerOffset = this.roofElement.RoofProps.CladdingProps.ValleyFlushingOffset * -1.0;
				double innerOffset = this.roofElement.RoofProps.CladdingProps.ValleyFlushingThickness - this.roofElement.RoofProps.CladdingProps.ValleyFlushingThickness;
				// innerOffset is zero here, so this returns false only when ValleyFlushingOffset
				// is within 1e-8 of zero, where the outer and inner planes would coincide.
				if (Util.Abs(innerOffset - outerOffset) < 1E-08)
				{
					result = false;
				}
				else
				{
					bool useCreaseRays = true;
					GarmeZoEdgeInfo adjacentInfo = adjacentEdge.Info;
					GarmeZoEdge otherValley = adjacentInfo.NeighbourSurface.FindEdge(adjacentInfo.NeighbourEdge, point, 0.001);
					if (otherValley == null)
					{
						result = false;
					}
					else
					{
						if (otherValley.Info.TypeID != 8)
						{
							if (otherValley.Info.TypeID != 9)
							{
								result = false;
								return result;
							}
						}
						GarmeZoEdgeInfo info = edge.Info;
						GarmeZoSurface parentSurface = info.ParentSurface;
						GarmeZoSurface neighbourSurface = info.NeighbourSurface;
						if (parentSurface == null || neighbourSurface == null)
						{
							result = false;
						}
						else
						{
							GarmeZoSurface otherParent = otherValley.Info.ParentSurface;
							GarmeZoSurface otherNeighbour = otherValley.Info.NeighbourSurface;
							if (otherParent == null || otherNeighbour == null)
							{
								result = false;
							}
							else
							{
								// All four planes pass through the joint point and take the
								// normals of the four surfaces that meet at it.
								PlanePN parentPlane = new PlanePN(point, parentSurface.GetPolygonPlane().Normal);
								PlanePN neighbourPlane = new PlanePN(point, neighbourSurface.GetPolygonPlane().Normal);
								PlanePN otherParentPlane = new PlanePN(point, otherParent.GetPolygonPlane().Normal);
								PlanePN otherNeighbourPlane = new PlanePN(point, otherNeighbour.GetPolygonPlane().Normal);
								NcPage page = edge.Info.NcComponent as NcPage;
								// Both pairs are ordered so that the parent plane is the one whose
								// normal has a y component of 0 or less in its board's frame, as
								// in PlaceValleyBoard.
								if (page.matrixInvers.MultNormalNotNormalize(parentPlane.Normal).y > 0.0)
								{
									PlanePN swapPlane = parentPlane;
									parentPlane = neighbourPlane;
									neighbourPlane = swapPlane;
								}
								NcPage otherPage = otherValley.Info.NcComponent as NcPage;
								if (otherPage == null)
								{
									// The other valley's board may be linked from the neighbour
									// side's edge instead, when that side was the one placed.
									otherPage = (otherValley.Info.NeighbourEdge.Info.NcComponent as NcPage);
									if (otherPage == null)
									{
										result = false;
										return result;
									}
								}
								if (otherPage.matrixInvers.MultNormalNotNormalize(otherParentPlane.Normal).y > 0.0)
								{
									PlanePN swapPlane = otherParentPlane;
									otherParentPlane = otherNeighbourPlane;
									otherNeighbourPlane = swapPlane;
								}
								PlanePN outerParent = PlanePN.CloneParallel(parentPlane, outerOffset);
								PlanePN outerNeighbour = PlanePN.CloneParallel(neighbourPlane, outerOffset);
								PlanePN outerOtherParent = PlanePN.CloneParallel(otherParentPlane, outerOffset);
								PlanePN outerOtherNeighbour = PlanePN.CloneParallel(otherNeighbourPlane, outerOffset);
								PlanePN innerParent = PlanePN.CloneParallel(parentPlane, innerOffset);
								PlanePN innerNeighbour = PlanePN.CloneParallel(neighbourPlane, innerOffset);
								PlanePN innerOtherParent = PlanePN.CloneParallel(otherParentPlane, innerOffset);
								PlanePN innerOtherNeighbour = PlanePN.CloneParallel(otherNeighbourPlane, innerOffset);
								RayXYZ valleyRay = RayXYZ.GetInterRay(outerParent, outerNeighbour);
								RayXYZ otherValleyRay = RayXYZ.GetInterRay(outerOtherParent, outerOtherNeighbour);
								// The joint point is where the two lowered valley lines cross.
								Vector3 jointPoint = RayXYZ.InterSectionTwoRays(valleyRay, otherValleyRay);
								RayXYZ parentCut = RayXYZ.GetInterRay(outerParent, outerOtherParent);
								RayXYZ neighbourCut = RayXYZ.GetInterRay(outerNeighbour, outerOtherNeighbour);
								RayXYZ innerParentCut = null;
								RayXYZ innerNeighbourCut = null;
								if (parentCut != null)
								{
									innerParentCut = RayXYZ.GetInterRay(innerParent, innerOtherParent);
								}
								if (neighbourCut != null)
								{
									innerNeighbourCut = RayXYZ.GetInterRay(innerNeighbour, innerOtherNeighbour);
								}
								NcNode otherNode = otherPage.Parent;
								if (otherNode == null)
								{
									result = false;
									return result;
								}
								if (jointNode == null)
								{
									jointNode = otherNode;
								}
								// Planes of this board's two long sides at ±half its width. The
								// other board's side planes are also taken through this page's
								// matrixInvers.
								PlanePN upperSide = page.GetPlaneXZ(page.sizeY * 0.5) * page.matrixInvers;
								PlanePN lowerSide = page.GetPlaneXZ(page.sizeY * -0.5) * page.matrixInvers;
								PlanePN otherUpperSide = otherPage.GetPlaneXZ(otherPage.sizeY * 0.5) * page.matrixInvers;
								PlanePN otherLowerSide = otherPage.GetPlaneXZ(otherPage.sizeY * -0.5) * page.matrixInvers;
								Vector3 localJoint = page.matrixInvers.MultPoint(jointPoint);
								Vector3 localUp = page.matrixInvers.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));
								planeCount = 0;
								outerParent *= page.matrixInvers;
								outerNeighbour *= page.matrixInvers;
								if (useCreaseRays && parentCut != null)
								{
									parentCut *= page.matrixInvers;
									innerParentCut *= page.matrixInvers;
									// The parent-side cut: the crossing line of the two lowered
									// parent planes meets this board's upper side at cutPoint. The
									// plane through cutPoint has the normal cross(joint to cut,
									// up), taken back to world space with page.matrix. The inner
									// point is only required to exist.
									Vector3 cutPoint = parentCut.InterSection(upperSide);
									Vector3 innerCutPoint = innerParentCut.InterSection(upperSide);
									if (cutPoint == null || innerCutPoint == null)
									{
										result = false;
										return result;
									}
									Vector3 toCut = cutPoint - localJoint;
									Vector3 up = localUp;
									Vector3 tangent = Vector3.CrossProduct(toCut.Normalized(), up.Normalized());
									planes[planeCount] = new PlanePN(cutPoint, tangent) * page.matrix;
									planeCount++;
								}
								else
								{
									RayXYZ sideRay = RayXYZ.GetInterRay(upperSide, otherUpperSide);
									if (sideRay != null)
									{
										Vector3 sidePoint = sideRay.InterSection(outerParent);
										if (sidePoint != null)
										{
											Vector3 toSide = sidePoint - localJoint;
											Vector3 sideDirection = sideRay.Dir;
											Vector3 tangent = Vector3.CrossProduct(toSide.Normalized(), sideDirection.Normalized());
											planes[planeCount] = new PlanePN(sidePoint, tangent) * page.matrix;
											planeCount++;
										}
									}
								}
								// The same construction on the neighbour side, using the lower
								// side plane.
								if (useCreaseRays && neighbourCut != null)
								{
									neighbourCut *= page.matrixInvers;
									innerNeighbourCut *= page.matrixInvers;
									Vector3 cutPoint = neighbourCut.InterSection(lowerSide);
									Vector3 innerCutPoint = innerNeighbourCut.InterSection(lowerSide);
									if (cutPoint == null || innerCutPoint == null)
									{
										result = false;
										return result;
									}
									Vector3 toCut = cutPoint - localJoint;
									Vector3 up = localUp;
									Vector3 tangent = Vector3.CrossProduct(toCut.Normalized(), up.Normalized());
									planes[planeCount] = new PlanePN(cutPoint, tangent) * page.matrix;
									planeCount++;
								}
								else
								{
									RayXYZ sideRay = RayXYZ.GetInterRay(lowerSide, otherLowerSide);
									if (sideRay != null)
									{
										Vector3 sidePoint = sideRay.InterSection(outerNeighbour);
										if (sidePoint != null)
										{
											Vector3 toSide = sidePoint - localJoint;
											Vector3 sideDirection = sideRay.Dir;
											Vector3 tangent = Vector3.CrossProduct(toSide.Normalized(), sideDirection.Normalized());
											planes[planeCount] = new PlanePN(sidePoint, tangent) * page.matrix;
											planeCount++;
										}
									}
								}
								result = (planeCount > 0);
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Places the end saws of one valley board. At the higher end, the edges of both surfaces
		/// meeting the valley there give vertical planes, or joint planes when they lead to another
		/// valley. These cut the board and, if a joint was found, the other board too. At the lower
		/// end, edges of type 1 or 4 give vertical planes. It returns true unless a surface is
		/// missing or an exception occurs.
		/// </summary>
		private bool PlaceValleySaws(RayXYZ ray)
		{
			bool result;
			try
			{
				NcNode node = ray.Tag as NcNode;
				NcPage page = node.Tag as NcPage;
				GarmeZoEdge edge = page.Tag as GarmeZoEdge;
				GarmeZoEdgeInfo info = edge.Info;
				GarmeZoSurface parentSurface = info.ParentSurface;
				GarmeZoSurface neighbourSurface = info.NeighbourSurface;
				if (parentSurface == null || neighbourSurface == null)
				{
					result = false;
				}
				else
				{
					GarmeZoEdge neighbourEdge = info.NeighbourEdge;
					Vector3 start = new Vector3(ray.Org);
					Vector3 end = new Vector3(ray.End);
					GarmeZoEdge[] endEdges = new GarmeZoEdge[]
					{
						parentSurface.FindEdge(edge, end, 0.001),
						neighbourSurface.FindEdge(neighbourEdge, end, 0.001)
					};
					int planeCount = 0;
					PlanePN[] planes = new PlanePN[2];
					NcNode jointNode = null;
					CncSaws.eVCutTyp cutType = default(CncSaws.eVCutTyp);
					for (int i = 0; i < 2; i++)
					{
						if (!(endEdges[i] == null))
						{
							GarmeZoEdgeInfo endInfo = endEdges[i].Info;
							RayXYZ endRay = new RayXYZ(true, endEdges[i], endEdges[i].P2);
							if (!(endRay.Dir.Length < 0.01))
							{
								// otherEdge is the end edge from the other surface, used when this
								// edge alone cannot produce the cut.
								GarmeZoEdge otherEdge = endEdges[1];
								if (i == 1)
								{
									otherEdge = endEdges[0];
								}
								// The planes array has two slots, so no more than two planes are
								// taken.
								if (planeCount < 2)
								{
									int typeID = endInfo.TypeID;
									if (typeID == 2 || typeID == 6 || typeID == 7 || typeID == 10)
									{
										// A vertical plane through the edge's midpoint with a
										// horizontal normal across the edge. For an edge direction
										// of (3,4,0) the normal is (-0.8, 0.6, 0).
										planes[planeCount] = new PlanePN(endRay.Org + endRay.Dir * 0.5, Vector3.Normalize(new Vector3(-endRay.Dir.y, endRay.Dir.x, 0.0)));
										planeCount++;
									}
									else if (endInfo.TypeID == 5)
									{
										// Saved because ComputeValleyJointPlanes resets planeCount
										// and may change planes and jointNode before it fails.
										int savedCount = planeCount;
										PlanePN savedFirst = planes[0];
										PlanePN savedSecond = planes[1];
										NcNode savedJoint = jointNode;
										if (this.ComputeValleyJointPlanes(edge, end, endEdges[i], ref jointNode, ref planeCount, ref planes))
										{
											// Joint planes replace any other end cut, so the loop
											// ends here.
											i = 1000;
										}
										else if (otherEdge != null && otherEdge.Info.TypeID == 6)
										{
											planes[planeCount] = new PlanePN(endRay.Org + endRay.Dir * 0.5, Vector3.Normalize(new Vector3(-endRay.Dir.y, endRay.Dir.x, 0.0)));
											planeCount++;
											// The other edge's plane is added only if one slot is
											// still free, and marks the cut as DOUBLE.
											if (planeCount <= 1)
											{
												RayXYZ otherRay = new RayXYZ(true, otherEdge, otherEdge.P2);
												if (!(otherRay.Dir.Length < 0.01))
												{
													planes[planeCount] = new PlanePN(otherRay.Org + otherRay.Dir * 0.5, Vector3.Normalize(new Vector3(-otherRay.Dir.y, otherRay.Dir.x, 0.0)));
													planeCount++;
													cutType = CncSaws.eVCutTyp.DOUBLE;
												}
											}
										}
										else if (savedCount > 0)
										{
											// The helper starts its planes from zero, so the plane
											// found at the other edge is put back.
											planeCount = savedCount;
											planes[0] = savedFirst;
											planes[1] = savedSecond;
											jointNode = savedJoint;
										}
									}
								}
							}
						}
					}
					if (planeCount > 0)
					{
						CncSaws.CNC_PlaceSaw(node, end, planes[0], planes[1], 0.0, true, cutType);
						if (jointNode != null)
						{
							// A joint found at the upper end cuts the other valley's board with
							// the same planes.
							CncSaws.CNC_PlaceSaw(jointNode, end, planes[0], planes[1], 0.0, true, cutType);
						}
					}
					GarmeZoEdge[] startEdges = new GarmeZoEdge[]
					{
						parentSurface.FindEdge(edge, start, 0.001),
						neighbourSurface.FindEdge(neighbourEdge, start, 0.001)
					};
					planeCount = 0;
					// Both slots are cleared so no upper-end plane is reused for the lower-end
					// saw.
					planes[0] = (planes[1] = null);
					for (int j = 0; j < 2; j++)
					{
						if (!(startEdges[j] == null))
						{
							GarmeZoEdgeInfo startInfo = startEdges[j].Info;
							RayXYZ startRay = new RayXYZ(true, startEdges[j], startEdges[j].P2);
							if (!(startRay.Dir.Length < 0.01))
							{
								int typeID = startInfo.TypeID;
								if (typeID == 1 || typeID == 4)
								{
									planes[planeCount] = new PlanePN(startRay.Org + startRay.Dir * 0.5, Vector3.Normalize(new Vector3(-startRay.Dir.y, startRay.Dir.x, 0.0)));
									planeCount++;
								}
							}
						}
					}
					if (planeCount > 0)
					{
						CncSaws.CNC_PlaceSaw(node, start, planes[0], planes[1], 0.0, true);
					}
					result = true;
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Returns false when flashing is off. It cuts every board's end saws first, so every
		/// board's page is already linked when joints are looked up. Then, for each board, it
		/// places two valley/hip/ridge saws from the planes EdgeBeamSection returns and inserts a
		/// copy of the board into a new cladding tree.
		/// </summary>
		private bool ProcessValleyBoards(RayXYZArray rays)
		{
			bool result;
			try
			{
				if (!this.roofElement.RoofProps.CladdingProps.WithValleyFlashing)
				{
					result = false;
				}
				else
				{
					foreach (RayXYZ ray in rays.Rays)
					{
						this.PlaceValleySaws(ray);
					}
					// Replaces the tree created in BuildCladdingComponents.
					this.claddingTree = new NcTree();
					foreach (RayXYZ ray in rays.Rays)
					{
						RayXYZ valleyRay = new RayXYZ(ray);
						NcNode node = ray.Tag as NcNode;
						NcPage page = node.Tag as NcPage;
						GarmeZoEdge edge = page.Tag as GarmeZoEdge;
						EdgeBeamSection valley = new EdgeBeamSection(new Vector2(page.sizeY, this.roofElement.RoofProps.CladdingProps.ValleyFlushingThickness));
						PlanePN firstPlane = new PlanePN();
						PlanePN secondPlane = new PlanePN();
						if (valley.GetAxisAndPlanes(edge, ref valleyRay, ref firstPlane, ref secondPlane))
						{
							PlanePN boardPlane = new NcPage(node, eRefPageTyp.SOLIDBOARD, true).GetPlaneXY(0.0);
							// The first saw uses the planes lowered by ValleyFlushingOffset; the
							// second saw moves them back up by 0.02. With an offset of 0.01 they
							// end at -0.01 and +0.01.
							firstPlane.InParallelDisplace(-this.roofElement.RoofProps.CladdingProps.ValleyFlushingOffset);
							secondPlane.InParallelDisplace(-this.roofElement.RoofProps.CladdingProps.ValleyFlushingOffset);
							CncSaws.CNC_PlaceSawValleyHipRidge(node, boardPlane.Point, firstPlane, secondPlane);
							// The copy enters the tree between the two saws. It is given the roof
							// cladding material and its coordinates are set from the board's
							// global matrix.
							NcNode copy = this.claddingTree.Root.InsertBough(node);
							double paraDouble = copy.GetParaDouble(PP.L(54585));
							copy.SetParaDouble(PP.L(54585), paraDouble + 0.0);
							copy.MaterialID = this.roofElement.mMatRoofCladding;
							copy.TransformCoordinates(true, Matrix34.Translation(0.0, 0.0, -0.0) * node.ComputeGlobalMatrix());
							firstPlane.InParallelDisplace(0.02);
							secondPlane.InParallelDisplace(0.02);
							boardPlane = new NcPage(node, eRefPageTyp.STOKE, true).GetPlaneXY(0.0);
							CncSaws.CNC_PlaceSawValleyHipRidge(node, boardPlane.Point, firstPlane, secondPlane);
						}
					}
					result = true;
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Creates gutter, ridge, verge and valley components under parent from the edges of all
		/// top cladding polygons. It returns true after the whole sequence runs, whatever
		/// ProcessValleyBoards returns, and false only on an exception.
		/// </summary>
		internal bool BuildCladdingComponents(NcNode parent)
		{
			bool result;
			try
			{
				this.claddingTree = new NcTree();
				NcNode gutterTemplate = NcTree.CreateTemplateRaingutter(PP.L(54590), this.roofElement.RoofProps.CladdingProps.GutterDiameter, 0.005, this.roofElement.mMatRainGutter);
				NcNode ridgeTileTemplate = NcTree.CreateTemplateRidgeTile(PP.L(54603), this.roofElement.RoofProps.CladdingProps.RidgeTilesDiameter, this.roofElement.mMatRidgeTile);
				// The falling and rising verge templates differ only in their second argument, 0
				// or 1, matching the template choice in PlaceVergeTile.
				NcNode fallingVergeTemplate = NcTree.CreateTemplateVergeTile(PP.L(54614), 0, 0.05, 0.08, 0.005, this.roofElement.mMatVergeTile);
				NcNode risingVergeTemplate = NcTree.CreateTemplateVergeTile(PP.L(54623), 1, 0.05, 0.08, 0.005, this.roofElement.mMatVergeTile);
				RayXYZArray gutterRays = new RayXYZArray();
				RayXYZArray valleyRays = new RayXYZArray();
				Poly3List roofPolygons = this.roofElement.GetRoofPolygons(this.roofElement.RoofCladdingTop);
				foreach (GarmeZoSurface surface in roofPolygons)
				{
					Vector3List edgeList = surface.GetEdgeList(true);
					foreach (GarmeZoEdge edge in edgeList)
					{
						GarmeZoEdgeInfo info = edge.Info;
						if (info != null)
						{
							int typeID = info.TypeID;
							switch (typeID)
							{
							case 1:
							{
								// Gutter rays are only collected in this loop; they are placed
								// after trimming.
								RayXYZ gutterRay = this.CreateGutterRay(edge);
								if (gutterRay != null)
								{
									gutterRays.Add(gutterRay);
								}
								break;
							}
							case 2:
							case 6:
							case 7:
								if (info.IsActive)
								{
									this.PlaceRidgeTile(edge, ridgeTileTemplate, parent);
								}
								break;
							case 4:
								this.PlaceVergeTile(edge, fallingVergeTemplate, risingVergeTemplate, parent);
								break;
							case 8:
							case 9:
							{
								if (info.IsActive)
								{
									RayXYZ valleyRay = this.PlaceValleyBoard(edge, parent, roofPolygons);
									if (valleyRay != null)
									{
										valleyRays.Add(valleyRay);
									}
								}
								else if (!surface.IsFromDormer && info.NeighbourSurface != null && info.NeighbourSurface.IsFromDormer)
								{
									try
									{
										GarmeZoEdge neighbourEdge = info.NeighbourEdge;
										if (neighbourEdge.Info.IsActive)
										{
											RayXYZ neighbourRay = this.PlaceValleyBoard(neighbourEdge, parent, roofPolygons);
											if (neighbourRay != null)
											{
												valleyRays.Add(neighbourRay);
											}
										}
									}
									catch
									{
									}
								}
								break;
							}
							}
						}
					}
				}
				double accuracy = 0.001;
				// The order matters: trimming needs rays still tagged with edges, placing retags
				// them with nodes, and the saws need the nodes.
				this.TrimGutters(gutterRays, accuracy);
				foreach (RayXYZ ray in gutterRays.Rays)
				{
					this.PlaceGutter(ray, gutterTemplate, parent);
				}
				this.PlaceAllGutterSaws(gutterRays, accuracy);
				// Runs last, after every valley board has been placed and linked to its edge.
				this.ProcessValleyBoards(valleyRays);
				result = true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				result = false;
			}
			return result;
		}
	}
}
