using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyCore.Cursors
{
  /// <summary>
  /// The pixel lines a cursor has drawn (XOR), so that it can erase them again.
  /// </summary>
  public class LinePixList : List<LinePix>
  {
  }
}
