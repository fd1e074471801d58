using System;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Boolsche Operation, mit der ein Solid bzw. Knoten mit seinem Vater verknüpft wird.
    /// </summary>
    [Serializable]
    public enum eBooleanOperation
    {
        /// <summary>
        /// Vereinigung (Kugel1 + Kugel2); der Default.
        /// </summary>
        eUnion = 0,
        /// <summary>
        /// Differenz (Kugel1 - Kugel2).
        /// </summary>
        eDifference = 1,
        /// <summary>
        /// Schnittmenge (Kugel1 * Kugel2).
        /// </summary>
        eIntersection = 2,
        /// <summary>
        /// Eigenständiger Knoten: sein Solid wird nicht mit dem Vater verknüpft.
        /// </summary>
        eAddNode = 3,
        eXOR = 4,
        /// <summary>
        /// Ausgefräst: eine Differenz.
        /// </summary>
        Ausgefraest = eDifference
    }
}
