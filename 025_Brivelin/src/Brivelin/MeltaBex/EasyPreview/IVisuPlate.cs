/*
 * Declares the same members as IVisuFace (AddContur, a Matrix4 Transform, Name, Material) as a
 * separate type with no shared base.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.MeltaBex.EasyPreview
{
    public interface IVisuPlate
    {
        void AddContur(Poly3 con);
        IVisuMaterial Material { get; set; }
        void Transform(Matrix4 m44);
        string Name { get; set; }
	}
}
