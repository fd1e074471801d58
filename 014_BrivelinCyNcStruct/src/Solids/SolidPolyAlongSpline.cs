using System;
using System.Runtime.Serialization;

namespace Brivelin.CyNcStruct.Solids
{
  /// <summary>
  /// Querschnittspolygon längs der Achse (Spline) des Balkens gezogen: Stahlträger, Bohrungen und
  /// Platten setzen sein Profil mit SetCrossPolyKoords, die Lage trägt seine Matrix.
  /// </summary>
  [Serializable]
  public class SolidPolyAlongSpline : SolidPolyCrossSection
  {
    internal SolidPolyAlongSpline(NcBaseNode parent)
    :
      base(parent)
    {
    }

    protected SolidPolyAlongSpline(SerializationInfo info, StreamingContext context)
    : base(info, context)
    {
    }
  }
}
