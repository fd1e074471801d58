/*
 * Appends an arc of a circle or of a rotated ellipse to a shared point list, continuing from the
 * list's last point. Each constructor sets exactly one of circle or ellipse and leaves the other
 * null. AddPoints moves that shape's center so the point at startAngle lands on the current end
 * point, discretizes the sweep and appends the samples after the first. AddBounds runs AddPoints
 * on a scratch list to get the arc's box, then emits the box corners not inside the path contour,
 * followed by the arc end. Scale turns a circle into an unrotated ellipse when the two factors
 * differ.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathArc: PathElement, ISerializable {
    /// <summary>
    /// Segment count used when a constructor is given none.
    /// </summary>
    public const int defaultSegmentCount = 32;

    /// <summary>
    /// Set for a circular arc and null for an elliptical one. Its center is overwritten on every
    /// AddPoints call, so only the radius carries over between calls.
    /// </summary>
    private Circle2 circle;
    /// <summary>
    /// Set for an elliptical arc and null for a circular one. AddPoints recomputes its center each
    /// time from the current point.
    /// </summary>
    private Ellipse2 ellipse;
    /// <summary>
    /// Angle on the shape where the arc begins. It fixes where the shape is placed relative to the
    /// current point.
    /// </summary>
    private double startAngle;
    /// <summary>
    /// Extent of the arc from startAngle, handed to Discretize together with segmentCount.
    /// </summary>
    private double sweepAngle;
    private int segmentCount;

    public PathArc(double radius, double startAngle, double sweepAngle) {
      circle = new Circle2(new Vector2(), radius);
      ellipse = null;
      this.startAngle = startAngle;
      this.sweepAngle = sweepAngle;
      segmentCount = defaultSegmentCount;
    }

    public PathArc(double radius, double startAngle, double sweepAngle, int numberOfSegments) {
      circle = new Circle2(new Vector2(), radius);
      ellipse = null;
      this.startAngle = startAngle;
      this.sweepAngle = sweepAngle;
      segmentCount = numberOfSegments;
    }

    /// <summary>
    /// Elliptical variant: angle is the ellipse's own rotation, while startAngle and sweepAngle are
    /// measured on the ellipse.
    /// </summary>
    public PathArc(double radiusX, double radiusY, double angle, double startAngle, double sweepAngle) {
      circle = null;
      ellipse = new Ellipse2(new Vector2(), radiusX, radiusY, angle);
      this.startAngle = startAngle;
      this.sweepAngle = sweepAngle;
      segmentCount = defaultSegmentCount;
    }

    public PathArc(double radiusX, double radiusY, double angle, double startAngle, double sweepAngle, int numberOfSegments) {
      circle = null;
      ellipse = new Ellipse2(new Vector2(), radiusX, radiusY, angle);
      this.startAngle = startAngle;
      this.sweepAngle = sweepAngle;
      segmentCount = numberOfSegments;
    }

    /// <summary>
    /// Builds new Circle2 or Ellipse2 objects from the source's and keeps null for whichever shape
    /// the source lacks.
    /// </summary>
    public PathArc(PathArc source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      circle = (source.circle != null) ? new Circle2(source.circle) : null;
      ellipse = (source.ellipse != null) ? new Ellipse2(source.ellipse) : null;
      startAngle = source.startAngle;
      sweepAngle = source.sweepAngle;
      segmentCount = source.segmentCount;
    }

    /// <summary>
    /// Reads the same member names GetObjectData writes, including the null entry for the absent
    /// shape.
    /// </summary>
    protected PathArc(SerializationInfo info, StreamingContext context) {
      circle = (Circle2)info.GetValue(Resources.CircleMemberName, typeof(Circle2));
      ellipse = (Ellipse2)info.GetValue(Resources.EllipseMemberName, typeof(Ellipse2));
      startAngle = (double)info.GetValue(Resources.StartAngleMemberName, typeof(double));
      sweepAngle = (double)info.GetValue(Resources.SweepAngleMemberName, typeof(double));
      segmentCount = (int)info.GetValue(Resources.SegmentCountMemberName, typeof(int));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.CircleMemberName, circle);
      info.AddValue(Resources.EllipseMemberName, ellipse);
      info.AddValue(Resources.StartAngleMemberName, startAngle);
      info.AddValue(Resources.SweepAngleMemberName, sweepAngle);
      info.AddValue(Resources.SegmentCountMemberName, segmentCount);
    }

    public override object Clone() {
      return new PathArc(this);
    }

    public override bool AddPoints(Vector2List points) {
      if(points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      if(circle != null) {
        // The center sits one radius from p, opposite the startAngle direction, so center +
        // radius*(cos, sin)(startAngle) equals p. Example: p (5, 0), radius 2 and startAngle 0
        // give center (3, 0).
        circle.Center.x = p.x - Util.Cos(startAngle) * circle.Radius;
        circle.Center.y = p.y - Util.Sin(startAngle) * circle.Radius;
        Poly2 poly = circle.Discretize(segmentCount, startAngle, sweepAngle);
        // Sample 0 is the arc start, which coincides with p. Starting at 1 keeps the joint point
        // from being listed twice.
        for(int i = 1; i < poly.Points.Count; ++i) {
          points.Add(poly.Points[i]);
        }
      } else if(ellipse != null) {
        // The point at startAngle is first taken relative to the center in the unrotated frame and
        // negated, then rotated by the ellipse angle. Translating that offset by the current point gives
        // the center that puts the arc start on p. Rotate must run before Translate.
        ellipse.Center.x = -Util.Cos(startAngle) * ellipse.RadiusX;
        ellipse.Center.y = -Util.Sin(startAngle) * ellipse.RadiusY;
        ellipse.Center.Rotate(ellipse.Angle);
        ellipse.Center.Translate(p);
        Poly2 poly = ellipse.Discretize(segmentCount, startAngle, sweepAngle);
        for(int i = 1; i < poly.Points.Count; ++i) {
          points.Add(poly.Points[i]);
        }
      }
      // Also returns true when neither shape is set, in which case nothing is appended.
      return true;
    }

    /// <summary>
    /// Needs a contour and a current point. The arc is sampled into a scratch list seeded with p,
    /// so the caller's list receives only the bounds output.
    /// </summary>
    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      Vector2List pts = new Vector2List();
      pts.Add(new Vector2(p));
      AddPoints(pts);
      // Box of the start point and every arc sample.
      BBox2 bb = pts.GetBBox();
      Vector2List bounds = new Vector2List();
      int i0 = bounds.Add(bb.min);
      bounds.Add(new Vector2(bb.min.x, bb.max.y));
      int i2 = bounds.Add(bb.max);
      bounds.Add(new Vector2(bb.max.x, bb.min.y));
      // Corners that IsPointInside reports as inside are collected first and removed in a second
      // pass, after the enumeration ends.
      Vector2List dup = new Vector2List();
      foreach(Vector2 v in bounds) {
        if(pathContour.IsPointInside(v, true, true)) {
          dup.Add(v);
        }
      }
      foreach(Vector2 v in dup) {
        bounds.Remove(v);
      }
      // The remaining corners are ordered by VectorDistanceComparer relative to p before being
      // appended.
      bounds.Sort(new VectorDistanceComparer(p));
      foreach(Vector2 v in bounds) {
        points.Add(v);
      }
      // Ends on the arc's last sample, so the next element continues from the same point AddPoints
      // would have left.
      points.Add(new Vector2(pts[pts.Count - 1]));
      return true;
    }

    /// <summary>
    /// Ellipse radii scale independently. A circle stays a circle under near-equal factors.
    /// Otherwise it becomes an ellipse with angle 0, e.g. radius 2 scaled by (2, 3) gives radii 4
    /// and 6.
    /// </summary>
    public override void Scale(double sx, double sy) {
      if(ellipse != null) {
        ellipse.RadiusX *= sx;
        ellipse.RadiusY *= sy;
      } else if(circle != null) {
        if(Util.NearEqual(sx, sy)) {
          circle.Radius *= sx;
        } else {
          ellipse = new Ellipse2(circle.Center, circle.Radius * sx, circle.Radius * sy, 0);
          circle = null;
        }
      }
    }
  } // class PathArc
} // namespace Brivelin.CyMath.Geo2D
