/*
 * Dormer crease variant holding a form type, a local direction, an eaves level and a rung limit as
 * public fields, which the constructor seeds with zero or fixed defaults. It reports itself as a
 * dormer wing and disposes only through the base class.
 */
using System.Runtime.ExceptionServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Eyebrow-Dachgaupe
  /// </summary>
  public class C1DormerCreaseEyebrow
    : GarmeZoCreaseBase
  {
    public int mFormTyp;
    public double mLocalDirection;
    public double mEavesLevel;
    public double mMaxRungPrick;

    public C1DormerCreaseEyebrow(GarmeZoSection parentSection)
    {
      bool createSuccess = false;
      try
      {
        this.mParentSection = parentSection;
        this.mFormTyp = 0;
        this.mLocalDirection = 0.0;
        this.mEavesLevel = 0.0;
        this.mMaxRungPrick = 0.005;
        createSuccess = true;
      }
      finally
      {
        if (createSuccess == false)
          this.Dispose(true);
      }
    }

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
          // Runs in a finally block, so base cleanup still happens even if managed cleanup in the
          // try block ever throws.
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
