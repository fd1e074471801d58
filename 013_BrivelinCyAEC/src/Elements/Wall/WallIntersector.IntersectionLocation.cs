/*
 * Classifies how two walls meet in plan view and tests whether a chosen end of a wall overlaps a
 * parent wall. It works on four-corner outlines whose corners are read by index 0 to 3.
 * GetIntersectionLocationW1W2 first handles pairs involving DivideRoomWall by checking whether
 * centre-line end points lie on the other wall's centre line or on its long intersected sides.
 * Otherwise it compares the two outlines, rejects OverlapOut pairs, and tries OverlapsBetween,
 * OverlapsAtBeginning and OverlapsAtEnd in that order, so the first one that matches decides the
 * result. OverlapsAtEnd and EndOverlapsParent are chains of corner-equality, point-in-outline and
 * side-crossing tests that return true at the first match, several of them using the class's
 * Tolerance value.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// 引数の壁のミドルラインがお互いに交差するかどうかをテストする機能を提供するクラスです。
	/// </summary>
	public sealed partial class WallIntersector
	{
		/// <summary>		
		/// ２つの閉四角形を指定し、お互いに交差するかどうかをテストします。<br/>
		/// PolyRelationType の相互関係の値ではなく、ユーザが実装したテストを使用しています。<br/>
		/// 外側の四角形に包含されているか、どうかを判定します。<br/>
		/// </summary>
		/// <param name="P1"></param>
		/// <param name="P2"></param>
		/// <returns></returns>
		private static bool OverlapsAtEnd(Poly2 P1, Poly2 P2) // IN_AND_OVERLAP_OUT
		{
			Poly2List p2L = new Poly2List();
			int P1Index = p2L.Add(P1);
			int P2Index = p2L.Add(P2);

			// Corners are indexed 0..3 around the outline; 0 and 3 sit at one end and 1 and 2 at
			// the other, as the start and end checks in EndOverlapsParent use them. The first four blocks match
			// P1's 3-2 or 0-1 side against a P2 side with either winding.
			if (P1[3].NearEqual(P2[2]) == true)
			{
				// With P1[3] on P2[2], P1[2] must also sit on P2[1], so P1's 3-2 side lies on P2's
				// 2-1 side and the two outlines share that edge.
				if (P1[2].NearEqual(P2[1]) == true)
				{
					// Both remaining corners 0 and 1 of P1 must also test inside P2, so all four
					// corners of P1 are on or in P2.
					if (P2.IsPointInside(P1[0], true, true) == true)
					{
						if (P2.IsPointInside(P1[1], true, true) == true)
						{
							return true;
						}
					}
				}
			}
			// The same shared-edge test, this time with P2's 0-3 side, which covers a P2 whose
			// corners run the other way around that side.
			if (P1[3].NearEqual(P2[0]) == true)
			{
				if (P1[2].NearEqual(P2[3]) == true)
				{
					if (P2.IsPointInside(P1[0], true, true) == true
						&& P2.IsPointInside(P1[1], true, true) == true)
					{
						return true;
					}
				}
			}
			// Here P1's 0-1 side lies on P2's 2-1 side, and corners 2 and 3 must both be outside
			// P2, so P1 extends away from P2 from the shared edge; corner 3 is tested with
			// IsPointInside's default arguments, unlike corner 2.
			if (P1[0].NearEqual(P2[2]) == true)
			{
				if (P1[1].NearEqual(P2[1]) == true)
				{
					if (P2.IsPointInside(P1[2], true, true) == false
						&& P2.IsPointInside(P1[3]) == false)
					{
						return true;
					}
				}
			}
			// The same outward test, with P2's 0-3 side as the shared edge.
			if (P1[0].NearEqual(P2[0]) == true)
			{
				if (P1[1].NearEqual(P2[3]) == true)
				{
					if (P2.IsPointInside(P1[2], true, true) == false
						&& P2.IsPointInside(P1[3]) == false)
					{
						return true;
					}
				}
			}
			// Once the shared-edge cases fail, either end corner 1 or 2 of P1 lying inside P2 is
			// enough on its own.
			if (P2.IsPointInside(P1[1], true, true) == true
				|| P2.IsPointInside(P1[2], true, true) == true)
			{
				return true;
			}
			// From here on, P1's 1-2 side, which joins its two end corners, is tested against P2's
			// sides: r3 uses P2's side 0-1 and r4 uses P2's opposite side 2-3.
			Intersection2.LineIntersectionResult r3 =
				Intersection2.IntersectionTwoLines(P2[0],P2[1], P1[1], P1[2]);
			Intersection2.LineIntersectionResult r4 =
				Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[1], P1[2]);
			// Crossing both opposite sides means P1's end side runs right across P2.
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing
				&& r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				return true;
			}
			// When only side 0-1 is crossed, a second crossing on either remaining side, 3-0 or
			// 1-2, is also enough.
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[3], P2[0], P1[1], P1[2]);
				if (r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
				{
					return true;
				}
				r4 = Intersection2.IntersectionTwoLines(P2[1], P2[2], P1[1], P1[2]);
				if (r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
				{
					return true;
				}
			}
			// r3 is recomputed for P2's side 2-3, so a lone crossing there gets the same follow-up
			// tests on sides 3-0 and 1-2.
			r3 = Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[1], P1[2]);
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[3], P2[0], P1[1], P1[2]);
				if (r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
				{
					return true;
				}
				r4 = Intersection2.IntersectionTwoLines(P2[1], P2[2], P1[1], P1[2]);
				if (r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
				{
					return true;
				}
			}
			// Next comes P1's long side 2-3. If P2[1] lies on it and P2's side 2-3 reports Hit
			// with type LineHit rather than a crossing, the two outlines count as touching.
			r3 = Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[2], P1[3]);
			if ((P2[1].OnLineSegment(P1[2], P1[3]) == true)
				&& r3.Hit == true &&
				(r3.Type == Intersection2.LineIntersectionType.LineHit))
			{
				return true;
			}
			// When P2's side 2-3 instead crosses P1's side 2-3, P2's side 0-1 is then tested
			// against the same P1 side.
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[0], P2[1], P1[2], P1[3]);
				// Tolerance is the tolerance passed to NearEqual; a perpendicular meeting or a hit at
				// P1's corner counts as touching.
				if (r4.Type == Intersection2.LineIntersectionType.LinePerpendicular ||
					P1[2].NearEqual(r4.IntersectionPoint, Tolerance) == true)
				{
					return true;
				}
			}
			// The mirror of the previous pair, using P2's side 0-1 for the hit and P2[3] for the
			// on-segment test.
			r3 = Intersection2.IntersectionTwoLines(P2[0], P2[1], P1[2], P1[3]);
			if ((P2[3].OnLineSegment(P1[2], P1[3]) == true)
				&& r3.Hit == true &&
				(r3.Type == Intersection2.LineIntersectionType.LineHit))
			{
				return true;
			}
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[2], P1[3]);
				if (r4.Type == Intersection2.LineIntersectionType.LinePerpendicular
					|| P1[2].NearEqual(r4.IntersectionPoint, Tolerance))
				{
					return true;
				}
			}
			// The same two checks for P1's side 0-1. Here P2[2] must lie on it, and P1[1] is the
			// corner compared with the second intersection point.
			r3 = Intersection2.IntersectionTwoLines(P2[0], P2[1], P1[0], P1[1]);
			if ((P2[2].OnLineSegment(P1[0], P1[1]) == true) &&
				r3.Hit == true &&
				(r3.Type == Intersection2.LineIntersectionType.LineHit))
			{
				return true;
			}
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[0], P1[1]);
				if (r4.Type == Intersection2.LineIntersectionType.LinePerpendicular
					|| P1[1].NearEqual(r4.IntersectionPoint, Tolerance))
				{
					return true;
				}
			}
			// The mirror for P1's side 0-1, using P2's side 2-3 and corner P2[0].
			r3 = Intersection2.IntersectionTwoLines(P2[2], P2[3], P1[0], P1[1]);
			if ((P2[0].OnLineSegment(P1[0], P1[1]) == true) &&
				r3.Hit == true &&
				(r3.Type == Intersection2.LineIntersectionType.LineHit))
			{
				return true;
			}
			if (r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				r4 = Intersection2.IntersectionTwoLines(P2[0], P2[1], P1[0], P1[1]);
				if (r4.Type == Intersection2.LineIntersectionType.LinePerpendicular
					|| P1[1].NearEqual(r4.IntersectionPoint, Tolerance))
				{
					return true;
				}
			}
			// P1's side 1-2 is tested against each of P2's four sides, and here Hit must also be
			// true. Index wraps to 0 so the last side is closed: for I = 3, Index becomes 4, is
			// reset to 0, and the side is P2[3]-P2[0].
			for (int I = 0; I < 4; I++)
			{
				int Index = I + 1;
				if (Index >= 4)
				{
					Index = 0;
				}
				r3 = Intersection2.IntersectionTwoLines(P1[1], P1[2], P2[I], P2[Index]);
				if (r3.Hit == true && r3.Type == Intersection2.LineIntersectionType.LinesCrossing)
				{
					return true;
				}
			}
			// P1's side 2-3 crossing P2's adjacent sides 0-1 and 1-2 cuts across P2's corner 1.
			// That counts only if the same P1 side also reports a LineHit with P2's side 2-3.
			r3 = Intersection2.IntersectionTwoLines(P1[2], P1[3], P2[0], P2[1]);
			r4 = Intersection2.IntersectionTwoLines(P1[2], P1[3], P2[1], P2[2]);
			if (r3.Hit == true && r4.Hit == true &&
				r3.Type == Intersection2.LineIntersectionType.LinesCrossing &&
				r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				Intersection2.LineIntersectionResult r5 = Intersection2.IntersectionTwoLines(
					P1[2], P1[3], P2[2], P2[3]);
				if (r5.Hit == true && r5.Type == Intersection2.LineIntersectionType.LineHit)
				{
					return true;
				}
			}
			// The same pattern around P2's corner 3, using sides 2-3 and 3-0, confirmed by a
			// LineHit with side 0-1.
			r3 = Intersection2.IntersectionTwoLines(P1[2], P1[3], P2[2], P2[3]);
			r4 = Intersection2.IntersectionTwoLines(P1[2], P1[3], P2[3], P2[0]);
			if (r3.Hit == true && r4.Hit == true &&
				r3.Type == Intersection2.LineIntersectionType.LinesCrossing &&
				r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				Intersection2.LineIntersectionResult r5 =
					Intersection2.IntersectionTwoLines(P1[2], P1[3], P2[0], P2[1]);
				if (r5.Hit == true && r5.Type == Intersection2.LineIntersectionType.LineHit)
				{
					return true;
				}
			}
			// The same pattern for P1's side 0-1 around P2's corner 2, using sides 2-3 and 1-2,
			// confirmed by a LineHit with side 0-1.
			r3 = Intersection2.IntersectionTwoLines(P1[0], P1[1], P2[2], P2[3]);
			r4 = Intersection2.IntersectionTwoLines(P1[0], P1[1], P2[1], P2[2]);
			if (r3.Hit == true && r4.Hit == true
				&& r3.Type == Intersection2.LineIntersectionType.LinesCrossing
				&& r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				Intersection2.LineIntersectionResult r5 = Intersection2.IntersectionTwoLines(
					P1[0], P1[1], P2[0], P2[1]);
				if (r5.Hit == true && r5.Type == Intersection2.LineIntersectionType.LineHit)
				{
					return true;
				}
			}
			// The last case is P1's side 0-1 around P2's corner 0, using sides 0-1 and 3-0,
			// confirmed by a LineHit with side 2-3.
			r3 = Intersection2.IntersectionTwoLines(P1[0], P1[1], P2[0], P2[1]);
			r4 = Intersection2.IntersectionTwoLines(P1[0], P1[1], P2[3], P2[0]);
			if (r3.Hit == true && r4.Hit == true
				&& r3.Type == Intersection2.LineIntersectionType.LinesCrossing
				&& r4.Type == Intersection2.LineIntersectionType.LinesCrossing)
			{
				Intersection2.LineIntersectionResult r5 =
					Intersection2.IntersectionTwoLines(P1[0], P1[1], P2[2], P2[3]);
				if (r5.Hit == true && r5.Type == Intersection2.LineIntersectionType.LineHit)
				{
					return true;
				}
			}
			// No shared-edge, inside, crossing or hit test matched, so P1's end is not reported as
			// meeting P2.
			return false;
		}
		/// <summary>
		/// ２つの壁の相対的な位置関係を求める。
		/// </summary>
		/// <param name="w1">壁１</param>
		/// <param name="w2">壁２</param>
		/// <param name="intersectedEdges">
		/// !! 親壁の場合はこの値を設定する
		/// 指定した壁の Top View Edges をテストに使用することを指定します。<br/>
		/// falseの場合はデフォルトのエッジ (TopViewEdges) をテスト対象とします。<br/>
		/// trueの場合は TopViewEdgesIntersected をテスト対象とします。<br/>
		/// 並行移動した壁同士の位置関係をテスト対象にするために使用します。<br/>
		/// </param>
		/// <returns></returns>
		public static IntersectionLocation GetIntersectionLocationW1W2(BaseWall w1, BaseWall w2, bool intersectedEdges)
		{
			// Two DivideRoomWalls are classified by where w1's centre-line end points fall on w2.
			// The first point is checked before the second, so a wall whose both ends qualify
			// returns Beginning.
			if (w1 is DivideRoomWall == true)
			{
				if (w2 is DivideRoomWall == true)
				{
					// 分割壁が分割元の壁を超えていた場合は、スタートまたはエンドと重なったと判定する。
					Line2 l2t = new Line2(w1.CenterLine);
					// Each end point of w1's centre line is tested against w2's centre line and
					// against w2's intersected sides 0-1 and 2-3, passing true as the flag
					// argument together with Tolerance.
					Line2 l2s = new Line2(w2.CenterLine);
					if (l2t.p1.OnLineSegment(l2s.p1, l2s.p2, true, Tolerance) == true
						|| l2t.p1.OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], true, Tolerance) == true
						|| l2t.p1.OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], true, Tolerance) == true)
					{
						return IntersectionLocation.Beginning;
					}
					if (l2t.p2.OnLineSegment(l2s.p1, l2s.p2, true, Tolerance) == true
						|| l2t.p2.OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], true, Tolerance) == true
						|| l2t.p2.OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], true, Tolerance) == true)
					{
						return IntersectionLocation.End;
					}
				}
			}
			// An ordinary w1 with a DivideRoomWall w2 yields Between when either end of w2's
			// centre line lies on w1's centre line or on w1's intersected sides 0-1 or 2-3; here
			// the flag argument is false. If nothing matches, control falls through to the outline
			// comparison.
			if (w1 is DivideRoomWall == false && w2 is DivideRoomWall == true)
			{
				// 分割壁2が分割元を超えていれば topという位置判定値は良い結果である。
				Line2 l1t = new Line2(w1.CenterLine);
				Line2 l1s = new Line2(w2.CenterLine);
				if (l1s.p1.OnLineSegment(l1t.p1, l1t.p2, false, Tolerance) == true
					|| l1s.p1.OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance) == true
					|| l1s.p1.OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance) == true)
				{
					return IntersectionLocation.Between;
				}
				if (l1s.p2.OnLineSegment(l1t.p1, l1t.p2, false, Tolerance) == true
					|| l1s.p2.OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance) == true
					|| l1s.p2.OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance) == true)
				{
					return IntersectionLocation.Between;
				}
			}
			// Both outlines start from TopViewEdges. When intersectedEdges is true, CopyValuesFrom
			// replaces them with TopViewEdgesIntersected values, so the tests below see the
			// shifted edges.
			Poly2 p1 = new Poly2(w1.TopViewEdges);
			Poly2 p2 = new Poly2(w2.TopViewEdges);
			if (intersectedEdges == true)
			{
				p1.CopyValuesFrom(w1.TopViewEdgesIntersected);
				p2.CopyValuesFrom(w2.TopViewEdgesIntersected);
			}
			// Only OverlapOut is treated as no contact here; every other relation type still goes
			// through the three predicates below.
			Intersection2.PolyRelationType conect = Intersection2.RelationTwoPolygons(p1, p2);
			if (conect == Intersection2.PolyRelationType.OverlapOut)
			{
				return IntersectionLocation.None;
			}
			// The order of these tests sets precedence. For example, if both OverlapsBetween and
			// OverlapsAtEnd would hold, the result is Between and OverlapsAtEnd is never called.
			if (OverlapsBetween(p1, p2) == true)
			{
				return IntersectionLocation.Between;
			}
			if (OverlapsAtBeginning(p1, p2) == true)
			{
				return IntersectionLocation.Beginning;
			}
			if (OverlapsAtEnd(p1,p2) == true)
			{
				return IntersectionLocation.End;
			}
			// The relation was not OverlapOut, but since no predicate matched, the result is still
			// None.
			return IntersectionLocation.None;
		}
		/// <summary>
		/// 重複厚を求める。
		/// </summary>
		/// <param name="wall">壁１</param>
		/// <param name="parentWall">壁１の親</param>
		/// <param name="atStart">壁１の開始点が壁１の親に重複したかどうか</param>
		/// <param name="intersected">
		/// false の場合は、Top View Edges をテスト対象とする。<br/>
		/// true の場合は、Top View Edges Intersected をテスト対象とする。<br/>
		/// </param>
		/// <returns></returns>
		private static bool EndOverlapsParent(BaseWall wall, BaseWall parentWall, bool atStart, bool intersected)
		{
			Intersection2.PolyRelationType y =
				Intersection2.RelationTwoPolygons(wall.TopViewEdgesIntersected, parentWall.TopViewEdgesIntersected);
			// With atStart true, the wall's start corners 0 and 3 are tested; otherwise its end
			// corners 1 and 2 are. Each branch returns true at the first matching test, and false
			// is returned only after every test in that branch fails.
			if (atStart == true)
			{
				// 開始端側が重複壁に重複してないか返す。
				if (parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0], true, true) == true
					|| parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3], true, true) == true)
				{
					return true;
				}
				// Any start corner of either outline of the wall meeting a corner of the parent's
				// intersected outline within Tolerance counts as an overlap.
				for (int I = 0; I < 4; I++)
				{
					if (wall.TopViewEdges[0].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdges[3].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdgesIntersected[0].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdgesIntersected[3].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}

				}
				// When intersected is true, the inside test is also made against the parent's
				// plain TopViewEdges outline, so an end inside either form of the parent counts.
				if (intersected == true)
				{
					// 分割壁の元壁への交点チェック
					if (parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0], true, true) == true
						|| parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3], true, true) == true)
					{
						return true;
					}
					if (parentWall.TopViewEdges.IsPointInside(wall.TopViewEdgesIntersected[0], true, true) == true
						|| parentWall.TopViewEdges.IsPointInside(wall.TopViewEdgesIntersected[3], true, true) == true)
					{
						return true;
					}
				}

				// If the wall's plain start side 3-0 crosses the parent's intersected side 0-1,
				// that counts only when parent corner 0 or 1 also lies inside the wall's plain
				// outline.
				Intersection2.LineIntersectionResult g = Intersection2.IntersectionTwoLines(
					parentWall.TopViewEdgesIntersected[0], parentWall.TopViewEdgesIntersected[1],
					wall.TopViewEdges[3], wall.TopViewEdges[0]);
				if (g.Hit == true)
				{
					if (g.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						if (wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[0]) == true
							|| wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[1]) == true)
						{
							return true;
						}
					}
				}
				// A crossing with the parent's intersected side 1-2 is enough on its own, with no
				// inside check.
				Intersection2.LineIntersectionResult g1 = Intersection2.IntersectionTwoLines(
					parentWall.TopViewEdgesIntersected[1], parentWall.TopViewEdgesIntersected[2],
					wall.TopViewEdges[3], wall.TopViewEdges[0]);
				if (g1.Hit == true)
				{
					if (g1.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						return true;
					}
				}
				// A crossing with the parent's intersected side 2-3 again needs parent corner 2 or
				// 3 to be inside the wall's plain outline.
				Intersection2.LineIntersectionResult g2 = Intersection2.IntersectionTwoLines(
					parentWall.TopViewEdgesIntersected[2], parentWall.TopViewEdgesIntersected[3],
					wall.TopViewEdges[3], wall.TopViewEdges[0]);
				if (g2.Hit == true)
				{
					if (g2.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						if (wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[2]) == true
							|| wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[3]) == true)
						{
							return true;
						}
					}
				}

				Poly2List plist = new Poly2List();
				int i0 = plist.Add(wall.TopViewEdgesIntersected);
				int i1 = plist.Add(parentWall.TopViewEdgesIntersected);

				// Here both start sides come from the intersected outlines: the wall's side 3-0
				// crossing the parent's side 3-0 counts.
				Intersection2.LineIntersectionResult r =
					Intersection2.IntersectionTwoLines(parentWall.TopViewEdgesIntersected[3],
					parentWall.TopViewEdgesIntersected[0],
					wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]);
				if (r.Hit == true)
				{
					if (r.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						return true;
					}
				}
					// Lastly, any corner of either parent outline lying on the wall's intersected
					// start side counts, which catches contact with no crossing.
					foreach (Vector2 v2 in parentWall.TopViewEdgesIntersected.Points)
					{
						if (v2.OnLineSegment(wall.TopViewEdgesIntersected[3],
							wall.TopViewEdgesIntersected[0]) == true)
						{
							return true;
						}
					}
					foreach (Vector2 v3 in parentWall.TopViewEdges.Points)
					{
						if (v3.OnLineSegment(wall.TopViewEdgesIntersected[3],
							wall.TopViewEdgesIntersected[0]) == true)
						{
							return true;
						}
					}
			}
			else
			{
				// 終端側が重複壁に重複してないか返す。
				if (parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1],
					true, true) == true ||
					parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2],
					true, true) == true)
				{
					return true;
				}
				// Any end corner of either wall outline meeting a corner of the parent's
				// intersected outline within Tolerance counts as an overlap, as in the start
				// branch.
				for (int I = 0; I < 4; I++)
				{
					if (wall.TopViewEdges[1].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdges[2].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdgesIntersected[1].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
					if (wall.TopViewEdgesIntersected[2].NearEqual(parentWall.TopViewEdgesIntersected[I], Tolerance) == true)
					{
						return true;
					}
				}
				// When intersected is true, the end corners are also tested against the parent's
				// plain outline.
				if (intersected == true)
				{
					// Topの交点チェック
					if (parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1],
						true,true) == true
						|| parentWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2],
						true,true) == true)
					{
						return true;
					}
					if (parentWall.TopViewEdges.IsPointInside(wall.TopViewEdgesIntersected[1],
						true,true) == true
						|| parentWall.TopViewEdges.IsPointInside(wall.TopViewEdgesIntersected[2],
						true,true) == true)
					{
						return true;
					}
				}
				Intersection2.LineIntersectionResult g;

				// If the wall's plain end side 1-2 crosses the parent's intersected side 0-1, that
				// counts only when parent corner 0 or 1 is inside the wall's plain outline.
				g = Intersection2.IntersectionTwoLines(parentWall.TopViewEdgesIntersected[0],
					parentWall.TopViewEdgesIntersected[1], wall.TopViewEdges[1], wall.TopViewEdges[2]);
				if (g.Hit == true)
				{
					if (g.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						if (wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[0]) == true
							|| wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[1]) == true)
						{
							return true;
						}
					}
				}
				// This segment and the next two take corners from both outlines of each wall. For
				// example, this one runs from parent TopViewEdges[1] to
				// TopViewEdgesIntersected[2], tested against wall TopViewEdgesIntersected[1] to
				// TopViewEdges[2]; a crossing alone is enough here.
				g = Intersection2.IntersectionTwoLines(parentWall.TopViewEdges[1],
					parentWall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[1],
					wall.TopViewEdges[2]);
				if (g.Hit == true)
				{
					if (g.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						return true;
					}
				}
				// This crossing counts only when parent corner 2 or 3 lies inside the wall's plain
				// outline.
				g = Intersection2.IntersectionTwoLines(parentWall.TopViewEdges[2],
					parentWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[1],
					wall.TopViewEdges[2]);
				if (g.Hit == true)
				{
					if (g.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						if (wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[2]) == true
							|| wall.TopViewEdges.IsPointInside(parentWall.TopViewEdgesIntersected[3]) == true)
						{
							return true;
						}
					}
				}
				// A crossing with the segment from parent plain corner 3 to intersected corner 0
				// is enough on its own.
				g = Intersection2.IntersectionTwoLines(parentWall.TopViewEdges[3],
					parentWall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1],
					wall.TopViewEdges[2]);
				if (g.Hit == true)
				{
					if (g.Type == Intersection2.LineIntersectionType.LinesCrossing)
					{
						return true;
					}
				}

				// Any parent corner, from either outline, lying on the wall's intersected end side
				// 1-2 counts as contact without a crossing.
				foreach (Vector2 v1 in parentWall.TopViewEdgesIntersected.Points)
				{
					if (v1.OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]) == true)
					{
						return true;
					}
				}
				foreach (Vector2 v0 in parentWall.TopViewEdges.Points)
				{
					if (v0.OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]) == true)
					{
						return true;
					}
				}
			}
			// Reached only when every test in the chosen branch has failed.
			return false;
		}

	}
}
