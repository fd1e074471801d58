/*
 * Holds the parameters of a sloping birdmouth and turns them into a CNC node. New_CNC starts from
 * the node made by the base class's CncBase and adds eight named parameters taken from this class
 * and the base class. It then sets the processing type and the reference side. Finally it attaches
 * a SolidBrick carrying eight movements added in a fixed order. Any exception during this returns
 * null instead of a partly built node, so callers must check the result.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
  /// <summary>
  /// Zusammenfassung für clsParaSlopingBrdMth.
  /// </summary>
  public class ParaSlopingBrdMth : ParaBaseBirdmouth
  {
    //----------- Attribute -----------

    /// <summary>
    /// 0   Hip
    /// 1   Valley
    /// </summary>
    public int iLocation;

    /// <summary>
    /// New_CNC copies the current value into a parameter, so changing this field after the call
    /// does not alter a node that already exists.
    /// </summary>
    public double dBevel = 30;

    public double dAngle = 70;

    /// <summary>
    /// (in mm)
    /// </summary>
    public double dHipHeight = 200;

    /// <summary>
    /// (in mm)
    /// </summary>
    public double dBmthDpthPlb = 180;



    //----------- Methoden -----------

    public ParaSlopingBrdMth()
    {
    }

    public NcNode New_CNC()
    {
      try
      {
        NcNode pBro = CncBase.New_CNC();
        pBro.Name = L.stL(2058);

        // Parameter
        int i1 = pBro.Parameter.Add(new NcPara(L.stL(2061), RL));
        int i2 = pBro.Parameter.Add(new NcPara(L.stL(2063), iLocation));
        int i3 = pBro.Parameter.Add(new NcPara(L.stL(2085), dBevel));
        int i4 = pBro.Parameter.Add(new NcPara(L.stL(2087), dAngle));
        int i5 = pBro.Parameter.Add(new NcPara(L.stL(2089), dHipHeight));
        int i6 = pBro.Parameter.Add(new NcPara(L.stL(2091), dBmthDpthPlb));
        int i7 = pBro.Parameter.Add(new NcPara(L.stL(2094), purlinWidth));
        // purlinWidth and splinterFree come from the base class, so the node gets whatever values
        // were set there before this call.
        int i8 = pBro.Parameter.Add(new NcPara(L.stL(2064), splinterFree));

        // Typ
        pBro.Typ = (int)EnmCncTyp.BirdmouthSloping;

        // Referenzseite
        pBro.RefPageTyp = refPage;

        // Brick for processing machine
        SolidBrick sldBrk = new SolidBrick(pBro, L.stL(2065), L.stL(2090), L.stL(2062), L.stL(2069));
        // The brick's movements are kept in the order added: two translations, three rotations,
        // two mirrors and a final translation. Reordering these lines reorders that list.
        int im1 = sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2092), L.stL(2060), L.stL(2110)));		  // Hip->Point P30
        int im2 = sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2060), L.stL(2060), L.stL(2093)));			// RefX -> Point P5
        int im3 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2060), L.stL(2095)));	// rotY
        int im4 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2060), L.stL(2111)));	// rotY
        int im5 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2112), L.stL(2060)));	// rotZ
        int im6 = sldBrk.Movements.Add(new NcMovementMirrow(L.stl[134], L.stL(2060), L.stL(2060)));					// mirr X (X-Plane)
        int im7 = sldBrk.Movements.Add(new NcMovementMirrow(L.stL(2060), L.stl[134], L.stL(2060)));					// mirr X (Y-Plane)
        int im8 = sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2060), L.stL(2066), L.stL(2132)));		// to Calculation Point

        pBro.Solids.Add(sldBrk);
        return pBro;
      }
      catch
      { return null; }
    }
  }
}
