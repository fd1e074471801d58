using Brivelin.CyNcStruct.NcNodeTypes;

namespace Brivelin.AECPlus.NcStruct.CAM
{
    /// <summary>
    /// Machining node types by the names the saw, profile, scarf and shoulder sets use: the CNC
    /// machine types of the NC structures.
    /// </summary>
    public enum eMachLib
    {
        SawCut = CNCMachineTyp.eSAW_CUT,
        ComplexProfileOneBlade = CNCMachineTyp.ePROFILE_COMPLEX,
        SimpleScarf = CNCMachineTyp.eSCARF_SIMPLE,
        ScarfJoint = CNCMachineTyp.eSCARF_JOINT,
        Shoulder = CNCMachineTyp.eSHOULDER_GIRT
    }
}
