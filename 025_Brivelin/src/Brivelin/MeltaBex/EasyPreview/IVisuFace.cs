/*
 * Declares a preview face that takes Poly3 values through AddContur, has a name and an
 * IVisuMaterial, and is transformed by a Matrix4.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.MeltaBex.EasyPreview
{
    public interface IVisuFace
    {
        void AddContur(Poly3 con);
        IVisuMaterial Material { get; set; }
        void Transform(Matrix4 m44);
        string Name { get; set; }
	}
}
