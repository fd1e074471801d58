using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Wall;

namespace Brivelin.CyAEC.Materials
{
  /// <summary>
  /// The air layer kinds run 1 to 3, from static to highly ventilated. material is 0 and the
  /// default.
  /// </summary>
  public enum eAECMaterialKindOfuse
  {
    // nach Gaengen und nicht nach Material sortiert, FoMakro braucht dies zeit der Berechnung so
    /// <summary>             
    /// Material
    /// </summary>
    material = 0,
    /// <summary>          
    /// ruhende Luftschicht (gegen Unbeheitzt, Zwingeln)
    /// </summary>
    air_static = 1,                
    /// <summary>        
    /// schwach belueftete Luftschicht (Dachbauteile)
    /// </summary>
    air_weak_ventilated = 2,        
    /// <summary>           
    /// stark belueftete Luftschicht (hinterlueftete Fassade)
    /// </summary>
    air_highly_ventilated = 3          
  }
}
