namespace Brivelin.Glaserdiagramm
{
    /// <summary>
    /// Marks a form that holds a Glaser diagram page (the psi bridge dialog); it asks for no members.
    /// </summary>
    public interface IGlaserDiagramController
    {
    }
}
