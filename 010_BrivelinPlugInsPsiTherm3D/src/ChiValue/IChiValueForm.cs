namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    /// <summary>
    /// The form of the chi-value wizard: it holds the wizard's data (ChiValueData) its pages read.
    /// </summary>
    internal interface IChiValueForm
    {
        ChiValueData Data { get; }
    }
}
