using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
  [ComVisible(true)]
  public enum TextureMode
  {
    /// <summary>
    /// Projection used by RecalcTexcoords.
    /// </summary>
    Planar,
    Cylinder,
    Sphere,
    /// <summary>
    /// Box mapping: each face is projected along its main axis.
    /// </summary>
    Cuboid,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    None
  };
}
