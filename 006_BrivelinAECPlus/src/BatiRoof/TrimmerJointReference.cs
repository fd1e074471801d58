using GarmeZo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// What a trimmer joint's axis refers to: the roof edge it runs along, its node, its place
    /// at the opening and the joint it had before, if any.
    /// </summary>
    internal class TrimmerJointReference
    {
        public AECElement mpPreviousTrimmerJoint;
        public GarmeZoEdge mpEdge;
        public NcNode mpNcComponent;
        public eTrimmerLocation mpBeamType;
    }
}
