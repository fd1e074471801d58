/*
 * Replaces a single anchor point with the four corners of a stored quadrangle at their own
 * absolute coordinates. A clone is stored on construction and on copy, and Scale scales each
 * stored corner. AddBounds puts the quadrangle's axis-aligned box in place of the anchor. Both
 * methods return false unless the list holds exactly one point, so this element can only start a
 * path.
 */
using System;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathQuadrangle: PathElement, ISerializable {
    private readonly Quadrangle2 quadrangle;

    public PathQuadrangle(Quadrangle2 quadrangle) {
      this.quadrangle = (Quadrangle2)quadrangle.Clone();
    }

    public PathQuadrangle(PathQuadrangle source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      this.quadrangle = (Quadrangle2)source.quadrangle.Clone();
    }

    protected PathQuadrangle(SerializationInfo info, StreamingContext context) {
      quadrangle = (Quadrangle2)info.GetValue(Resources.QuadrangleMemberName, typeof(Quadrangle2));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.QuadrangleMemberName, quadrangle);
    }

    public override object Clone() {
      return new PathQuadrangle(this);
    }

    /// <summary>
    /// The anchor is dropped rather than used as an offset. The corners are added in the order p1,
    /// p2, p3, p4.
    /// </summary>
    public override bool AddPoints(Vector2List points) {
      if(points.Count != 1) {
        return false;
      }
      points.RemoveAt(0);
      points.Add(new Vector2(quadrangle.p1));
      points.Add(new Vector2(quadrangle.p2));
      points.Add(new Vector2(quadrangle.p3));
      points.Add(new Vector2(quadrangle.p4));
      return true;
    }

    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count != 1) {
        return false;
      }
      // The bounds are taken from the box's width and height, placed at the box's minimum corner,
      // which replaces the anchor, as AddPoints ignores the anchor.
      BBox2 bb = quadrangle.GetBBox();
      // Example: corners spanning x 1..4 and y 2..5 give (1, 2), (4, 2), (4, 5) and (1, 5).
      Vector2 p = new Vector2(bb.min);
      points.RemoveAt(0);
      points.Add(new Vector2(p));
      points.Add(new Vector2(p.x + bb.Width, p.y));
      points.Add(new Vector2(p.x + bb.Width, p.y + bb.Height));
      points.Add(new Vector2(p.x, p.y + bb.Height));
      return true;
    }
    
    /// <summary>
    /// p1 to p4 are the only stored data, so scaling each corner scales the whole element.
    /// </summary>
    public override void Scale(double sx, double sy) {
      quadrangle.p1.Scale(sx, sy);
      quadrangle.p2.Scale(sx, sy);
      quadrangle.p3.Scale(sx, sy);
      quadrangle.p4.Scale(sx, sy);
    }
  } // class PathQuadrangle
} // namespace Brivelin.CyMath.Geo2D
