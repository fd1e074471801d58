// stand-in: the mesh generator's hidden-string table; decodes nothing.
namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Stand-in for the mesh generator's hidden-string table (MESH3DC.ResString[id]). No text is
    /// decoded: a lookup gives the id back as text ("#123").
    /// </summary>
    internal sealed class MESH3DC
    {
        internal static readonly MESH3DC ResString = new MESH3DC();

        internal string this[int id]
        {
            get { return "#" + id.ToString(); }
        }
    }
}
