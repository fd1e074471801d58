using System;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Lage des Balkenquerschnitts zu seiner Achse (NcNode.CreateBeamNode). Im Achssystem läuft x
    /// längs der Achse, y waagrecht quer, z so weit wie möglich nach oben; die Breite liegt in y,
    /// die Höhe in z.
    /// </summary>
    [Serializable]
    public enum eAxisPosture
    {
        /// <summary>Die Achse liegt in der Mitte des Querschnitts.</summary>
        eCenter = 0,
        /// <summary>Die Achse liegt mittig auf der Oberseite; der Balken hängt darunter.</summary>
        eYPos = 1,
        /// <summary>Die Achse liegt mittig auf der Unterseite; der Balken steht darauf.</summary>
        eYNeg = 2,
        /// <summary>Die Achse liegt auf der Oberkante der -y-Seite; der Balken liegt auf +y daneben.</summary>
        eZPos = 3,
        /// <summary>Die Achse liegt auf der Oberkante der +y-Seite; der Balken liegt auf -y daneben.</summary>
        eZNeg = 4,
        /// <summary>Die Achse liegt in der Mitte des Querschnitts.</summary>
        eXPos = 5,
        /// <summary>Die Achse liegt mittig auf der Unterseite (Bretter, die auf ihr liegen).</summary>
        XL = 6,
        /// <summary>Die Achse liegt in der Mitte des Querschnitts.</summary>
        eInTrivial = 7,
        /// <summary>Stehend: die Achse auf der Unterkante der -y-Seite, der Balken auf +y daneben.</summary>
        WYPosUpBinde = 8,
        /// <summary>Stehend: die Achse auf der Unterkante der +y-Seite, der Balken auf -y daneben.</summary>
        WYNegUpBinde = 9,
        /// <summary>Stehend: die Achse mittig auf der Unterseite.</summary>
        WZPosUpBinde = XL,
        /// <summary>Die Achse liegt in der Mitte des Querschnitts.</summary>
        At_offset_global_axisYZ = eCenter,
        // Lagen, die 006 unter diesen Namen setzt; ohne eigenen Versatz (wie die Mitte).
        z0 = 10,
        YMajor = 11,
        ySide = 12,
        HORIZONTAL = 13,
        axpU = 14,
        aPostureZtoZ = 15,
        ePosture_XY = 16,
        ePosture_XZ = 17,
        // Name einer anderen Version (021, Stäbe: längs der Achse gerichtet); ohne eigenen Versatz.
        gerichtet = 18
    }
}
