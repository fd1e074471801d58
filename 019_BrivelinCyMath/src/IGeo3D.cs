using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A spatial geometry: bounding box, moving and turning.
    /// </summary>
    public interface IGeo3D
    {
        BBox3 GetBBox();

        void Translate(Vector3 translation);

        void Rotate(Vector3 center, Vector3 axis, double angle);
    }
}
