/*
 * Replaces a single anchor point with a full discretized axis-aligned ellipse. The anchor is the
 * minimum corner of the ellipse's box, so the center is the anchor plus (radiusX, radiusY).
 * AddBounds emits that box as four corners, 2*radiusX wide and 2*radiusY high, without sampling.
 * Both methods return false unless the list holds exactly one point, so this element can only
 * start a path. Scale multiplies each radius by its own factor.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathEllipse: PathElement, ISerializable {
    public const int defaultSegmentCount = 32;

    /// <summary>
    /// Half of the box width.
    /// </summary>
    private double radiusX;
    /// <summary>
    /// Half of the box height.
    /// </summary>
    private double radiusY;
    /// <summary>
    /// Segment count passed to Ellipse2.Discretize.
    /// </summary>
    private int segmentCount;

    public PathEllipse(double radiusX, double radiusY) {
      this.radiusX = radiusX;
      this.radiusY = radiusY;
      segmentCount = defaultSegmentCount;
    }

    public PathEllipse(double radiusX, double radiusY, int numberOfSegments) {
      this.radiusX = radiusX;
      this.radiusY = radiusY;
      segmentCount = numberOfSegments;
    }

    public PathEllipse(PathEllipse source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      radiusX = source.radiusX;
      radiusY = source.radiusY;
      segmentCount = source.segmentCount;
    }

    protected PathEllipse(SerializationInfo info, StreamingContext context) {
      radiusX = (double)info.GetValue(Resources.RadiusXMemberName, typeof(double));
      radiusY = (double)info.GetValue(Resources.RadiusYMemberName, typeof(double));
      segmentCount = (int)info.GetValue(Resources.SegmentCountMemberName, typeof(int));
    }
    
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.RadiusXMemberName, radiusX);
      info.AddValue(Resources.RadiusYMemberName, radiusY);
      info.AddValue(Resources.SegmentCountMemberName, segmentCount);
    }

    public override object Clone() {
      return new PathEllipse(this);
    }

    /// <summary>
    /// The only point, the anchor, is removed and replaced by the samples. Example: anchor (0, 0)
    /// with radii 3 and 1 gives center (3, 1), so the ellipse spans x 0..6 and y 0..2.
    /// </summary>
    public override bool AddPoints(Vector2List points) {
      if(points.Count != 1) {
        return false;
      }
      Vector2 p = new Vector2(points[0]);
      points.RemoveAt(0);
      Ellipse2 ellipse = new Ellipse2(new Vector2(p.x + radiusX, p.y + radiusY), radiusX, radiusY);
      Poly2 poly = ellipse.Discretize(segmentCount);
      // A closing sample equal to the first is dropped, so the outline lists each point once.
      if(poly.Points[0].NearEqual(poly.Points[poly.Points.Count - 1])) {
        poly.Points.RemoveAt(poly.Points.Count - 1);
      }
      points.AddRange(poly.Points);
      return true;
    }

    /// <summary>
    /// The anchor stays in the list as the first corner. Example: anchor (0, 0) with radii 3 and 1
    /// adds (6, 0), (6, 2) and (0, 2). The contour is checked for null but not otherwise used.
    /// </summary>
    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count != 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      points.Add(new Vector2(p.x + 2.0 * radiusX, p.y));
      points.Add(new Vector2(p.x + 2.0 * radiusX, p.y + 2.0 * radiusY));
      points.Add(new Vector2(p.x, p.y + 2.0 * radiusY));
      return true;
    }

    public override void Scale(double sx, double sy) {
      radiusX *= sx;
      radiusY *= sy;
    }
  } // class PathEllipse
} // namespace Brivelin.CyMath.Geo2D
