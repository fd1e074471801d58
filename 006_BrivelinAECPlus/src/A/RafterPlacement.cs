/*
 * Plain data for one rafter placement. Every field stays null or false until a caller sets it;
 * TrimmerPlacement extends this.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyMath;

using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class RafterPlacement
    {
        public BeamRafter Rafter = null;
        public NcNode Node = null;
        public Matrix34 Transform = null;
        public Matrix34 SecondTransform = null;
        public EdgePair Union = null;
        public GarmeZo.GarmeZoSurface Surface = null;
        public BaseRoofCrease Crease = null;
        public bool FirstFlag = false;
        public bool SecondFlag = false;
        public RafterPlacement(){}
    }
}
