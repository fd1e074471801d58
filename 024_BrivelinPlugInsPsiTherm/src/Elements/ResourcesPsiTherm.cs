// stand-in: the resource key table the boundary legend tool names, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name (the resource key it is looked up by).</summary>
    internal static class ResourcesPsiTherm
    {
        internal const string IDS_CLEAR_AREA_BEFORE_CALCULATION = "IDS_CLEAR_AREA_BEFORE_CALCULATION";
    }
}
