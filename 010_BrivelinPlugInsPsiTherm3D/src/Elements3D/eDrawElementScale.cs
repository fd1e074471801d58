namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// Skalierung des angezeigten Gebildes
    /// </summary>
    public enum eDrawElementScale
    {
        /// <summary>
        /// Scale applied to the displayed element.
        /// </summary>
        one,
        toNine,
        toEight
    }
}
