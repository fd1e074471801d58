namespace A
{
    /// <summary>
    /// Kind of surface plate: P the living (soffit) side, M the outer cladding.
    /// </summary>
    enum SurfacePlateKind
    {
        P,
        M
    }
}
