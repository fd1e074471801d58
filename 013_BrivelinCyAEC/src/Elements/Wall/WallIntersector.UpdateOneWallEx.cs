/*
 * Recomputes how one wall meets its neighbouring walls, honouring fixed intersections when they
 * are requested and present. On that path it first settles locations with neighbours whose
 * intersection is not fixed, then re-probes each stored intersection of the wall and of each
 * neighbour. It then applies the results in a set order, adjusts the length of every wall gathered
 * in affectedWalls and finishes with the ordinary single-wall update.
 */
using System.Collections;

using Brivelin.CyAEC.Model;

using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyAEC.Elements.Wall {
    public sealed partial class WallIntersector {
        public static bool UpdateOneWallEx(BaseWall w, BFoil foil, BStory story,
                                    bool useFixedIntersection,
                                    BaseObjectCollList affectedWalls) {
            // Without fixed intersections, or when the wall has none, only the ordinary update
            // runs.
            if (!useFixedIntersection || !w.HasFixedIntersection()) {
                UpdateOneWall(w, foil, story, false, affectedWalls);
                return true;
            }

            AddAffectedWalls(w, affectedWalls);

            //assign intersections locations between 2 walls that both defined intersections
            foreach (IntersectionWall iw1 in w.intersectedWalls) {
                // A guid that finds nothing, or finds an object that is not a BaseWall, is
                // skipped.
                BaseWall neighborWall = foil.Document.FindBaseObjectByGuid(iw1.WallGuid) as BaseWall;
                if (neighborWall != null) {
                    if (!IntersectionWithFixed(w, neighborWall)) {
                        IntersectionLocation loc = FindExistingIntersection(neighborWall, w);
                        DetermineIntersectionLocation(neighborWall, loc, true);                        
                    }
                }
            }


            IntersectionLocation w1Location = IntersectionLocation.None;
            IntersectionLocation w2Location = IntersectionLocation.None;

            //probe for intersection
            foreach (IntersectionWall iw1 in new ArrayList(w.intersectedWalls)) {
                BaseWall w1 = foil.Document.FindBaseObjectByGuid(iw1.WallGuid) as
                    BaseWall;
                if (w1 != null) {
                    w.RemoveFromIntersectedWalls(w1);
                    // The probe is tried with true and then with false; if both give None, the
                    // location already stored on the entry is kept.
                    w1Location =
                        GetIntersectionLocationW1W2(w, w1, true);
                    if (w1Location == IntersectionLocation.None) {
                        w1Location =
                            GetIntersectionLocationW1W2(w, w1, false);
                    }
                    if (w1Location == IntersectionLocation.None) {
                        w1Location = iw1.Location;
                    }
                    w.AddToIntersectedWalls(w1, w1Location);
                    // The same re-probe runs on each neighbour's own intersections, one level
                    // deep, again over a copy.
                    foreach (IntersectionWall iw2 in new ArrayList(w1.intersectedWalls)) {
                        BaseWall w2 = foil.Document.FindBaseObjectByGuid(iw2.WallGuid) as BaseWall;
                        if (w2 != null) {
                            w1.RemoveFromIntersectedWalls(w2);
                            w2Location =
                                GetIntersectionLocationW1W2(w1, w2, true);
                            if (w2Location == IntersectionLocation.None) {
                                w2Location =
                                    GetIntersectionLocationW1W2(w1, w2, false);
                            }
                            if (w2Location == IntersectionLocation.None) {
                                w2Location = iw2.Location;
                            }
                            w1.AddToIntersectedWalls(w2, w2Location);
                        }
                    }
                }

            }

            // Locations are applied as Between, then Beginning, then End, and only after those are
            // the lengths applied.
            ApplyIntersections(w, IntersectionLocation.Between, affectedWalls);
            ApplyIntersections(w, IntersectionLocation.Beginning, affectedWalls);
            ApplyIntersections(w, IntersectionLocation.End, affectedWalls);
            ApplyIntersectionLengths(w, false, affectedWalls);

            // Every wall gathered in affectedWalls has its length adjusted before the final
            // update.
            foreach (BaseWall affw in affectedWalls) {
                affw.AdjustLength();
            }

            UpdateOneWall(w, foil, story, false, affectedWalls);

            // This path also returns true, so both paths report true.
            return true;
        }
    }
}
