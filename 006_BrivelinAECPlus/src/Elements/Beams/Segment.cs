namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// A piece of the beam axis between two neighbouring cuts.
    /// </summary>
    internal class Segment
    {
        public CutPlane Start;
        public CutPlane End;

        public Segment(CutPlane start, CutPlane end)
        {
            Start = start;
            End = end;
        }
    }
}
