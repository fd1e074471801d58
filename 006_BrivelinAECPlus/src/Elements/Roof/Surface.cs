/*
 * Declares two small internal data holders for roof surfaces. FixureEdgeInfo groups a section, a
 * crease and a surface with their solids and polygons. StyleInfo wraps a list of styles.
 */
using System.Collections.Generic;
using GarmeZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.AECPlus.BatiRoof;

namespace Brivelin.AECPlus.Elements.Roof
{
  class FixureEdgeInfo
  {
    public GarmeZo.GarmeZoSection section;
    public GarmeZo.GarmeZoCreaseBase crease;
    public GarmeZo.GarmeZoSurface side;

    /// <summary>
    /// The constructor leaves these null, so they must be assigned before use.
    /// </summary>
    public SolidCollList fixsolids;
    public Poly3List fixpolys;

    public FixureEdgeInfo(GarmeZo.GarmeZoSection s, GarmeZo.GarmeZoCreaseBase c, GarmeZo.GarmeZoSurface ss)
    {
      section = s;
      crease = c;
      side = ss;
    }
  }
  class StyleInfo
  {
    internal List<GarmeZoStyle> styleTypes;
    public StyleInfo(List<GarmeZoStyle> styleTypes)
    {
      this.styleTypes = styleTypes;
    }
  }
}
