/*
 * Appends a stored polygon's shape to the point list, shifted so that its first vertex lands on
 * the list's last point. The constructor stores a clone of the given polygon, and Scale edits the
 * stored vertices in place. For a closed polygon AddBounds adds a box of the polygon's size with p
 * as its first corner. For an open one it adds the box corners not inside the contour, in
 * VectorDistanceComparer order, and then the shifted last vertex.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathPoly: PathElement, ISerializable {
    private readonly Poly2 polygon;

    public PathPoly(Poly2 polygon) {
      this.polygon = (Poly2)polygon.Clone();
    }

    public PathPoly(PathPoly source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      this.polygon = (Poly2)source.polygon.Clone();
    }

    protected PathPoly(SerializationInfo info, StreamingContext context) {
      polygon = (Poly2)info.GetValue(Resources.PolygonMemberName, typeof(Poly2));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.PolygonMemberName, polygon);
    }

    public override object Clone() {
      return new PathPoly(this);
    }

    public override bool AddPoints(Vector2List points) {
      if(points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      // Vertex 0 maps onto p and is skipped, and vertex i is placed at p + (v[i] - v[0]). Example:
      // p (10, 0) with vertices (1, 1) and (3, 1) adds (12, 0).
      for(int i = 1; i < polygon.PointCount; ++i) {
        points.Add(new Vector2(p.x + (polygon[i].x - polygon[0].x), p.y
            + (polygon[i].y - polygon[0].y)));
      }
      return true;
    }

    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      BBox2 bb = polygon.GetBBox();
      // A closed polygon gets a box of the polygon's width and height with p as its first corner.
      if(polygon.Closed) {
        points.Add(new Vector2(p.x + bb.Width, p.y));
        points.Add(new Vector2(p.x + bb.Width, p.y + bb.Height));
        points.Add(new Vector2(p.x, p.y + bb.Height));
      } else {
        Vector2List bounds = new Vector2List();
        int i0 = bounds.Add(bb.min);
        bounds.Add(new Vector2(bb.min.x, bb.max.y));
        int i2 = bounds.Add(bb.max);
        bounds.Add(new Vector2(bb.max.x, bb.min.y));
        // Corners that IsPointInside reports as inside are collected, then removed in a second
        // pass. The rest are sorted relative to p.
        Vector2List dup = new Vector2List();
        foreach(Vector2 v in bounds) {
          if(pathContour.IsPointInside(v, true, true)) {
            dup.Add(v);
          }
        }
        foreach(Vector2 v in dup) {
          bounds.Remove(v);
        }
        bounds.Sort(new VectorDistanceComparer(p));
        foreach(Vector2 v in bounds) {
          points.Add(v);
        }
        // Ends where AddPoints leaves the last vertex, so the next element continues from the same
        // point.
        points.Add(new Vector2(p.x + (polygon[polygon.PointCount - 1].x - polygon[0].x), p.y
            + (polygon[polygon.PointCount - 1].y - polygon[0].y)));
      }
      return true;
    }

    /// <summary>
    /// Because AddPoints uses only offsets from vertex 0, scaling changes the shape's size but not
    /// its placement at p.
    /// </summary>
    public override void Scale(double sx, double sy) {
      foreach(Vector2 p in polygon.Points) {
        p.x = p.x * sx;
        p.y = p.y * sy;
      }
    }
  } // class PathPoly
} // namespace Brivelin.CyMath.Geo2D
