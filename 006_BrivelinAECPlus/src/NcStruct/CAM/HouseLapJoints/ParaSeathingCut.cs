/*
 * Builds the NC node for a seating cut. It stores RL, house length, depth and splinterFree as
 * parameters, sets the type and reference face, and attaches one brick solid placed by a
 * translation followed by a mirror.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaSeathingCut : ParaBaseHouseLapJoints
    {
        public ParaSeathingCut()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_PfettVers = CncBase.New_CNC();
                C_PfettVers.Name = SL.L(190518);
                int i1 = C_PfettVers.Parameter.Add(new NcPara(SL.L(199787), RL, null));
                int i2 = C_PfettVers.Parameter.Add(new NcPara(SL.L(200555), dHouseLength, null));
                int i3 = C_PfettVers.Parameter.Add(new NcPara(SL.L(1422), dDepth, null));
                int i4 = C_PfettVers.Parameter.Add(new NcPara(SL.L(199804), splinterFree, null));
                C_PfettVers.Typ = (int)eCncTyp.typ_ParaHouseLapSeating;
                C_PfettVers.RefPageTyp = refPage;

                // The brick is built directly on the main node, with no header child as in the
                // ridge lap. Its movements are stored in the order translation, then mirror.
                SolidBrick PfettVers_HRunBlck = new SolidBrick(C_PfettVers, SL.L(199820), SL.L(200586), SL.L(199208), SL.L(199831));
                PfettVers_HRunBlck.Movements.Add(new NcMovementTranslation(SL.L(201554), SL.L(199122), SL.L(202088)));
                int i5 = PfettVers_HRunBlck.Movements.Add(new NcMovementMirrow(SL.L(199296), SL.L(199122), SL.L(199122)));
                int i = C_PfettVers.Solids.Add(PfettVers_HRunBlck);
                return C_PfettVers;
            }
            catch
            {
                // Exceptions are swallowed and null is returned.
                return null;
            }
        }
    }
}
