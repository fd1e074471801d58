/*
 * Builds a vertical end mortise with the same layout as the vertical tenon, but the tenon solid
 * and the Base node are both subtractive. The root holds the inherited joint values, with RL as
 * dBeam and dTenLength as dLength, plus dAngle; the Base child declares zeroed location and size
 * parameters and the same movement chain. Null is returned on any exception.
 */
using System;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;


namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
    public class ParaVerEndMortise : ParaBaseTenon 
    {
        public double dAngle = 60;
        public ParaVerEndMortise() : base() { }


        public NcNode New_CNC()
        {
            try
            {
                NcNode pNcNode = CncBase.New_CNC();
                pNcNode.Name = "ParaVerEndMortise";

                NcNode pNcBase = new NcNode(pNcNode);
                pNcBase.Name = "Base";

                SolidBrick bsB = new SolidBrick(pNcBase, "SolidBrick", "5", "5", "5");
                int iT1 = bsB.Movements.Add(new NcMovementTranslation("Pos", "0", "2.5"));
                iT1 = pNcBase.Solids.Add(bsB);

                // The form stays "0" here whatever dForm holds, since this class never reads it.
                string form = "0";

                SolidTenon sbT = new SolidTenon(pNcBase, "SolidTenon", "LOC_X-1.5", "LOC_Y+dWidth", "dBeam", form);
                int iT4 = sbT.Movements.Add(new NcMovementTranslation("Pos", "0", "LOC_Z"));
                // The tenon shape is cut from the 5-unit box instead of added to it.
                sbT.BooleanOperation = eBooleanOperation.eDifference;
                iT1 = pNcBase.Solids.Add(sbT);

                int iPara = 0;
                iPara = pNcNode.Parameter.Add(new NcPara("dBeam", this.RL));
                iPara = pNcNode.Parameter.Add(new NcPara("dAngle", this.dAngle));
                iPara = pNcNode.Parameter.Add(new NcPara("dWidth", this.dWidth));
                iPara = pNcNode.Parameter.Add(new NcPara("dDepth", this.dDepth));
                iPara = pNcNode.Parameter.Add(new NcPara("dBackCut", this.dBackCut));
                iPara = pNcNode.Parameter.Add(new NcPara("dLength", this.dTenLength));
                // Sets a type code of 505, where the vertical tenon uses 501.
                pNcNode.Typ = 505;

                pNcNode.RefPageTyp = refPage;

                iPara = pNcBase.Parameter.Add(new NcPara("LOC_X", 0, "mm"));
                iPara = pNcBase.Parameter.Add(new NcPara("LOC_Y", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("LOC_Z", 0, "kgm/s"));
                iPara = pNcBase.Parameter.Add(new NcPara("dSurface", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dBeam", 0, "mm"));
                iPara = pNcBase.Parameter.Add(new NcPara("dWidth", 0, "kgm/s"));
                int iNc = 0;
                iNc = pNcBase.Movements.Add(new NcMovementTranslation("LocalPos", "0", "0"));
                pNcBase.Movements.Add(new NcMovementRotationGRAD("0", "0", "0"));
                pNcBase.Movements.Add(new NcMovementRotationGRAD("0", "0", "0"));
                pNcBase.Movements.Add(new NcMovementMirrow("AlignMirrow", "0", "0"));
                pNcBase.Movements.Add(new NcMovementTranslation("0", "LOC_Z", "0"));
                // Unlike the tenon, the whole Base node is marked as a difference before it is
                // attached to the root.
                pNcBase.BooleanOperation = eBooleanOperation.eDifference;
                iNc = pNcNode.Clients.Add(pNcBase);
                return pNcNode;
            }
            catch (Exception ) { };
            return null;
        }
    }
}
