using DraraLio;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>
    /// A window cavity zone of another version's convection model (in no file; written from the
    /// calculation's callers): the air cavity's total heat flow and its conductivity scale in a
    /// solved system. This version builds no such zone (MeshZone.Material is a zone's building material).
    /// </summary>
    internal abstract class WindowArea
    {
        internal abstract double Ext_GetTotalHeatFlow(HeatConduction2D heat);

        internal abstract bool Ext_GetTotalLambdaScaleAndSize(HeatConduction2D heat, ref double ratio, ref double size, ref double lambdaScale);
    }
}
