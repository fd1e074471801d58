using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;

namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// A roof surface of a double crease (the crease's second layer); its crease finds it by this type.
    /// </summary>
    [Serializable]
    public class BaseRoofDoubleSurface : BaseRoofSurface
    {
        public BaseRoofDoubleSurface(Document doc, RoofSurfaceProperties props, GarmeZo.GarmeZoSurface surPoly)
            : base(doc, props, surPoly)
        {
        }

        public BaseRoofDoubleSurface(BaseRoofDoubleSurface src) : base(src)
        {
        }

        public BaseRoofDoubleSurface(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public override object Clone()
        {
            return new BaseRoofDoubleSurface(this) { objectGuid = Guid.NewGuid() };
        }

        public override object CloneUndo()
        {
            return new BaseRoofDoubleSurface(this);
        }
    }
}
