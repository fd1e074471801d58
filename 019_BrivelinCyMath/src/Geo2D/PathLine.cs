/*
 * Appends a straight segment, given by a direction angle and a length, to the point list, starting
 * from the list's last point. AddBounds adds one corner of the box spanned by the segment's two
 * ends instead of the end itself, and it picks that corner by testing the path contour. Scale
 * converts the polar form to a direction vector, scales it and converts back.
 */
using System;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using System.Runtime.Serialization;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public class PathLine: PathElement, ISerializable {
    private double angle;
    private double length;

    public PathLine(double angle, double length) {
      this.angle = angle;
      this.length = length;
    }

    public PathLine(PathLine source) {
      if(source == null) {
        throw new BaseArgumentNullException(Resources.Object);
      }
      angle = source.angle;
      length = source.length;
    }

    protected PathLine(SerializationInfo info, StreamingContext context) {
      angle = (double)info.GetValue(Resources.AngleMemberName, typeof(double));
      length = (double)info.GetValue(Resources.LengthMemberName, typeof(double));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue(Resources.AngleMemberName, angle);
      info.AddValue(Resources.LengthMemberName, length);
    }

    public override object Clone() {
      return new PathLine(this);
    }

    public override bool AddPoints(Vector2List points) {
      if(points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      // End = p + length*(cos angle, sin angle). Example: p (1, 1), angle 0 and length 3 give (4,
      // 1).
      points.Add(new Vector2(p.x + Util.Cos(angle) * length, p.y + Util.Sin(angle) * length));
      return true;
    }

    /// <summary>
    /// Adds only one box corner and does not add the segment's end point.
    /// </summary>
    public override bool AddBounds(Poly2 pathContour, Vector2List points) {
      if(pathContour == null || points.Count < 1) {
        return false;
      }
      Vector2 p = new Vector2(points[points.Count - 1]);
      Vector2 p2 = new Vector2(p.x + Util.Cos(angle) * length, p.y + Util.Sin(angle) * length);
      // p0 and p1 are the box corners that differ from both endpoints. When p0 is inside the
      // contour, p1 is added, else p0.
      Vector2 p0 = new Vector2(p.x, p2.y);
      Vector2 p1 = new Vector2(p2.x, p.y);
      if(pathContour.IsPointInside(p0)) {
        points.Add(p1);
      } else {
        points.Add(p0);
      }
      return true;
    }

    public override void Scale(double sx, double sy) {
      // The direction vector is scaled; its magnitude scales the length and its direction gives
      // the new angle, so a negative factor mirrors the line. For angle 0, only sx applies. For a
      // 90-degree angle, only sy applies.
      double dx = Util.Cos(angle) * sx;
      double dy = Util.Sin(angle) * sy;
      length *= Math.Sqrt(dx * dx + dy * dy);
      // Atan2 takes y first. At angle 0 with sx -1, the result is the angle of (-1, 0) and the
      // length is unchanged.
      angle = Util.Atan2(dy, dx);
    }
  } // class PathLine
} // namespace Brivelin.CyMath.Geo2D
