/*
 * Plain crease that adds only an overhang default and a copy helper on top of the base class.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  /// <summary>
  /// Normaler Dachknick mit Dachberstand (Vorgabe 0.5).
  /// </summary>
  public class GarmeZoCrease
    : GarmeZoCreaseBase
  {
    // Methoden
    // -----------------------------

    private static void CopyValues(GarmeZoCrease a, GarmeZoCrease b)
    {
      GarmeZoCreaseBase.CopyValues(a, b);
      a.m_dOverhang = b.m_dOverhang;
    }

    public GarmeZoCrease()
    {
      bool createSuccess = false;
      try
      {
        // The base constructor has already set the overhang to 0.0, so this assignment replaces it
        // with 0.5.
        m_dOverhang = 0.5;
        createSuccess = true;
      }
      finally
      {
        if (createSuccess == false)
          Dispose(true);
      }
    }
  }
}
