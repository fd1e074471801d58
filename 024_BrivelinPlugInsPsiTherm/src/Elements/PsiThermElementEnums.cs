/*
 * Enumerations for PsiTherm elements: drawing scale, F-factor types, module reference and
 * calculation types, frame material and frame position, type of calculation, and delta-temperature
 * mode.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements
{
  public enum eDrawElementScale
  {
    one = 0,
    toNine = 1,
    toEight = 2,
  }

  public enum eFxTypes
  {
    F_x = 0,
    F_e = 1,
    F_bf = 2,
    F_bw = 3,
    F_D = 4,
    F_G = 5,
    F_U = 6,
    F_ad = 7,
  }

  public enum eModuleReferencTyp
  {
    none = 0,
    window = 1,
    roof_window = 2,
    skylight_dome = 3,
    facade = 4,
  }

  public enum ePsiThermModuleCalcType
  {
    none = 0,
    replacement = 1,
    reference = 2,
    real_geometry = 3,
  }

  public enum ePsiThermModuleFrameMat
  {
    none = 0,
    Holz_KST = 1,
    Metall = 2,
    /// <summary>
    /// Beton has no explicit value, so it takes 3, one after Metall.
    /// </summary>
    Beton,
  }

  public enum ePsiThermModuleFrameTyp
  {
    none = 0,
    Bruestung = 1,
    Laibung = 2,
    Sturz = 3,
  }

  public enum ePsiThermTypeOfCalculation
  {
    psiValue = 0,
    fValue = 1,
    psiValueWallSole = 2,
  }

  public enum ePsiThermTypeOfDeltaTemperature
  {
    automatic = 0,
    din4108 = 1,
    freeDefination = 2,
  }
}
