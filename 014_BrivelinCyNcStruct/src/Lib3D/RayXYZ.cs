using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyNcStruct.Lib3D
{
	/// <summary>
	/// A ray is an origin plus an unnormalized direction, so End = Org + Dir and the length of Dir
	/// is the segment length used by the on-line checks below.
	/// </summary>
	public class RayXYZ
	{
		public Vector3 Org;
		public Vector3 Dir;
		public object Tag;

		public RayXYZ()
		{
			Org = new Vector3();
			Dir = new Vector3();
            Tag = null;
		}
		public RayXYZ( double px, double py, double nx, double ny )
		{
			Org = new Vector3(px, py, 0.0);
			Dir = new Vector3(nx, ny, 0.0);
			Tag = null;
		}
		public RayXYZ( double px, double py, double pz, double nx, double ny, double nz )
		{
			Org = new Vector3(px, py, pz);
			Dir = new Vector3(nx, ny, nz);
			Tag = null;
		}
		public RayXYZ(double px, double py, double pz,
			double nx, double ny, double nz, object tag)
		{
			Org = new Vector3(px, py, pz);
			Dir = new Vector3(nx, ny, nz);
			Tag = tag;
		}
		/// <summary>
		/// Two-point form: Dir is pt2 - pt1, so the ray ends exactly at pt2.
		/// </summary>
		public RayXYZ( Vector3 pt1, Vector3 pt2 )
		{
			Org = new Vector3(pt1);
			Dir = pt2 - pt1;
			Tag = null;
		}
		/// <summary>
		/// twoPoints selects whether v2 is an end point or already a direction; both vectors are
		/// copied or freshly computed, never aliased.
		/// </summary>
		public RayXYZ(bool twoPoints, Vector3 v1, Vector3 v2)
		{
			if (twoPoints)
			{
				Org = new Vector3(v1);
				Dir = v2 - v1;
			}
			else
			{
				Org = new Vector3(v1);
				Dir = new Vector3(v2);
			}
			Tag = null;
		}
		public RayXYZ(bool twoPoints, Vector3 v1, Vector3 v2, object tag)
		{
			if (twoPoints)
			{
				Org = new Vector3(v1);
				Dir = v2 - v1;
			}
			else
			{
				Org = new Vector3(v1);
				Dir = new Vector3(v2);
			}
			Tag = tag;
		}
		public RayXYZ(RayXYZ r)
		{
			Org = new Vector3(r.Org);
			Dir = new Vector3(r.Dir);
			Tag = r.Tag;
		}
		public RayXYZ(Line3 l, Object tag)
		{
			Org = new Vector3(l.p1);
			Dir = new Vector3(l.p2) - new Vector3(l.p1);
			Tag = tag;
		}

		public Object Clone()
		{
			return new RayXYZ(false, Org.Clone() as Vector3, Dir.Clone() as Vector3, Tag);
		}

		public void CopyValuesFrom(RayXYZ src)
		{
			Org.CopyValuesFrom(src.Org);
			Dir.CopyValuesFrom(src.Dir);
			Tag = src.Tag;
		}

		/// <summary>
		/// Shifts the origin sideways in XY by abst along (dy, -dx)/L, the right-hand normal of the
		/// direction; Dir and z stay unchanged. Example: Dir (1,0), abst 2 moves Org by (0,-2).
		/// Returns false for a direction with no XY extent.
		/// </summary>
		public bool MoveParallelXY( double abst )
		{
			double dX = Dir.x;
			double dY = Dir.y;
			double L = Util.Sqrt(dX*dX+dY*dY);
			if (L < 0.00000001)
			{
				return false;
			}
			double dY1 = dY / L;
			double dX1 = dX / L;
			double dX2 = (double)(abst * dY1);
			double dY2 = (double)(abst * -dX1);
			Org.x += dX2;
			Org.y += dY2;
			return true;

		}
		/// <summary>
		/// Foot of the perpendicular from P onto the infinite line. pointOnLine is true when the
		/// foot lies within the segment widened by dTol at both ends; dis is the perpendicular
		/// distance. Returns false for a zero-length direction and leaves the ref values untouched.
		/// </summary>
		public static bool GetPlumbPoint(RayXYZ Ray1, Vector3 P,
			double dTol, ref Vector3 OP, ref double dis, ref bool pointOnLine)
		{
			// P auf Ray
			double d1 = Ray1.Dir.Length;
			if (d1 < 0.00000001)
			{
				return false;
			}
			Vector3 N1 = Ray1.Dir / d1;

			double  rl = Vector3.DotProduct(N1,P - Ray1.Org);
			pointOnLine = rl > -dTol && rl < d1 + dTol;
			OP = Ray1.Org + N1 * rl;
			dis = OP.GetDistanceTo(P);
			return true;
		}
		/// <summary>
		/// Same foot point without the segment test; null for a zero-length direction.
		/// </summary>
		public Vector3 GetPlumbPoint(Vector3 Point)
		{
			// P auf Ray
			double d1 = Dir.Length;
			if (d1 < 0.00000001)
			{
				return null;
			}
			Vector3 N1 = Dir / d1;
			double rl = Vector3.DotProduct(N1,Point - Org);
			return new Vector3(Org + N1 * rl);
		}
		/// <summary>
		/// returns a new line which connects two lines 
		/// perpendicularly.
		/// returns null if the lines are parallel and cap be
		/// connected not in a ray.
		/// </summary>
		/// <param name="r1"></param>
		/// <param name="r2"></param>
		/// <returns></returns>
		public static RayXYZ GetPlumbLine(RayXYZ r1, RayXYZ r2)
		{
			// Cross product of the directions is the common normal; near zero means parallel
			// lines.
			Vector3 n1 = Vector3.CrossProduct(r1.Dir, r2.Dir);
			if (n1.Length < 0.00001)
			{
				return null;
			}
			n1.Normalize();
			
			// dN lies in the plane of r2 and the common normal, so cutting r1 with this plane
			// gives the point of r1 closest to r2.
			Vector3 dN = Vector3.CrossProduct(r2.Dir, n1);
			if (dN.Length < 0.00001)
			{
				return null;
			}
			double d = dN.Normalize();

			Vector3 iP = Vector3.IntersectionLinePlane(r1.Org, r1.End, r2.Org, dN);
			if (iP == null)
			{
				return null;
			}
			Vector3 iP2 = r2.GetPlumbPoint(iP);
			if (iP2 == null)
			{
				return null;
			}
			return new RayXYZ(true, iP, iP2);
		}

		/// <summary>
		/// True only when the lines lie within dTol of each other and their extents overlap. Both
		/// ends of l2 beyond the end of l1, or both before its start, count as touching only end to
		/// end and give false.
		/// </summary>
		public static bool LineAboutLine(RayXYZ l1, RayXYZ l2, double dTol)
		{
			double d = dTol;
			if (LineAboutLine(l1, l2, dTol, ref d))
			{ // Lines about each other, check if not colinear
				double d1 = GetLambdaPlumb(l1, l2.Org);
				double d2 = GetLambdaPlumb(l1, l2.End);
				// wenigstens ein Punkt zwischen belliebig links und beliebig rechts!!!!!!
				double x1 = l1.Dir.Length - dTol;
				if (d1 > x1 && d2 > x1)
				{
					return false;
				}
				if (d1 < dTol && d2 < dTol)
				{
					return false;
				}
				return true;
			}
			return false;
		}
		/// <summary>
		/// Checks l2 against l1 first and then l1 against l2, so a short segment lying along a
		/// longer one is found in either argument order. Both end points must be within dTol and at
		/// least one foot must fall on the segment. minDist is reset to dTol on entry.
		/// </summary>
		public static bool LineAboutLine(RayXYZ l1, RayXYZ l2, Double dTol,
			ref double minDist)
		{
			minDist = dTol;
			double d, d2 = 0;
			bool bOnLine = false, bOnLine2 = false;
			Vector3 OP = null;
			d = 0;
			if (GetPlumbPoint(l1, l2.Org, dTol, ref OP, ref d, ref bOnLine))
			{
				if (d < dTol)
				{
					if (GetPlumbPoint(l1, l2.End, dTol, ref OP, ref d2, ref bOnLine2))
					{
						if (d2 < dTol)
						{
							if (bOnLine || bOnLine2)
							{
								minDist = Util.Min(d, d2);
								return true;
							}
						}
					}
				}
			}
			if (GetPlumbPoint(l2, l1.Org, dTol, ref OP, ref d, ref bOnLine))
			{
				if (d < dTol)
				{
					if (GetPlumbPoint(l2, l1.End, dTol, ref OP, ref d2, ref bOnLine2))
					{
						if (d2 < dTol)
						{
							if (bOnLine || bOnLine2)
							{
								minDist = Util.Min(d, d2);
								return true;
							}
						}
					}
				}
			}
			return false;
		}
		/// <summary>
		/// As above, also reporting the larger of the two end distances.
		/// </summary>
		public static bool LineAboutLine(RayXYZ l1, RayXYZ l2, Double dTol,
			ref double minDist, ref double maxDist)
		{
			minDist = maxDist = dTol;
			double d, d2 = 0;
			bool bOnLine = false, bOnLine2 = false;
			Vector3 OP = null;
			d = 0;
			if (GetPlumbPoint(l1, l2.Org, dTol, ref OP, ref d, ref bOnLine))
			{
				if (d < dTol)
				{
					if (GetPlumbPoint(l1, l2.End, dTol, ref OP, ref d2, ref bOnLine2))
					{
						if (d2 < dTol)
						{
							if (bOnLine || bOnLine2)
							{
								minDist = Util.Min(d, d2);
								maxDist = Util.Max(d, d2);
								return true;
							}
						}
					}
				}
			}
			if (GetPlumbPoint(l2, l1.Org, dTol, ref OP, ref d, ref bOnLine))
			{
				if (d < dTol)
				{
					if (GetPlumbPoint(l2, l1.End, dTol, ref OP, ref d2, ref bOnLine2))
					{
						if (d2 < dTol)
						{
							if (bOnLine || bOnLine2)
							{
								minDist = Util.Min(d, d2);
								maxDist = Util.Max(d, d2);
								return true;
							}
						}
					}
				}
			}
			return false;
		}
		/// <summary>
		/// Intersection of the infinite line through the ray with the plane.
		/// </summary>
		public Vector3 InterSection(PlanePN Plane)
		{
			Vector3 P2 = Org + Dir;
			return Vector3.IntersectionLinePlane(Org, P2, Plane.Point, Plane.Normal);
		}
		/// <summary>
		/// Calculates the intersection coordinate. the line is defined:
		/// P(lambda) = P0 + lambda*(P1-P0)
		/// Plane P=> Normal(P-P2)=0
		/// Normal*(P0 + lambda*(P1-Po)) - Normal*P2 = 0
		/// lambda = ( Normal*(P2 - P0) ) / ( Normal * (P1-Po) )
		/// </summary>
		/// <param name="plane"></param>
		/// <returns></returns>
		public double GetLambdaInterSection( PlanePN plane )
		{
			Vector3 v1 = plane.Point - Org;
			double dc = Vector3.DotProduct(plane.Normal, this.Dir);
			// Parallel to the plane: 1e100 is returned as a sentinel instead of dividing by near
			// zero.
			if ( Math.Abs(dc) < 0.00000001 )
			{
				return 1.0e+100;
			}
			return Vector3.DotProduct(plane.Normal, v1) / dc;
		}

		/// <summary>
		/// returns lambda from 0 to ray.dir.Length
		/// 0 => P1
		/// between 0 and this.dir.Length on Line
		/// greater than this.dir.Length... is outside
		/// </summary>
		/// <param name="ray"></param>
		/// <param name="P"></param>
		/// <returns></returns>
		public static double GetLambdaPlumb(RayXYZ ray, Vector3 P)
		{
			// Lambda is measured along the normalized direction, so it is a distance in model
			// units, not a fraction of Dir.
			Vector3 v1 = Vector3.Normalize(ray.Dir);
			double d = Vector3.DotProduct(v1, v1);
			if (d < 0.0000000001)
			{
				return 1.0e+30;
			}
            return Vector3.DotProduct(v1, P - ray.Org);
		}
		/// <summary>
		/// Transforms in place: the origin as a point, the direction as a vector without
		/// renormalizing, so the segment length is scaled with the matrix.
		/// </summary>
		public void Trans( Matrix34 mat )
		{
			Org.CopyValuesFrom( mat.MultPoint(Org) );
			Dir.CopyValuesFrom( mat.MultNormalNotNormalize(Dir) );
		}
		public static RayXYZ TransCoordinates( RayXYZ ray, Matrix34 mat)
		{
			return new RayXYZ(false, mat.MultPoint(ray.Org),
				mat.MultNormalNotNormalize(ray.Dir), ray.Tag);
		}

		public static RayXYZ operator * ( RayXYZ r, Matrix34 m )
		{
			if (r == null)
			{
				return null;
			}
			return new RayXYZ(false,
				m.MultPoint(r.Org),
				m.MultNormalNotNormalize(r.Dir),
				r.Tag);
		}
		/// <summary>
		/// Makes a new Ray with Dir*-1.0 and org=old.Org + old.Dir
		/// </summary>
		/// <param name="Ray"></param>
		/// <returns></returns>
		public static RayXYZ Turn180(RayXYZ Ray)
		{
			return new RayXYZ(false, Ray.Org + Ray.Dir, Ray.Dir * -1.0, Ray.Tag);
		}
		/// <summary>
		/// formula from hesse normal form
		///	l: x1 + k * a => x2 + l * b
		/// Hesse normal form
		/// ((x2 - x1) x a) * (b x a) = 0
		/// c = (b x a)          points in the direction of (x2 - x1) 
		///	(c * (x2 - x1)) x a = 0
		///	lambda = (c * x2 - c * x1) * a / (c * c)
		///	
		/// Line from 0,0,0 to 0,0,1 with direction 0,0,1
		/// Line from 0,1,0 to 1,1,0 with direction 1,0,0
		///							signed distance = (0,0,1).(1,0,0) = 0
		/// Lamda = c(0,1,0)(0,0,1)x(1,0,0)
		/// = (0,1,0)(0,1,0) = 1
		/// </summary>
		/// <param name="ray1"></param>
		/// <param name="ray2"></param>
		/// <returns></returns>
		public static Vector3 InterSectionTwoRays(RayXYZ ray1, RayXYZ ray2)
		{
			// Directions are normalized, so lambda is a distance along ray1, and for skew rays the
			// result is the point on ray1 closest to ray2.
			Vector3 s = Vector3.Normalize(ray1.Dir);
			Vector3 t = Vector3.Normalize(ray2.Dir);
			Vector3 c = Vector3.CrossProduct(s, t);
			double llen = Vector3.DotProduct(c, c);
			if (llen < 0.0000000001)
			{
				return null;
			}
			// all normalized
			double lambda = Vector3.ScalarTripleProduct(ray2.Org - ray1.Org, t, c) /  llen;
			return new Vector3(ray1.Org + s * lambda);
		}
		/// <summary>
		/// formula from hesse normal form
		///	l: x1 + l * a => x2 + k * b
		/// Hesse normal form
		/// (x2 - x1) x b = lambda * (a x b) | *b
		/// (x2 - x1) * (x2 -x1)xb = lambda * 
		/// (x2 - x1) * (x2 -x1)xb / |a x b|^2 = lambda * |a x b|^2 / |a x b|^2
		/// lambda =  (x2 - x1) * (x2 -x1)xb / |a x b|^2
		/// </summary>
		/// <param name="ray1"></param>
		/// <param name="ray2"></param>
		/// <returns></returns>
		public static Vector3 InterSectionTwoRays(RayXYZ ray1, RayXYZ ray2, ref double lambda)
		{
			Vector3 s = Vector3.Normalize(ray1.Dir);
			Vector3 t = Vector3.Normalize(ray2.Dir);
			Vector3 c = Vector3.CrossProduct(s, t);
			double llen = Vector3.DotProduct(c, c);
			if (llen < 0.0000000001)
			{
				return null;
			}
			// all normalized
			Vector3 dP = ray2.Org - ray1.Org;
			lambda = Vector3.ScalarTripleProduct( dP, t, c) /  llen;
			return new Vector3(ray1.Org + s * lambda);
		}
		/// <summary>
		/// Orientation of Line1 Ray and Line2 Ray
		/// The intersection point coordinate is valid within maxDistance.
		/// The intersection must be within the Line1/Line2 border.
		/// </summary>
		/// <param name="ray1"></param>
		/// <param name="ray2"></param>
		/// <returns></returns>
		public static Vector3 InterSectionTwoLines(RayXYZ ray1, RayXYZ ray2, double maxDistance)
		{
			// maxDistance bounds the gap between skew lines; dis and lambda must fall strictly
			// inside both segments, with about 1e-4 trimmed at each end so shared end points do
			// not count.
			Vector3 s = Vector3.Normalize(ray1.Dir);
			Vector3 t = Vector3.Normalize(ray2.Dir);
			Vector3 c = Vector3.CrossProduct(s, t);
			double llen = Vector3.DotProduct(c, c);
			if (llen < 0.000000000001)
			{
				return null;
			}
			// all normalized
			Vector3 dP = ray2.Org - ray1.Org;
			Vector3 ldP = Vector3.CrossProduct(dP, s);
			if (Util.Abs(Vector3.DotProduct(ldP, t) / Util.Sqrt(llen)) > maxDistance)
			{
				return null;
			}
			// check if intersection in ray2
			double dis = Vector3.DotProduct(ldP, c) / llen;
			if (dis < 0.0001 || dis > ray2.Dir.Length - 0.00001)
			{
				return null;
			}
			double lambda = Vector3.ScalarTripleProduct( dP, t, c) /  llen;
			if (lambda < 0.0001 || lambda > ray1.Dir.Length - 0.00001)
			{
				return null;
			}
			return new Vector3(ray1.Org + s * lambda);
		}
		/// <summary>
		/// Like the overload above, but the segment bounds are widened by onLineTol at both ends
		/// instead of being trimmed.
		/// </summary>
		public static Vector3 InterSectionTwoLines(RayXYZ ray1, RayXYZ ray2, double maxDistance, double onLineTol)
		{
			Vector3 s = Vector3.Normalize(ray1.Dir);
			Vector3 t = Vector3.Normalize(ray2.Dir);
			Vector3 c = Vector3.CrossProduct(s, t);
			double llen = Vector3.DotProduct(c, c);
			if (llen < 0.000000000001)
			{
				return null;
			}
			// all normalized
			Vector3 dP = ray2.Org - ray1.Org;
			Vector3 ldP = Vector3.CrossProduct(dP, s);
			if (Util.Abs(Vector3.DotProduct(ldP, t) / Util.Sqrt(llen)) > maxDistance)
			{
				return null;
			}
			// check if intersection in ray2
			double dis = Vector3.DotProduct(ldP, c) / llen;
			if (dis < -onLineTol || dis > ray2.Dir.Length + onLineTol)
			{
				return null;
			}
			double lambda = Vector3.ScalarTripleProduct( dP, t, c) /  llen;
			if (lambda < -onLineTol || lambda > ray1.Dir.Length + onLineTol)
			{
				return null;
			}
			return new Vector3(ray1.Org + s * lambda);
		}
		/// <summary>
		/// lambda is normalized from 0 to 1
		/// </summary>
		/// <param name="ray1"></param>
		/// <param name="ray2"></param>
		/// <param name="maxDistance"></param>
		/// <param name="onLineTol"></param>
		/// <returns></returns>
		public static Vector3 InterSectionTwoLinesNormalized(RayXYZ ray1, RayXYZ ray2, double maxDistance, double onLineTol)
		{
			Vector3 s = Vector3.Normalize(ray1.Dir);
			Vector3 t = Vector3.Normalize(ray2.Dir);
			Vector3 c = Vector3.CrossProduct(s, t);
			double llen = Vector3.DotProduct(c, c);
			if (llen < 0.000000000001)
			{
				return null;
			}
			// all normalized
			Vector3 dP = ray2.Org - ray1.Org;
			Vector3 ldP = Vector3.CrossProduct(dP, s);
			if (Util.Abs(Vector3.DotProduct(ldP, t) / Util.Sqrt(llen)) > maxDistance)
			{
				return null;
			}
			// check if intersection in ray2
			double dis = Vector3.DotProduct(ldP, c) / llen / ray2.Dir.Length;
			if (dis < -onLineTol || dis > 1.0 + onLineTol)
			{
				return null;
			}
			double lambda = Vector3.ScalarTripleProduct( dP, t, c) /  llen / ray1.Dir.Length;
			if (lambda < -onLineTol || lambda > 1.0 + onLineTol)
			{
				return null;
			}
			return new Vector3(ray1.Org + s * lambda * ray1.Dir.Length);
		}

		/// <summary>
		/// Returns the X Axis of a Tranmatrix
		/// </summary>
		/// <param name="mat"></param>
		/// <param name="xlen"></param>
		/// <returns></returns>
		public static RayXYZ GetXAxis(Matrix34 mat, double xlen)
		{
			// Origin comes from matrix entries 9..11, the direction from entries 0..2 scaled to
			// xlen.
			return new RayXYZ(mat[9], mat[10], mat[11],
				xlen * mat[0], xlen * mat[1], xlen * mat[2]);
		}
		/// <summary>
		/// calculates the intersection line between two planes
		/// </summary>
		/// <param name="pt1"></param>
		/// <param name="pt2"></param>
		/// <returns></returns>
		public static RayXYZ GetInterRay(PlanePN pt1, PlanePN pt2)
		{
			RayXYZ r = new RayXYZ();
			// a x b
			r.Dir = Vector3.CrossProduct(pt1.Normal, pt2.Normal);
			if (r.Dir.Length < 0.00000001)
			{
				return null;
			}
			double d = r.Dir.Normalize();
			// v3 lies in plane 1 and is perpendicular to the line, so a line from pt1.Point along
			// v3 must hit plane 2 on the common line.
			Vector3 v3 = Vector3.CrossProduct(pt1.Normal, r.Dir);
			double d3 = v3.Normalize();
			if (v3.Length < 0.00000001)
			{
				return null;
			}
			// second point
			Vector3 pt = Vector3.Add(pt1.Point, v3);
			// crossing point with second plane
			r.Org = Vector3.IntersectionLinePlane(pt1.Point, pt, pt2.Point, pt2.Normal);
			if (r.Org == null)
			{
				return null;
			}
			return r;
		}
		/// <summary>
		/// Projects both end points along the plane normal, which keeps the projected segment in
		/// the same orientation.
		/// </summary>
		public static RayXYZ GetRayProjection(PlanePN p, RayXYZ r)
		{
			RayXYZ r1 = new RayXYZ(false, r.Org, p.Normal);
			RayXYZ r2 = new RayXYZ(false, r.Org + r.Dir, p.Normal);
			Vector3 v1 = r1.InterSection(p);
			Vector3 v2 = r2.InterSection(p);
			if (v1 == null || v2 == null)
			{
				return null;
			}
			return new RayXYZ(v1, v2);
		}
		public static Vector3 GetPointProjection(PlanePN p, Vector3 point)
		{
			RayXYZ r1 = new RayXYZ(false, point, p.Normal);
			return r1.InterSection(p);
		}
		public Vector3 End 
		{
			get
			{
				return Org + Dir;
			}
			set
			{
				Dir = value - Org;
			}
		}

		//##################################################
		// obsolete
		/// <summary>
		/// obsolete
		/// </summary>
		public Vector3 P1
		{
			get
			{
				return Org;
			}
			set
			{
				Org = value;
			}
		}
		/// <summary>
		/// obsolete
		/// </summary>
		public Vector3 P2
		{
			get
			{
				return End;
			}
			set
			{
				End = value;
			}
		}
	}
}
