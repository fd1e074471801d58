namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
	/// <summary>
	/// ParaHorMortise, Zapfenparameter erzeugen
	/// </summary>
	public class ParaHorMortise:ParaBaseTenon
	{
		//------------------------------------------------------------------

		//============================================================
		/// <summary>
		/// neue (default-)Bearbeitung erzeugen
		/// </summary>
		/// <returns>CNC-Bearbeitung</returns>
		public Brivelin.CyNcStruct.NcNode New_CNC()
		{
			try
			{
				Brivelin.CyNcStruct.NcNode mastercam=Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
				mastercam.Name=A.SL.L(188870);//Mortise 

				//Bearbeitungsparameter erzeugen
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199787),(double)RL));// RL 
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200555),dTenLength));//tenon length
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(1422),dDepth));//mortise depth  dMortDepth=
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201546),dWidth));//dWidth   
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203223),dForm));//Form =0: Loch =1 Tasche
				mastercam.Typ=502;
				mastercam.RefPageTyp=refPage;
				//Bearbeitung erzeugen
				string sMs=A.SL.L(199471);//math.max
				// This is an exact floating-point compare; ParaTenonHoriz uses NearEqual for the
				// same test, so a dForm of 0.9999999 takes different branches in the two classes.
				if(dForm==1.0) 
					sMs=A.SL.L(199122);//0
				Brivelin.AECPlus.NcStruct.Solids.SolidTenon geomNC=new Brivelin.AECPlus.NcStruct.Solids.SolidTenon(mastercam,A.SL.L(199303),A.SL.L(200586),A.SL.L(201549),A.SL.L(199208),sMs); //RL X DT X BT X Truncated Ends
				// Depths of 0.00001 or less are treated as zero, and the depth-dependent offsets
				// are replaced with fixed expressions.
				if(dDepth>0.00001)
				{
					geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(201230))); //Verschieben Y kys=DT/2.0
					geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(203230),A.SL.L(199122),A.SL.L(200591))); //Verschieben Tiefe kz=MortDepth - nut-kz=0
				}
				else	  
				{
					geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(199122))); //Verschieben Y kys=DT/2.0
					geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(203230),A.SL.L(199122),A.SL.L(199122))); //Verschieben Tiefe kz=MortDepth - nut-kz=0	
				}
										
				//Bearbeitung an Block hängen
				mastercam.Solids.Add(geomNC);
			
				return mastercam;
			}
			catch
			{
				return null;
			}
		}
	}
}
