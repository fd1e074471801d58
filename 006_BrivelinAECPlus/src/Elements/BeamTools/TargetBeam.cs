/*
 * Two small classes each store one AECNcNodeElement in an internal field set by the constructor.
 * The selection tools hand them to CursorBeamSelect, as target beams or as transparent beams.
 */
using Brivelin.AECPlus.Elements.Beams;

using Brivelin.MeltaBex;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.AECPlus.Tools;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    public class TargetBeam
    {
        internal AECNcNodeElement bough;
        public TargetBeam(AECNcNodeElement b)
        {
            bough = b;
        }
    }
    public class TransparentBeam
    {
        internal AECNcNodeElement bough;
        public TransparentBeam(AECNcNodeElement b)
        {
            bough = b;
        }
    }
}
