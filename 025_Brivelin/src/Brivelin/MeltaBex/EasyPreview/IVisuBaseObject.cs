/*
 * Declares the smallest preview object contract: a settable name and IVisuMaterial.
 */
namespace Brivelin.MeltaBex.EasyPreview
{
    public interface IVisuBaseObject
    {
        IVisuMaterial Material { get; set; }
        string Name { get; set; }
    }
}
