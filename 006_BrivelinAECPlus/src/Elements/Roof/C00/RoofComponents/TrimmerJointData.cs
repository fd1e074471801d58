using GarmeZo;
using GarmeZo.C01;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.Elements.Roof.C00.RoofComponents
{
    /// <summary>
    /// Tag of a trimmer axis around a roof hole: its side, the hole surface, and once built the
    /// trimmer's structure node.
    /// </summary>
    public class TrimmerJointData : JointData
    {
        public eTrimmerLocation location;
        public GarmeZoSurface holeSurface;
        public NcNode trimmerNode;

        public TrimmerJointData(eTrimmerLocation location, GarmeZoSurface holeSurface)
        {
            this.location = location;
            this.holeSurface = holeSurface;
        }
    }
}
