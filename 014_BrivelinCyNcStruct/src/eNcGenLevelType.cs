namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Erzeugungsstufe eines Knotens, aus dem Filter der Erzeugungsstufen (NcTree.GenLevelListAdd).
    /// </summary>
    public enum eNcGenLevelType
    {
        /// <summary>
        /// Normal: Solids werden erzeugt.
        /// </summary>
        eSUB = 0,
        /// <summary>
        /// Nur Parameter ändern.
        /// </summary>
        eChangeParameter = 1,
        /// <summary>
        /// Für diesen Knoten werden keine Solids erzeugt.
        /// </summary>
        eSolidsNoGenerate = 2,
        // name of another version 006 uses
        None = 3
    }
}
