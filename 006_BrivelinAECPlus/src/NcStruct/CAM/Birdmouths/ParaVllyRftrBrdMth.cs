/*
 * Holds the parameters of a valley rafter birdmouth and turns them into a CNC node the same way as
 * the sloping birdmouth. It uses its own name, the type BirdmouthValley and its own parameter keys
 * for the angle and the height. New_CNC adds nine parameters, the ninth being the base class's
 * reliefCut. It then attaches a SolidBrick with eight movements whose rotation and final
 * translation use different keys from the sloping birdmouth. Any exception yields null.
 */
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
  /// <summary>
  /// Zusammenfassung für clsParaVllyRftrBrdMth.
  /// </summary>
  public class ParaVllyRftrBrdMth : ParaBaseBirdmouth
  {
    /// <summary>
    /// 0   Hip
    /// 1   Birdmouth
    /// </summary>
    public int iLocation;

    public double dBevel = 30;

    public double dAngle = 70;

    /// <summary>
    /// (in mm)
    /// </summary>
    public double dValleyHeight = 200;

    /// <summary>
    /// (in mm)
    /// </summary>
    public double dBmthDpthPlb = 180;



    //----------- Methoden -----------

    public ParaVllyRftrBrdMth()
    {
    }

    public NcNode New_CNC()
    {
      try
      {
        NcNode pBro = CncBase.New_CNC();
        pBro.Name = L.stL(2057);

        // Parameter
        int i1 = pBro.Parameter.Add(new NcPara(L.stL(2061), RL));
        int i2 = pBro.Parameter.Add(new NcPara(L.stL(2063), iLocation));
        int i3 = pBro.Parameter.Add(new NcPara(L.stL(2085), dBevel));
        // The angle and valley height use keys 2107 and 2109 instead of the sloping birdmouth's
        // 2087 and 2089. The bevel, depth, purlin width and splinter-free keys are shared.
        int i4 = pBro.Parameter.Add(new NcPara(L.stL(2107), dAngle));
        int i5 = pBro.Parameter.Add(new NcPara(L.stL(2109), dValleyHeight));
        int i6 = pBro.Parameter.Add(new NcPara(L.stL(2091), dBmthDpthPlb));
        int i7 = pBro.Parameter.Add(new NcPara(L.stL(2094), purlinWidth));
        int i8 = pBro.Parameter.Add(new NcPara(L.stL(2064), splinterFree));
        // reliefCut is the only parameter with no counterpart in the sloping birdmouth.
        int i9 = pBro.Parameter.Add(new NcPara(L.stL(2133), reliefCut));

        // Typ
        pBro.Typ = (int)EnmCncTyp.BirdmouthValley;

        // Referenzseite
        pBro.RefPageTyp = refPage;

        // Brick for processing machine
        SolidBrick sldBrk = new SolidBrick(pBro, L.stL(2065), L.stL(2090), L.stL(2062), L.stL(2069));
        sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2092), L.stL(2060), L.stL(2110)));		  // Hip->Point P30
        sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2060), L.stL(2060), L.stL(2093)));			// RefX -> Point P5
        // Only these two rotation keys and the final translation key differ from the sloping
        // birdmouth. The two translations, the rotZ step and both mirrors are identical.
        int im1 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2060), L.stL(2113)));	// rotY
        int im2 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2060), L.stL(2122)));	// rotY
        int im3 = sldBrk.Movements.Add(new NcMovementRotationGRAD(L.stL(2060), L.stL(2112), L.stL(2060)));	// rotZ
        int im4 = sldBrk.Movements.Add(new NcMovementMirrow(L.stl[134], L.stL(2060), L.stL(2060)));					// mirr X (X-Plane)
        int im5 = sldBrk.Movements.Add(new NcMovementMirrow(L.stL(2060), L.stl[134], L.stL(2060)));					// mirr X (Y-Plane)
        int im6 = sldBrk.Movements.Add(new NcMovementTranslation(L.stL(2060), L.stL(2066), L.stL(2123)));		// to Calculation Point

        int i = pBro.Solids.Add(sldBrk);
        return pBro;
      }
      catch
      { return null; }
    }
  }
}
