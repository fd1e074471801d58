namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// The calculation data an ICalculationDataOwner holds (the interface has no implementer).
    /// </summary>
    internal class CalculationData
    {
    }
}
