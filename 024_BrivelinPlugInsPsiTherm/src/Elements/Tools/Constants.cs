// stand-in: the status text key table the detail's extend tool names, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    /// <summary>Stand-in name table: each member its own name (the key the text is looked up by).</summary>
    internal static class Constants
    {
        internal const string CysIdFoilAction = "CysIdFoilAction";
        internal const string CysIdScalingAction = "CysIdScalingAction";
    }
}
