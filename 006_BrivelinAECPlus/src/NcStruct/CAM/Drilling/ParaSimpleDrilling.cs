/*
 * Builds the NC node for a simple drilling. It stores drill diameter, depth and splinterFree as
 * parameters, sets the type and reference face, and attaches one cylinder solid moved by a single
 * translation.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.AECPlus.NcStruct.Solids;

using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.Drilling
{
    public class ParaSimpleDrilling : ParaBaseDrilling
    {
        /// <summary>
        /// This value is stored as an int parameter, and New_CNC does not check it.
        /// </summary>
        public int splinterFree;

        public ParaSimpleDrilling()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_Bhrg = CncBase.New_CNC();
                C_Bhrg.Name = SL.L(190541);
                C_Bhrg.Parameter.Add(new NcPara(SL.L(200558), dDrillDia, null));
                int i3 = C_Bhrg.Parameter.Add(new NcPara(SL.L(205416), dDepth, null));
                int i4 = C_Bhrg.Parameter.Add(new NcPara(SL.L(199804), splinterFree, null));
                C_Bhrg.Typ = (int)eCncTyp.typ_ParaSimpleDrilling;
                C_Bhrg.RefPageTyp = refPage;

                SolidZylinder Bhrg_C_Zyld = new SolidZylinder(C_Bhrg, SL.L(201373), SL.L(199208), SL.L(205432), SL.L(204188));
                int i5 = Bhrg_C_Zyld.Movements.Add(new NcMovementTranslation(SL.L(199122), SL.L(201096), SL.L(205953)));
                int i = C_Bhrg.Solids.Add(Bhrg_C_Zyld);
                return C_Bhrg;
            }
            catch
            {
                // Any exception yields null instead of a node, so callers must check the result.
                return null;
            }
        }
    }
}
