using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Where a separating ray cuts the beam axis: the point, the separating ray (null at the axis
    /// ends) and the distance along the axis.
    /// </summary>
    internal class CutPlane
    {
        public Vector3 IntersectionPoint;
        public RayXYZ Ray;
        public double lambda;

        public CutPlane(Vector3 intersectionPoint, RayXYZ ray, double lambda)
        {
            IntersectionPoint = intersectionPoint;
            Ray = ray;
            this.lambda = lambda;
        }

        public CutPlane(CutPlane source) : this(source.IntersectionPoint, source.Ray, source.lambda) { }

        public void Set(CutPlane source)
        {
            IntersectionPoint = source.IntersectionPoint;
            Ray = source.Ray;
            lambda = source.lambda;
        }
    }
}
