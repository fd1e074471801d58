// stand-in: the plug-in's text table ASTR (its texts are hidden in no file of the sources).
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the ASTR text table: each text gives its own name back.
    /// </summary>
    internal static class ASTR
    {
        internal static string DegreeValue { get { return "DegreeValue"; } }
    }
}
