using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  public partial class C1SplineInterPara3
  {
    /// <summary>
    /// Parametric cubic spline through Points, x and y each splined over the chord length t.
    /// Mode 1 takes left and right as the unit tangents at the first and last point; mode 0
    /// leaves the curvature zero at both ends. Returns cntPoints points at even steps of t from
    /// the first to the last point, or null for fewer than two points, a repeated point or
    /// cntPoints below 2.
    /// </summary>
    public static Vector2List Create(int mode, Vector2 left, Vector2 right, int cntPoints, Vector2List Points)
    {
      int m = (Points != null) ? Points.Count : 0;
      if (m < 2 || cntPoints < 2)
        return (null);
      int n = m - 1;
      double[] x = new double[m], y = new double[m], t = new double[m];
      for (int i = 0; i < m; i++)
      {
        x[i] = Points[i].x;
        y[i] = Points[i].y;
        if (i > 0)
        {
          double chord = Math.Sqrt((x[i] - x[i - 1]) * (x[i] - x[i - 1]) + (y[i] - y[i - 1]) * (y[i] - y[i - 1]));
          if (chord <= 0.0)
            return (null);
          t[i] = t[i - 1] + chord;
        }
      }
      bool clamped = (mode == 1) && (left != null) && (right != null);
      double[] bx, cx, dx, by, cy, dy;
      Coefficients(t, x, clamped, clamped ? left.x : 0.0, clamped ? right.x : 0.0, out bx, out cx, out dx);
      Coefficients(t, y, clamped, clamped ? left.y : 0.0, clamped ? right.y : 0.0, out by, out cy, out dy);

      Vector2List result = new Vector2List();
      double step = t[n] / (cntPoints - 1);
      int segment = 0;
      for (int k = 0; k < cntPoints; k++)
      {
        double par = (k == cntPoints - 1) ? t[n] : k * step;
        while (segment < n - 1 && par > t[segment + 1])
          segment++;
        double h = par - t[segment];
        result.Add(new Vector2(
          ((dx[segment] * h + cx[segment]) * h + bx[segment]) * h + x[segment],
          ((dy[segment] * h + cy[segment]) * h + by[segment]) * h + y[segment]));
      }
      return (result);
    }

    /// <summary>
    /// Cubic pieces a[i] + b h + c h^2 + d h^3 over t[i]..t[i+1]; clamped takes the end slopes
    /// slope0 and slopeN, otherwise the end curvature is zero.
    /// </summary>
    private static void Coefficients(double[] t, double[] a, bool clamped, double slope0, double slopeN, out double[] b, out double[] c, out double[] d)
    {
      int n = t.Length - 1;
      double[] h = new double[n], alpha = new double[n + 1], l = new double[n + 1], mu = new double[n + 1], z = new double[n + 1];
      b = new double[n];
      c = new double[n + 1];
      d = new double[n];
      for (int i = 0; i < n; i++)
        h[i] = t[i + 1] - t[i];
      for (int i = 1; i < n; i++)
        alpha[i] = 3.0 / h[i] * (a[i + 1] - a[i]) - 3.0 / h[i - 1] * (a[i] - a[i - 1]);
      if (clamped)
      {
        alpha[0] = 3.0 * (a[1] - a[0]) / h[0] - 3.0 * slope0;
        alpha[n] = 3.0 * slopeN - 3.0 * (a[n] - a[n - 1]) / h[n - 1];
        l[0] = 2.0 * h[0];
        mu[0] = 0.5;
        z[0] = alpha[0] / l[0];
      }
      else
      {
        l[0] = 1.0;
      }
      for (int i = 1; i < n; i++)
      {
        l[i] = 2.0 * (t[i + 1] - t[i - 1]) - h[i - 1] * mu[i - 1];
        mu[i] = h[i] / l[i];
        z[i] = (alpha[i] - h[i - 1] * z[i - 1]) / l[i];
      }
      if (clamped)
      {
        l[n] = h[n - 1] * (2.0 - mu[n - 1]);
        c[n] = (alpha[n] - h[n - 1] * z[n - 1]) / l[n];
      }
      for (int j = n - 1; j >= 0; j--)
      {
        c[j] = z[j] - mu[j] * c[j + 1];
        b[j] = (a[j + 1] - a[j]) / h[j] - h[j] * (c[j + 1] + 2.0 * c[j]) / 3.0;
        d[j] = (c[j + 1] - c[j]) / (3.0 * h[j]);
      }
    }
  }
}
