namespace A
{
    /// <summary>
    /// Kind of a 3D boundary face, numbered as eIFemBoundaryType and as the type codes of the
    /// boundary files: none (L), fixed temperature (H), heat flux (U) or convection through a
    /// surface coefficient to an ambient temperature (W).
    /// </summary>
    enum XX
    {
        L = 0,
        H = 1,
        U = 2,
        W = 3,
    }
}
