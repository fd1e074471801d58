namespace Brivelin.CyMath.Interpolation
{
    /// <summary>
    /// The curve GenericInterpolator runs through the values.
    /// </summary>
    public enum InterpolationType
    {
        Linear,
        Cosine,
        Bezier,
        CatmullRom
    }
}
