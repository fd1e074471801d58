// stand-in: the resource name class the U-value section's properties name, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class Res
    {
        internal static class String
        {
            internal const string EX_Destination_parameter_must_be_of_type_0 = "EX_Destination_parameter_must_be_of_type_0";
        }
    }
}
