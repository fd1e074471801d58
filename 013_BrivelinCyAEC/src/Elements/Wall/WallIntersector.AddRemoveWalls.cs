/*
 * Trims the top-view outlines of walls on a story where they meet, and rebuilds neighbouring walls
 * after one wall is added, moved or removed. AddOneWall is the main path: it clears the wall's
 * links, finds touching walls, records links through SetWallIntersection and repairs Between
 * links. It then calls JoinLinkedWalls for each location, which intersects a single partner
 * directly or passes a group to JoinWallGroup, which walks the walls around a meeting point by
 * angle. RemoveOneWallEx and UpdateOneWall gather neighbours with CreateIntersectedWallsList and
 * re-run AddOneWall on each of them. All of these share the static Tolerance set by AddOneWall,
 * each wall's intersectedWalls list, and the caller's affectedWalls collection, which they add
 * walls to.
 */
namespace Brivelin.CyAEC.Elements.Wall
{
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Model;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using System;
    using System.Collections;
    using System.Collections.Generic;

    /// <summary>
    /// This class is responsible for ensuring that all walls do not overlap each other within a story.
    /// </summary>
    public sealed partial class WallIntersector
    {
        #region Methods

        #region Private Static Methods

        /// <summary>
        /// Joins wall with the group of partner walls linked to it at intersectionLocation, a
        /// location on wall. One partner is intersected directly. A Between location splits the
        /// group into smaller sets and joins each set. Any other location walks the group around
        /// the meeting point by angle and joins each consecutive pair.
        /// </summary>
        private static void JoinWallGroup(Elements.BaseWall wall, BaseObjectCollList baseObjectCollList, IntersectionLocation intersectionLocation)
        {
            // A null group or a None location means there is nothing to join.
            if ((null == baseObjectCollList) || (intersectionLocation == IntersectionLocation.None))
                return;

            if (1 == baseObjectCollList.Count)
            {
                // special situation with one wall only

                Elements.BaseWall baseWall2 = (Elements.BaseWall)baseObjectCollList[0];
                // Gets the location on the partner where wall meets it, so Intersect receives the
                // matching location on each side.
                IntersectionLocation intersectionLocation2 = GetWallIntersectionLocation(baseWall2, wall);

                // Outlines are rebuilt only when Intersect returns true; a false result leaves
                // both walls as they were.
                if (Intersect(wall, intersectionLocation, baseWall2, intersectionLocation2))
                {
                    // Intersect

                    wall.BuildEdgesFromSegments(false);
                    baseWall2.BuildEdgesFromSegments(false);
                }

                return;
            }

            // both side of wall have segments otherwise something wrong!
            if (!ValidateExtendedWallSide(wall, 0) || !ValidateExtendedWallSide(wall, 2))
                return;

            // Drives the pass loop below and is cleared only when a pass takes no walls, which
            // happens only once the group is empty.
            bool flag = true;

            BaseObjectCollList baseObjectCollList2 = new BaseObjectCollList();

            // global change
            if (intersectionLocation == IntersectionLocation.Between)
            {
                // Each pass takes a set of group walls out of the group into baseObjectCollList2
                // and joins that set with wall. A group wall is taken when it has another link at
                // the same location as its link to wall, and that other wall also reports Between
                // against wall. Both walls go into the set. Because at least one group wall is
                // removed on each pass, the loop always ends.
                while (flag)
                {
                    foreach (Elements.BaseWall baseWall in baseObjectCollList)
                    {
                        // The location on this group wall where wall meets it, used to find a
                        // third wall linked at that same spot.
                        IntersectionLocation intersectionLocation2 = GetWallIntersectionLocation(baseWall, wall);
                        foreach (IntersectionWall intersectionWall in baseWall.intersectedWalls)
                        {
                            // Skips the link back to wall itself, so only other walls meeting
                            // baseWall at the same location are considered.
                            if (intersectionWall.WallGuid != wall.ObjectGuid)
                            {
                                if (intersectionWall.Location == intersectionLocation2)
                                {
                                    Elements.BaseWall baseWall2 = wall.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;
                                    if (GetWallIntersectionLocation(baseWall2, wall) == IntersectionLocation.Between)
                                    {
                                        AddToWallList(baseWall, baseObjectCollList2);
                                        AddToWallList(baseWall2, baseObjectCollList2);
                                    }
                                }
                            }
                        }
                    }

                    // just to be safe
                    if (baseObjectCollList2.Count == 0)
                    {
                        if (baseObjectCollList.Count > 0)
                            AddToWallList((BaseWall)baseObjectCollList[0], baseObjectCollList2);
                    }

                    // Removes the taken walls from the group so later passes cannot pick them
                    // again. Taken walls that were never in the group are simply not found.
                    foreach (Elements.BaseWall baseWall in baseObjectCollList2)
                        baseObjectCollList.Remove(baseWall);

                    // With the fallback above, an empty set here means the group itself is empty.
                    if (baseObjectCollList2.Count == 0)
                    {
                        flag = false;
                    }
                    else if (1 == baseObjectCollList2.Count)
                    {
                        Elements.BaseWall baseWall2 = (Elements.BaseWall)baseObjectCollList2[0];
                        IntersectionLocation intersectionLocation2 = GetWallIntersectionLocation(baseWall2, wall);

                        // One taken wall is first tried as an end meeting the middle of wall. Only
                        // if that returns false is it tried as a crossing of the two walls.
                        if (IntersectEndWithMiddle(baseWall2, intersectionLocation2, wall, intersectionLocation))
                        {
                            // Intersect

                            wall.BuildEdgesFromSegments(false);
                            baseWall2.BuildEdgesFromSegments(false);
                        }
                        else if (IntersectCrossingWalls(baseWall2, intersectionLocation2, wall, intersectionLocation))
                        {
                            // Intersect

                            wall.BuildEdgesFromSegments(false);
                            baseWall2.BuildEdgesFromSegments(false);
                        }
                    }
                    else
                    {
                        // Two or more taken walls are joined together with wall as a chain.
                        WallIntersector.JoinWallChain(wall, intersectionLocation, baseObjectCollList2);
                    }

                    // Empties the set so the next pass starts fresh.
                    baseObjectCollList2.Clear();
                }

                // The Between case ends here and never reaches the angular walk below.
                return;
            }

            // Set handed to FindNextWallByAngle along with the group. The walk adds a wall to it
            // when its partner lies Between and removes the wall again in other cases.
            BaseObjectCollList baseObjectCollList3 = new BaseObjectCollList();

            // Filters the group through RemoveEnclosedWalls before the special checks and the
            // walk.
            WallIntersector.RemoveEnclosedWalls(wall, baseObjectCollList);

            //////////////////////////////////////
            // special condition is worth to check here
            // if general wall, check two intersect with two others
            bool flag5 = false;
            Elements.BaseWall baseWall3 = null;
            // Finds the first group wall that reports Between against wall, that is, one that wall
            // meets away from its ends.
            foreach (Elements.BaseWall baseWall in baseObjectCollList)
            {
                if (GetWallIntersectionLocation(baseWall, wall) == IntersectionLocation.Between)
                {
                    baseWall3 = baseWall;
                    break;
                }
            }

            if (null != baseWall3)
            {
                // flag5 becomes true when some other group wall, neither wall nor baseWall3, also
                // reports Between against baseWall3. That means two walls meet baseWall3 in its
                // middle.
                foreach (Elements.BaseWall baseWall in baseObjectCollList)
                {
                    if (baseWall != wall && baseWall != baseWall3 && GetWallIntersectionLocation(baseWall3, baseWall) == IntersectionLocation.Between)
                    {
                        flag5 = true;
                        break;
                    }
                }
            }

            if (flag5)
            {
                // In that case the whole group is joined as a chain and the angular walk is
                // skipped.
                WallIntersector.JoinWallChain(wall, intersectionLocation, baseObjectCollList);
                return;
            }

            if (null != baseWall3)
            {
                // With only one such wall, wall's end is joined to baseWall3's middle. baseWall3
                // stays in the group for the walk below.
                if (IntersectEndWithMiddle(wall, intersectionLocation, baseWall3, IntersectionLocation.Between))
                {
                    wall.BuildEdgesFromSegments(false);
                    baseWall3.BuildEdgesFromSegments(false);
                }
            }
            else
            {
                // When no group wall has wall in its middle, wall itself joins the group so the
                // walk includes it. In the baseWall3 case it is not added.
                int num = baseObjectCollList.Add(wall);
            }

            // if general wall, check two intersect with two others
            bool flag6 = false;
            // flag6 becomes true when any two distinct group walls are fixed to each other. The
            // break leaves only the inner loop, but once set the flag stays true. It limits the
            // location lookups in the walk to the in-range variant.
            foreach (Elements.BaseWall baseWall in baseObjectCollList)
            {
                foreach (Elements.BaseWall baseWall4 in baseObjectCollList)
                {
                    if (baseWall != baseWall4)
                    {
                        if (AreFixedToEachOther(baseWall, baseWall4))
                        {
                            flag6 = true;
                            break;
                        }
                    }
                }
            }
            //////////////////////////////////////

            Elements.BaseWall baseWall5 = (Elements.BaseWall)baseObjectCollList[0];
            // The walk starts from the first two group walls, so at least two walls are needed
            // here.
            Elements.BaseWall baseWall6 = (Elements.BaseWall)baseObjectCollList[1];

            // The start location is looked up in range first, and out of range only when the first
            // result is None or Between. If both give None, the walk starts from wall at the
            // location passed in.
            IntersectionLocation intersectionLocation3 = GetIntersectionLocation(baseWall5, baseWall6, baseObjectCollList, true);
            if (intersectionLocation3 == IntersectionLocation.None || intersectionLocation3 == IntersectionLocation.Between)
            {
                intersectionLocation3 = GetIntersectionLocation(baseWall5, baseWall6, baseObjectCollList, false);
            }
            if (intersectionLocation3 == IntersectionLocation.None)
            {
                baseWall5 = wall;
                intersectionLocation3 = intersectionLocation;
            }

            // other side check
            IntersectionLocation intersectionLocation4 = IntersectionLocation.None;

            // remember the starting wall
            Elements.BaseWall baseWall7 = baseWall5;

            Poly2List poly2List = new Poly2List();
            int num2 = 0;
            bool flag7 = true;
            // Each step asks FindNextWallByAngle for the wall after baseWall5 at its current
            // location, joins the pair and moves on, carrying the partner's location forward. The
            // walk stops on returning to the start wall, when no next wall is found, when
            // JoinMeetingWalls fails, or when the step limit is exceeded.
            do
            {
                // A null result means there is no neighbour left around the meeting point, so the
                // walk ends.
                baseWall6 = FindNextWallByAngle(baseWall5, intersectionLocation3, baseObjectCollList, baseObjectCollList3, true);
                if (baseWall6 == null)
                    break;

                // Walls fixed to each other are never re-joined here, but the walk still advances
                // past them.
                if (!AreFixedToEachOther(baseWall5, baseWall6))
                {
                    // With fixed pairs present, only the in-range lookup is used on each side, so
                    // a None or Between result is kept as it is.
                    if (flag6)
                    {
                        // first check both sides for same wall same location
                        intersectionLocation3 = GetIntersectionLocation(baseWall5, baseWall6, baseObjectCollList, true);
                        intersectionLocation4 = GetIntersectionLocation(baseWall6, baseWall5, baseObjectCollList, true);
                    }
                    else
                    {
                        // first check both sides for same wall same location
                        // begin and end same in local, try twice with in range 
                        intersectionLocation3 = GetIntersectionLocation(baseWall5, baseWall6, baseObjectCollList, true);
                        // Lookup order on each side: local in range, then local out of range, then
                        // the global GetWallIntersectionLocation. For example, if in range gives
                        // Between and out of range gives None, the global result is used.
                        if (intersectionLocation3 == IntersectionLocation.None || intersectionLocation3 == IntersectionLocation.Between)
                        {
                            intersectionLocation3 = GetIntersectionLocation(baseWall5, baseWall6, baseObjectCollList, false);
                        }
                        if (intersectionLocation3 == IntersectionLocation.None || intersectionLocation3 == IntersectionLocation.Between)
                        {
                            // first check both sides for same wall same location
                            // begin and end same in Global
                            intersectionLocation3 = GetWallIntersectionLocation(baseWall5, baseWall6);
                        }

                        // begin and end same in local, try twice with in range 
                        intersectionLocation4 = GetIntersectionLocation(baseWall6, baseWall5, baseObjectCollList, true);
                        if (intersectionLocation4 == IntersectionLocation.None || intersectionLocation4 == IntersectionLocation.Between)
                        {
                            intersectionLocation4 = GetIntersectionLocation(baseWall6, baseWall5, baseObjectCollList, false);
                        }
                        if (intersectionLocation4 == IntersectionLocation.None || intersectionLocation4 == IntersectionLocation.Between)
                        {
                            // first check both sides for same wall same location
                            // begin and end same in Global
                            intersectionLocation4 = GetWallIntersectionLocation(baseWall6, baseWall5);
                        }
                    }

                    // this situation may happen when a wall added strides over another that has intersections
                    // but these intersections should be treated as begin-end
                    if (intersectionLocation3 == IntersectionLocation.Between || intersectionLocation4 == IntersectionLocation.Between)
                    {
                        // Here one wall's end meets the other's middle, so Intersect is used
                        // instead of JoinMeetingWalls.
                        if (Intersect(baseWall5, intersectionLocation3, baseWall6, intersectionLocation4))
                        {
                            // When the next wall is the one met in its middle, flag7 is cleared
                            // and the current wall is put into baseObjectCollList3 for later
                            // FindNextWallByAngle calls.
                            if (intersectionLocation4 == IntersectionLocation.Between)
                            {
                                flag7 = false;

                                // only one can be between
                                AddToWallList(baseWall5, baseObjectCollList3);
                            }

                            // When the current wall is the one met in its middle, it is taken out
                            // of baseObjectCollList3. The walk then skips one wall further from
                            // baseWall6 and returns from the method if there is none.
                            if (intersectionLocation3 == IntersectionLocation.Between)
                            {
                                // only one can be between
                                baseObjectCollList3.Remove(baseWall5);
                                flag7 = false;

                                baseWall6 = FindNextWallByAngle(baseWall6, intersectionLocation4, baseObjectCollList, baseObjectCollList3, true);
                                if (baseWall6 == null)
                                    return;
                            }
                        }
                    }
                    else if (!JoinMeetingWalls(baseWall5, baseWall6, intersectionLocation3, intersectionLocation4, true, false))
                    {
                        // A failed ordinary join ends the walk and leaves the walls joined so far
                        // as they are.
                        break;
                    }

                    // Rebuilds both outlines after every join, so the next step works from the
                    // trimmed geometry.
                    baseWall5.BuildEdgesFromSegments(false);
                    baseWall6.BuildEdgesFromSegments(false);

                    if (num2 == 0)
                    {
                        poly2List.Add(baseWall5.TopViewEdgesIntersected);
                    }

                    int num3 = poly2List.Add(baseWall6.TopViewEdgesIntersected);
                }

                // flag7 is true only on the first step unless a Between join cleared it. On that
                // step the start wall is taken out of baseObjectCollList3.
                if (flag7)
                {
                    baseObjectCollList3.Remove(baseWall5);
                }

                num2++;
                // Caps the walk at one step more than the group size. For example, with 4 walls
                // the fifth step ends it even if the start wall is never reached again.
                if (num2 > baseObjectCollList.Count)
                    break;

                flag7 = false;

                // The partner becomes the current wall, and its location from this step becomes
                // the current location.
                baseWall5 = baseWall6;
                intersectionLocation3 = intersectionLocation4;
            }
            while (baseWall5 != baseWall7);
        }

