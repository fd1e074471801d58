using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// The rafter axes left and right of a tie piece end; each axis's tag carries its rafter.
    /// </summary>
    internal class SideRafters
    {
        public RayXYZ leftNeighbour;
        public RayXYZ rightNeighbour;
    }
}
