using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// The beam beside a tie piece end that its drilling goes into.
    /// </summary>
    internal class BeamTiePieceNeighbourCarrier
    {
        public AECNcNodeElement beam;
    }
}
