/*
 * Dormer crease variant that adds no fields: it stores its parent section, reports itself as a
 * dormer wing and disposes through the base class.
 */
using System.Runtime.ExceptionServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Trapez-Dachgaupe
  /// </summary>
  public class C1DormerCreaseTrapezoidal
    : GarmeZoCreaseBase
  {
    public C1DormerCreaseTrapezoidal(GarmeZoSection parentSection)
    {
      bool createSuccess = false;
      try
      {
        this.mParentSection = parentSection;
        createSuccess = true;
      }
      finally
      {
        // Reached only if an assignment above threw, and then Dispose(true) releases base state
        // before the exception propagates to the caller.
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
