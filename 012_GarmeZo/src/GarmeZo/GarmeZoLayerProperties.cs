/*
 * Two plain data holders: a set of layer flags, all false by default, and a per-crease distance
 * entry with a null reference, zero distance and a cleared projection flag. Their fields are
 * public and set directly.
 */
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  public class GarmeZoLayerProperties
  {
    public bool claddingLayer;
    public bool withWallDistances;
    public bool withoutEavesbreaks;
    public bool withoutDormers;
    public GarmeZoLayerProperties()
    {
      claddingLayer = false;
      withWallDistances = false;
      withoutEavesbreaks = false;
      withoutDormers = false;
    }
  }


  /// <summary>
  /// Hliste fr rckprojizierte C1Poly3W (GarmeZoSurface)
  /// </summary>
  public class GarmeZoLayerDistance
  {
    public GarmeZoCreaseBase creaseReference;
    public double distance;
    public bool projectionZero;
    public GarmeZoLayerDistance()
    {
      creaseReference = null;
      distance = 0;
      projectionZero = false;
    }
  }
}
