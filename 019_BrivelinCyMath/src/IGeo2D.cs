using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A planar geometry: bounding box, moving and turning.
    /// </summary>
    public interface IGeo2D
    {
        BBox2 GetBBox();

        void Translate(double dx, double dy);

        void Translate(Vector2 translation);

        void Rotate(double angle);

        void Rotate(Vector2 center, double angle);
    }
}
