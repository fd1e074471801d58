namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
	/// <summary>
	/// ParaBaseTenon Basisklasse der Paramter für Zapfenverbindungen
	/// </summary>
	public class ParaBaseTenon:Brivelin.CyNcStruct.CAM.CncBasePara
	{
		public int				RL           =0;		// Zuschnitt 
		/// <summary>
		/// The defaults are small fractions (0.03, 0.04, 0.08, 0.01), which suggests the base unit
		/// here is larger than in ParaBlockingGroove.
		/// </summary>
		public double 			dWidth       =0.03; 	// Zapfenbreite
		/// <summary>
		/// dForm is compared with 1.0; other values are treated like 0.
		/// </summary>
		public double 			dForm        =0.0;		// Zapfenform 0.0  oder 1.0 Ecken rund oder nicht
		public double 			dDepth       =0.04;		// Tiefe
		public double             dTenLength   =0.08;     // Zapfenlänge
		public double 			dBackCut     =0.01;     // Aussparung an Rückseite
		public Brivelin.CyNcStruct.eRefPageTyp		refPage = Brivelin.CyNcStruct.eRefPageTyp.eTop;

		public double Length{	get{return locPt.x;}
			set{locPt.x=value;}}

		public double crossY{   get{return locPt.y;}
			set{locPt.y=value;}}

		public double crossZ{ 	get{return locPt.z;}
			set{locPt.z=value;}}
	}
}
