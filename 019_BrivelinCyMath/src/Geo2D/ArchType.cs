namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// The top of a ShapeArch.
    /// </summary>
    public enum ArchType
    {
        /// <summary>One circular arc.</summary>
        Segmental,
        /// <summary>Two corner arcs joined by a larger middle arc.</summary>
        ThreeCentered,
        /// <summary>Two intersecting arcs.</summary>
        Pointed,
        // names of other versions the 013 files use: same-meaning values, the rest added at the end.
        Flat,
        Halfcircle,
        InvertedPointArch
    }
}
