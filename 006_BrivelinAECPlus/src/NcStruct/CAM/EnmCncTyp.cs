using Brivelin.CyNcStruct.NcNodeTypes;

namespace Brivelin.AECPlus.NcStruct.CAM
{
    /// <summary>
    /// Birdsmouth node types by the names the birdsmouth sets use: the CNC machine types of the
    /// NC structures.
    /// </summary>
    public enum EnmCncTyp
    {
        BirdmouthSloping = CNCMachineTyp.eSLOPING_BDM,
        BirdmouthValley = CNCMachineTyp.eVALLEY_RAFTER_BDM
    }
}
