/*
 * Holds integer codes for machining operation kinds as constants on a struct with no instance
 * fields, so callers use them as plain ints rather than enum values. Codes mostly rise in blocks
 * of a hundred per family of operation, and every code lies strictly between the eBEGIN value 0
 * and the eEND value 9999.
 */
namespace Brivelin.CyNcStruct.NcNodeTypes {
	//==========================================================
	// CNCMachineTyp
	//==========================================================

	/// <summary> Represents the structure for CNC machine types. </summary>
	public struct CNCMachineTyp {

		/// <summary> Indicates the beginning of the type sequence. </summary>
		public const int eBEGIN = 0;

		/// <summary>
		/// Saw cut codes take 100 to 103 and 109; no constant here holds 104 to 108.
		/// </summary>
		public const int eSAW_CUT = 100;

		public const int eVALLEY_CUT = 101;

		public const int eHIP_RIDGE_CUT = 102;

		public const int eVCUT = 103;

		public const int eDADO_WITH_SAW = 109;

		/// <summary>
		/// Birdmouth variants start at 200; no constant here holds 204 or 206 to 209.
		/// </summary>
		public const int eBIRDMOUTH = 200;

		public const int eVALLEY_RAFTER_BDM = 201;

		public const int eSLOPING_BDM = 202;

		public const int eHIP_RAFTER_BDM_HALF = 203;

		/// <summary>
		/// 2031 falls outside the 200 to 299 block of the other birdmouth codes, so code / 100
		/// gives 20 for it instead of 2.
		/// </summary>
		public const int eHIP_RAFTER_BDM = 2031;

		public const int eRISING_BDM = 205;

		public const int eBLIND_BDM = 210;

		public const int eHOUSE_SEAT_CUT = 300;

		public const int ePARALLELO_HOUSING = 301;

		public const int eLAP_JOINT = 302;

		public const int eSEATHING_CUT = 303;

		public const int eBEAM_END_LAP = 304;

		public const int ePLUMB_HOUSING = 305;

		public const int eCOMPOUND_HOUSING = 306;

		public const int e3D_POCKET = 308;

		public const int eDRILLING = 400;

		public const int eBEAM_END_DRILLING = 401;

		public const int eBEVELED_DRILLING = 402;

		public const int eTENON_HORIZ = 500;

		public const int eTENON_VERT = 501;

		public const int eMORTISE_HORZ = 502;

		public const int eMORTISE_VERT = 503;

		public const int eMORTISE_END_HORZ = 504;

		public const int eMORTISE_END_VERT = 505;

		public const int eMARKING = 600;

		public const int eBLOCKING_GROOVE = 700;

		public const int eSLOT = 800;

		public const int ePROFILE_CONCAVE = 900;

		public const int ePROFILE_CONVEX = 901;

		public const int ePROFILE_COMPLEX = 902;

		public const int eSHOULDER_GIRT = 1000;

		public const int eSHOULDER_BRACE = 1001;

		public const int eRIDGE_LAP = 1100;

		public const int eSCARF_SIMPLE = 1200;

		public const int eSCARF_JOINT = 1300;

		public const int ePLANING = 1400;

		/// <summary>
		/// Chamfer takes 1502, and no constant here holds 1500 or 1501.
		/// </summary>
		public const int eCHAMFER = 1502;

		public const int eLOG_HOME = 1600;

		public const int eDOVETAIL_HORZ = 1700;

		public const int eDOVETAIL_VERT = 1701;

		public const int eDOVETAIL_ANGLED_MORTIESE = 1702;

		public const int eDOVETAIL_VERT_MORTIESE = 1703;

		public const int eDOVETAIL_HORZ_END_MORTIESE = 1704;

		/// <summary>
		/// 9501 is the highest operation code, just below the eEND value 9999.
		/// </summary>
		public const int eOPENING_SOLID = 9501;

		public const int eEND = 9999;

	}
}
