// stand-in: the resource ids of another version the net and isotherm elements name (no file holds the class).
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the resource id table: each id is its own name, the key ResourceHelper looks
    /// up.
    /// </summary>
    internal static class IDS
    {
        internal const string CopyPropertiesFail = "CopyPropertiesFail";
        internal const string UndoRotateObject = "UndoRotateObject";
        internal const string PsiControlProps = "PsiControlProps";
    }
}
