using System;

namespace Brivelin.AECPlus.GeoTools
{
  /// <summary>
  /// Angle constants of the geometry helpers.
  /// </summary>
  internal static class CGPX
  {
    internal const double M_PI = Math.PI;
    internal const double M90RAD = Math.PI / 2.0;
  }
}
