/*
 * Small holders for a point on a ray together with that ray and the point's parameter, and for a
 * pair of such points.
 */
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Lib3D;

namespace Brivelin.AECPlus.Elements.Beams
{
    internal class RayPoint
    {
        public RayXYZ Ray;
        public double Parameter;
        public Vector3 Point;

        public RayPoint(Vector3 point, RayXYZ ray, double parameter)
        {
            this.Point = point;
            this.Ray = ray;
            this.Parameter = parameter;
        }

        /// <summary>
        /// The copy allocates its own ray and point and copies the source's values into them, so it
        /// doesn't hold the source's RayXYZ or Vector3 instances; the first constructor stores the
        /// references it is given.
        /// </summary>
        public RayPoint(RayPoint source)
        {
            this.Ray = new RayXYZ();
            this.Point = new Vector3();
            this.CopyValuesFrom(source);
        }

        public void CopyValuesFrom(RayPoint source)
        {
            this.Ray.CopyValuesFrom(source.Ray);
            this.Parameter = source.Parameter;
            this.Point.CopyValuesFrom(source.Point);
        }
    }

    internal class RayPointPair
    {
        public RayPoint First;
        public RayPoint Second;

        /// <summary>
        /// Stores both references as given.
        /// </summary>
        public RayPointPair(RayPoint first, RayPoint second)
        {
            this.First = first;
            this.Second = second;
        }
    }
}
