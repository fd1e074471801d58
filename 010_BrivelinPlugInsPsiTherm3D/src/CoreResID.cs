// stand-in: the core's resource ids the plug-in names (no file holds the class).
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the resource id table: each id is its own name, the key ResourceHelper looks
    /// up.
    /// </summary>
    internal static class CoreResID
    {
        internal const string Msg_OnlyOneElementAllowed = "Msg_OnlyOneElementAllowed";
    }
}
