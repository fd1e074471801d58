using System;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Bezugsseite eines Teils an seiner Vaterbohle. eLeft bis eTop sind die vier Seiten im
    /// Drehsinn (1 bis 4); GetRefPage addiert sie als Drehungen.
    /// </summary>
    [Serializable]
    public enum eRefPageTyp
    {
        eNULL = 0,
        eLeft = 1,
        eBottom = 2,
        eRight = 3,
        eTop = 4,
        eFront = 5,
        eBack = 6,
        eCenter = 7,
        // Seiten eines Balkens für NcPage (Ober-/Unterseite, Stirnseite am Anfang).
        eRafterA = 8,
        eRafterB = 9,
        BeamY_Z = 10,
        PlaneXY = 11,
        PlaneYZ = 12,
        SOLIDBOARD = 13,
        STOKE = 14,
        CondenserMode = 15,
        // Bezugsseiten der CAM-Parameter von 006.
        RP_GEO = 16,
        Face = 17,
        Plan_XZ = 18,
        eFirstPlane = 19,
        // names of another version 006 uses: the page through the beam's axis
        RPT_VIEWER = eCenter,
        beam = eCenter,
        // Namen einer anderen Version (006, Dachtragwerk)
        ePageVert = 20,
        XZ = 21
    }
}
