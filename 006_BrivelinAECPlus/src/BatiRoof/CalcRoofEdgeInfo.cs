/*
 * Classifies every edge of the roof polygons in one or more layers and writes the result into each
 * edge's info: its neighbour edge, its neighbour surface, whether it is the active one of a pair,
 * and a numeric TypeID. Calc is the only public entry point and runs its passes in a fixed order.
 * First it wraps each surface and edge in A.EdgeMatchSurface and A.EdgeMatchEdge objects and
 * clears the old results. Next it pairs overlapping edges of different non-verge surfaces, then
 * falls back to edges lying on another surface, then to free edges, typing each case with
 * DetermineEdgeType. It then corrects types 1 and 2 against the section base line and, if enabled,
 * snaps paired endpoints together with AlignNeighbourEdges.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using GarmeZo;
using Brivelin.CyAEC.Elements.Roof;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// Holds the layers and the tolerances for one edge classification; the IsMatched flags and
    /// tolerance fields it uses are shared by every pass of Calc.
    /// </summary>
    public class CalcRoofEdgeInfo
    {
        /// <summary>
        /// これを超える角度は、計算対象外とする。
        /// </summary>
        private const double NOT_TARGET_ANGLE = 500;

        public double maxEdgeSpace = 0.00001;

        private List<GarmeZoStyle> roofLayerList;

        /// <summary>
        /// Calc resets this to 0.001 on every run. IsEdgeOnSurface uses it as the upper limit of
        /// its distance-to-plane tolerance.
        /// </summary>
        private double pointTolerance = 0.001;

        /// <summary>
        /// Calc resets this to 0.001 on every run. It serves as the tolerance passed to
        /// RayXYZ.LineAboutLine, as the end margin in IsOverlappingEdge, and as the endpoint
        /// distance limit in AlignNeighbourEdges.
        /// </summary>
        private double directionTolerance = 0.001;

        /// <summary>
        /// 辺が水平かどうかの判別に使われる勾配に関する閾値。
        /// </summary>
        private double gradientEpsilon = 0.005;

        /// <summary>
        /// 計算後に、対になる辺の端点を相手の面上に揃える。初期値ON（する）。
        /// </summary>
        public bool redevelopEdgeSpaces = true;

        /// <summary>
        /// Wraps a single layer in a new one-element list, so Calc treats both constructors the
        /// same way.
        /// </summary>
        public CalcRoofEdgeInfo( GarmeZoStyle layer)
        {            
            this.roofLayerList = new List<GarmeZoStyle>();
            roofLayerList.Add(layer);            
        }

        /// <summary>
        /// Keeps the caller's list object itself rather than a copy, so layers the caller adds or
        /// removes before Calc runs are seen by it.
        /// </summary>
        public CalcRoofEdgeInfo( List<GarmeZoStyle> roofLayerList)
        {            
            this.roofLayerList = roofLayerList;
        }

        /// <summary>
        /// GarmeZoEdge の<see cref="GarmeZoEdgeInfo.TypeID"/>、
        /// <see cref="GarmeZoEdgeInfo.NeighbourEdge"/>、
        /// <see cref="GarmeZoEdgeInfo.NeighbourSurface"/> を計算し、
        /// 設定する。
        /// </summary>
        /// <returns>正常に完了したらtrue。なんか異常終了したらfalse。</returns>
        public bool Calc()
        {
            try
            {
                // Both tolerances are forced back to 0.001 here, so any other values set on the
                // fields before Calc are not used.
                pointTolerance = 1 / 1000d;
                directionTolerance = 1 / 1000d;

                var platePN = new Vector3(0d, 0d, 1d);

                var blockList = new List<A.EdgeMatchSurface>();
                foreach (var roof in roofLayerList)
                {
                    var polyEnu = roof.GetRoofPolygons().GetEnumerator();
                    try
                    {
                        while (polyEnu.MoveNext())
                        {
                            var s = (GarmeZoSurface)polyEnu.Current;
                            // The crease matrix turns the local up axis into the surface's plane
                            // normal, and the result is left unnormalized; later methods normalize
                            // only its horizontal part where they need to.
                            var planePn = s.Crease.ComputeMatrix().MultNormalNotNormalize(platePN);
                            var bl = new A.EdgeMatchSurface(s.Crease.IsVerge, s, planePn);
                            foreach (RayXYZ edgeRay in s.GetEdges(true).Rays)
                            {
                                var edge = edgeRay.Tag as GarmeZoEdge;
                                // Clears the results of any earlier run, because the later passes
                                // treat TypeID 0 and a null neighbour as "not yet classified".
                                edge.Info.NeighbourEdge = null;
                                edge.Info.NeighbourSurface = null;
                                edge.Info.IsActive = false;
                                edge.Info.TypeID = 0;
                                // Each wrapper keeps the edge, its info, the ray along the edge
                                // and the owning block, so later steps can reach the surface's
                                // normal through Block.
                                bl.Edges.Add(new A.EdgeMatchEdge(edge, edge.Info, edgeRay, bl));
                            }
                            blockList.Add(bl);
                        }
                    }
                    finally
                    {
                        // Disposes the enumerator if it supports IDisposable, which is what a
                        // foreach loop would do; this happens even when reading a polygon throws.
                        var disposable = polyEnu as IDisposable;
                        if (disposable != null)
                        {
                            disposable.Dispose();
                        }
                    }
                }

                // 要素の設定
                var refItem = new List<A.EdgeMatchEdge>();
                foreach (var bl in blockList)
                {
                    // Verge surfaces are skipped both as the searching side here and as candidates
                    // below, so their edges keep TypeID 0 and no neighbour.
                    if (bl.IsVerge) continue;

                    foreach (var itemB in bl.Edges)
                    {
                        // An edge already paired earlier, as itemA of another block, is not
                        // searched again.
                        if (itemB.IsMatched) continue;
                        var done = false;
                        // itemB が属している EdgeMatchSurface は除く
                        foreach (var other in blockList)
                        {
                            // Once done is set, the remaining blocks are skipped; the break below
                            // only leaves the loop over the edges of one block.
                            if (!done && !bl.Equals(other) && !other.IsVerge)
                            {
                                foreach (var itemA in other.Edges)
                                {
                                    if (itemA.IsMatched) continue;
                                    if (IsOverlappingEdge(itemB, itemA))
                                    {
                                        done = true;

                                        // 向こうの面を記録する処理
                                        // itemB
                                        itemB.Info.NeighbourEdge = itemA.Edge;
                                        itemB.Info.NeighbourSurface = itemA.Info.ParentSurface;
                                        itemB.IsMatched = true;

                                        // itemA
                                        itemA.Info.NeighbourEdge = itemB.Edge;
                                        itemA.Info.NeighbourSurface = itemB.Info.ParentSurface;

                                        // 方向チェックとタイプチェック
                                        DetermineEdgeType(itemB, itemA);

                                        itemA.Info.TypeID = itemB.Info.TypeID;
                                        itemA.IsMatched = true;

                                        // 向こうの面の方向プロパティを持たせる
                                        itemB.MatchedRay = itemA.Ray;

                                        // 再計算用に
                                        refItem.Add(itemB);
                                        break;
                                    }
                                }
                            }
                        }
                        // Fallback: an edge with no overlapping partner may still lie inside
                        // another non-hole surface, such as an edge resting on a lower roof.
                        if (!done)
                        {
                            // 対になる辺が無い場合、他の面の上に乗っている辺かを調べる
                            if (itemB.Info.TypeID == 0)
                            {
                                foreach (var other in blockList)
                                {
                                    if (!bl.Equals(other) && (!other.IsVerge))
                                    {
                                        if (!other.Surface.IsHole && IsEdgeOnSurface(bl, other, itemB))
                                        {
                                            // コレ見つければ、処理終了でOK！
                                            itemB.Info.NeighbourSurface = other.Surface;
                                            // With no neighbour edge but a neighbour surface,
                                            // DetermineEdgeType gives type 10 if the edge is
                                            // horizontal and 9 if it slopes.
                                            DetermineEdgeType(itemB, null);
                                            done = true;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        if (!done)
                        {
                            // itemB は、向かいに別面が存在しない処理
                            if (itemB.Info.TypeID == 0)
                            {
                                // Here the neighbour surface is still null, so the edge becomes
                                // type 1 or 4, or 11 on a hole. A vertical edge makes
                                // DetermineEdgeType return early and keeps TypeID 0.
                                DetermineEdgeType(itemB, null);
                                if (itemB.Info.TypeID != 0)
                                {
                                    // A type-11 edge is left unmatched, so an edge of a block
                                    // handled later can still pair with it and overwrite its
                                    // neighbour data and type.
                                    if (itemB.Info.TypeID != 11)
                                    {
                                        itemB.IsMatched = true;
                                    }
                                }
                            }
                        }
                    }
                }

                // 面の基準線の方向と辺の傾斜方向を比べて、タイプ1とタイプ2を補正する。
                foreach (var bl in blockList)
                {
                    if (bl.IsVerge) continue;

                    // GetBaseLine returns null on failure; the access to line.p2 then throws and
                    // the outer catch makes Calc return false.
                    var line = GetBaseLine(bl.Surface);
                    var dirTemp = line.p2 - line.p1;
                    dirTemp.Normalize();
                    foreach (var itemB in bl.Edges)
                    {
                        // Only the direction in plan is compared. The base line is a normalized 2D
                        // vector, while the edge's vector is the xy part of its normalized 3D
                        // direction, so the ±0.01 margins ignore nearly perpendicular edges.
                        switch (itemB.Info.TypeID)
                        {
                            default:
                                break;
                            case 1:
                                var vectA = new Vector2(Vector3.Normalize(itemB.Ray.Dir));
                                // A horizontal free edge whose direction runs against the base
                                // line becomes type 3. For example, a base line along +x and an
                                // edge along −x give a dot product of −1.
                                if (dirTemp.DotProduct(vectA) < -0.01)
                                {
                                    itemB.Info.TypeID = 3;
                                }
                                break;
                            case 2:
                                var vectB = new Vector2(Vector3.Normalize(itemB.Ray.Dir));
                                // A paired horizontal edge of type 2 that runs with the base line
                                // becomes type 8.
                                if (dirTemp.DotProduct(vectB) > 0.01)
                                {
                                    itemB.Info.TypeID = 8;
                                }
                                break;
                        }
                    }
                }


                if (redevelopEdgeSpaces)
                {
                    // 対になる辺の端点を相手の面上に揃える。
                    AlignNeighbourEdges(refItem);
                }

                return true;
            }
            catch (Exception ex)
            {
                // Any failure in the passes above is logged with its stack trace only and reported
                // as false; the edge info may by then be partly written.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }


        /// <summary>
        /// 対になる辺の端点が相手の面上にあれば、その座標に揃える。
        /// </summary>
        /// <param name="list">A.LLのIList</param>
        private void AlignNeighbourEdges(IList<A.EdgeMatchEdge> list)
        {
            // This is much tighter than pointTolerance, so points are only moved onto a plane they
            // already lie on within about 1e-7.
            double stateTolerance = 0.0000001;

            foreach (var ll in list)
            {
                // Each pair has its own try, so an exception on one pair is discarded and the
                // remaining pairs are still processed.
                try
                {
                    RayXYZ line = ll.Ray;
                    RayXYZ refLine = ll.MatchedRay;
                    double lambda = 0;
                    double refLambda = 0;

                    // Only pairs whose rays LineAboutLine reports as lying along each other are
                    // considered, and then only when the reported refLambda is positive.
                    if (RayXYZ.LineAboutLine(line, refLine, directionTolerance, ref lambda, ref refLambda))
                    {
                        if (refLambda > 0.0000000001)
                        {
                            var pt1 = ll.Edge;
                            var pt2 = ll.Edge.NextEdge;

                            var pt3 = ll.Info.NeighbourEdge;
                            var pt4 = ll.Info.NeighbourEdge.NextEdge;

                            // The ends are expected to be crossed: this edge's start meets the
                            // neighbour's end and its end meets the neighbour's start, as happens
                            // with two faces that share a ridge.
                            if (pt1.GetDistanceTo(pt4) < directionTolerance)
                            {
                                if (pt2.GetDistanceTo(pt3) < directionTolerance)
                                {
                                    var fLine = new Line3(pt4, pt3);
                                    var fPlane = ((Poly3)ll.Edge.Info.ParentSurface).GetPolygonPlane();
                                    var dist1 = fPlane.GetDistance(fLine.p1);
                                    var dist2 = fPlane.GetDistance(fLine.p2);

                                    // The neighbour's points are copied onto this edge's vertices
                                    // in place only when both lie on this edge's own surface
                                    // plane. Otherwise the check is repeated the other way round
                                    // below.
                                    if (System.Math.Abs(dist1) < stateTolerance)
                                    {
                                        if (System.Math.Abs(dist2) < stateTolerance)
                                        {
                                            pt1.CopyValuesFrom(fLine.p1);
                                            pt2.CopyValuesFrom(fLine.p2);
                                            continue;
                                        }
                                    }
                                    fLine = new Line3(pt2, pt1);
                                    fPlane = ((Poly3)ll.Edge.Info.NeighbourSurface).GetPolygonPlane();
                                    dist1 = fPlane.GetDistance(fLine.p1);
                                    dist2 = fPlane.GetDistance(fLine.p2);

                                    if (System.Math.Abs(dist1) < stateTolerance)
                                    {
                                        if (System.Math.Abs(dist2) < stateTolerance)
                                        {
                                            // The copy goes into the neighbour's vertex objects,
                                            // so the neighbour surface's own polygon changes.
                                            pt3.CopyValuesFrom(fLine.p1);
                                            pt4.CopyValuesFrom(fLine.p2);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// 対になる辺のうち、長い方を有効にする。
        /// </summary>
        private void SetActiveEdge(A.EdgeMatchEdge l1, A.EdgeMatchEdge l2)
        {
            if (l1 != null)
            {
                if (l2 != null)
                {
                    // Compares squared lengths with a small allowance, so near ties favour l1. For
                    // example, 4 against 4.000005 gives 4 > 3.999995, so l1 becomes active.
                    if (l1.Ray.Dir.LengthSquared > l2.Ray.Dir.LengthSquared - 0.00001)
                    {
                        l1.Info.IsActive = true;
                        l2.Info.IsActive = false;
                    }
                    else
                    {
                        l1.Info.IsActive = false;
                        l2.Info.IsActive = true;
                    }
                    return;
                }
            }
            // With l2 null, l1 is always made active.
            if (l1 != null)
            {
                l1.Info.IsActive = true;
            }
        }

        /// <summary>
        /// 点が多角形の内部にあり、辺の上に無いかを調べる。
        /// </summary>
        /// <param name="list"></param>
        /// <param name="v"></param>
        /// <returns></returns>
        private bool IsPointStrictlyInside(Poly2 list, Vector2 v)
        {
            // The polygon's own inside test runs first; the loop below then rejects points lying
            // on any side.
            if (!list.IsPointInside(v, false, false))
            {
                return false;
            }
            else
            {
                for (int i = 0; i < list.Points.Count; i++)
                {
                    //点vが辺の線上にあるか調べる
                    if (i == list.Points.Count - 1)
                    {
                        Vector2 val1 = list.Points[i];
                        Vector2 val2 = list.Points[0];
                        if (v.OnLineSegment(val1, val2))
                        {
                            return false;
                        }
                    }
                    else
                    {
                        if (v.OnLineSegment(list.Points[i], list.Points[i + 1]))
                        {
                            return false;
                        }
                    }
                }

                return true;
            }

        }


        /// <summary>
        /// Decides whether edge l lies on otherBlock's surface. Both endpoints must lie near that
        /// surface's plane, and then a point of the edge must lie strictly inside the surface's
        /// outline.
        /// </summary>
        private bool IsEdgeOnSurface(A.EdgeMatchSurface ownBlock, A.EdgeMatchSurface otherBlock, A.EdgeMatchEdge l)
        {
            Vector3 pt1 = new Vector3((Vector3)(l.Edge));
            Vector3 pt2 = l.Edge.P2;
            PlanePN iPlane = new PlanePN(((Poly3)(otherBlock.Surface)).Points[0].Clone() as Vector3, otherBlock.PlaneNormal.Clone() as Vector3);

            // The tolerance shrinks for short edges. A 1.0 edge gets 0.001, while a 0.0015 edge
            // gets 0.0005, so a short edge is not counted as lying on a plane it only touches.
            double dis = Util.Min(pointTolerance, 0.333 * pt1.GetDistanceTo(pt2));

            if (iPlane.DistanceToPointAbs(pt1) > dis)
            { return false; }

            if (iPlane.DistanceToPointAbs(pt2) > dis)
            { return false; }

            // The inside test works on the 2D form of the surface's points, with the edge's x and
            // y taken the same way.
            Poly2 list = new Poly2((Poly3)otherBlock.Surface);
            bool ret = IsPointStrictlyInside(list, new Vector2(pt1.x, pt1.y));

            // If the start is strictly inside, the end decides. Otherwise the midpoint decides, so
            // an edge that starts on the outline can still count.
            if (ret)
            {
                ret = IsPointStrictlyInside(list, new Vector2(pt2.x, pt2.y));
            }
            else
            {
                ret = IsPointStrictlyInside(list, new Vector2(0.5 * (pt1.x + pt2.x), 0.5 * (pt1.y + pt2.y)));
            }

            return ret;
        }

        /// <summary>
        /// Any exception while reading the crease's parent section is logged and turned into a null
        /// result.
        /// </summary>
        private Line2 GetBaseLine(GarmeZoSurface p)
        {
            try
            {
                return p.Crease.ParentSection.BaseLine;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }



        /// <summary>
        /// Two edges overlap when their rays lie along each other and itemB's endpoints, projected
        /// onto itemA, are not both past itemA's end or both before its start.
        /// </summary>
        private bool IsOverlappingEdge(A.EdgeMatchEdge itemA, A.EdgeMatchEdge itemB)
        {
            double acos = 0;

            bool check = RayXYZ.LineAboutLine(itemA.Ray, itemB.Ray, directionTolerance, ref acos);

            if (check)
            {
                // The limits below treat a and b as positions along itemA measured from its origin
                // and compared with its length.
                var a = RayXYZ.GetLambdaPlumb(itemA.Ray, itemB.Ray.Org);
                var b = RayXYZ.GetLambdaPlumb(itemA.Ray, itemB.Ray.End);
                var min = itemA.Ray.Dir.Length - directionTolerance;
                // Example: itemA has length 2 and itemB projects to 2.5 and 3. Both exceed 1.999,
                // so the edges only touch or lie apart. Projections of 1 and 3 give true, and so
                // does an itemB that covers itemA from −1 to 3.
                if (a > min && b > min)
                {
                    return false;       // 共線状態、合致せず！
                }
                if (a < directionTolerance && b < directionTolerance)
                {
                    return false;       // 共線状態、合致せず！
                }
                return true;            // 共線状態、合致！
            }
            else
            {
                return false;           // 共線状態では無い。合致せず！
            }
        }


        /// <summary>
        /// Compares only the plan directions of the two plane normals, and the parameter shadows
        /// the field of the same name. A nearly horizontal plane, whose normal has almost no
        /// horizontal part, always gives false.
        /// </summary>
        private bool IsSameDirection(A.EdgeMatchSurface first, A.EdgeMatchSurface second, double pointTolerance)
        {
            try
            {
                Vector3 normalA = first.PlaneNormal.Clone() as Vector3;
                Vector3 normalB = second.PlaneNormal.Clone() as Vector3;

                // The horizontal part of each normal is scaled to unit length, so the slope of the
                // surfaces does not matter, only the way they face.
                double n = Util.Sqrt(normalA.x * normalA.x + normalA.y * normalA.y);
                if (n < pointTolerance) return false;
                normalA.x /= n;
                normalA.y /= n;
                n = Util.Sqrt(normalB.x * normalB.x + normalB.y * normalB.y);
                if (n < pointTolerance) return false;
                normalB.x /= n;
                normalB.y /= n;
                if (Util.Abs(normalA.x - normalB.x) < pointTolerance)
                {
                    if (Util.Abs(normalA.y - normalB.y) < pointTolerance)
                    {
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Returns the angle between the two faces along edge l1 in degrees, or NOT_TARGET_ANGLE
        /// (500) when it cannot be measured: a flat face, a surface with fewer than 3 points, or a
        /// vertical edge.
        /// </summary>
        private double determineGableEaveAngle(A.EdgeMatchEdge l1, A.EdgeMatchEdge l2)
        {
            GarmeZoSurface sf1 = l1.Info.ParentSurface;
            GarmeZoSurface sf2 = l2.Info.ParentSurface;

            Vector3 midPoint1 = l1.Block.PlaneNormal.Clone() as Vector3;
            Vector3 midPoint2 = l2.Block.PlaneNormal.Clone() as Vector3;
            if (Util.Sqrt(midPoint1.x * midPoint1.x + midPoint1.y * midPoint1.y) < 0.00001) return NOT_TARGET_ANGLE;
            // Converts the normal's plan direction to a bearing turned by 90°. Atan2 gives −180 to
            // 180, so the result after the single +360 lies in [0, 360). For example, a normal of
            // (0, −1) gives −90 + 90 = 0.
            double hAngle1 = Util.Atan2(midPoint1.y, midPoint1.x) * 180 / System.Math.PI + 90;
            if (hAngle1 < 0) hAngle1 += 360;

            if (Util.Sqrt(midPoint2.x * midPoint2.x + midPoint2.y * midPoint2.y) < 0.00001) return NOT_TARGET_ANGLE;
            double hAngle2 = Util.Atan2(midPoint2.y, midPoint2.x) * 180 / System.Math.PI + 90;
            if (hAngle2 < 0) hAngle2 += 360;

            if (((Poly3)sf1).Points.Count < 3) return NOT_TARGET_ANGLE;
            if (((Poly3)sf2).Points.Count < 3) return NOT_TARGET_ANGLE;

            Vector3 pt1 = new Vector3((Vector3)l1.Edge);
            Vector3 pt2 = l1.Edge.P2;

            // The endpoints are ordered from lower to higher z, which fixes the edge's direction
            // and so which side counts as left in the local frame.
            if (pt1.z > pt2.z + 0.00001)
            {
                var pt0 = pt1;
                pt1 = pt2;
                pt2 = pt0;
            }

            double dx = pt2.x - pt1.x;
            double dy = pt2.y - pt1.y;
            double s3d = Util.Sqrt(dx * dx + dy * dy);
            if (s3d < 0.00001) return NOT_TARGET_ANGLE;
            double angle = Util.Atan2(dy, dx);
            // mat2D combines the rotation by the edge's plan angle with the move to pt1; it is
            // used to map test points given in the edge's local frame into plan.
            Matrix34 mat2D = Matrix34.RotationZ(Util.Cos(-angle), Util.Sin(-angle));
            Matrix34 mat3D = Matrix34.Translation(pt1.x, pt1.y, 0);
            mat2D *= mat3D;
            Poly2 poly2 = new Poly2((Poly3)sf1);
            // The first test point lies halfway along the edge and 0.02 to the side, with the
            // offset flipped for holes. If it falls inside sf1, the surface lies on that side.
            Vector3 testPt2 = new Vector3(s3d / 2, 0.02, 0);
            if (sf1.IsHole) testPt2.y *= -1;
            testPt2 = mat2D.MultPoint(testPt2);
            int point1In = -1;
            Vector2 testPt = new Vector2(testPt2.x, testPt2.y);
            if (poly2.IsPointInside(testPt))
            {
                point1In = 1;
            }
            else
            {
                // The second test point lies at a fifth of the length on the opposite side. If
                // neither point is inside, the angle cannot be measured.
                testPt2.x = s3d / 5;
                testPt2.y = -0.02;
                if (sf1.IsHole) testPt2.y *= -1;
                testPt2 = mat2D.MultPoint(testPt2);
                testPt = new Vector2(testPt2.x, testPt2.y);
                if (poly2.IsPointInside(testPt))
                {
                    point1In = 0;
                }
            }
            if (point1In < 0) return NOT_TARGET_ANGLE;
            double deltaAngle = 0;
            // When the surface lies on the second side, the bearing difference is shifted by 180°
            // so that both cases are measured alike.
            if (point1In == 1)
            {
                deltaAngle = hAngle2 - hAngle1;
            }
            else
            {
                deltaAngle = hAngle2 - hAngle1 - 180;
            }
            if (Util.Abs(deltaAngle) < 0.00001)	deltaAngle = 0;
            // Only one +360 is applied. This is enough because the bearings are in [0, 360), so a
            // difference of −90 becomes 270 and a difference of −180 becomes 180.
            if (deltaAngle < -0.00001) deltaAngle += 360;
            double dsin = Util.Sin(deltaAngle * System.Math.PI / 180);
            // The sine of the bearing difference chooses the sign. If the faces point the same or
            // opposite ways (|sin| < 0.001), or the sine is negative, the result is π plus the
            // plane angle; otherwise it is π minus it.
            if (Util.Abs(dsin) < 0.001)
            {
                angle = System.Math.PI + ToolMath.BatiRoof_GetAnglePlanePlane(midPoint1, midPoint2);
            }
            else if (dsin > 0.00001)
            {
                angle = System.Math.PI - ToolMath.BatiRoof_GetAnglePlanePlane(midPoint1, midPoint2);
            }
            else
            {
                angle = System.Math.PI + ToolMath.BatiRoof_GetAnglePlanePlane(midPoint1, midPoint2);
            }

            return angle * 180 / System.Math.PI;
        }

        /// <summary>
        /// 辺の傾斜と隣接面から、辺のタイプを判定して設定する。
        /// </summary>
        /// <param name="l1"></param>
        /// <param name="l2"></param>
        /// <returns></returns>
        private bool DetermineEdgeType(A.EdgeMatchEdge l1, A.EdgeMatchEdge l2)
        {
            // The active flag is set before any early return, so even a vertical edge is marked
            // active.
            SetActiveEdge(l1, l2);

            GarmeZoSurface sf1 = l1.Info.ParentSurface;
            Vector3 dir = l1.Ray.Dir;
            double nz = Util.Sqrt(dir.x * dir.x + dir.y * dir.y);
            if (nz < 0.00000001) return false;
            // dd is the slope, rise over plan run. A direction of (3, 4, 0.01) gives 0.01 / 5 =
            // 0.002, below gradientEpsilon, so it counts as horizontal.
            double dd = dir.z / nz;
            double accTol = gradientEpsilon;

            // This branch is only reached with a partner edge from the pairing pass, so l2 is not
            // null here.
            if (l1.Info.NeighbourSurface != null && l1.Info.NeighbourEdge != null)
            {
                if (!sf1.Equals(l1.Info.NeighbourSurface))
                {
                    var sf2 = l2.Info.ParentSurface;
                    // A horizontal shared edge is type 5 when both faces point the same way in
                    // plan, and type 2 otherwise.
                    if (Util.Abs(dd) < accTol)
                    {
                        // 隣接面あり・水平・合せ軒状態だけど、面の形状が水平な辺で構成されていない
                        if (IsSameDirection(l1.Block, l2.Block, 0.0001) == false)
                        {
                            l1.Info.TypeID = 2;
                        }
                        else
                        {
                            // 合せ軒
                            l1.Info.TypeID = 5;
                        }
                    }
                    else
                    {
                        // 隣接面有り
                        l1.Info.TypeID = 6;
                        // 方向を計算してのタイプ指定
                        double ang = determineGableEaveAngle(l1, l2);

                        // A sloped shared edge stays type 6 unless a valid angle (below 499) has a
                        // negative sine, that is, lies between 180° and 360°; then it becomes type
                        // 8.
                        if ((ang < NOT_TARGET_ANGLE - 1) && (Util.Sin(ang * System.Math.PI / 180) < 0))
                        {
                            l1.Info.TypeID = 8;
                        }
                    }
                    return true;
                }
            }


            // Without a neighbour surface, an outer surface's edge becomes type 1 if horizontal or
            // 4 if sloped, and any hole edge becomes type 11.
            if (l1.Info.NeighbourSurface == null)
            {
                // 隣接面無し
                if (Util.Abs(dd) < accTol)
                {
                    if (!sf1.IsHole)
                    {
                        // 水平ケラバ分
                        l1.Info.TypeID = 1;
                    }
                    else
                    {
                        l1.Info.TypeID = 11;
                    }
                }
                else
                {
                    if (!sf1.IsHole)
                    {
                        l1.Info.TypeID = 4;
                    }
                    else
                    {
                        l1.Info.TypeID = 11;
                    }
                }
            }
            else
            {
                // A neighbour surface without a neighbour edge comes from IsEdgeOnSurface and
                // gives type 10 if horizontal or 9 if sloped. This branch also catches a partner
                // edge that sits on its own surface.
                if (Util.Abs(dd) < accTol)
                {
                    l1.Info.TypeID = 10;
                }
                else
                {
                    l1.Info.TypeID = 9;
                }
            }
            return true;
        }
    }
}
