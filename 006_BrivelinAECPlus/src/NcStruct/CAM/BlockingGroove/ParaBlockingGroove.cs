namespace Brivelin.AECPlus.NcStruct.CAM.BlockingGroove
{
	/// <summary>
	/// Parameterklasse einer CNC-Schwalbenschwanznutbearbeitung
	/// </summary>
	public class ParaBlockingGroove:Brivelin.CyNcStruct.CAM.CncBasePara
	{
		/// <summary>
		/// RL is stored as an int but always written out to the CNC node as a double parameter.
		/// </summary>
		public int				RL           =0;		// Zuschnitt 
		public double 			dBevel       =0; 		// Plattenwinkel
		public Brivelin.CyNcStruct.eRefPageTyp		refPage = Brivelin.CyNcStruct.eRefPageTyp.eTop;
		public int				iGrvSide     =1;		// Schwalbenschwanznut Aussenansicht
		public int				iGrvOpp      =1;		// Schwalbenschwanznut gegenüberliegende Seite

		
		/// <summary>
		/// The defaults are larger whole numbers (25, 15, 20), not the small fractional values that
		/// ParaBaseTenon uses, so the two families do not share units by default.
		/// </summary>
		public double 			dAngle       = 25.0;		// NC_Betrag
		public double 			dDepth       =15.0;		// Fraestiefe
		public double 			dWidth       =20.0;		// Breite der Nut
		//-----------------------------------------------------------------------
		public double Length{	get{return locPt.x;}
			set{locPt.x=value;}}

		public double crossY{   get{return locPt.y;}
			set{locPt.y=value;}}

		public double crossZ{ 	get{return locPt.z;}
			set{locPt.z=value;}}

		//=============================================================
		/// <summary>
		/// erzeuge neue (default-)Bearbeitung
		/// </summary>
		/// <returns>CNC-Bearbeitung</returns>
		public Brivelin.CyNcStruct.NcNode New_CNC()
		{
			try
			{
				// Parameters are added in a fixed order to mastercam, and the geometry node adds
				// its own parameters under the same localized names, so names and order must be
				// kept in step between the two lists.
				Brivelin.CyNcStruct.NcNode mastercam=Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
				mastercam.Name=A.SL.L(202612);
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199787),(double)RL));//Plank :      
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(202641),(double)iGrvSide));//Cut Pocket
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(202648),(double)iGrvOpp));//opposite side
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199084),dAngle));//Tenon angle
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200640),dBevel));//Board Angle
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(1422),dDepth));//Branch depth
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201546),dWidth));//width
                
				// Typ 700 tags this node as the dovetail groove operation; the mortise and tenon
				// classes use 502, 504 and 500.
				mastercam.Typ=700;
				mastercam.RefPageTyp=refPage;

				// Bearbeitung erzeugen
				Brivelin.CyNcStruct.NcNode geomNC=new Brivelin.CyNcStruct.NcNode(mastercam);
				geomNC.Name=A.SL.L(199170);//Geometry

				// Only the exact value 1 adds the solid; any other value, including 2 or -1,
				// leaves it out.
				if(iGrvSide==1)
				{
					Brivelin.CyNcStruct.Solids.SolidBrick box=new Brivelin.CyNcStruct.Solids.SolidBrick(geomNC,A.SL.L(199820),A.SL.L(201549),A.SL.L(199831),A.SL.L(199831)); //widh X Height X Elementes STA
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202655),A.SL.L(199122),A.SL.L(200776))); //verschieben in der Mitte X
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementMirrow(A.SL.L(199296),A.SL.L(199122),A.SL.L(199122))); //Drehen in der Mitte X

					// The movements of a solid are applied in the order they are added, so the
					// mirror, the rotations and then the translations must keep this sequence.
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(200992),A.SL.L(199122))); //drehen in der Mitte Y
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(199122),A.SL.L(202670))); //drehen in der Mitte Z

					//Verschiebe zu dem angegebene Durchmesser
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(200591)));//Y=width/2  Z=dept

					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(199122),A.SL.L(202683))); //x=0	y=0	z=Weg stucks/2

					geomNC.Solids.Add(box);

				}

				// When both flags are 0 the geometry node holds no solids, yet it is still
				// attached with a cut operation.
				if(iGrvOpp==1)
				{
					Brivelin.CyNcStruct.Solids.SolidBrick box=new Brivelin.CyNcStruct.Solids.SolidBrick(geomNC,A.SL.L(199820),A.SL.L(201549),A.SL.L(199831),A.SL.L(199831)); //widh X Height X Elementes STA
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202655),A.SL.L(199122),A.SL.L(201209))); //verschieben in der Mitte X 
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementMirrow(A.SL.L(199296),A.SL.L(199122),A.SL.L(199122))); //Drehen in der Mitte X

					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(202718),A.SL.L(199122))); //drehen in der Mitte Y
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(199122),A.SL.L(199221))); //x =kdx
			

					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(199122),A.SL.L(202670))); //drehen in der Mitte Z

					//Verschiebe zu dem angegebene Durchmesser
					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(202729))); //Y=width/2 Z=dept


					box.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(199122),A.SL.L(202736))); //x=0	y=0	z=Weg stucks/2

					// This second body intersects the body before it rather than cutting, so the
					// two bodies together shape the groove.
					box.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eIntersection;
					geomNC.Solids.Add(box);
				}
				
				// Außenparameter erzeugen
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199787),0.0 ,A.SL.L(199296)));//length   
				// Each outer parameter starts at 0.0 and carries an expression string as its third
				// argument, which presumably links it to the matching value in mastercam.
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(202641),0.0,A.SL.L(202769))); //innenparameter Cut Pocket
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(202648),0.0,A.SL.L(202778))); //innenparameter op site side
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199084),0.0, A.SL.L(199228)));//Tenon angle
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200640),0.0, A.SL.L(200992)));//board angl
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(1422),0.0, A.SL.L(200591)));//Tenon depth
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201546),0.0, A.SL.L(201549)));//width

				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199125),0.0, A.SL.L(202564)));//cross x 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199130),0.0, A.SL.L(199221)));//Y, default

				geomNC.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eDifference;

				//Bearbeitung in MasterCam hängen
				mastercam.Clients.Add(geomNC);
			
				return mastercam;
			}
			catch
			{
				// Any exception is swallowed, so callers must check for null.
				return null;
			}
		}
	}
}
