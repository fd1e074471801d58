/*
 * Static 2D geometry helpers for points, lines and point lists, plus one 3D near-line test.
 * IsInBox and IsOnLine feed IntersectSegments, which sorts a pair of segments into a -1/0/1/2
 * code. Simplify uses that code together with IntersectLines to treat a point list as a ring of
 * edges, cut out short edges, crossing loops and overlaps, and then optionally drop vertices that
 * lie within a tolerance of the line through the previous two kept ones. OffsetLine moves the
 * Line2 passed in, while OffsetSegment writes a moved copy to its ref parameter.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using System;

namespace Brivelin.CyAEC.Basics
{
	internal class MathX
	{
		public MathX()
		{
		}

		/// <summary>
		/// Tests the point against the axis-aligned box of the two corners, grown by tolerance on
		/// every side; min and max are taken per axis, so corners may come in any order. Edges
		/// count as inside: corners (0,0),(2,1) with tolerance 0.1 accept (2.1,0.5) and reject
		/// (2.2,0.5).
		/// </summary>
		public static bool IsInBox(Vector2 point, Vector2 corner1, Vector2 corner2, double tolerance)
		{
			if (point.x < Math.Min(corner1.x, corner2.x) - tolerance)
			{
				return false;
			}
			if (point.y < Math.Min(corner1.y, corner2.y) - tolerance)
			{
				return false;
			}
			if (point.x <= Math.Max(corner1.x, corner2.x) + tolerance)
			{
				if (point.y > Math.Max(corner1.y, corner2.y) + tolerance)
				{
					return false;
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// The padded box test keeps the check within the segment's extent; the point then counts
		/// only if its perpendicular foot is strictly closer than tolerance, and a null foot means
		/// not on the line.
		/// </summary>
		public static bool IsOnLine(Vector2 point, Line2 line, double tolerance)
		{
			if (!MathX.IsInBox(point, line.p1, line.p2, tolerance))
			{
				return false;
			}
			Vector2 foot = line.PerpendicularPoint(point);
			if (!(foot != null) || foot.GetDistanceTo(point) >= tolerance)
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Cross product of direction and offset divided by the direction length, so the sign gives
		/// the side: start (0,0), end (2,0), point (1,3) gives (2*3 - 0*1)/2 = 3, positive to the
		/// left of the direction. If start and end coincide within 1E-08 on both axes, the unsigned
		/// distance from start is returned instead.
		/// </summary>
		public static double SignedDistance(Vector2 lineStart, Vector2 lineEnd, Vector2 point)
		{
			Vector2 direction = lineEnd - lineStart;
			Vector2 offset = point - lineStart;
			if (Math.Abs(direction.x) < 1E-08)
			{
				if (Math.Abs(direction.y) < 1E-08)
				{
					return offset.Length;
				}
			}
			return (direction.x * offset.y - direction.y * offset.x) / direction.Length;
		}

		/// <summary>
		/// Maps the Util.Atan2 angle to start at 0: a value within 1E-08 of 2π becomes 0 and one
		/// below -1E-08 gets 2π added, e.g. -π/2 becomes 3π/2; values between -1E-08 and 0 are kept
		/// unchanged.
		/// </summary>
		public static double NormalizedAngle(double y, double x)
		{
			double fullCircle = 6.2831853071795862;
			double angle = Util.Atan2(y, x);
			if (Util.Abs(angle - fullCircle) < 1E-08)
			{
				angle = 0;
			}
			if (angle < -1E-08)
			{
				angle = angle + fullCircle;
			}
			return angle;
		}

		/// <summary>
		/// Moves a copy sideways by distance along the unit normal (dy, -dx)/length, which points
		/// right of p1→p2: p1 (0,0), p2 (4,0), distance 2 gives shift (0,-2); a negative distance
		/// moves left. A segment no longer than 1E-08 has no normal, so it returns false and leaves
		/// result as it was.
		/// </summary>
		public static bool OffsetSegment(Segment2D segment, double distance, ref Segment2D result)
		{
			double dx = segment.p2.x - segment.p1.x;
			double dy = segment.p2.y - segment.p1.y;
			double length = Util.Sqrt(dx * dx + dy * dy);
			if (length <= 1E-08)
			{
				return false;
			}
			Segment2D shifted = new Segment2D(segment);
			double normalX = dy / length;
			double normalY = dx / length;
			double shiftX = distance * normalX;
			double shiftY = distance * -normalY;
			shifted.p1.x = segment.p1.x + shiftX;
			shifted.p1.y = segment.p1.y + shiftY;
			shifted.p2.x = segment.p2.x + shiftX;
			shifted.p2.y = segment.p2.y + shiftY;
			result = shifted;
			return true;
		}

		/// <summary>
		/// Same shift as OffsetSegment, but the line's own points are moved; a degenerate line
		/// returns false untouched.
		/// </summary>
		public static bool OffsetLine(Line2 line, double distance)
		{
			double dx = line.p2.x - line.p1.x;
			double dy = line.p2.y - line.p1.y;
			double length = Util.Sqrt(dx * dx + dy * dy);
			if (length <= 1E-08)
			{
				return false;
			}
			double normalX = dy / length;
			double normalY = dx / length;
			double shiftX = distance * normalX;
			double shiftY = distance * -normalY;
			line.p1.x = line.p1.x + shiftX;
			line.p1.y = line.p1.y + shiftY;
			line.p2.x = line.p2.x + shiftX;
			line.p2.y = line.p2.y + shiftY;
			return true;
		}

		/// <summary>
		/// Returns -1 when IntersectLine reports None and line2.p1 is off line1, 2 when it reports
		/// None but line2.p1 lies on line1, 0 when the crossing lies outside either segment's
		/// padded box or within 2*tolerance of an end of line2, and 1 for a crossing inside both
		/// segments away from line2's ends.
		/// </summary>
		public static int IntersectSegments(Line2 line1, Line2 line2, double tolerance)
		{
			double distanceToEnd;
			double dy;
			double minX;
			double minY;
			double maxX;
			double maxY;
			// IntersectLine writes the crossing point into this instance, which the box checks
			// below read.
			Vector2 intersection = new Vector2();
			if (line1.IntersectLine(line2, intersection) == Line2.IntersectLineResult.None)
			{
				if (MathX.IsOnLine(line2.p1, line1, tolerance))
				{
					return 2;
				}
				return -1;
			}
			minX = Util.Min(line1.p1.x, line1.p2.x) - tolerance;
			minY = Util.Min(line1.p1.y, line1.p2.y) - tolerance;
			maxX = Util.Max(line1.p1.x, line1.p2.x) + tolerance;
			maxY = Util.Max(line1.p1.y, line1.p2.y) + tolerance;
			if (intersection.x < minX || intersection.x > maxX || intersection.y < minY || intersection.y > maxY)
			{
				return 0;
			}
			minX = Util.Min(line2.p1.x, line2.p2.x) - tolerance;
			minY = Util.Min(line2.p1.y, line2.p2.y) - tolerance;
			maxX = Util.Max(line2.p1.x, line2.p2.x) + tolerance;
			maxY = Util.Max(line2.p1.y, line2.p2.y) + tolerance;
			if (intersection.x < minX || intersection.x > maxX || intersection.y < minY || intersection.y > maxY)
			{
				return 0;
			}
			// In Simplify, neighbouring edges meet at line2.p1, so this endpoint rule keeps them
			// from being reported as crossing.
			double dxStart = intersection.x - line2.p1.x;
			dy = intersection.y - line2.p1.y;
			double distanceToStart = Util.Sqrt(dxStart * dxStart + dy * dy);
			double dxEnd = intersection.x - line2.p2.x;
			dy = intersection.y - line2.p2.y;
			distanceToEnd = Util.Sqrt(dxEnd * dxEnd + dy * dy);
			if (distanceToStart > tolerance * 2 && distanceToEnd > tolerance * 2)
			{
				return 1;
			}
			return 0;
		}

		/// <summary>
		/// True unless IntersectLine reports None; the crossing point is written into the passed
		/// intersection instance.
		/// </summary>
		public static bool IntersectLines(Line2 line1, Line2 line2, ref Vector2 intersection)
		{
			return line1.IntersectLine(line2, intersection) != Line2.IntersectLineResult.None;
		}

		/// <summary>
		/// Clamps index into the list, then pairs a point with the first neighbour farther than
		/// minDistance: points[0] searches forward, a middle index starts from points[index-1] and
		/// searches forward from index, and the last point searches backward with the line ordered
		/// other→start so it still follows the list. Null if no point is far enough.
		/// </summary>
		public static Line2 GetSegment(Vector2List points, int index, double minDistance)
		{
			Vector2 start;
			Vector2 other = null;
			if (index < 0)
			{
				index = 0;
			}
			if (index > points.Count - 1)
			{
				index = points.Count - 1;
			}
			if (index == 0)
			{
				start = points[0];
				for (int i = 1; i < points.Count && other == null; i++)
				{
					if (start.GetDistanceTo(points[i]) > minDistance)
					{
						other = points[i];
					}
				}
				if (other != null)
				{
					return new Line2(start, other);
				}
			}
			else if (index != points.Count - 1)
			{
				Vector2 previous = points[index - 1];
				for (int j = index; j < points.Count && other == null; j++)
				{
					if (previous.GetDistanceTo(points[j]) > minDistance)
					{
						other = points[j];
					}
				}
				if (other != null)
				{
					return new Line2(previous, other);
				}
			}
			else
			{
				start = points[index];
				for (int k = index - 1; k >= 0 && other == null; k--)
				{
					if (start.GetDistanceTo(points[k]) > minDistance)
					{
						other = points[k];
					}
				}
				if (other != null)
				{
					return new Line2(other, start);
				}
			}
			return null;
		}

		/// <summary>
		/// Zero tolerance, so only the edge-cleaning pass runs and no near-collinear points are
		/// merged.
		/// </summary>
		public static Vector2List Simplify(int mode, Vector2List points, double minDistance)
		{
			return MathX.Simplify(mode, points, minDistance, 0);
		}

		/// <summary>
		/// Edge k runs from starts[k] to ends[k], the next point, with the last edge closing back
		/// to point 0; valid[k] marks surviving vertices. Mode 2 scans three fewer edges (lastStart
		/// = count - 3), and mode 1 changes how crossings are resolved. Fewer than 2 points return
		/// the input list itself.
		/// </summary>
		public static Vector2List Simplify(int mode, Vector2List points, double minDistance, double tolerance)
		{
			if (points.Count < 2)
			{
				return points;
			}
			int result = 0;
			int next = 0;
			int previous = 0;
			int last = 0;
			double dy;
			Vector2 intersection = new Vector2();
			int lastStart = 0;
			int count = points.Count;
			last = count - 1;
			if (mode != 2)
			{
				lastStart = last;
			}
			else
			{
				lastStart = count - 3;
			}
			int[] valid = new int[count];
			for (int i = 0; i < count; i++)
			{
				valid[i] = 1;
			}
			// Separate copies, so moving an edge end never moves the caller's points or the
			// matching entry in the other list.
			Vector2List starts = new Vector2List(count);
			Vector2List ends = new Vector2List(count);
			for (int j = 0; j < points.Count; j++)
			{
				starts.Add(new Vector2(points[j]));
				ends.Add(new Vector2(points[j]));
			}
			// A vertex is dropped when the edge ending at it is shorter than minDistance; with
			// points (0,0),(0.1,0),(5,0) and minDistance 1, valid[1] becomes 0.
			for (int k = 1; k <= last; k++)
			{
				previous = k - 1;
				valid[k] = 1;
				ends[previous].x = starts[k].x;
				ends[previous].y = starts[k].y;
				double dx = ends[previous].x - starts[previous].x;
				dy = ends[previous].y - starts[previous].y;
				if (Util.Sqrt(dx * dx + dy * dy) < minDistance)
				{
					valid[k] = 0;
				}
			}
			// The closing edge back to point 0 is checked too; a short one drops the last vertex.
			ends[last].x = starts[0].x;
			ends[last].y = starts[0].y;
			double closingDx = ends[last].x - starts[last].x;
			dy = ends[last].y - starts[last].y;
			if (Util.Sqrt(closingDx * closingDx + dy * dy) < minDistance)
			{
				valid[last] = 0;
			}
			// Each surviving edge is tested against up to three following edges (capped at
			// lastStart, wrapping to edge 0 after the last) and stops at the first crossing (1) or
			// overlap (2); otherwise result keeps the code of the last edge tested.
			for (int index = 0; index <= lastStart; index++)
			{
				if (valid[index] == 1)
				{
					result = 0;
					int lastCheck = index + 3;
					if (lastCheck > lastStart)
					{
						lastCheck = lastStart;
					}
					next = index + 1;
					int current = index;
					while (current <= lastCheck)
					{
						next = current + 1;
						if (current >= last)
						{
							next = 0;
						}
						if (index != next)
						{
							if (valid[next] == 1)
							{
								result = MathX.IntersectSegments(new Line2(starts[index], ends[index]), new Line2(starts[next], ends[next]), 1E-08);
								if (result > 0)
								{
									break;
								}
							}
						}
						current++;
					}
					if (result >= 0)
					{
						if (result == 1)
						{
							// Normally both edges are cut at the intersection and the vertices
							// between them invalidated, removing the loop. In mode 1, if the
							// intersection is less than half way along the edge from its start,
							// this edge's start and the crossed edge's end move there instead and
							// no vertices are dropped.
							bool extendCurrent = false;
							int following = index + 1;
							if (following >= count)
							{
								following = 0;
							}
							double segmentDx = starts[following].x - starts[index].x;
							dy = starts[following].y - starts[index].y;
							double segmentLength = Util.Sqrt(segmentDx * segmentDx + dy * dy);
							if (MathX.IntersectLines(new Line2(starts[index], ends[index]), new Line2(starts[next], ends[next]), ref intersection))
							{
								double intersectionDx = intersection.x - starts[index].x;
								dy = intersection.y - starts[index].y;
								double distance = Util.Sqrt(intersectionDx * intersectionDx + dy * dy);
								// An intersection closer than minDistance to the start would leave
								// this edge too short, so its vertex is dropped.
								if (distance < minDistance)
								{
									valid[index] = 0;
								}
								extendCurrent = true;
								if (mode == 1 && distance < 0.5 * segmentLength - 1E-08)
								{
									extendCurrent = false;
								}
								if (!extendCurrent)
								{
									starts[index].x = ends[next].x = intersection.x;
									starts[index].y = ends[next].y = intersection.y;
								}
								else
								{
									ends[index].x = (starts[next].x = intersection.x);
									ends[index].y = (starts[next].y = intersection.y);
									// next is 0 when the crossed edge wrapped around the ring, so
									// the cut runs to lastCheck instead.
									if (next <= 0)
									{
										for (int skip = index + 1; skip <= lastCheck; skip++)
										{
											valid[skip] = 0;
										}
									}
									else
									{
										for (int skip = index + 1; skip < next; skip++)
										{
											valid[skip] = 0;
										}
									}
								}
							}
						}
						else if (result == 2)
						{
							// Overlap: vertices up to and including next are dropped, or to the
							// ring's end plus vertex 0 when next wrapped. This edge is then joined
							// at the intersection with the edge after the overlap, and null is
							// returned if that edge is this one, because the ring has collapsed.
							int skipEnd = next;
							if (next == 0)
							{
								skipEnd = last;
								valid[0] = 0;
							}
							for (int skip = index + 1; skip <= skipEnd; skip++)
							{
								valid[skip] = 0;
							}
							next++;
							if (next > last)
							{
								next = 0;
							}
							if (index == next)
							{
								return null;
							}
							if (MathX.IntersectLines(new Line2(starts[index], ends[index]), new Line2(starts[next], ends[next]), ref intersection))
							{
								ends[index].x = intersection.x;
								ends[index].y = intersection.y;
								double remainingDx = ends[index].x - starts[index].x;
								dy = ends[index].y - starts[index].y;
								if (Util.Sqrt(remainingDx * remainingDx + dy * dy) < minDistance)
								{
									valid[index] = 0;
								}
								starts[next].x = intersection.x;
								starts[next].y = intersection.y;
							}
							// Scanning resumes after the skipped vertices, since the loop
							// increment moves past skipEnd.
							index = skipEnd;
							if (index == 0)
							{
								index = last;
							}
						}
					}
				}
			}
			Vector2List simplified = new Vector2List();
			// Near-zero tolerance just collects the valid starts entries themselves, without
			// further copies.
			if (tolerance <= 1E-200)
			{
				for (int p = 0; p < starts.Count; p++)
				{
					if (valid[p] == 1)
					{
						simplified.Add(starts[p]);
					}
				}
			}
			else
			{
				// A later valid vertex is kept only when its distance from the line through the
				// last two kept ones exceeds tolerance. With tolerance 0.1 and
				// (0,0),(1,0),(2,0.05),(3,1), the point (2,0.05) is 0.05 off and skipped, while
				// (3,1) is 1 off and kept.
				int first = -1;
				int second = -1;
				int lastAdded = -1;
				int search = 0;
				while (search < starts.Count)
				{
					if (valid[search] != 1)
					{
						search++;
					}
					else
					{
						first = search;
						break;
					}
				}
				if (first >= 0)
				{
					simplified.Add(new Vector2(starts[first]));
					for (int q = first + 1; q < starts.Count; q++)
					{
						if (valid[q] == 1)
						{
							second = q;
							break;
						}
					}
					if (second >= 0)
					{
						simplified.Add(new Vector2(starts[second]));
						for (int r = second + 1; r < starts.Count; r++)
						{
							if (valid[r] != 1)
							{
								continue;
							}
							if (Util.Abs(MathX.SignedDistance(starts[first], starts[second], starts[r])) > tolerance)
							{
								first = second;
								second = r;
								lastAdded = r;
								simplified.Add(new Vector2(starts[r]));
							}
							else if (mode == 2 && r + 1 == starts.Count && starts[second].GetDistanceTo(starts[r]) > 1E-05)
							{
								// In mode 2 the final point is kept even when near the line, if it
								// is more than 1E-05 from second.
								simplified.Add(new Vector2(starts[r]));
							}
						}
						// If nothing beyond the first two was kept, the last point of starts is
						// appended, whether valid or not, unless second is already that point.
						if (lastAdded < 0 && second < starts.Count - 1)
						{
							simplified.Add(new Vector2(starts[starts.Count - 1]));
						}
					}
					else
					{
						// One valid vertex gives a one-point list; none at all gives null.
						return simplified;
					}
				}
				else
				{
					return null;
				}
			}
			return simplified;
		}

		/// <summary>
		/// Distance from point to the Line2 through lineStart and lineEnd, all taken in XY. True
		/// only when it is below tolerance and above 1E-200, so a point exactly on the line is not
		/// near; any exception also gives false.
		/// </summary>
		public static bool IsNearLine(Vector3 lineStart, Vector3 point, Vector3 lineEnd, double tolerance)
		{
			bool flag;
			try
			{
				double distanceTo = Math.Abs((new Line2(lineStart.x, lineStart.y, lineEnd.x, lineEnd.y)).GetDistanceTo(new Vector2(point.x, point.y)));
				if (distanceTo >= tolerance || distanceTo <= 1E-200)
				{
					flag = false;
				}
				else
				{
					flag = true;
				}
			}
			catch
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Afterwards low ≤ high; equal values are left alone.
		/// </summary>
		public static void Order(ref double low, ref double high)
		{
			if (low > high)
			{
				double swap = high;
				high = low;
				low = swap;
			}
		}
	}
}
