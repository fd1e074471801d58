using Brivelin.CyNcStruct.NcNodeTypes;

namespace Brivelin.AECPlus.NcStruct.CAM
{
    /// <summary>
    /// Machining node types by the names the drilling and lap joint sets use: the CNC machine
    /// types of the NC structures.
    /// </summary>
    public enum eCncTyp
    {
        typ_ParaSimpleDrilling = CNCMachineTyp.eDRILLING,
        typ_ParaBeamEndDrilling = CNCMachineTyp.eBEAM_END_DRILLING,
        typ_ParaBeveledDrilling = CNCMachineTyp.eBEVELED_DRILLING,
        typ_ParaHouseLapSeating = CNCMachineTyp.eSEATHING_CUT,
        typ_ParaHouseLapTasche3D = CNCMachineTyp.e3D_POCKET,
        typ_ParaHouseLapRidge = CNCMachineTyp.eRIDGE_LAP
    }
}
