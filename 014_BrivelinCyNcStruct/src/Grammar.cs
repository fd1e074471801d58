namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Namen der Knotenparameter eines Balkens: Länge, Breite, Höhe, Name, Position. Die Solids des
    /// Balkens lesen sie als Ausdrücke ("&amp;LEN").
    /// </summary>
    public static class Grammar
    {
        public const string LEN = "LEN";
        public const string WDT = "WDT";
        public const string HGT = "HGT";
        public const string NAM = "NAM";
        public const string POS = "POS";
    }
}
