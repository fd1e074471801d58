namespace Brivelin.CyMath.Interpolation
{
    /// <summary>
    /// Fast steps evenly by index; Accurate paces the path by interval length.
    /// </summary>
    public enum InterpolationQuality
    {
        Fast,
        Accurate
    }
}
