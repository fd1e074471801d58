// stand-in: the parameter names of another version the net and isotherm properties name (no file holds the class; the file name keeps clear of IDS.cs).
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the parameter name table: each name is its own text.
    /// </summary>
    internal static class ids
    {
        internal const string destination = "destination";
    }
}
