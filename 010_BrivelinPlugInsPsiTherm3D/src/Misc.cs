namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Small constants shared by the plug-in's tools.
    /// </summary>
    internal static class Misc
    {
        /// <summary>Lengths below this count as zero.</summary>
        internal const double SMALL = Brivelin.CyMath.Util.EpsDefault;
    }
}
