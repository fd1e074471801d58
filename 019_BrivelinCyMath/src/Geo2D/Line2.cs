using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// A 2D line defined by two points.
	/// </summary>
	[Serializable]
	public class Line2 : IGeo2D, ITransformable, ICloneable, ISerializable, ICopyable<Line2>
	{
		public enum IntersectLineResult
		{
			None = 0,
			Outside = 1,
			InsideBoth,
			InsideObject,
			InsideSubject,
			/// <summary>The intersection lies within both lines (InsideBoth).</summary>
			LinesIntersect = InsideBoth,
			eIntersecting = InsideBoth,
			/// <summary>No crossing (parallel or degenerate lines): None.</summary>
			Parallel = None,
			E = None,
			No = None,
			/// <summary>A crossing within both lines: InsideBoth.</summary>
			B = InsideBoth,
			IsSolution = InsideBoth
		}

		public Vector2 p1;
		public Vector2 p2;

		private object tag;

		/// <summary>
		/// Constructor
		/// </summary>
		public Line2()
		{
			p1		= new Vector2();
			p2		= new Vector2();
			tag		= null;
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="x1">The x coordinate of the first point of the line.</param>
		/// <param name="y1">The y coordinate of the first point of the line.</param>
		/// <param name="x2">The x coordinate of the second point of the line.</param>
		/// <param name="y2">The y coordinate of the second point of the line.</param>
		public Line2(double x1, double y1, double x2, double y2)
		{
			p1		= new Vector2(x1, y1);
			p2		= new Vector2(x2, y2);
			tag		= null;
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="p1">The first point of the line.</param>
		/// <param name="p2">The second point of the line.</param>
		public Line2(Vector2 p1, Vector2 p2)
		{
			if (p1 == null)
			{
				throw new BaseArgumentNullException("p1", "[Line2 ctor]");
			}
			if (p2 == null)
			{
				throw new BaseArgumentNullException("p2", "[Line2 ctor]");
			}

			this.p1		= (Vector2)p1.Clone();
			this.p2		= (Vector2)p2.Clone();
			tag			= null;
		}
		/// <summary>
		/// Copy Constructor
		/// </summary>
		public Line2(Line2 srcLine)
		{
			if (srcLine == null)
			{
				throw new BaseArgumentNullException("srcLine", "[Line2 ctor]");
			}

			p1	= (Vector2)srcLine.p1.Clone();
			p2	= (Vector2)srcLine.p2.Clone();

			tag	= srcLine.tag;
		}
		public Line2(Geo3D.Line3 srcLine)
		{
			if (srcLine == null)
			{
				throw new BaseArgumentNullException("srcLine", "[Line2 ctor]");
			}
			
			p1 = new Vector2(srcLine.p1);
			p2 = new Vector2(srcLine.p2);

			tag = srcLine.Tag;
		}
		protected Line2(SerializationInfo info, StreamingContext context)
		{
			p1 = (Vector2)info.GetValue("p1", typeof(Vector2));
			p2 = (Vector2)info.GetValue("p2", typeof(Vector2));
		}

		#region ICloneable Members

		/// <summary>
		/// Create a clone of this instance.
		/// </summary>
		/// <returns>The clone.</returns>
		public virtual object Clone()
		{
			return new Line2(this);
		}

		#endregion

		#region IGeo2D Members

		/// <summary>
		/// Transform the point with the given matrix.
		/// </summary>
		/// <param name="matrix"></param>
		public void Transform(Matrix4 matrix)
		{
			p1.Transform(matrix);
			p2.Transform(matrix);
		}

		public BBox2 GetBBox()
		{
			return new BBox2(
				Util.Min(p1.x, p2.x),
				Util.Min(p1.y, p2.y),
				Util.Max(p1.x, p2.x),
				Util.Max(p1.y, p2.y)
				);
		}

		public void Translate(double dx, double dy)
		{
			p1.Translate(dx, dy);
			p2.Translate(dx, dy);
		}

		public void Translate(Vector2 translation)
		{
			Translate(translation.x, translation.y);
		}

		public void Rotate(double angle)
		{
			Rotate(Vector2.zeroVector, angle);
		}

		public void Rotate(Vector2 center, double angle)
		{
			p1.Rotate(center, angle);
			p2.Rotate(center, angle);
		}

		public void Scale(Vector2 v)
		{
			p1.Scale(v);
			p2.Scale(v);
		}

		public void Scale(double sx, double sy)
		{
			p1.Scale(sx, sy);
			p2.Scale(sx, sy);
		}

		#endregion

		#region ICopyable<Line2> Members

		public virtual void CopyValuesTo(Line2 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// Copying to itself is skipped, since it would change nothing.
			if ((object)destination != (object)this)
			{
				p1.CopyValuesTo(destination.p1);
				p2.CopyValuesTo(destination.p2);
			}
		}

		public virtual void CopyValuesFrom(Line2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			if ((object)source != (object)this)
			{
				p1.CopyValuesFrom(source.p1);
				p2.CopyValuesFrom(source.p2);
			}
		}

		#endregion

		#region ISerializable Members

		/// <summary>
		/// Called when serialization should take place.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("p1", p1);
			info.AddValue("p2", p2);
		}

		#endregion

		/// <summary>
		/// User specified tag.
		/// </summary>
		public object Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}

		/// <summary>
		/// Returns the angle of the line in radians, in the range [-PI, PI].
		/// </summary>
		public double Angle
		{
			get
			{
				double dx = p2.x - p1.x;
				double dy = p2.y - p1.y;

				// A degenerate line has no direction; 0 is returned instead of Atan2's value for
				// tiny noise.
				if (Util.Abs(dx) < 0.00001 && Util.Abs(dy) < 0.00001)
				{
					return 0;
				}

				return Util.Atan2(dy, dx);
			}
		}

		/// <summary>
		/// RADIANS.
		/// </summary>
		public double Inclination
		{
			get
			{
				double dx = p2.x - p1.x;
				double dy = p2.y - p1.y;
				double anc = 0;

				// Inclination maps the direction into [0, 2*PI): downward directions get 2*PI
				// added, so (1,-1) gives 7*PI/4. Vertical lines are handled before Atan2 only when
				// dx is within the threshold.
				if (dx <= 0.00001)
				{
					if (dy > 0)
					{
						anc = (Util.PI / 2);
					}
				}

				if (dx <= 0.00001 && dy < 0)
				{
					anc = (-Util.PI / 2);
				}

				if (Util.Abs(dx) > 0.00001)
				{
					anc = Util.Atan2(dy, dx);
				}

				// Applies after all branches, so any downward direction, including the vertical
				// -PI/2 case, ends up positive; (0,-1) gives 3*PI/2.
				if (dy < 0)
				{
					anc = (2 * Util.PI) + anc;
				}

				return anc;
			}
		}

		public double Length
		{
			get
			{
				return p1.GetDistanceTo(p2);
			}
		}

		public double Slope
		{
			get
			{
				// A point-like line returns 0, and a vertical line returns double.MaxValue rather
				// than an infinity.
				if (Length < 0.00001)
				{
					return 0;
				}

				if (Util.Abs(p2.x - p1.x) < 0.00001)
				{
					return double.MaxValue;
				}
				else
				{
					return (p2.y - p1.y)/(p2.x - p1.x);
				}
			}
		}

		public bool Contains(Vector2 p)
		{
			return p.OnLineSegment(p1, p2);
		}

		/// <summary>
		/// Intersection with a line.
		/// </summary>
		/// <param name="e2"></param>
		/// <param name="result"></param>
		/// <returns></returns>
		public IntersectLineResult IntersectLine(Line2 e2, Vector2 result)
		{
			return IntersectLine(e2, 0.00001, result);
		}

		/// <summary>
		/// result must be a non-null Vector2 owned by the caller; it is only written when the lines
		/// cross within the 2e10 parameter bound.
		/// </summary>
		public IntersectLineResult IntersectLine(
			Line2 e2,
			double epsSquared,
			Vector2 result)
		{
			Vector2 v1 = new Vector2(p1.x - p2.x, p1.y - p2.y);
			Vector2 v2 = new Vector2(e2.p2.x - e2.p1.x, e2.p2.y - e2.p1.y);

			//
			// Avoid segmentation faults with "very" small or degenerated segments
			//
			double v1LengthSquared = v1.LengthSquared;
			double v2LengthSquared = v2.LengthSquared;

			// Degenerate segments would make the cross product and parameters meaningless, so they
			// yield None.
			if ((v1LengthSquared < epsSquared) || (v2LengthSquared < epsSquared))
			{
				return IntersectLineResult.None;
			}
			
			double denom = v1.CrossProduct(v2);

			// Parallel test scaled by both squared lengths, so it compares sin² of the angle
			// between the lines with epsSquared, whatever the segment lengths.
			if (denom * denom > epsSquared * v1LengthSquared * v2LengthSquared)
			{
				// a is the parameter along this line measured from p2: a = 1 gives p1, a = 0 gives
				// p2; b is the same for e2, from its p2.
				double a = (v2.y * (e2.p2.x - p2.x) - v2.x * (e2.p2.y - p2.y)) / denom;
				double b = (v1.y * (p2.x - e2.p2.x) - v1.x * (p2.y - e2.p2.y)) / denom;

				// Guards against near-parallel lines whose intersection lies very far away; such
				// cases report None and leave result unchanged.
				if (Util.Abs(a) + Util.Abs(b) < 2e10)
				{
					result.x = p1.x * a + p2.x * (1.0 - a);
					result.y = p1.y * a + p2.y * (1.0 - a);
				}
				else
				{
					return IntersectLineResult.None;
				}

				// The same epsSquared is used as a tolerance on the parameters; InsideObject means
				// only this line contains the point, InsideSubject only e2.
				if (-epsSquared < a && a < (1.0 + epsSquared))
				{
					if (-epsSquared < b && b < (1.0 + epsSquared))
					{
						return IntersectLineResult.InsideBoth;
					}
					else
					{
						return IntersectLineResult.InsideObject;
					}
				}
				else
				{
					if (-epsSquared < b && b < (1.0 + epsSquared))
					{
						return IntersectLineResult.InsideSubject;
					}
					else
					{
						return IntersectLineResult.Outside;
					}
				}
			}

			return IntersectLineResult.None;
		}

		public void SwapPoints()
		{
			Vector2 v = new Vector2(p1);

			p1.CopyValuesFrom(p2);
			p2.CopyValuesFrom(v);
		}

		public double GetDistanceTo(Vector2 p)
		{
			double dx1 = p2.x - p1.x;
			double dy1 = p2.y - p1.y;

			double dx2 = p.x - p1.x;
			double dy2 = p.y - p1.y;

			if (Util.Abs(dx1) < 0.00001 && Util.Abs(dy1) < 0.00001)
			{
				// With a degenerate line the distance to p1 is returned, which is never negative.
				return Util.Sqrt(dx2 * dx2 + dy2 * dy2);
			}
			else
			{
				// Signed distance: positive when p is on the left of p1->p2 in a y-up system. For
				// p1=(0,0), p2=(1,0), p=(0,2) the result is 2.
				return (dx1 * dy2 - dy1 * dx2) / Util.Sqrt(dx1 * dx1 + dy1 * dy1);
			}
		}

		public Line2 CreateParallel(double distance)
		{
			Line2 result = new Line2();

			CreateParallel(distance, result);

			return result;
		}

		public void CreateParallel(double distance, Line2 result)
		{
			if (result == null)
			{
				throw new BaseArgumentNullException("result");
			}

			double dx = p2.x - p1.x;
			double dy = p2.y - p1.y;
			double length = Util.Sqrt(dx * dx + dy * dy);

			if (length < 0.00001)
			{
				Brivelin.PrilaZo.Logging.Log(
					this,
					"[Line2.CreateParallel]",
					"Line is too short.",
					LoggingType.Error
					);

				// A too-short line is copied unchanged and the error is only logged, not thrown.
				result.CopyValuesFrom(this);

				return;
			}

			// (dy, -dx)/length is the right-hand normal, so a positive distance shifts to the
			// right of p1->p2. For (0,0)-(1,0) and distance 1 the copy lies at y=-1.
			double xn = dy / length;
			double yn = dx / length;
			double xRes = distance * xn;
			double yRes = distance * -yn;

			result.p1.x = p1.x + xRes;
			result.p1.y = p1.y + yRes;
			result.p2.x = p2.x + xRes;
			result.p2.y = p2.y + yRes;
		}

		/// <summary>
		/// Create a point that lies on this line at the specified distance from
		/// starting point.
		/// </summary>
		/// <param name="distFromP1"></param>
		/// <returns></returns>
		public Vector2 CreateCollinearPoint(double distFromP1)
		{
			double length = Length;

			if (length < 0.00001)
			{
				throw new InvalidOperationException("Line is too short.");
			}

			// Distances below 0.00001 return a copy of p1 without scaling.
			if (Util.Abs(distFromP1) > 0.00001)
			{
				double dx = distFromP1 * (p2.x - p1.x) / length;
				double dy = distFromP1 * (p2.y - p1.y) / length;

				return new Vector2(
					p1.x + dx,
					p1.y + dy
				);
			}

			return new Vector2(p1);
		}

		/// <summary>
		/// Create a point that lies on this line at the specified relative distance from
		/// starting point.
		/// </summary>
		/// <param name="u">100% = length of line, -50% = one half the length of the line before
		/// the starting point.</param>
		/// <returns></returns>
		public Vector2 CreateCollinearPointEx(double u)
		{
			double length = Length;

			if (length < 0.00001)
			{
				throw new InvalidOperationException("Line is too short.");
			}

			// u is a fraction of the length: u=0.5 on a 10-long line gives the point 5 from p1.
			double distFromP1 = u * length;

			return CreateCollinearPoint(distFromP1);
		}

		/// <summary>
		/// Extend the line at its start and/or end
		/// </summary>
		/// <param name="atStart"></param>
		/// <param name="atEnd"></param>
		public void Extend(double atStart, double atEnd)
		{
			if (!Util.NearZero(atStart))
			{
				// A negative distance moves p1 backwards, lengthening the line by atStart.
				Vector2 v = CreateCollinearPoint(-atStart);

				p1.CopyValuesFrom(v);
			}

			if (!Util.NearZero(atEnd))
			{
				// The end is extended by swapping points so CreateCollinearPoint works from p2;
				// the second swap restores the original direction.
				SwapPoints();

				Vector2 v = CreateCollinearPoint(-atEnd);

				p1.CopyValuesFrom(v);

				SwapPoints();
			}
		}

		public Vector2 PerpendicularPoint(Vector2 point)
		{
			double dx = p2.x - p1.x;
			double dy = p2.y - p1.y;

			double sqr = dx * dx + dy * dy;

			if (sqr < 0.00001 * 0.00001)
			{
				//
				// Line is a point.
				//

				return new Vector2(p1.x, p1.y);
			}

			// sqr is reused as the projection parameter t, so the foot is p1 + t*(p2-p1). t is not
			// clamped; the point may lie beyond the segment.
			sqr = ((point.x - p1.x) * dx + (point.y - p1.y) * dy) / sqr;

			return new Vector2(
				p1.x + sqr * dx,
				p1.y + sqr * dy
				);
		}

		public Vector2 PerpendicularDirection()
		{
			Vector2 v = new Vector2(
				p2.y - p1.y,
				-(p2.x - p1.x)
				);

			// The returned length is unused; the direction is the right-hand normal of p1->p2.
			double len = v.Normalize();

			return v;
		}

		/// <summary>
		/// Is the given point on the section (line2) defined by the 2 points of this Line2
		/// instance?
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public bool OnLineSegment(Vector2 point)
		{
			return OnLineSegment(point, 0.00001);
		}
		/// <summary>
		/// Is the given point on the section (line2) defined by the 2 points of this Line2
		/// instance?
		/// </summary>
		/// <param name="point"></param>
		/// <param name="tolerance"></param>
		/// <returns></returns>
		public bool OnLineSegment(Vector2 point, double tolerance)
		{
			double u;
			return OnLineSegment(point, tolerance, out u);
		}
		/// <summary>
		/// Is the given point on the section (line2) defined by the 2 points of this Line2
		/// instance?
		/// </summary>
		/// <param name="point"></param>
		/// <param name="tolerance"></param>
		/// <param name="u"></param>
		/// <returns></returns>
		public bool OnLineSegment(Vector2 point, double tolerance, out double u)
		{
			double distance;
			Vector2 intersection = new Vector2();
			return OnLineSegment(point, intersection, tolerance, out distance, out u);
		}
		/// <summary>
		/// Is the given point on the section (line2) defined by the 2 points of this Line2
		/// instance?
		/// </summary>
		/// <param name="point"></param>
		/// <param name="intersection"></param>
		/// <param name="tolerance"></param>
		/// <param name="distance"></param>
		/// <param name="u"></param>
		/// <returns></returns>
		public bool OnLineSegment(
			Vector2 point,
			Vector2 intersection,
			double tolerance,
			out double distance,
			out double u)
		{
			distance = 0.0;

			double length = Length;

			// A zero-length line divides by zero here, so u becomes NaN or infinity.
			u = (
				    (point.x - p1.x) * (p2.x - p1.x)
				  + (point.y - p1.y) * (p2.y - p1.y)
				) / (length * length);

			if (!(u >= -tolerance && u <= 1 + tolerance))
			{
				return false;
			}

			intersection.x = p1.x + u * (p2.x - p1.x);
			intersection.y = p1.y + u * (p2.y - p1.y);

			// The method returns true for any point whose projection falls within the segment;
			// callers must check distance against their own tolerance.
			distance = intersection.Subtracted(point).Length;

			return true;
		}

		public IntersectionResult Intersection(Line2 line)
		{
			double denom = (line.p2.y - line.p1.y) * (p2.x - p1.x)
				- (line.p2.x - line.p1.x) * (p2.y - p1.y);

			// Coordinates are absolute: 1e-8 is not scaled by the segment lengths, so very short
			// lines count as parallel.
			if (Util.Abs(denom) < 1e-8)
			{
				// Lines are parallel or don't have a well defined direction.
				return new IntersectionResult();
			}

			double ua = (
				    (line.p2.x - line.p1.x) * (p1.y - line.p1.y)
				  - (line.p2.y - line.p1.y) * (p1.x - line.p1.x)
				) / denom;

			double ub = (
				    (p2.x - p1.x) * (p1.y - line.p1.y)
				  - (p2.y - p1.y) * (p1.x - line.p1.x)
				) / denom;

			// ua is the parameter on this line from p1, ub on the given line; neither is clamped
			// to [0,1].
			return new IntersectionResult(
				true,
				ua,
				ub,
				new Vector2(
					p1.x + ua * (p2.x - p1.x),
					p1.y + ua * (p2.y - p1.y)
				)
			);
		}

		public bool OnLeftSide(Vector2 point)
		{
			return point.OnLeftSide(p1, p2);
		}

		public bool NearEqual(Line2 line)
		{
			return NearEqual(line, false);
		}
		public bool NearEqual(Line2 line, bool ignoreDirection)
		{
			if (ignoreDirection)
			{
				if (p1.NearEqual(line.p1, 0.00001) && p2.NearEqual(line.p2, 0.00001))
				{
					return true;
				}
				return p1.NearEqual(line.p2, 0.00001) && p2.NearEqual(line.p1, 0.00001);
			}
			else
			{
				return p1.NearEqual(line.p1, 0.00001) && p2.NearEqual(line.p2, 0.00001);
			}
		}

		public bool IsParallelTo(Line2 line)
		{
			double denom = (line.p2.y - line.p1.y) * (p2.x - p1.x)
				- (line.p2.x - line.p1.x) * (p2.y - p1.y);

			if (Util.Abs(denom) < 1e-8)
			{
				// Lines are parallel or don't have a well defined direction.
				return true;
			}

			return false;
		}

		/// <summary>
		/// Compares this instance to another line.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns>True if the points of both lines are equal.</returns>
		public override bool Equals(object obj)
		{
			Line2 l2 = obj as Line2;

			if ((object)l2 != null)
			{
				// Uses the Vector2 == operator on both points in order, so reversed lines are not
				// equal here, unlike NearEqual with ignoreDirection.
				if (p1 == l2.p1 && p2 == l2.p2)
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Returns the hashcode for this instance.
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{
			return p1.GetHashCode() ^ p2.GetHashCode();
		}

		/// <summary>
		/// str = "Line2(%x1=" + x1 + ", %y1=" + y1 + ", %x2=" + x2 + ", %y2=" + y2 + ")";
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return string.Format(
				"Line2(%x1={0}, %y1={1}, %x2={2}, %y2={3})",
				p1.x, p1.y,
				p2.x, p2.y
				);
		}

		/// <summary>
		/// Static compare function.
		/// </summary>
		/// <param name="line1"></param>
		/// <param name="line2"></param>
		/// <returns></returns>
		public static bool operator == (Line2 line1, Line2 line2)
		{
			// Casts to object keep these null checks from calling this operator again.
			if ((object)line1 == (object)line2)
			{
				return true;
			}

			// If one is null, but not both, return false.
			if (((object)line1 == null) || ((object)line2 == null))
			{
				return false;
			}

			return line1.Equals(line2);
		}
		/// <summary>
		/// Static compare function.
		/// </summary>
		/// <param name="line1"></param>
		/// <param name="line2"></param>
		/// <returns></returns>
		public static bool operator != (Line2 line1, Line2 line2)
		{
			return !(line1 == line2);
		}
	}
}
