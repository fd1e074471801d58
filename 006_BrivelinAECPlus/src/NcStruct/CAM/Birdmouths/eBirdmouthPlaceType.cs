/*
 * Birdmouth placement mode: automatic, hip or valley rafter to purlin, or supporting planes.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths;

public enum eBirdmouthPlaceType
{
    eAutomatic,
    eHipValleyRafterToPurlin,
    eSupportingPlanes
}
