/*
 * Builds a default CNC node tree for a horizontal end mortise from the tenon parameters inherited
 * from ParaBaseTenon plus a slot angle. New_CNC starts from the node returned by CncBase.New_CNC
 * and hangs a child geometry node under it. That child holds a moved plank brick intersected with
 * a moved SolidTenon. The current field values go into the root's parameter list, while the child
 * gets its own zero-valued parameters, four movements and an intersection operation. Values are
 * copied once as doubles, so later field changes do not reach a tree already returned.
 */
using System;

namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
	/// <summary>
	/// ParaHorEndMortise Parametern der horizontalen CNC-Schlitzbearbeitung
	/// </summary>
	public class ParaHorEndMortise:ParaBaseTenon
	{
		/// <summary>
		/// Written to the root parameter list by New_CNC with its default of 60.0 unless changed
		/// first.
		/// </summary>
		public double 			dAngle       =60.0;		// Schlitzwinkel
		//============================================================
		public Brivelin.CyNcStruct.NcNode New_CNC()
		{
			// Any exception while building the tree is caught and null is returned, so callers
			// must check for null; the partly built nodes are dropped.
			try
			{
				Brivelin.CyNcStruct.NcNode mastercam=Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
				mastercam.Name=A.SL.L(188843);//Mortice endluse

				Brivelin.CyNcStruct.NcNode geomNC=new Brivelin.CyNcStruct.NcNode(mastercam);
				geomNC.Name=A.SL.L(199170);//Geometry
				//Solid zusammensetzen
				Brivelin.CyNcStruct.Solids.SolidBrick plank=new Brivelin.CyNcStruct.Solids.SolidBrick(geomNC,A.SL.L(199820),A.SL.L(199831),A.SL.L(199831),A.SL.L(199831)); //widh X Height X Elementes STA
				plank.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202787),A.SL.L(199122),A.SL.L(201253))); //Verschieben 
				geomNC.Solids.Add(plank);
				
				
				// dForm is not consulted here, unlike in ParaHorMortise and ParaTenonHoriz, so
				// this SolidTenon always gets the same fifth argument.
				string sMs=A.SL.L(199471);//Math.max
				Brivelin.AECPlus.NcStruct.Solids.SolidTenon tenon=new Brivelin.AECPlus.NcStruct.Solids.SolidTenon(geomNC,A.SL.L(199303),A.SL.L(202937),A.SL.L(203064),A.SL.L(199208),sMs); //RL X DT X BT X Truncated Ends
				tenon.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202787),A.SL.L(199122),A.SL.L(203079))); 

				// The tenon is intersected within the child node, whereas ParaTenonHoriz builds a
				// SolidTenon with the same arguments and subtracts it.
				tenon.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eIntersection;
				geomNC.Solids.Add(tenon);

				//Bearbeitung erzeugen
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199787),(double)RL));// RL 
				// The root receives the current field values, including the inherited dBackCut and
				// dTenLength; dForm and the crossY/crossZ location are not written here.
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199084),dAngle));//dAngle
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201546),dWidth));//dWidth   
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(1422),dDepth));//mortise depth  dMortDepth=
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201410) ,dBackCut));//Back cut length X
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200555),dTenLength));//tenon length
				// Typ is 504 here; the sibling classes set 502, 500 and 700.
				mastercam.Typ=504;
				mastercam.RefPageTyp=refPage;
				//Außenparameter erzeugen
				//---------------------	
				//Aussen Parameter erzeugen
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203114),0.0, A.SL.L(199221)));//1values
				// Child parameters are built with the number 0.0 and a second A.SL.L string each;
				// none of the object's fields is copied into them.
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203121),0.0, A.SL.L(200586))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203134),0.0, A.SL.L(201549))); 

				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203147),0.0, A.SL.L(200591)));//kx=1values
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203158),0.0, A.SL.L(199221)));

				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203169),0.0, A.SL.L(199228))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203182),0.0, A.SL.L(201448)));//bind(ja/nein)Solids

				// Four movements are appended to the child in this order: translation, rotation,
				// mirror, translation.
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(203187),A.SL.L(199122),A.SL.L(199122)));//0,ky,kz
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(203206),A.SL.L(199122))); //x,alfa,z
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementMirrow(A.SL.L(199296),A.SL.L(199122),A.SL.L(199122))); //1,0,0
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(199122))); //x,ky,z  

				// The child node itself is also set to intersection, not to difference as in
				// ParaTenonHoriz.
				geomNC.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eIntersection ;
				//Bearbeitung in MasterCam hängen
				mastercam.Clients.Add(geomNC);
				//---------------------
			
				return mastercam;
			}
			catch(System.Exception)
			{
				return null;
			}
		}
	}
}
