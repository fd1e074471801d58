namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    /// <summary>
    /// A boundary element with mesh faces a heat-flow direction, each with its table entry.
    /// </summary>
    internal interface IBoundaryFacesElement
    {
        int CntFacesDirections { get; }
        object GetFaces(int dir);
        Boundary4108Entry GetBoundaryEntry(int dir);
    }
}
