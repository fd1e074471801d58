/*
 * Bit flags naming what a snap may land on, combined with bitwise OR.
 */
using System;
using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
  [ComVisible(true)]
  [Flags]
  public enum SnapFlags
  {
    SnapOnNothing = 0,
    SnapOnPoints = 1,
    SnapOnEdges = 2,
    SnapOnFaces = 4,
    SnapOnLines = 8,
    /// <summary>
    /// 1|2|4|8 gives 15, the four snap targets together. Grid (16) lies outside this value, so
    /// enabling all targets plus the grid takes SnapOnAll | Grid = 31.
    /// </summary>
    SnapOnAll = 15,
    Grid = 16
  };
}
