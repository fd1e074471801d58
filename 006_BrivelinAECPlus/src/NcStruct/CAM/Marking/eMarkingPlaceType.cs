/*
 * Marking placement mode, with eNull as the zero default.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Marking;

public enum eMarkingPlaceType
{
    eNull,
    ePurlinOnTiepiece
}
