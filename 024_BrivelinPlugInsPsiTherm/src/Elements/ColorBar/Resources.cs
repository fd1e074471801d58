// stand-in: the resource name class the colour bar's properties name, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class Resources
    {
        internal const string WrongDataType = "WrongDataType";
    }
}
