/*
 * Dormer crease variant with no fields and no overrides except disposal. It stores its parent
 * section and keeps the base IsDormerWing value of false.
 */
using System.Runtime.ExceptionServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Satteldach-Dachgaupe
  /// </summary>
  public class C1DormerCreaseTriangle
    : GarmeZoCreaseBase
  {
    public C1DormerCreaseTriangle(GarmeZoSection parentSection)
    {
      bool createSuccess = false;
      try
      {
        this.mParentSection = parentSection;
        createSuccess = true;
      }
      finally
      {
        if (createSuccess == false)
          this.Dispose(true);
      }
    }


    /// <summary>
    /// The empty try block leaves room for managed cleanup, while the finally block makes sure
    /// base.Dispose(true) still runs.
    /// </summary>
    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        try // Verwaltete Ressourcen bereinigen.
        {
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        base.Dispose(false); // Lsche nicht verwaltete Objekte
      }
    }

  }// Ende Klasse

}
