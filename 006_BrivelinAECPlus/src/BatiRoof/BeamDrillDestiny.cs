using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// The drilling one end of a tie piece carries into the rafters beside it, as the tag of the
    /// tie piece's axis: its tie piece data, the rafters beside it and the pair's other end.
    /// </summary>
    internal class BeamDrillDestiny
    {
        public bool createdCut;
        public TiePiece data;
        public SideRafters sideRafters;
        public BeamTiePiece end;
        public BeamDrillDestiny otherEnd;
    }
}
