namespace Brivelin.CyMath
{
    /// <summary>
    /// A geometry that can be moved by a transformation matrix.
    /// </summary>
    public interface ITransformable
    {
        void Transform(Matrix4 matrix);
    }
}
