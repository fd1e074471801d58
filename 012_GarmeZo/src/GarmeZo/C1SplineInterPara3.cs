/*
 * Entry points for 2D point interpolation. Both Create overloads forward to a five-argument
 * Create, passing either 1 with the given left and right points or 0 with null for both.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Poly2-Bezier
  /// </summary>
  public partial class C1SplineInterPara3
    : IDisposable
  {
    #region Klasse

    public C1SplineInterPara3() { }

    /// <summary>
    /// Interpolation zwischen linkem und rechtem Randpunkt
    /// </summary>
    public static Vector2List Create(Vector2 left, Vector2 right, int cntPoints, Vector2List Points)
    {
      return (Create(1, left, right, cntPoints, Points));
    }

    /// <summary>
    /// Interpolation ohne Randpunkte
    /// </summary>
    public static Vector2List Create(int cntPoints, Vector2List Points)
    {
      return (Create(0, null, null, cntPoints, Points));
    }

    #endregion

    #region IDisposable
    protected virtual void Dispose(bool disposing)
    {
      if (disposing) // Verwaltete Ressourcen bereinigen.
      {
      }
    }

    public void Dispose()
    {
      // Suppressing finalization after Dispose(true) keeps the runtime from finalizing an object
      // that has already cleaned up.
      Dispose(true); GC.SuppressFinalize(this);
    }
    #endregion
  }
}
