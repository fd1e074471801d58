namespace Brivelin.CyMath.HiddenLine
{
    /// <summary>
    /// The length unit of the coordinates given to HiddenLine; it sets the tolerances.
    /// </summary>
    public enum eUnitOfMeasurement
    {
        mm,
        cm,
        m
    }
}
