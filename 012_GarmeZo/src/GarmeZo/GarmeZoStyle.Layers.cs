using System.Collections.Generic;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  public partial class GarmeZoStyle
  {
    /// <summary>
    /// Paralleles Dach (Schicht) im Abstand distance ueber (positiv) oder unter (negativ) den
    /// Dachflaechen.
    /// </summary>
    public static GarmeZoStyle CreateLayer(GarmeZoStyle roof, double distance)
    {
      return (CreateLayer(roof, distance, new GarmeZoLayerProperties()));
    }

    /// <summary>
    /// As CreateLayer(roof, distance); the computation knows no eaves breaks, dormers or wall
    /// distances, so the layer properties change nothing.
    /// </summary>
    public static GarmeZoStyle CreateLayer(GarmeZoStyle roof, double distance, GarmeZoLayerProperties layerProperties)
    {
      return (CreateLayer(roof, null, distance));
    }

    /// <summary>
    /// Schicht mit eigenem Abstand je Knick: creases listed in the distances (by their crease
    /// reference) move by their distance, the others stay.
    /// </summary>
    public static GarmeZoStyle CreateLayer(GarmeZoStyle roof, List<GarmeZoLayerDistance> distances, GarmeZoLayerProperties layerProperties)
    {
      return (CreateLayer(roof, distances, 0.0));
    }

    /// <summary>
    /// Copies the sections and creases, moves every crease plane along its normal (its height by
    /// the distance over the cosine of the pitch; verges stay) and computes the copy.
    /// </summary>
    private static GarmeZoStyle CreateLayer(GarmeZoStyle roof, List<GarmeZoLayerDistance> distances, double distance)
    {
      GarmeZoStyle layer = new GarmeZoStyle();
      layer.BaseObjectReference = roof.BaseObjectReference;
      for (int i = 0; i < roof.GetSectionCount(); i++)
      {
        GarmeZoSection source = roof.GetSection(i);
        Line2 line = source.BaseLine;
        GarmeZoSection section = new GarmeZoSection(new Line3(new Vector3(line.p1.x, line.p1.y, 0.0), new Vector3(line.p2.x, line.p2.y, 0.0)));
        section.WallThickness = source.WallThickness;
        for (int k = 0; k < source.GetCreaseCount(); k++)
        {
          GarmeZoCreaseBase original = source.GetCrease(k);
          GarmeZoCreaseBase crease = original.Clone();
          double d = distance;
          if (distances != null)
          {
            d = 0.0;
            foreach (GarmeZoLayerDistance layerDistance in distances)
            {
              if (layerDistance.creaseReference == original)
                d = layerDistance.distance;
            }
          }
          if (!crease.IsVerge)
            crease.Height = crease.Height + d / Util.Cos(crease.Pitch);
          section.AddCrease(crease);
        }
        layer.AddSection(section);
      }
      layer.ComputeRoof();
      return (layer);
    }
  }
}