        /// <summary>
        /// For each Between link of baseWall, checks the linked wall baseWall2. When baseWall2 does
        /// not report baseWall in its middle, any third wall linked from both walls gets its links
        /// re-pointed towards baseWall2.
        /// </summary>
        private static void RepairBetweenLinks(Elements.BaseWall baseWall)
        {
            Elements.BaseWall baseWall2 = null;

            // Iterates over a copy because AddToIntersectedWalls below may change
            // baseWall.intersectedWalls during the loop.
            foreach (IntersectionWall intersectionWall in new ArrayList(baseWall.intersectedWalls))
            {
                if (intersectionWall.Location == IntersectionLocation.Between)
                {
                    baseWall2 = baseWall.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;
                    if (null != baseWall2)
                    {
                        // if baseWall is between baseWall2 

                        if (GetIntersectionLocationW1W2(baseWall2, baseWall, true) != IntersectionLocation.Between)
                        {
                            foreach (IntersectionWall intersectionWall2 in baseWall2.intersectedWalls)
                            {
                                // Looks for an entry in baseWall2's links, other than the one to
                                // baseWall, that Contains also finds in baseWall's own links.
                                if (intersectionWall2.WallGuid != baseWall.ObjectGuid)
                                {
                                    // if baseWall2 overlaps with baseWall again then something wrong!
                                    if (baseWall.intersectedWalls.Contains(intersectionWall2))
                                    {
                                        ///////////////////////
                                        Elements.BaseWall baseWall3 = baseWall.Document.FindBaseObjectByGuid(intersectionWall2.WallGuid) as Elements.BaseWall;
                                        if (null != baseWall3)
                                        {
                                            // if before between
                                            IntersectionLocation intersectionLocation2 = GetWallIntersectionLocation(baseWall3, baseWall2);
                                            // If the third wall has baseWall2 in its middle but
                                            // not baseWall, it is linked to baseWall2 using the
                                            // location it has against baseWall.
                                            if (intersectionLocation2 == IntersectionLocation.Between)
                                            {
                                                IntersectionLocation intersectionLocation3 = GetWallIntersectionLocation(baseWall3, baseWall);
                                                if (intersectionLocation3 != IntersectionLocation.Between)
                                                {
                                                    baseWall3.AddToIntersectedWalls(baseWall2, intersectionLocation3);
                                                }
                                            }

                                            // baseWall is linked to baseWall2 at its non-Between
                                            // location against the third wall. The break stops
                                            // after the first such re-link for this baseWall2.
                                            intersectionLocation2 = GetIntersectionLocationW1W2(baseWall, baseWall3, true);
                                            if (intersectionLocation2 != IntersectionLocation.Between)
                                            {
                                                baseWall.AddToIntersectedWalls(baseWall2, intersectionLocation2);
                                                break;
                                            }
                                        }
                                        ///////////////////////
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Joins the wall with every wall linked at the given location. A single partner is joined
        /// directly, while several partners are gathered and handled as a group through JoinWallGroup.
        /// </summary>
        private static void JoinLinkedWalls(Elements.BaseWall baseWall, IntersectionLocation intersected, BaseObjectCollList walls)
        {
            // Collects only the links of baseWall at the requested location.
            System.Collections.ArrayList arrayList = new System.Collections.ArrayList();

            foreach (IntersectionWall intersectionWall in baseWall.intersectedWalls)
            {
                if (intersectionWall.Location == intersected)
                {
                    int num = arrayList.Add(intersectionWall);
                }
            }

            if (0 == arrayList.Count)
            {
                return;
            }

            BaseObjectCollList baseObjectCollList = new BaseObjectCollList();

            if (1 == arrayList.Count)
            {
                // A single link whose wall can no longer be found is treated like a fixed pair,
                // and nothing is trimmed.
                Elements.BaseWall baseWall2 = baseWall.Document.FindBaseObjectByGuid((arrayList[0] as IntersectionWall).WallGuid) as Elements.BaseWall;

                // Walls with the same segments, or a link whose wall is gone, need no trimming.
                if (null == baseWall2 || AreFixedToEachOther(baseWall, baseWall2))
                {
                    // no need to adjust if two wall have same segments
                    return;
                }

                // The partner is reported as affected before the end flags are checked, so it is
                // listed even when no join follows.
                AddToWallList(baseWall2, walls);

                IntersectionLocation intersectionLocation2 = WallIntersector.GetWallIntersectionLocation(baseWall2, baseWall);

                // The partner's own intersectAtEnd and intersectAtBeginning flags can turn off
                // joining at that end of the partner.
                if (intersectionLocation2 == IntersectionLocation.End && !baseWall2.intersectAtEnd)
                    return;

                if (intersectionLocation2 == IntersectionLocation.Beginning && !baseWall2.intersectAtBeginning)
                    return;

                if (Intersect(baseWall, intersected, baseWall2, intersectionLocation2))
                {
                    baseWall.BuildEdgesFromSegments(false);
                    baseWall2.BuildEdgesFromSegments(false);
                }

                return;
            }
            else
            {
                foreach (IntersectionWall intersectionWall in arrayList)
                {
                    Elements.BaseWall baseWall2 = baseWall.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;

                    // Partners with no segments on side 0 or side 2 are skipped, matching the
                    // check JoinWallGroup makes on the wall itself.
                    if (null == baseWall2 || 0 == baseWall2.WallSides[0].Segments.Count ||
                        0 == baseWall2.WallSides[2].Segments.Count)
                    {
                        continue;
                    }

                    AddToWallList(baseWall2, walls);

                    IntersectionLocation intersectionLocation2 = WallIntersector.GetWallIntersectionLocation(baseWall2, baseWall);

                    if (intersectionLocation2 == IntersectionLocation.End && !baseWall2.intersectAtEnd)
                        continue;

                    if (intersectionLocation2 == IntersectionLocation.Beginning && !baseWall2.intersectAtBeginning)
                        continue;

                    // Only partners that pass the end-flag checks join the group, so the group can
                    // be smaller than the link count. A one-wall group takes JoinWallGroup's
                    // direct branch.
                    int num2 = baseObjectCollList.Add(baseWall2);
                }
            }

            WallIntersector.JoinWallGroup(baseWall, baseObjectCollList, intersected);
        }

        /// <summary>
        /// Applies the wall's fixed joints: the partner at the beginning when
        /// HasFixedIntersection(true), and the partner at the end when HasFixedIntersection(false).
        /// Both walls are adjusted and intersected, and they are added to baseObjectCollList only
        /// when Intersect succeeds.
        /// </summary>
        private static void ApplyFixedJoints(Elements.BaseWall baseWall, CyCore.Collections.BaseObjectCollList baseObjectCollList)
        {
            // match with other solids?
            if (baseWall.HasFixedIntersection(true))
            {
                Elements.BaseWall baseWall2 = baseWall.FixedIntersectedWallBeginning;

                // The order here starts out of range (false), then tries in range, then the global
                // location. This is the reverse of the order used in JoinWallGroup's walk.
                IntersectionLocation intersected = GetIntersectionLocationW1W2(baseWall, baseWall2, false);
                if (IntersectionLocation.None == intersected)
                {
                    intersected = GetIntersectionLocationW1W2(baseWall, baseWall2, true);
                }
                if (IntersectionLocation.None == intersected)
                {
                    intersected = GetWallIntersectionLocation(baseWall, baseWall2);
                }

                IntersectionLocation intersectionLocation2 = GetIntersectionLocationW1W2(baseWall2, baseWall, false);
                if (IntersectionLocation.None == intersectionLocation2)
                {
                    intersectionLocation2 = GetIntersectionLocationW1W2(baseWall2, baseWall, true);
                }
                if (IntersectionLocation.None == intersectionLocation2)
                {
                    intersectionLocation2 = GetWallIntersectionLocation(baseWall2, baseWall);
                }

                // Both walls are adjusted at their meeting locations before Intersect runs.
                AdjustWall(baseWall, intersected, false);
                AdjustWall(baseWall2, intersectionLocation2, false);

                if (Intersect(baseWall, intersected, baseWall2, intersectionLocation2))
                {
                    baseWall.BuildEdgesFromSegments(false);
                    baseWall2.BuildEdgesFromSegments(false);

                    AddToWallList(baseWall, baseObjectCollList);
                    AddToWallList(baseWall2, baseObjectCollList);
                }
            }

            if (baseWall.HasFixedIntersection(false))
            {
                Elements.BaseWall baseWall2 = baseWall.FixedIntersectedWallEnd;

                Poly2List poly2List = new Poly2List();
                int num = poly2List.Add(baseWall.TopViewEdgesIntersected);
                int num2 = poly2List.Add(baseWall2.TopViewEdgesIntersected);

                IntersectionLocation intersected = GetIntersectionLocationW1W2(baseWall, baseWall2, false);
                if (IntersectionLocation.None == intersected)
                {
                    intersected = GetIntersectionLocationW1W2(baseWall, baseWall2, true);
                }
                if (IntersectionLocation.None == intersected)
                {
                    intersected = GetWallIntersectionLocation(baseWall, baseWall2);
                }

                IntersectionLocation intersectionLocation2 = GetIntersectionLocationW1W2(baseWall2, baseWall, false);
                if (IntersectionLocation.None == intersectionLocation2)
                {
                    intersectionLocation2 = GetIntersectionLocationW1W2(baseWall2, baseWall, true);
                }
                if (IntersectionLocation.None == intersectionLocation2)
                {
                    intersectionLocation2 = GetWallIntersectionLocation(baseWall2, baseWall);
                }

                AdjustWall(baseWall, intersected, false);
                AdjustWall(baseWall2, intersectionLocation2, false);

                // In this end branch the fixed link is also recorded on both walls, each with its
                // own location and its partner's, before intersecting.
                baseWall.ConnectFixedIntersection(intersected, baseWall2, intersectionLocation2);
                baseWall2.ConnectFixedIntersection(intersectionLocation2, baseWall, intersected);

                if (Intersect(baseWall, intersected, baseWall2, intersectionLocation2))
                {
                    baseWall.BuildEdgesFromSegments(false);
                    baseWall2.BuildEdgesFromSegments(false);

                    AddToWallList(baseWall, baseObjectCollList);
                    AddToWallList(baseWall2, baseObjectCollList);
                }
            }
        }
        #endregion

        #region Public Static Methods

        /// <summary>
        /// Adds and intersect the wall.
        /// </summary>
        /// <param name="w">Base wall to add.</param>
        /// <param name="foil">Foil that you want to intersect.</param>
        /// <param name="intersectionMode">Intersection Mode on how walls would intersect</param>
        public static void AddOneWall(Elements.BaseWall w, BFoil foil, IntersectionMode intersectionMode, bool breakNewWall, bool addAdditional, BaseObjectCollList affectedWalls, bool intersectNewHitted, double intersectionTolerance)
        {
            // Stored in the static Tolerance, so later duplicate-point removal and other calls use
            // this value until the next AddOneWall call.
            Tolerance = intersectionTolerance;

            // If intersection mode is never, exit function
            if (w.IntersectionMode == IntersectionMode.Never)
                return;

            // check
            if (!ValidateExtendedWallSide(w, 0) || !ValidateExtendedWallSide(w, 2))
                return;

            // clear always
            w.intersectedWalls.Clear();

            // An AdjustItselfOnly wall returns here after its links have been cleared, so it keeps
            // no links to other walls.
            if (w.IntersectionMode == IntersectionMode.AdjustItselfOnly || w.IntersectionMode == IntersectionMode.Never)
                return;

            // Gets the current story
            CyAEC.Model.BStory story = AECManager.GetStoryFromFoil(w.Document, foil);

            // Walls that need intersected
            CyCore.Collections.BaseObjectCollList baseObjectCollList = GetTouchingWalls(w, foil, story, breakNewWall);

            RemoveEnclosedWalls(w, baseObjectCollList);

            // Return if walls aren't found
            if (null == baseObjectCollList || 0 == baseObjectCollList.Count)
                return;

            // Fixed joints are applied before the general linking, and any walls they join go into
            // affectedWalls.
            if (w.HasFixedIntersection())
            {
                ApplyFixedJoints(w, affectedWalls);
            }

            try
            {
                // w is added to affectedWalls first, so the AdjustLength and cleanup loops below
                // cover it too.
                AddToWallList(w, affectedWalls);

                // If no intersection links are set, the method stops. The finally block still
                // cleans w's outline.
                if (!SetWallIntersection(w, baseObjectCollList, true))
                    return;

                if (addAdditional)
                {
                    // add all to intersected walls
                    GatherConnectedWalls(w, baseObjectCollList, (ArrayList)null);

                    // because intersectedWalls has been built, so remove myself
                    if (baseObjectCollList.Contains(w))
                        baseObjectCollList.Remove(w);
                }

                // check inner
                RepairBetweenLinks(w);

                // Walls crossing w's middle are joined first. Beginning and end joins follow only
                // when w allows them.
                JoinLinkedWalls(w, IntersectionLocation.Between, affectedWalls);

                if (w.intersectAtBeginning)
                    JoinLinkedWalls(w, IntersectionLocation.Beginning, affectedWalls);
                if (w.intersectAtEnd)
                    JoinLinkedWalls(w, IntersectionLocation.End, affectedWalls);

                // if from change detect, build instantly
                UpdateInnerEdge(w, false, affectedWalls);

                // Every affected wall recomputes its length after trimming.
                foreach (Elements.BaseWall aObject in affectedWalls)
                {
                    aObject.AdjustLength();
                }

                if (intersectNewHitted)
                {
                    IntersectNewHittedWalls(w, foil, affectedWalls);
                }

                // Sanity check on each linked wall. Fewer than 4 outline points, or a first edge
                // longer than Length + 10.0, resets the wall. For example, Length 300 with a first
                // edge of 315 exceeds 310, so the wall is reset.
                foreach (IntersectionWall intersectionWall in w.intersectedWalls)
                {
                    Elements.BaseWall baseWall = w.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;
                    if (null != baseWall)
                    {
                        // if more weired lines, reset and call again
                        if (baseWall.TopViewEdgesIntersected.PointCount < 4 ||
                            baseWall.TopViewEdgesIntersected[0].GetDistanceTo(baseWall.TopViewEdgesIntersected[1]) > baseWall.Length + 10.0)
                        {
                            baseWall.Reset(true, true);
                        }
                    }
                }

                // Removes outline points closer than Tolerance, except on DivideRoomWall walls.
                // Unneeded points are dropped only when 4 or more points are left.
                foreach (Elements.BaseWall baseWall in affectedWalls)
                {
                    if (!(baseWall is Elements.DivideRoomWall))
                    {
                        baseWall.TopViewEdgesIntersected.Points.RemoveDuplicates(Tolerance, false);
                        if (baseWall.TopViewEdgesIntersected.PointCount >= 4)
                        {
                            baseWall.TopViewEdgesIntersected.RemoveUnnecessaryPoints();
                        }
                    }

                    // An outline with fewer than 4 points is replaced by the untrimmed
                    // TopViewEdges, so every wall ends up with at least that fallback shape.
                    if (baseWall.TopViewEdgesIntersected.PointCount < 4)
                    {
                        baseWall.TopViewEdgesIntersected.CopyValuesFrom(baseWall.TopViewEdges);
                    }
                }
            }
            catch
            {
                // don't trace stack, because it was normal process

                throw new BaseWallIntersectionException(Brivelin.CyAEC.Elements.Wall.ResStr.DsipNXIObOVATRsGspF); // "Adjust to remove intersections problems."
            }
            finally
            {
                // Runs the same cleanup on w after both a normal exit and an exception. The
                // returns before the try block skip it.
                if (!(w is Elements.DivideRoomWall))
                {
                    w.TopViewEdgesIntersected.Points.RemoveDuplicates(Tolerance, false);
                    if (w.TopViewEdgesIntersected.PointCount >= 4)
                    {
                        w.TopViewEdgesIntersected.RemoveUnnecessaryPoints();
                    }
                }

                if (w.TopViewEdgesIntersected.PointCount < 4)
                {
                    w.TopViewEdgesIntersected.CopyValuesFrom(w.TopViewEdges);
                }
            }
        }

        /// <summary>
        /// Adds and intersect the wall.
        /// </summary>
        public static void AddOneWall(Elements.BaseWall w, BFoil foil, IntersectionMode intersectionMode, bool breakNewWall, bool addAdditional, BaseObjectCollList affectedWalls)
        {
            // Uses DefaultTolerance and turns on the pass over newly hit walls.
            AddOneWall(w, foil, intersectionMode, breakNewWall, addAdditional, affectedWalls, true, DefaultTolerance);
        }

        /// <summary>
        /// Adds and intersect the wall.
        /// </summary>
        public static void AddOneWall(Elements.BaseWall w, BFoil foil, IntersectionMode intersectionMode, bool breakNewWall, bool addAdditional, BaseObjectCollList affectedWalls, bool intersectNewHitted)
        {
            // Uses DefaultTolerance and leaves the pass over newly hit walls to the caller.
            AddOneWall(w, foil, intersectionMode, breakNewWall, addAdditional, affectedWalls, intersectNewHitted, DefaultTolerance);
        }

        /// <summary>
        /// Adds and intersect the wall.
        /// </summary>
        public static void AddOneWall(Elements.BaseWall w, BFoil foil, IntersectionMode intersectionMode, bool breakNewWall, bool addAdditional, BaseObjectCollList affectedWalls, double intersectionTolerance)
        {
            // Uses the given tolerance and never runs the pass over newly hit walls.
            AddOneWall(w, foil, intersectionMode, breakNewWall, addAdditional, affectedWalls, false, intersectionTolerance);
        }

        /// <summary>
        /// Links w to walls it now touches that are not yet in affectedWalls, then joins them.
        /// Unlike AddOneWall, it does not clear w's existing links first. It joins Beginning and
        /// End before Between and does not set Tolerance.
        /// </summary>
        public static void IntersectNewHittedWalls(Elements.BaseWall w, BFoil foil, BaseObjectCollList affectedWalls)
        {
            // If intersection mode is never, exit function
            if (w.IntersectionMode == IntersectionMode.Never)
                return;

            // Gets the current story
            CyAEC.Model.BStory story = AECManager.GetStoryFromFoil(w.Document, foil);

            // Walls that need intersected
            CyCore.Collections.BaseObjectCollList baseObjectCollList = GetTouchingWalls(w, foil, story, false);

            RemoveEnclosedWalls(w, baseObjectCollList);

            // Return if walls aren't found
            if (null == baseObjectCollList || 0 == baseObjectCollList.Count)
                return;

            // Walls already handled in this update are removed, so only newly hit walls are linked
            // and joined.
            foreach (Elements.BaseWall aObject in affectedWalls)
            {
                // if found then remove
                if (baseObjectCollList.Contains(aObject))
                    baseObjectCollList.Remove(aObject);
            }

            // Return if walls aren't found
            if (null == baseObjectCollList || 0 == baseObjectCollList.Count)
                return;

            if (!SetWallIntersection(w, baseObjectCollList, true))
                return;

            if (w.intersectAtBeginning)
                JoinLinkedWalls(w, IntersectionLocation.Beginning, affectedWalls);
            if (w.intersectAtEnd)
                JoinLinkedWalls(w, IntersectionLocation.End, affectedWalls);

            JoinLinkedWalls(w, IntersectionLocation.Between, affectedWalls);

            // if from change detected, build instantly
            UpdateInnerEdge(w, false, affectedWalls);

            foreach (Elements.BaseWall aObject in affectedWalls)
            {
                aObject.AdjustLength();
            }
        }

        /// <summary>
        /// Removes the specified wall from visible changes.
        /// </summary>
        /// <param name="w">Base wall to remove.</param>
        public static void RemoveOneWallEx(Elements.BaseWall w, BFoil foil, CyAEC.Model.BStory story, bool fromChange, BaseObjectCollList affectedWalls)
        {
            // Intersected walls
            CyCore.Collections.BaseObjectCollList intersectedWalls = new BaseObjectCollList();

            // Create intersected walls list
            CyAEC.Elements.Wall.WallIntersector.CreateIntersectedWallsList(w, foil, story, intersectedWalls, null);

            // check the wall list
            if (intersectedWalls.Contains(w))
            {
                // The removed wall is excluded from the list of neighbours to rebuild.
                intersectedWalls.Remove(w);
            }

            // Return if walls aren't found
            if (0 == intersectedWalls.Count)
                return;

            // Outside a change, w's links are left alone and each neighbour is simply re-added
            // with breakNewWall false.
            if (!fromChange)
            {
                // if not from change, not call delete action
                foreach (Elements.BaseWall aObject in intersectedWalls)
                {
                    // After we removed, we will update it now.
                    AddOneWall(aObject, foil, IntersectionMode.Always, false, true, affectedWalls);
                }
            }
            else
            {
                // In this branch fromChange is true, so join records are removed at all three
                // locations below.
                bool flag = fromChange;
                bool flag2 = fromChange;

                // Each partner of w is reconnected. A partner that has w in its middle also
                // updates that intersection, and it is marked as affected.
                foreach (IntersectionWall intersectionWall in w.intersectedWalls)
                {
                    Elements.BaseWall baseWall = foil.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;
                    if (fromChange)
                        ConnectWall(baseWall);

                    if (GetWallIntersectionLocation(baseWall, w) == IntersectionLocation.Between)
                    {
                        UpdateIntersection(baseWall, w, intersectionWall.Location, false);
                    }

                    AddToWallList(baseWall, affectedWalls);
                }

                // Removes w's join records at its beginning, its middle and its end.
                RemoveJoinRecordsAt(w, IntersectionLocation.Beginning, flag);
                RemoveJoinRecordsAt(w, IntersectionLocation.Between, true);
                RemoveJoinRecordsAt(w, IntersectionLocation.End, flag2);

                if (fromChange)
                {
                    // Every neighbour is reconnected before being re-added.
                    foreach (Elements.BaseWall aObject in intersectedWalls)
                    {
                        CyAEC.Elements.Wall.WallIntersector.ConnectWall(aObject);
                    }
                }

                // Here neighbours are re-added with breakNewWall true, unlike the branch outside a
                // change.
                foreach (Elements.BaseWall aObject in intersectedWalls)
                {
                    // After we removed, we will update it now.
                    AddOneWall(aObject, foil, IntersectionMode.Always, true, true, affectedWalls);
                }
            }

            // w is removed from affectedWalls, even if the re-add calls put it there, so the
            // caller does not rebuild the removed wall.
            if (affectedWalls.Contains(w))
            {
                affectedWalls.Remove(w);
            }
        }

        /// <summary>
        /// Updates the specified wall ( POSSIBLY DELETED OR MOVED ).
        /// </summary>
        /// <param name="w">Base wall to update.</param>
        public static void UpdateOneWall(Elements.BaseWall w, BFoil foil, CyAEC.Model.BStory story, bool transformed, BaseObjectCollList affectedWalls)
        {
            // if not fixed, we clear it first, otherwise
            // it was fixed, we just leave as is
            if (!w.HasFixedIntersection())
            {
                // A wall with a fixed joint keeps its current state. Any other wall is reset
                // before it is re-intersected.
                w.Reset();
            }

            // need to clear the intersects before cloning
            foreach (IntersectionWall intersectionWall in w.intersectedWalls)
            {
                Elements.BaseWall baseWall = foil.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as Elements.BaseWall;
                if (null != baseWall)
                {
                    // Linked walls are reset too, except those fixed to w.
                    if (!baseWall.HasFixedIntersection(w))
                    {
                        baseWall.Reset();
                    }
                }
            }

            // Intersected walls
            CyCore.Collections.BaseObjectCollList intersectedWalls = new BaseObjectCollList();

            // Create intersected walls list
            CyAEC.Elements.Wall.WallIntersector.CreateIntersectedWallsList(w, foil, story, intersectedWalls, null);

            // w joins its own neighbour list so it is re-added along with them.
            AddToWallList(w, intersectedWalls);

            // The transformed value is passed as intersectNewHitted, so only a moved wall triggers
            // the pass over newly hit walls.
            foreach (Elements.BaseWall aObject in intersectedWalls)
            {
                // Adjust walls
                AddOneWall(aObject, foil, IntersectionMode.Always, true, true, affectedWalls, transformed);
            }
        }

        public static void CreateIntersectedWallsList(Elements.BaseWall w, BFoil foil, CyAEC.Model.BStory story, BaseObjectCollList walls, BaseObjectCollList wallsLevel2)
        {
            // With no foil, the list is left unchanged.
            if (null == foil)
                return;

            // With automatic wall clipping on, every wall on the foil is listed, and wallsLevel2
            // is emptied instead of being filled.
            if (AECManager.Settings.Diverse.AutoWallClipping)
            {
                if (null != wallsLevel2)
                    wallsLevel2.Clear();

                foreach (BaseObject bObj in ((BGroup)foil).BaseObjectList)
                {
                    Elements.BaseWall w2 = bObj as Elements.BaseWall;
                    if (null != w2)
                    {
                        AddToWallList(w2, walls);
                    }
                }
            }
            else
            {
                // Otherwise the list holds w's touching walls, plus a second level of walls
                // touching those that are not already listed.
                BaseObjectCollList walls2 = GetTouchingWalls(w, foil, story, false);
                if (null != walls2)
                {
                    // walls' walls are for certain situation when other walls overlapping with one wall
                    BaseObjectCollList walls3 = new BaseObjectCollList();
                    walls.AddRange(walls2);

                    foreach (BaseObject bObj in walls2)
                    {
                        Elements.BaseWall w2 = bObj as Elements.BaseWall;
                        if (null != w2)
                        {
                            if (!walls3.Contains(w2))
                            {
                                // Walls touching each neighbour catch overlaps that w does not
                                // touch directly. They can include w itself.
                                BaseObjectCollList walls4 = GetTouchingWalls(w2, foil, story, false);
                                if (null != walls4)
                                {
                                    foreach (Elements.BaseWall aObject in walls4)
                                    {
                                        // if not found then add
                                        if (!walls.Contains(aObject))
                                        {
                                            AddToWallList(aObject, walls3);
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Second-level walls go to wallsLevel2 when the caller passes one. If not,
                    // they are appended to walls.
                    if (null != wallsLevel2)
                    {
                        wallsLevel2.AddRange(walls3);
                    }
                    else
                    {
                        walls.AddRange(walls3);
                    }
                }
            }
        }
        #endregion
        #endregion
    }
}
