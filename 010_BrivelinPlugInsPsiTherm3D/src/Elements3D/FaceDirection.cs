namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// Direction of the heat flow through a boundary face, in the order of a boundary's table
    /// entries.
    /// </summary>
    public enum FaceDirection
    {
        horizontal,
        down,
        up
    }
}
