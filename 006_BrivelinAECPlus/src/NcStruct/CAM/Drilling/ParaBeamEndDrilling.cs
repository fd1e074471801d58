/*
 * Builds the NC node for a drilling at a beam end from this object's fields. It starts from the
 * node that CncBase.New_CNC() returns, stores RL, drill diameter, depth and angle as named
 * parameters, sets the node's type and reference face, and attaches one cylinder solid placed by
 * four movements.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.AECPlus.NcStruct.Solids;
using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.Drilling
{
    public class ParaBeamEndDrilling : ParaBaseDrilling
    {
        public int RL;
        /// <summary>
        /// The default of 90.0 is written into the node's parameters unchanged, and nothing here
        /// checks its range.
        /// </summary>
        public double dAngle = 90.0;

        public ParaBeamEndDrilling()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_BhrgStrn = CncBase.New_CNC();
                C_BhrgStrn.Name = SL.L(188227);
                int i1 = C_BhrgStrn.Parameter.Add(new NcPara(SL.L(199787), RL, null));
                int i3 = C_BhrgStrn.Parameter.Add(new NcPara(SL.L(200558), dDrillDia, null));
                C_BhrgStrn.Parameter.Add(new NcPara(SL.L(205416), dDepth, null));
                int i5 = C_BhrgStrn.Parameter.Add(new NcPara(SL.L(199084), dAngle, null));
                C_BhrgStrn.Typ = (int)eCncTyp.typ_ParaBeamEndDrilling;
                C_BhrgStrn.RefPageTyp = refPage;

                SolidZylinder BhrgStrn_C_Zyld = new SolidZylinder(C_BhrgStrn, SL.L(201373), SL.L(205421), SL.L(205432), SL.L(204188));
                BhrgStrn_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                int i6 = BhrgStrn_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199122), SL.L(203742)));
                BhrgStrn_C_Zyld.Movements.Add(new NcMovementMirrow(SL.L(199770), SL.L(199122), SL.L(199122)));
                int i = BhrgStrn_C_Zyld.Movements.Add(new NcMovementTranslation(SL.L(199122), SL.L(201096), SL.L(199122)));
                int i2 = C_BhrgStrn.Solids.Add(BhrgStrn_C_Zyld);
                return C_BhrgStrn;
            }
            catch
            {
                // Any exception while building is swallowed, so callers get null instead of a
                // partly built node and must check for it.
                return null;
            }
        }
    }
}
