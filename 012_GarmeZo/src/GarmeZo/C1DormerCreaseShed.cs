/*
 * Dormer crease variant whose only behaviour of its own is writing its type into the native
 * profile structure. Construction stores the parent section, and disposal forwards to the base
 * class.
 */
using System.Runtime.ExceptionServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  // ----------------------  Pult ------------------------------------

  /// <summary>
  /// Dach-Pult-Dachgaupe
  /// </summary>
  public class C1DormerCreaseShed
    : GarmeZoCreaseBase
  {
    public C1DormerCreaseShed(GarmeZoSection parentSection)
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

    public override unsafe void CopyValuesToCPP(void* pWAPI_PROFILE_ptr)
    {
      // Base values are copied first so the two integer writes that follow overwrite whatever the
      // base put at those offsets. The pointer must reach at least the int at offset 260.
      base.CopyValuesToCPP(pWAPI_PROFILE_ptr);
      *(int*)((byte*)pWAPI_PROFILE_ptr + 260) = 2; // m_iTypus: Pult
      *(int*)((byte*)pWAPI_PROFILE_ptr + 252) = 2; // m_iTypDach: Pult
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
