/*
 * Drilling placement mode; its values start at 1, so zero matches neither.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Drilling;

public enum eDrillingPlaceType
{
    efree = 1,
    eTiePieceWithPurlin = 2
}
