namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>
    /// The drawing priorities the detail's plot and legend elements take (in no file; written from
    /// its callers): a plot above the material zones (7, doubled zones 8), a legend's lettering at
    /// the material legend's 16.
    /// </summary>
    internal static class DrawingPriorities
    {
        internal const int OrderedByDrawingPriority = 9;
        internal const int Lettering = 16;
    }
}
