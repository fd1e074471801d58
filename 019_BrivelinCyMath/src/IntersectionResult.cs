using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath
{
    /// <summary>
    /// Result of intersecting two lines, a line and a plane, or two planes. LambdaA and LambdaB are
    /// the line parameters of the hit (0 at p1, 1 at p2); a default value means no intersection.
    /// </summary>
    public struct IntersectionResult
    {
        public bool IsIntersecting;

        public double LambdaA;

        public double LambdaB;

        /// <summary>The hit point of two 2D lines.</summary>
        public Vector2 Intersection2;

        /// <summary>The hit point in 3D.</summary>
        public Vector3 Intersection3;

        /// <summary>The line where two planes meet.</summary>
        public Line3 IntersectionLine;

        /// <summary>What the caller hit (e.g. the polygon of the plane).</summary>
        public object Tag;

        public IntersectionResult(bool isIntersecting, double lambdaA, double lambdaB, Vector2 intersection)
            : this()
        {
            IsIntersecting = isIntersecting;
            LambdaA = lambdaA;
            LambdaB = lambdaB;
            Intersection2 = intersection;
        }

        public IntersectionResult(bool isIntersecting, double lambdaA, double lambdaB, Vector3 intersection)
            : this()
        {
            IsIntersecting = isIntersecting;
            LambdaA = lambdaA;
            LambdaB = lambdaB;
            Intersection3 = intersection;
        }

        public IntersectionResult(bool isIntersecting, double lambda, Vector3 intersection)
            : this(isIntersecting, lambda, 0.0, intersection)
        {
        }

        public IntersectionResult(bool isIntersecting, Line3 line)
            : this()
        {
            IsIntersecting = isIntersecting;
            IntersectionLine = line;
        }
    }
}
