/*
 * Replaces a single anchor point with a full discretized circle. The anchor is the minimum corner
 * of the circle's box, so the center is the anchor plus (radius, radius). AddBounds emits that 2r
 * by 2r box as four corners without sampling the circle. Both methods return false unless the list
 * holds exactly one point, so this element can only start a path.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathCircle: PathElement, ISerializable {
    public const int defaultSegmentCount = 32;
    
    private double radius;
    /// <summary>
    /// Segment count passed to Circle2.Discretize.
    /// </summary>
    private int segmentCount;

    public PathCircle(double radius) {
      this.radius = radius;
      segmentCount = defaultSegmentCount;
    }

    public PathCircle(double radius, int numberOfSegments) {
      this.radius = radius;
      segmentCount = numberOfSegments;
    }

    public PathCircle(PathCircle source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      radius = source.radius;
      segmentCount = source.segmentCount;
    }

    protected PathCircle(SerializationInfo info, StreamingContext context) {
      radius = (double)info.GetValue(Resources.RadiusMemberName, typeof(double));
      segmentCount = (int)info.GetValue(Resources.SegmentCountMemberName, typeof(int));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.RadiusMemberName, radius);
      info.AddValue(Resources.SegmentCountMemberName, segmentCount);
    }

    public override object Clone() {
      return new PathCircle(this);
    }

    /// <summary>
    /// The only point, the anchor, is removed and replaced by the circle's samples. Example: anchor
    /// (0, 0) with radius 1 gives center (1, 1), so the samples span 0..2 on both axes.
    /// </summary>
    public override bool AddPoints(Vector2List points) {
      if(points.Count != 1) {
        return false;
      }
      Vector2 p = new Vector2(points[0]);
      points.RemoveAt(0);
      Circle2 circle = new Circle2(new Vector2(p.x + radius, p.y + radius), radius);
      Poly2 poly = circle.Discretize(segmentCount);
      // A closing sample equal to the first is dropped, so the outline does not list its start
      // point twice.
      if(poly.Points[0].NearEqual(poly.Points[poly.Points.Count - 1])) {
        poly.Points.RemoveAt(poly.Points.Count - 1);
      }
      points.AddRange(poly.Points);
      return true;
    }

    /// <summary>
    /// The anchor stays in the list as the first corner. Example: anchor (0, 0) with radius 1 adds
    /// (2, 0), (2, 2) and (0, 2). The contour is checked for null but not otherwise used.
    /// </summary>
    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count != 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      points.Add(new Vector2(p.x + 2.0 * radius, p.y));
      points.Add(new Vector2(p.x + 2.0 * radius, p.y + 2.0 * radius));
      points.Add(new Vector2(p.x, p.y + 2.0 * radius));
      return true;
    }

    public override void Scale(double sx, double sy) {
      radius *= sx;
    }
  } // class PathCircle
} // namespace Brivelin.CyMath.Geo2D
