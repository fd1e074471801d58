/*
 * Enumerations for the roof section tools: which point stays fixed when eave height, ridge height,
 * or a centre purlin's ground distance or support height is adjusted, where the roof rotates, how
 * eaves are cut, how laths lie, which side a section is on, and the type, placement and alignment
 * of tie pieces. Each centre-purlin enum ends with the value the other one adjusts, marked as the
 * variable.
 */
namespace Brivelin.AECPlus.BatiRoof;

public enum eCentrePurGroundDisAdjustPoint
{
    eAdjustAtRidge,
    eAdjustAtInferiorPurlin,
    eAdjustAtHeightAboutWall,
    eAdjustAtEave,
    eAdjustAtRidgePurlin,
    eSuppHeightVariable
}

public enum eCentrePurSuppHeightAdjustPoint
{
    eAdjustAtRidge,
    eAdjustAtInferiorPurlin,
    eAdjustAtHeightAboutWall,
    eAdjustAtEave,
    eAdjustAtRidgePurlin,
    eGroundDistanceVariable
}

public enum eDirectionLineRefPoint
{
    ePrevCreaseIntersectPoint,
    eWallPoint,
    eEavePoint
}

public enum eEavesHeightAdjustPoint
{
    eAdjustAtRidge,
    eAdjustAtInferiorPurlin,
    eAdjustAtHeightAboutWall,
    eChangeSupportHeight,
    eChangeProjection
}

public enum eEavesType
{
    eParallel,
    eVertikal,
    eVertikalTop
}

public enum eLathLocation
{
    eFlat,
    eOnEdge
}

public enum eRidgeHeightAdjustPoint
{
    eAdjustAtEave,
    eAdjustAtInferiorPurlin,
    eAdjustAtHeightAboutWall,
    eChangeSupportHeight,
    eAdjustAtCentrePurlin
}

public enum eRotationPoint
{
    eEave,
    eInferiorPurlin,
    eRoofOutSide,
    eCentrePurlin,
    eRidgePurlin,
    eRidge
}

public enum eSectionType
{
    eLeft,
    eRight
}

public enum eTiePieceAlignment
{
    eLeft,
    eRight,
    eMiddle,
    eDoubleSided
}

public enum eTiePieceLocation
{
    eBelow,
    eAbove,
    eBetween,
    eFree
}

public enum eTiePieceType
{
    eCollarBeam,
    eRidgeStraps
}
