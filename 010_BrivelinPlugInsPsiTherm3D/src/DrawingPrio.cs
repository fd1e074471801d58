namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Drawing priorities of the plug-in's elements (a higher one is drawn later, on top).
    /// </summary>
    internal static class DrawingPrio
    {
        /// <summary>Legend elements: drawn above the detail's elements (the 2D material legend's 16).</summary>
        internal const int CYELEMENT = 16;
    }
}
