using System.Collections.Generic;

using GarmeZo;

namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// The merged roof layers of a merge group computed for one layer request, kept on the
    /// request's help element (its Tag); RoofList holds one layer per roof, in the group's roof
    /// order.
    /// </summary>
    public class RoofsStyleDictionary
    {
        private List<GarmeZoStyle> roofList;

        public RoofsStyleDictionary(List<GarmeZoStyle> roofs)
        {
            roofList = roofs;
        }

        public List<GarmeZoStyle> RoofList
        {
            get { return roofList; }
        }
    }
}
