/*
 * Appends an axis-aligned rectangle of the stored width and height to the point list, using the
 * list's last point as its first corner. AddBounds adds the same three corners as AddPoints, since
 * the rectangle is its own box. Scale multiplies width by sx and height by sy.
 */
using System;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathRect: PathElement, ISerializable {
    /// <summary>
    /// Protected so derived classes can read the size. A negative factor in Scale makes it
    /// negative, which places the rectangle on the other side of the start corner.
    /// </summary>
    protected double width;
    protected double height;

    public PathRect(double width, double height) {
      this.width = width;
      this.height = height;
    }

    public PathRect(PathRect source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      width = source.width;
      height = source.height;
    }

    protected PathRect(SerializationInfo info, StreamingContext context) {
      width = (double)info.GetValue(Resources.WidthMemberName, typeof(double));
      height = (double)info.GetValue(Resources.HeightMemberName, typeof(double));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.WidthMemberName, width);
      info.AddValue(Resources.HeightMemberName, height);
    }

    public override object Clone() {
      return new PathRect(this);
    }

    /// <summary>
    /// The start corner is not repeated. Example: p (0, 0) with a 4 by 2 rectangle adds (4, 0), (4,
    /// 2) and (0, 2).
    /// </summary>
    public override bool AddPoints(Vector2List points) {
      if(points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      points.Add(new Vector2(p.x + width, p.y));
      points.Add(new Vector2(p.x + width, p.y + height));
      points.Add(new Vector2(p.x, p.y + height));
      return true;
    }

    /// <summary>
    /// The contour is only checked for null, and the bounds equal the outline.
    /// </summary>
    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      points.Add(new Vector2(p.x + width, p.y));
      points.Add(new Vector2(p.x + width, p.y + height));
      points.Add(new Vector2(p.x, p.y + height));
      return true;
    }

    public override void Scale(double sx, double sy) {
      width *= sx;
      height *= sy;
    }
  } // class PathRect
} // namespace Brivelin.CyMath.Geo2D
