using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Roof;

namespace A
{
    /// <summary>
    /// Tag of a roof opening made by a chimney: the chimney and the crease it stands in.
    /// </summary>
    class ChimneyOpeningTag
    {
        public BaseChimney Chimney;
        public BaseRoofCrease Crease;

        public ChimneyOpeningTag(BaseChimney chimney, BaseRoofCrease crease)
        {
            Chimney = chimney;
            Crease = crease;
        }
    }
}
