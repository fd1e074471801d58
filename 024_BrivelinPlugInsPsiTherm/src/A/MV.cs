using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Mesh;

namespace A
{
    /// <summary>
    /// A material zone of the detail in its mesh: the zone's properties io, its polygons ip, the
    /// polygon of the module part it was cut from iq (null for a plain zone), the element ir it
    /// comes from and the mesh it belongs to.
    /// </summary>
    internal class MV
    {
        public SuperElementBaseProperties io;
        public Poly2ExList ip;
        public Poly2Ex iq;
        public object ir;
        public Mesh2D it;

        public MV(SuperElementBaseProperties props, Poly2ExList polygons, object element, Mesh2D mesh)
        {
            io = props;
            ip = polygons;
            ir = element;
            it = mesh;
        }

        public MV(SuperElementBaseProperties props, Poly2ExList polygons, Poly2Ex original, object element, Mesh2D mesh)
            : this(props, polygons, element, mesh)
        {
            iq = original;
        }

        public SuperElementBaseProperties SuperProps
        {
            get { return io; }
        }
    }
}
