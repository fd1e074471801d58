/*
 * Builds a default CNC node tree for a horizontal tenon, extending the ParaBaseTenon fields with
 * angle, bevel, rotation and a chamfer flag. New_CNC takes the base node from CncBase.New_CNC and
 * creates a child geometry node. That node holds a moved plank brick from which a moved SolidTenon
 * is subtracted. The root receives ten parameters holding the current field values. The child gets
 * eight zero-valued parameters, six movements and a difference operation before it is attached to
 * the root's Clients. dForm decides the fifth SolidTenon argument, so it must be set before
 * New_CNC is called.
 */
using System;

namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
	/// <summary>
	/// ParaTenonHoriz, CNC-Parameter
	/// </summary>
	public class ParaTenonHoriz:ParaBaseTenon
	{
		/// <summary>
		/// These four fields are all written to the root parameter list by New_CNC; iChamfered is
		/// cast to double, so the default 1 is stored as 1.0.
		/// </summary>
		public double 			dAngle       = 60.0;		// Zapfenwinkel
		public double 			dBevel       =0; 		// Schrägzapfenw.
		public double 			dRotation    =0.0;		// Rotation
		public int              iChamfered   =1;    // Chamfered 0 nein bzw 1 ja

		//============================================================
		public Brivelin.CyNcStruct.NcNode New_CNC()
		{
			// An exception anywhere in the build is caught and turned into a null return,
			// discarding the partial tree.
			try
			{
				Brivelin.CyNcStruct.NcNode mastercam=Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
				mastercam.Name=A.SL.L(198879);//Tenon

				//erzeuge Geometrie Solid zusammensetzen
				Brivelin.CyNcStruct.NcNode geomNC=new Brivelin.CyNcStruct.NcNode(mastercam);
				geomNC.Name=A.SL.L(199170);//Geometry

				// The plank brick and its translation use the same arguments as in
				// ParaHorEndMortise.
				Brivelin.CyNcStruct.Solids.SolidBrick plank=new Brivelin.CyNcStruct.Solids.SolidBrick(geomNC,A.SL.L(199820),A.SL.L(199831),A.SL.L(199831),A.SL.L(199831)); //widh X Height X Elementes STA
				plank.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202787),A.SL.L(199122),A.SL.L(201253))); //Verschieben 
				geomNC.Solids.Add(plank);
				
				
				string sMs=A.SL.L(199471);//Math.max
				// A tolerance comparison is used rather than ==, so a dForm slightly off 1.0 after
				// arithmetic still switches the argument; with the default 0.0 the first string is
				// kept.
				if(Brivelin.CyMath.Util.NearEqual(dForm,1.0)) 
					sMs=A.SL.L(199122);//0

				Brivelin.AECPlus.NcStruct.Solids.SolidTenon tenon=new Brivelin.AECPlus.NcStruct.Solids.SolidTenon(geomNC,A.SL.L(199303),A.SL.L(202937),A.SL.L(203064),A.SL.L(199208),sMs); //RL X DT X BT X Truncated Ends
				tenon.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(202787),A.SL.L(199122),A.SL.L(203301))); //Verschieben 
				// Subtracting the tenon from the plank within the child is the main difference
				// from ParaHorEndMortise, which intersects them.
				tenon.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eDifference;
				geomNC.Solids.Add(tenon);

				//Bearbeitung erzeugen
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199787),(double)RL));// RL 
				// RL and iChamfered are widened from int; every other root parameter is a double
				// field taken as is.
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201546),dWidth));//dWidth   
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(1422),dDepth));//mortise depth  dMortDepth=
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200555),dTenLength));//tenon depth, dTenDepth=	
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(201410),dBackCut));//Back cut depth
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(199084),dAngle));//Tenon angle
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(200640),dBevel));//Board Angle
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203338),dRotation));//dRotation	
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203223),dForm));//Form =0: Loch =1 Tasche
				mastercam.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203347),(double)iChamfered));  //Chamfered
	        
				// Typ 500 distinguishes this node from the 502 and 504 set by the mortise classes.
				mastercam.Typ=500;
				mastercam.RefPageTyp=refPage;
				//Außenparameter erzeugen
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203114),0.0, A.SL.L(199221)));//1values
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203121),0.0, A.SL.L(200586))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203134),0.0, A.SL.L(201549))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203147),0.0, A.SL.L(200591)));//kx=1values
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203158),0.0, A.SL.L(199221)));
				// Compared with ParaHorEndMortise, the child gets one extra zero-valued parameter
				// here, making eight in total.
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203354),0.0, A.SL.L(203365))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203169),0.0, A.SL.L(199228))); 
				geomNC.Parameter.Add(new Brivelin.CyNcStruct.NcPara(A.SL.L(203182),0.0, A.SL.L(201448)));//bind(ja/nein)Solids

				// Six movements are appended in this order: rotation, translation, two rotations,
				// mirror, translation; the last four use the same arguments as the end mortise.
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(199122),A.SL.L(203374)));//drehen Tenon anhand der übergebenen Drehung 0,0, Z=kdz=dRotation  
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(203187),A.SL.L(199122),A.SL.L(199122)));//verschieben Zapfen anhand der Zapfentiefe X, addiert 0,0
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(203385),A.SL.L(199122),A.SL.L(199122)));//drehen Zapfen um X, 0,0		
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementRotationGRAD(A.SL.L(199122),A.SL.L(203206),A.SL.L(199122))); // X,Alfa,0
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementMirrow(A.SL.L(199296),A.SL.L(199122),A.SL.L(199122))); 
				geomNC.Movements.Add(new Brivelin.CyNcStruct.NcMovementTranslation(A.SL.L(199122),A.SL.L(201096),A.SL.L(199122))); //Verschieben Tiefe 0,kys,0

				// The child node is set to difference, where ParaHorEndMortise sets intersection.
				geomNC.BooleanOperation=Brivelin.CyNcStruct.eBooleanOperation.eDifference;
				//Bearbeitung an Block hängen
				mastercam.Clients.Add(geomNC);
			
				// Only the root is returned; the geometry node is reachable through its Clients
				// list.
				return mastercam;
			}
			catch(System.Exception)
			{
				// Callers receive null instead of an exception and must handle it.
				return null;
			}
		}
	}
}
