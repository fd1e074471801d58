/*
 * Declares a read-only preview material: the doubles CR, CG, CB and CA, a TwoSided flag, and
 * Compare against another IVisuMaterial.
 */
namespace Brivelin.MeltaBex.EasyPreview
{
    public interface IVisuMaterial
    {
        bool Compare(IVisuMaterial mat2);
		double CR { get; }
		double CG { get; }
		double CB { get; }
		double CA { get; }
		bool TwoSided { get; }
    }
}
