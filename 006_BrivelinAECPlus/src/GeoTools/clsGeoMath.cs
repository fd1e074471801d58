using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.AECPlus.GeoTools
{
  public class GeoMath
  {
    #region "Constructor"

    public GeoMath()
    {
    }

    #endregion

    #region "General helper functions"

    /// <summary>
    /// Converts radians to degrees in place. Each component is shifted by at most one turn, so
    /// input is expected in about −2π..4π; for example −90° becomes 270°, 370° becomes 10°, while
    /// −400° only reaches −40°.
    /// </summary>
    public static void RotationsToDegrees(Vector3 rot)
    {
      const double pi180 = 180.0 / CGPX.M_PI;

      rot.x *= pi180;
      rot.y *= pi180;
      rot.z *= pi180;

      if (rot.x < 0)
      {
        rot.x += 360;
      }
      else if (rot.x > 360)
      {
        rot.x -= 360;
      }

      if (rot.y < 0)
      {
        rot.y += 360;
      }
      else if (rot.y > 360)
      {
        rot.y -= 360;
      }

      if (rot.z < 0)
      {
        rot.z += 360;
      }
      else if (rot.z > 360)
      {
        rot.z -= 360;
      }
    }

    /// <summary>
    /// Returns the X, Y and Z rotations that align the direction P1→P2 and orient P3 around it.
    /// Returns null when P1 and P2 are closer than 1e-5.
    /// </summary>
    public static Vector3 CalcRotations(Vector3 P1, Vector3 P2, Vector3 P3, bool inDegrees)
    {
      // Richtungsvektor
      Vector3 lv = P2 - P1;

      // Rotationswerte
      Vector3 rotations = null;

      // Länge von lv im XY-Kartesischen-Koordinatensystem
      double dxylen = Math.Sqrt(lv.x * lv.x + lv.y * lv.y);

      // Länge von lv
      double dlen = Math.Sqrt(dxylen * dxylen + lv.z * lv.z);

      if (dlen < 0.00001)
      {
        return null;
      }

      // When the direction is almost parallel to Z, the XY angle is undefined, so rz is fixed at 0
      // and only ry is taken.
      if (dxylen / dlen < 0.00001)
      {
        // Richtungsvektor lv mit z-Achse fast identisch.

        // Rotationswerte ry, rz

        // Richtungswinkel aus z-Achse
        double ry = Math.Atan2(lv.z, 0.0);

        // Ausrichtung von lv auf die z-Achse im Nullpunkt ergibt rz = 0.
        // Hier nur Drehung um die y-Achse zur Ausrichtung
        Matrix34 M = Matrix34.Translation(-P1.x, -P1.y, -P1.z) * Matrix34.RotationY(Math.Cos(-ry), Math.Sin(-ry));

        // P3 is moved into the aligned frame; its Y and Z there give the roll about the direction.
        Vector3 dest = M.MultPoint(P3);

        // If P3 lies on the axis its roll is undefined and rx is set to 0.
        if (Math.Abs(dest.z) < 0.00001 && Math.Abs(dest.y) < 0.00001)
        {
          rotations = new Vector3(0, ry, 0);
        }
        else
        {
          rotations = new Vector3(-Math.Atan2(dest.z, dest.y), ry, 0);
        }
        if (inDegrees)
        {
          RotationsToDegrees(rotations);
        }
      }
      else
      {
        // Richtungsvektor lv nicht mit z-Achse identisch.

        // Rotationswerte rz und ry

        // Richtungswinkel aus x-Achse
        double rz = -Math.Atan2(lv.y, lv.x);
        // ry is the elevation of the direction above the XY plane, in −π/2..π/2. Example: lv =
        // (1,0,1) gives 45°.
        double ry;
        ry = Math.Atan2(lv.z, dxylen);

        // Rotationsmatrix M  lv in den Nullpunkt, lv ausrichten
        Matrix34 M = Matrix34.Translation(-P1.x, -P1.y, -P1.z) * Matrix34.RotationZ(Math.Cos(-rz), Math.Sin(-rz)) * Matrix34.RotationY(Math.Cos(-ry), Math.Sin(-ry));
        // The direction is first rotated about Z, then about Y, so that P3's position can be
        // measured around it.
        Vector3 dest = M.MultPoint(P3);
               
        // When dest.z is near 0 but dest.y is not, Atan2 gives 0 or π, keeping P3 on the positive
        // or negative side.
        if (Math.Abs(dest.z) < 0.00001)
        {
          if (Math.Abs(dest.y) < 0.00001)
          {
            rotations = new Vector3(0, ry, rz);
          }
          else
          {
            rotations = new Vector3(-Math.Atan2(dest.z, dest.y), ry, rz);
          }
        }
        else
        {
          rotations = new Vector3(-Math.Atan2(dest.z, dest.y), ry, rz);
        }
        if (inDegrees)
        {
          RotationsToDegrees(rotations);
        }
      }
      return rotations;
    }
    #endregion

    #region "Other Calculation Functions"

    /// <summary>
    /// 
    /// Lotfußpunkt des Punktes point auf Ebene pl ermitteln
    /// 
    /// </summary>
    public static Vector3 GetPlumbPointToPlane(PlanePN pl, Vector3 point)
    {
      // Foot of the perpendicular from point onto the plane: the line through point along the
      // normal meets the plane there.
      return Vector3.IntersectionLinePlane(point, point + pl.Normal, pl.Point, pl.Normal);
    }

    /// <summary>
    /// 
    /// Gibt den Winkel des Normalvektors zu der XY-Fläche.
    /// 
    /// </summary>
    public static double GetAngleToXYPlaneFromNormalVector(Vector3 n)
    {
      double lenXY = Math.Sqrt(n.x * n.x + n.y * n.y);
      // A normal along Z means the face lies flat, so the angle is 0.
      if (lenXY < 1e-08)
      {
        return 0.0;
      }
      // If the normal points down, or only just up, the angle is taken from 180°, so the result covers 0..180°.
      // Example: n = (1,0,−1) gives 180° − 45° = 135°.
      if (n.z < 1e-08)
      {
        return CGPX.M_PI - Math.Atan2(lenXY, Math.Abs(n.z));
      }
      return Math.Atan2(lenXY, Math.Abs(n.z));
    }
    #endregion
  }

  public class PolyTools
  {
    private class Segment
    {
      public Vector3 Direction;

      public double Length;

      public Segment(Vector3 Direction)
      {
        this.Direction = Direction;
        Length = Direction.Length;
      }
    }

    public PolyTools()
    {
    }

    /// <summary>
    /// Tests every edge, including the closing edge from the last point back to the first, so the
    /// polygon is treated as closed.
    /// </summary>
    public static bool Poly2IsPointOnBorder(Poly2 ply, Vector2 point)
    {
      int t;
      for (t = 0; t < ply.Points.Count; ++t)
      {
        if (t == ply.Points.Count - 1)
        {
          if (point.OnLineSegment(ply.Points[t], ply.Points[0]))
          {
            return true;
          }
        }
        else
        {
          if (point.OnLineSegment(ply.Points[t], ply.Points[t + 1]))
          {
            return true;
          }
        }
      }
      return false;
    }

    /// <summary>
    /// Removes coincident points, then points lying in a straight line, and treats the polyline as
    /// closed. Nothing happens with fewer than three points.
    /// </summary>
    public static void RemoveUnnecessaryPoints(Poly3 ply, double tolDoublePts, double tolInLine)
    {
      Vector3List V = new Vector3List();
      var u = new System.Collections.Generic.List<Segment>();
      int lim = ply.Points.Count - 1;
      if (lim < 2)
      {
        return;
      }
      int i0, i;
      Segment hp;
      for (i0 = 0; i0 < ply.Points.Count; ++i0)
      {
        i = i0 + 1;
        if (i > lim)
        {
          i = 0;
        }
        hp = new Segment(ply.Points[i] - ply.Points[i0]);
        // A point closer than tolDoublePts to the point before it is collected to be removed and
        // gives no segment, so the segment list and the point list differ in length until they are
        // rebuilt.
        if (hp.Length < tolDoublePts)
        {
          V.Add(ply[i]);
          continue;
        }

        // Zur Sicherheit: hp.Direction auf normieren falls Länge <> 1
        hp.Direction.x /= hp.Length;
        hp.Direction.y /= hp.Length;
        hp.Direction.z /= hp.Length;
        u.Add(hp);
      }

      // Zu kurze Tröpfe (Doppelpunkte) entfernen
      if (V.Count > 0)
      {
        foreach (Vector3 Pt in V)
        {
          // Points are removed by value, so other points with equal coordinates may be removed as
          // well.
          ply.Points.Remove(Pt);
        }
        // Polyline-Laenge juengst geändert, also neu ermitteln.
        lim = ply.Points.Count - 1;
        // Segments are rebuilt after the removal so that u[i] again matches the edge that starts
        // at point i.
        V.Clear();
        u.Clear();
        for (i0 = 0; i0 < ply.Points.Count; ++i0)
        {
          i = i0 + 1;
          if (i > lim)
          {
            i = 0;
          }
          hp = new Segment(ply.Points[i] - ply.Points[i0]);
          // Zur Sicherheit: hp.Direction auf normieren falls Länge <> 1
          hp.Direction.x /= hp.Length;
          hp.Direction.y /= hp.Length;
          hp.Direction.z /= hp.Length;
          u.Add(hp);
        }
      }
      for (i0 = 0; i0 < ply.Points.Count; ++i0)
      {
        i = i0 + 1;
        if (i > lim)
        {
          i = 0;
        }
        // When two edges in a row point the same way, the point between them is redundant and is
        // collected for removal.
        if (u[i0].Direction.NearEqual(u[i].Direction, tolInLine))
        {
          V.Add(ply.Points[i]);
        }
      }

      // Linie in linie entfernen
      foreach (Vector3 Pt in V)
      {
        // All collinear points are removed after the scan, so the indices stay valid while it
        // runs.
        ply.Points.Remove(Pt);
      }
    }
  }
}
