using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Roof;

namespace A
{
    /// <summary>
    /// Tag of a roof opening made by a chimney: the chimney and the crease it stands in.
    /// </summary>
    class KL
    {
        public BaseChimney L;
        public BaseRoofCrease gw;

        public KL(BaseChimney chimney, BaseRoofCrease crease)
        {
            L = chimney;
            gw = crease;
        }
    }
}
