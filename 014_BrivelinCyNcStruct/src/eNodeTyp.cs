namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Knotentypen, die die Struktur selbst vergibt bzw. auswertet.
    /// </summary>
    public enum eNodeTyp
    {
        /// <summary>
        /// Durchgangsknoten am Giebel (Eck.., I..); GET-Parameter überspringen ihn.
        /// </summary>
        eLookThroughGable = 20002,
        /// <summary>
        /// Vorlage Ortgang links.
        /// </summary>
        eTemplateVergeLeft = 21001,
        /// <summary>
        /// Vorlage Ortgang rechts.
        /// </summary>
        eTemplateVergeRight = 21002,
        /// <summary>
        /// Vorlage First.
        /// </summary>
        eTemplateRidge = 21003,
        /// <summary>
        /// Vorlage Dachrinne.
        /// </summary>
        eTemplateRaingutter = 21004
    }
}
