/*
 * Dormer crease variant that keeps three public tuning values and reports itself as a dormer wing.
 * Construction stores the parent section and seeds the defaults, and disposal only forwards to the
 * base class.
 */
using System.Runtime.ExceptionServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Bogen-Dachgaupe
  /// </summary>
  public class C1DormerCreaseArc
    : GarmeZoCreaseBase
  {
    public double mEavesLevel;
    public double mPrick;
    public double mMaxRungPrick;

    public C1DormerCreaseArc(GarmeZoSection parentSection)
    {
      // Stays false until every assignment has run, so the finally block can tell whether
      // construction finished.
      bool createSuccess = false;
      try
      {
        this.mParentSection = parentSection;
        this.mEavesLevel = 0.0;
        this.mPrick = 1.0;
        this.mMaxRungPrick = 0.005;
        createSuccess = true;
      }
      finally
      {
        if (createSuccess == false)
          this.Dispose(true);
      }
    }


    /// <summary>
    /// Overrides the base default of false, so callers testing IsDormerWing treat this crease as a
    /// dormer wing.
    /// </summary>
    public override bool IsDormerWing
    {
      get { return (true); }
    }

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
