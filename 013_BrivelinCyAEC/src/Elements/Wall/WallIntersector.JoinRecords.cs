/*
 * Keeps the join records that walls hold of each other in their intersectedWalls lists, and tests
 * how two four-cornered wall outlines overlap. RemoveJoinRecordsAt and RemoveRecordOf remove the
 * record a partner wall keeps of a given wall, then call AdjustWall on the partner at the location
 * that record carried. The two overlap tests read Poly2 corners only by index 0 to 3. They compare
 * the edges 0→1, 1→2, 2→3 and 3→0 through Intersection2.IntersectionTwoLines, point-inside tests,
 * on-segment tests and near-equality within WallIntersector.Tolerance. Both tests return at the
 * first rule that matches, so the order of their checks decides the answer.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo2D;
	
namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Removes the join records at one end of a wall from the walls it joins there. For each
        /// partner listed at that location, the partner's back-reference to this wall is deleted
        /// and the partner is refreshed through AdjustWall. This wall's own list is only read here, never
        /// changed, so enumerating it with foreach is fine as long as AdjustWall does not modify it.
        /// </summary>
        private static void RemoveJoinRecordsAt(BaseWall wall, IntersectionLocation location, bool propagate)
        {
            // Records of this wall at any other location are skipped, so only the partners joined
            // at the requested end are touched.
            foreach (IntersectionWall intersectionWall in wall.intersectedWalls)
            {
                if (intersectionWall.Location == location)
                {
                    // A record stores only the partner's guid, so the partner object is looked up
                    // in this wall's Document before its own list can be edited.
                    BaseWall baseWall = wall.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as BaseWall;
                    bool found = false;
                    IntersectionLocation intersectionLocation = IntersectionLocation.None;
                    // Only the first back-reference carrying this wall's guid is removed. Leaving
                    // the loop right after Remove keeps the enumerator from being advanced over
                    // the changed list.
                    foreach (IntersectionWall backReference in baseWall.intersectedWalls)
                    {
                        if (backReference.WallGuid == wall.ObjectGuid)
                        {
                            found = true;
                            // The location comes from the partner's record, not from the location
                            // parameter, so the partner is adjusted at its own joined end, which
                            // may differ from this wall's end.
                            intersectionLocation = backReference.Location;
                            baseWall.intersectedWalls.Remove(backReference);
                            break;
                        }
                    }
                    // With propagate set, the partner is adjusted as soon as a back-reference with
                    // a real location was removed, even if other walls are still joined to it
                    // there.
                    if (propagate && found && intersectionLocation != IntersectionLocation.None)
                    {
                        WallIntersector.AdjustWall(baseWall, intersectionLocation, true);
                    }
                    else
                    {
                        // Otherwise the partner is adjusted only when no remaining record shares
                        // that location. For example, if the partner held records of A and B both
                        // at the same location, removing A leaves B there, locationFree turns
                        // false and AdjustWall is skipped. When no back-reference was found, the
                        // location stays None, so this scan looks for records located at None.
                        bool locationFree = true;
                        foreach (IntersectionWall remaining in baseWall.intersectedWalls)
                        {
                            if (remaining.Location == intersectionLocation)
                            {
                                locationFree = false;
                                break;
                            }
                        }
                        if (locationFree)
                        {
                            WallIntersector.AdjustWall(baseWall, intersectionLocation, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes otherWall's record of wall and re-adjusts otherWall at the location stored in
        /// that record. Unlike the non-propagating path of RemoveJoinRecordsAt, it does not first
        /// check whether other records share that location.
        /// </summary>
        private static void RemoveRecordOf(BaseWall wall, BaseWall otherWall, IntersectionLocation location)
        {
            bool found = false;
            IntersectionLocation intersectionLocation = IntersectionLocation.None;
            // Only the first record carrying wall's guid is removed, and the break right after
            // Remove stops the enumeration over the changed list.
            foreach (IntersectionWall intersectionWall in otherWall.intersectedWalls)
            {
                if (intersectionWall.WallGuid == wall.ObjectGuid)
                {
                    found = true;
                    intersectionLocation = intersectionWall.Location;
                    otherWall.intersectedWalls.Remove(intersectionWall);
                    break;
                }
            }
            // If otherWall held no record of wall, or the record's location was None, nothing is
            // adjusted, so calling this for walls that were never joined only scans the list.
            if (found && intersectionLocation != IntersectionLocation.None)
            {
                WallIntersector.AdjustWall(otherWall, intersectionLocation, true);
            }
        }
        
        /// <summary>
        /// Returns true when one of a series of edge and corner patterns between poly and other
        /// matches. Each outline must have at least four corners, since indices 0 to 3 are
        /// hard-coded. Most of the edge tests pair the edges 0→1 and 2→3 of one outline with the
        /// same edges of the other.
        /// </summary>
        private static bool OverlapsBetween(Poly2 poly, Poly2 other)
		{
            // These flags record corner containment using IsPointInside with both flags true; the
            // other tests further down call it with different flag values.
            bool polyCornerInOther = false;
            bool otherCornerInPoly = false;
            for (int i = 0; i < 4; i++)
            {
                if (other.IsPointInside(poly[i], true, true))
                {
                    polyCornerInOther = true;
                    break;
                }
            }
            for (int i = 0; i < 4; i++)
            {
                if (poly.IsPointInside(other[i], true, true))
                {
                    otherCornerInPoly = true;
                    break;
                }
            }
            // If some corner of each outline lies inside the other, the answer is false before any
            // edge test, so none of the later patterns can apply to such a pair.
            if (polyCornerInOther && otherCornerInPoly)
            {
                return false;
            }
			// The four results pair other's edges 0→1 and 2→3 with poly's edges 0→1 and 2→3: the
			// first and second use poly 0→1, and the third and fourth use poly 2→3.
			Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
			Intersection2.LineIntersectionResult lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
			Intersection2.LineIntersectionResult lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
			Intersection2.LineIntersectionResult lineIntersectionResult4 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
			// All four edge pairs report ContainedInFirstSegment.
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				return true;
			}
			// Both of other's edges report ContainedInFirstSegment against poly 0→1 and
			// ContainedInSecondSegment against poly 2→3; the next check mirrors this.
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			if (lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			// This check and the next three accept exactly one ContainedInFirstSegment result with
			// the other three ContainedInSecondSegment. For example, if only the second result is
			// ContainedInFirstSegment and the first, third and fourth are
			// ContainedInSecondSegment, the check after this one returns true.
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			if (lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			if (lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment)
			{
				return true;
			}
			// edgeCrossing is set when any of the four results is ContainedInFirstSegment. It is
			// only read by the next two corner-pair tests.
			bool edgeCrossing = false;
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment || lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				edgeCrossing = true;
			}
			if (lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment || lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				edgeCrossing = true;
			}
			// Other's corners 0 and 3 both inside poly, with both flags false, count only together
			// with an edge crossing; the next check does the same for corners 1 and 2.
			if (poly.IsPointInside(other[0], false, false) && poly.IsPointInside(other[3], false, false) && edgeCrossing)
			{
				return true;
			}
			if (poly.IsPointInside(other[1], false, false) && poly.IsPointInside(other[2], false, false) && edgeCrossing)
			{
				return true;
			}
			// A pair of other's corners, 0 and 3 or 1 and 2, lying on one of poly's edges 0→1 or
			// 2→3 (OnLineSegment with false) returns true. This check and the next three cover all
			// four combinations.
			if (other[0].OnLineSegment(poly[0], poly[1], false) && other[3].OnLineSegment(poly[0], poly[1], false))
			{
				return true;
			}
			if (other[1].OnLineSegment(poly[0], poly[1], false) && other[2].OnLineSegment(poly[0], poly[1], false))
			{
				return true;
			}
			if (other[0].OnLineSegment(poly[2], poly[3], false) && other[3].OnLineSegment(poly[2], poly[3], false))
			{
				return true;
			}
			if (other[1].OnLineSegment(poly[2], poly[3], false) && other[2].OnLineSegment(poly[2], poly[3], false))
			{
				return true;
			}
			// Exactly one corner of an end of other lies inside poly. The crossing is accepted
			// only when the intersection on other's far side does not coincide with the adjacent
			// corner of poly within tolerance Tolerance. That corner match is treated as a touch, not a
			// crossing. The four blocks below repeat this for each corner of other with matching
			// edges and corners.
			if (poly.IsPointInside(other[0], false, true) && !poly.IsPointInside(other[3], false, true))
			{
				// These calls reuse the result variables and overwrite the values computed above.
				// The first two edges meet at other's corner 0, and the third edge, 2→3, is the
				// side away from that corner.
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[0], poly[1]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[1].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
				// The same three edges are tested again against poly 2→3, with poly[3] as the
				// corner that must not coincide with the far intersection.
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[2], poly[3]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[3].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// Corner 1 inside: edges 0→1 and 1→2 meet there and 2→3 is the far side. The excluded
			// corners are poly[0] and poly[2]. The two blocks after this one use corners 2 and 3
			// with their own adjacent and far edges.
			if (poly.IsPointInside(other[1], false, true) && !poly.IsPointInside(other[2], false, true))
			{
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[1], other[2], poly[0], poly[1]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[0].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[1], other[2], poly[2], poly[3]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[2].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			if (poly.IsPointInside(other[2], false, true) && !poly.IsPointInside(other[1], false, true))
			{
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[1], other[2], poly[0], poly[1]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[1].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[1], other[2], poly[2], poly[3]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[3].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			if (poly.IsPointInside(other[3], false, true) && !poly.IsPointInside(other[0], false, true))
			{
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[0], poly[1]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[0].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[2], poly[3]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment && !poly[2].NearEqual(lineIntersectionResult3.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// The four results are recomputed because the corner blocks above may have overwritten
			// them. This last pattern runs only when no corner of poly lay inside other.
			if (!polyCornerInOther)
			{
				lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				lineIntersectionResult3 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				lineIntersectionResult4 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
				// Either one of poly's edges crossed by both of other's edges is enough here.
				if ((lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment) || (lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment))
				{
					return true;
				}
			}
			// No pattern matched.
			return false;
		}

		/// <summary>
		/// Decides whether poly's end at corners 0 and 3 overlaps other, with the same corner
		/// layout assumed as in OverlapsBetween. The order of the checks matters: the early returns for corners 1
		/// and 2 decide before any edge test.
		/// </summary>
		private static bool OverlapsAtBeginning(Poly2 poly, Poly2 other)
		{
			// Five cases return true at once: (1) poly's corners 0 and 1 inside other with flags
			// false, but not both 2 and 3; (2) poly 0 and 1 coinciding with other 1 and 2 while
			// poly 2 and 3 lie inside; (3) the same with other 3 and 0; (4) poly 2 and 3
			// coinciding with other 2 and 1 while poly 0 and 1 lie outside; (5) the same with
			// other 0 and 3. The test on poly[1] uses the IsPointInside overload with no flags.
			if ((other.IsPointInside(poly[0], false, false) && other.IsPointInside(poly[1], false, false) && (!other.IsPointInside(poly[2], false, false) || !other.IsPointInside(poly[3], false, false))) || (poly[0].NearEqual(other[1]) && poly[1].NearEqual(other[2]) && other.IsPointInside(poly[2], true, true) && other.IsPointInside(poly[3], true, true)) || (poly[0].NearEqual(other[3]) && poly[1].NearEqual(other[0]) && other.IsPointInside(poly[2], true, true) && other.IsPointInside(poly[3], true, true)) || (poly[2].NearEqual(other[2]) && poly[3].NearEqual(other[1]) && !other.IsPointInside(poly[0], true, true) && !other.IsPointInside(poly[1])) || (poly[2].NearEqual(other[0]) && poly[3].NearEqual(other[3]) && !other.IsPointInside(poly[0], true, true) && !other.IsPointInside(poly[1])))
			{
				return true;
			}
			// Because this check runs first, a layout with corners 0 and 1 both inside other
			// returns false here unless the first set of cases already matched.
			if (other.IsPointInside(poly[1], true, true) || other.IsPointInside(poly[2], true, true))
			{
				return false;
			}
			// Past this point no corner of poly lies inside other under the test with both flags
			// true.
			if (other.IsPointInside(poly[0], true, true) || other.IsPointInside(poly[3], true, true))
			{
				return true;
			}
			// Poly's edge 0→3 is tested against other's edges 0→1 and 2→3.
			Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[3]);
			Intersection2.LineIntersectionResult lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[3]);
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				return true;
			}
			// When only other's 0→1 edge reports ContainedInFirstSegment, a hit on either of
			// other's edges 3→0 or 1→2 also returns true.
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[0], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[1], other[2], poly[0], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
			}
			// Recomputed because the previous block may have overwritten the 2→3 result, then the
			// same follow-up applies when this edge alone matches.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[3]);
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[3], other[0], poly[0], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[1], other[2], poly[0], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
			}
			// Other's 2→3 edge against poly's side 0→1. It is accepted outright when other[1] sits
			// on that side and the hit is ContainedInFirstSegmentExtended.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
			if (other[1].OnLineSegment(poly[0], poly[1]) && lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
			{
				return true;
			}
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
				// A hit within poly's side, or one landing on poly[0] or poly[3] within Tolerance, counts
				// as an end join.
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment || poly[0].NearEqual(lineIntersectionResult2.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// This mirrors the previous test with other's 0→1 edge and other[3] on poly's side
			// 0→1.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[0], poly[1]);
			if (other[3].OnLineSegment(poly[0], poly[1]) && lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
			{
				return true;
			}
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[0], poly[1]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment || poly[0].NearEqual(lineIntersectionResult2.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// The same pair of tests on poly's side 2→3 uses other[2] on that side, with poly[3]
			// as the tolerance corner.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
			if (other[2].OnLineSegment(poly[2], poly[3]) && lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
			{
				return true;
			}
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment || poly[3].NearEqual(lineIntersectionResult2.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// This mirrors the previous test on poly's side 2→3, with other's 2→3 edge and
			// other[0] on that side.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(other[2], other[3], poly[2], poly[3]);
			if (other[0].OnLineSegment(poly[2], poly[3]) && lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
			{
				return true;
			}
			if (lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				lineIntersectionResult2 = Intersection2.IntersectionTwoLines(other[0], other[1], poly[2], poly[3]);
				if (lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInSecondSegment || poly[3].NearEqual(lineIntersectionResult2.IntersectionPoint, WallIntersector.Tolerance))
				{
					return true;
				}
			}
			// Poly's edge 0→3 is tested against every edge of other. next wraps to 0, so at i = 3
			// the edge tested is other[3]→other[0].
			for (int i = 0; i < 4; i++)
			{
				int next = i + 1;
				if (next >= 4)
				{
					next = 0;
				}
				lineIntersectionResult = Intersection2.IntersectionTwoLines(poly[0], poly[3], other[i], other[next]);
				if (lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
				{
					return true;
				}
			}
			// The argument order is reversed from the earlier calls, with poly's edge passed
			// first. Changing it would change which type value each test must expect. Poly 0→1
			// must hit other's edges 0→1 and 1→2, which meet at other[1], and report
			// ContainedInFirstSegmentExtended against the far edge 2→3.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[0], other[1]);
			lineIntersectionResult2 = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[1], other[2]);
			if (lineIntersectionResult.Hit && lineIntersectionResult2.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				Intersection2.LineIntersectionResult lineIntersectionResult3 = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[2], other[3]);
				if (lineIntersectionResult3.Hit && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
				{
					return true;
				}
			}
			// This is the same pattern around other[3], where edges 2→3 and 3→0 meet, with 0→1 as
			// the far edge.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[2], other[3]);
			lineIntersectionResult2 = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[3], other[0]);
			if (lineIntersectionResult.Hit && lineIntersectionResult2.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				Intersection2.LineIntersectionResult lineIntersectionResult4 = Intersection2.IntersectionTwoLines(poly[0], poly[1], other[0], other[1]);
				if (lineIntersectionResult4.Hit && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
				{
					return true;
				}
			}
			// Poly's side 2→3 is tested against other's edges 2→3 and 1→2, which meet at other[2],
			// with 0→1 as the far edge.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[2], other[3]);
			lineIntersectionResult2 = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[1], other[2]);
			if (lineIntersectionResult.Hit && lineIntersectionResult2.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				Intersection2.LineIntersectionResult lineIntersectionResult5 = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[0], other[1]);
				if (lineIntersectionResult5.Hit && lineIntersectionResult5.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
				{
					return true;
				}
			}
			// Poly's side 2→3 is tested against other's edges 0→1 and 3→0, which meet at other[0],
			// with 2→3 as the far edge.
			lineIntersectionResult = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[0], other[1]);
			lineIntersectionResult2 = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[3], other[0]);
			if (lineIntersectionResult.Hit && lineIntersectionResult2.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.ContainedInFirstSegment)
			{
				Intersection2.LineIntersectionResult lineIntersectionResult6 = Intersection2.IntersectionTwoLines(poly[2], poly[3], other[2], other[3]);
				if (lineIntersectionResult6.Hit && lineIntersectionResult6.Type == Intersection2.LineIntersectionType.ContainedInFirstSegmentExtended)
				{
					return true;
				}
			}
			// No rule matched, so poly's end is not treated as overlapping other.
			return false;
		}
        
    }
}
