namespace Brivelin.CyMath
{
    /// <summary>
    /// Outcome of TextCalculator.Calculate.
    /// </summary>
    public enum TextCalculatorResult
    {
        Ok,
        UnknownError
    }
}
