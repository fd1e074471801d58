/*
 * Finds which parts of a set of planar 3D faces remain when the faces are seen along the z axis.
 * Callers register faces with AddFace, each with a tag and a plane. Compute then splits every face
 * into triangles, sorts the triangles by highest z, and compares each one with every other
 * triangle whose XY box overlaps it, using 2D polygon difference, intersection and plane height
 * tests. The 2D pieces kept for each face are lifted back onto that face's plane and returned as
 * VisibleSurface objects carrying the face's tag. Faces keep their VisibleParts between runs, so a
 * second Compute call adds to the parts kept by the first.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;

namespace Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection
{
	public class VisibleSurfaceDetection_TEST_CSharp
	{

		/// <summary>
		/// Margin used by the box overlap test and the above-plane test, in the same units as the
		/// coordinates.
		/// </summary>
		private const double Tolerance = 0.000001;

		private class Face
		{
			public Object Tag;
			/// <summary>
			/// Filled by Compute; each entry later becomes one VisibleSurface.
			/// </summary>
			public System.Collections.Generic.List<Poly2Ex> VisibleParts = new System.Collections.Generic.List<Poly2Ex>();

			public Poly3Ex Polygon;
			public PlanePN ProjectionPlane;
			public Triangle3List Triangles = new Triangle3List ();

			/// <summary>
			/// Zjednoduseni plosky pouze na trojuhelniky, vyhozeni trojuhelniku s nekterou hranou kratsi nez 0.00001.
			/// </summary>
			public void Tessellate()
			{
				try {
					// Edges are measured only in XY, so a triangle with two corners directly above
					// each other, e.g. (0,0,0) and (0,0,5), is dropped even though that edge is
					// long in 3D.
					Triangle3List triangleList = Tesselator.Tesselate (Polygon);
					Triangles = new Triangle3List();
					foreach (Triangle3 triangle in triangleList) {
						if (DistanceXY (triangle.p1, triangle.p2) < 0.00001)
							continue;
						if (DistanceXY (triangle.p2, triangle.p3) < 0.00001)
							continue;
						if (DistanceXY (triangle.p3, triangle.p1) < 0.00001)
							continue;

						// The tag lets FaceTriangle.Owner find this face again after the triangles
						// from all faces have been mixed and sorted.
						triangle.Tag = this;
						int n = Triangles.Add (triangle);
					}
				}
				catch {
					// On any tessellation error the face contributes no triangles, and so no
					// visible parts.
					Triangles.Clear ();
				}
			}

			/// <summary>
			/// Vzdálenost dvou bodů (výpočet na rovině XY)
			/// </summary>
			private double DistanceXY(Vector3 first, Vector3 second)
			{

				double dX = second.x - first.x;
				double dY = second.y - first.y;

				return Math.Sqrt (dX * dX + dY * dY);
			}
			#region Constructors
			public Face(Poly3Ex polygon, Plane plane, Object tag)
			{

				Tag = tag;
				Polygon = polygon;
				// The plane is rebuilt as a point plus a normal, the point being the normal scaled
				// by D; e.g. normal (0,0,1) with D equal to 2 gives the point (0,0,2).
				ProjectionPlane = new PlanePN (plane.Normal * plane.D, plane.Normal);
			}
			#endregion
		}

		private class FaceTriangle
		{
			public Triangle3 Triangle;
			public BBox3 BBox;
			public bool Skip;
			public Poly2Ex Polygon;

			public double MaxZ
			{
				get
				{
					// Sort key in Compute: triangles are ordered by the z of their highest corner.
					return BBox.max.z;
				}
			}

			public Face Owner
			{
				get{return Triangle.Tag as Face;}
			}

			public FaceTriangle(Triangle3 triangle)
			{
				Triangle = triangle;
				BBox = triangle.GetBBox ();

				// The 2D polygon carries this FaceTriangle as its tag.
				Polygon = new Poly2Ex(new Poly2 (triangle.CreatePolygon ()));
				Polygon.Tag = this;
			}
		}


		private System.Collections.Generic.List<Face> _faces = new System.Collections.Generic.List<Face>();

		public void AddFace(Poly3Ex polyEx, Object tag)
		{
			// Here the plane is taken from the polygon itself; the other overload lets the caller
			// supply it.
			_faces.Add (new Face (polyEx, polyEx.GetPolygonPlane(), tag));
		}

		public void AddFace(Poly3Ex polyEx, Plane plane, Object tag)
		{
			_faces.Add (new Face (polyEx, plane, tag));
		}


		private bool OverlapsXY(FaceTriangle first, FaceTriangle second)
		{
			// The boxes must overlap by more than Tolerance on both axes; e.g. a first max x of
			// 1.0 and a second min x of 1.0 gives 1.0 < 1.000001, so boxes that only touch count
			// as not overlapping.
			if (first.BBox.max.x < second.BBox.min.x + Tolerance)
				return false;
			if (first.BBox.max.y < second.BBox.min.y + Tolerance)
				return false;

			if (first.BBox.min.x > second.BBox.max.x - Tolerance)
				return false;
			if (first.BBox.min.y > second.BBox.max.y - Tolerance)
				return false;

			return true;
		}


		/// <summary>
		/// Kolmý průmět
		/// </summary>
		private static Poly3Ex ProjectToPlane(PlanePN plane, Poly2Ex polygon)
		{
			Poly3Ex P3DEx = new Poly3Ex();
			foreach (Poly2 contour in polygon.Contours)
			{
				Poly3 P3D = new Poly3();
				foreach (Vector2 point in contour.Points)
				{
					Vector3 projected = new Vector3(point);
					// The vertical line through the 2D point is intersected with the plane, giving
					// the point of the plane straight above or below it.
					projected = plane.Intersection(projected, projected + Vector3.unitZ);
					int n = P3D.Points.Add(projected);
				}

				P3D.Closed = contour.Closed;
				int x = P3DEx.Contours.Add(P3D);
			}
			return P3DEx;
		}


		/// <summary>
		/// Jestli některý bod plochy přesahuje přes rovinu
		/// </summary>
		private static bool IsAbovePlane(PlanePN plane, Poly3Ex polygon)
		{
			IPoly3Enumerator contourEnumerator = polygon.Contours.GetEnumerator();
			while (contourEnumerator.MoveNext())
			{
				System.Collections.Generic.IEnumerator<Vector3> pointEnumerator = contourEnumerator.Current.Points.GetEnumerator();
				while (pointEnumerator.MoveNext())
				{


					Vector3 point = pointEnumerator.Current;
					Vector3 intersection = plane.Intersection(point, point + Vector3.unitZ);
					// A vertical line that does not meet the plane, as for a plane parallel to z,
					// gives null, and that point is skipped.
					if (intersection == (Vector3) null)
						continue;

					
					// Only a point higher than the plane by more than Tolerance counts, and one
					// such point is enough to return true.
					if (point.z > intersection.z + Tolerance)
						return true;
				}


			}

			return false;
		}


		/// <summary>
		/// Jestli některý bod plochy promítnuté na rovinu sourcePlane přesahuje přes rovinu plane
		/// </summary>
		private static bool IsAbovePlane(PlanePN plane, PlanePN sourcePlane, Poly2Ex polygon)
		{
			// The 2D polygon is first lifted onto sourcePlane, and its points are then tested
			// against plane.
			Poly3Ex projected = ProjectToPlane(sourcePlane, polygon);
			return IsAbovePlane(plane, projected);
		}


		public System.Collections.Generic.List<VisibleSurface> Compute()
		{
			try
			{
				System.Collections.Generic.List<VisibleSurface> result = new System.Collections.Generic.List<VisibleSurface>();

				#region Zjednoduseni ploch a vytvoreni trojuhelniku

				System.Collections.Generic.List<FaceTriangle> triangles = new System.Collections.Generic.List<FaceTriangle>();
				foreach (Face face in _faces)
					face.Tessellate();

				foreach (Face face in _faces)
				{

					ITriangle3Enumerator enumerator = face.Triangles.GetEnumerator ();
					while (enumerator.MoveNext ())
					{
						Triangle3 triangle = enumerator.Current;
						triangles.Add(new FaceTriangle(triangle));
					} 
				}
				int n = triangles.Count;
				// Shell sort with halving gaps orders the triangles by MaxZ ascending; e.g. with n
				// equal to 5 the gaps are 2 then 1, and the gap-1 pass is a plain insertion sort
				// that completes the order.
				for (int gap = n / 2; gap > 0; gap /= 2)
				{
					for (int i = gap; i < n; i++)
					{
						for (int j = i - gap; j >= 0 && triangles[j].MaxZ > triangles[j + gap].MaxZ; j -= gap)
						{
							int k = j + gap;
							FaceTriangle swap = triangles[j];
							triangles[j] = triangles[k];
							triangles[k] = swap;
						}
					}
				}


				#endregion


				#region Porovnani bodu
				// Each triangle is tested against every other, so the work grows with the square
				// of the triangle count.
				for (int i = 0; i < n; i++)
				{
					FaceTriangle current = triangles[i];
					if (current.Skip)
						continue;
					
					Poly2ExList holes = new Poly2ExList();
					Poly2ExList covering = new Poly2ExList();

					for (int j = 0; j < n; j++)
					{
						FaceTriangle other = triangles[j];
						if (other.Skip)
							continue;
						
						if (i == j)
							continue;

						
						if (OverlapsXY(current, other))
						{
							
							// The difference is the part of the current triangle that the other
							// triangle does not cover in XY.
							System.Collections.Generic.List<Poly2Ex> differences = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Difference, current.Polygon, other.Polygon);
							if (differences != null && differences.Count > 0)
							{
								if (Math.Abs(differences[0].Area - other.Polygon.Area) < -0.00001)
								{
									if (!IsAbovePlane(current.Owner.ProjectionPlane, other.Owner.ProjectionPlane, differences[0]))
										holes.Add(differences[0]);
								}
								else
								{
									// The other triangle's polygon is added to covering once if
									// any difference piece, lifted onto the other face's plane, is
									// not above the current face's plane.
									foreach (Poly2Ex difference in differences)
									{
										if (!IsAbovePlane(current.Owner.ProjectionPlane, other.Owner.ProjectionPlane, difference))
										{
											covering.Add(other.Polygon);
											break;
										}
									}
								}
							}
						}
					}

					if (covering.Count > 0)
					{
						if (covering.Count > 1)
							covering = Poly2Ex.Union(covering);

						System.Collections.Generic.IEnumerator<Poly2Ex> coverEnumerator = covering.GetEnumerator();
						while (coverEnumerator.MoveNext())
						{
							Poly2Ex cover = coverEnumerator.Current;
							// Each part of the current triangle that lies inside a covering region
							// is stored as a separate part of its face.
							System.Collections.Generic.List<Poly2Ex> intersections = Poly2Ex.ClipPoly2Ex(Poly2Clipper.OperationType.Intersection, current.Polygon, cover);
							if (intersections != null && intersections.Count > 0)
							{
								foreach (Poly2Ex intersection in intersections)
									current.Owner.VisibleParts.Add(intersection);
							}
						}
					} 
					else 
					{
						// With no covering triangles the whole triangle is kept, with the first
						// contour of each collected hole cut out.
						Poly2Ex visible = new Poly2Ex(current.Polygon);
						if (holes.Count > 0)
						{
							foreach (Poly2Ex hole in holes)
								visible.AddHole(hole.Contours[0]);
						}
						
						
						
						current.Owner.VisibleParts.Add(visible);
					} 
				}
				#endregion


				#region Vytvoreni ploch
				foreach (Face face in _faces)
				{ 
					
					foreach (Poly2Ex part in face.VisibleParts)
					{
						
						// Each part is lifted back onto its own face's plane, so one face can
						// produce several VisibleSurface objects, all with the same tag.
						Poly3Ex contours = ProjectToPlane(face.ProjectionPlane, part);
						if (contours == null)
							continue;

						result.Add(new VisibleSurface(face.Tag, contours));
					}
				}
				#endregion

				return result;

			}
			catch
			{

				// Any exception discards every result built so far and returns an empty list.
				return new System.Collections.Generic.List<VisibleSurface>();
			}

		}
	}
}
