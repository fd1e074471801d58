using Brivelin.CyAEC.Elements;

namespace Brivelin.AECPlus.Elements.Roof.C00.RoofComponents
{
    /// <summary>
    /// Tag of a roof hole polygon that an element other than a roof window cuts.
    /// </summary>
    public class RoofHoleTag
    {
        private AECElement element;

        public RoofHoleTag(AECElement element)
        {
            this.element = element;
        }

        public AECElement Element
        {
            get { return this.element; }
        }
    }
}
