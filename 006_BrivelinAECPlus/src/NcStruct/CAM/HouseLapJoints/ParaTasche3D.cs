/*
 * Builds the NC node of type typ_ParaHouseLapTasche3D from house length, width, angle and two
 * bevels. It sets the type and reference face and attaches one brick solid placed by five
 * movements; dWidth and dHouseLength are inherited.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaTasche3D : ParaBaseHouseLapJoints
    {
        public double dAngle = 30.0;
        /// <summary>
        /// Both bevels default to 0.0 and are written unchanged as separate parameters.
        /// </summary>
        public double dBevel1, dBevel2;

        public ParaTasche3D()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_Tasch3D = CncBase.New_CNC();
                C_Tasch3D.Name = SL.L(198862);
                int i2 = C_Tasch3D.Parameter.Add(new NcPara(SL.L(200555), dHouseLength, null));
                int i3 = C_Tasch3D.Parameter.Add(new NcPara(SL.L(201546), dWidth, null));
                C_Tasch3D.Parameter.Add(new NcPara(SL.L(199084), dAngle, null));
                int i4 = C_Tasch3D.Parameter.Add(new NcPara(SL.L(200640), dBevel1, null));
                int i5 = C_Tasch3D.Parameter.Add(new NcPara(SL.L(205381), dBevel2, null));
                C_Tasch3D.Typ = (int)eCncTyp.typ_ParaHouseLapTasche3D;
                C_Tasch3D.RefPageTyp = refPage;

                SolidBrick Tasch3D_HRunBlck = new SolidBrick(C_Tasch3D, SL.L(199820), SL.L(201549), SL.L(200586), SL.L(199831));
                // The movements are kept in the order added: a translation, three rotations, then
                // a translation. Rotations and translations generally do not commute, so
                // reordering these adds can move the brick.
                Tasch3D_HRunBlck.Movements.Add(new NcMovementTranslation(SL.L(199122), SL.L(199122), SL.L(200776)));
                Tasch3D_HRunBlck.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199122), SL.L(205388)));
                Tasch3D_HRunBlck.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(202718), SL.L(199122)));
                Tasch3D_HRunBlck.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199122), SL.L(199228)));
                Tasch3D_HRunBlck.Movements.Add(new NcMovementTranslation(SL.L(199122), SL.L(205399), SL.L(199122)));
                int i = C_Tasch3D.Solids.Add(Tasch3D_HRunBlck);
                return C_Tasch3D;
            }
            catch
            {
                // A failure anywhere returns null instead of a node.
                return null;
            }
        }
    }
}
