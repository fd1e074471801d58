using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.Builders
{
    /// <summary>
    /// The beam a trimmer joint is made for and where on it the joint sits.
    /// </summary>
    internal class RoofJointFlags
    {
        public AECElement currentBeamAssembly;
        public eTrimmerLocation jointingType;
    }
}
