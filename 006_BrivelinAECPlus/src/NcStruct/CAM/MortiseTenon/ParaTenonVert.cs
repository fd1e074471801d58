/*
 * Builds a vertical tenon as a machining tree. New_CNC makes a root node that holds the inherited
 * joint values plus dAngle and iChamfered, and a Base child that unions a 5-unit box with a tenon
 * solid. The Base node declares location and size parameters at zero and carries a fixed chain of
 * movements. Any exception produces null.
 */
using System;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
    public class ParaTenonVert : ParaBaseTenon 
    {
        public double dAngle = 60;
        public int iChamfered = 1;

        public ParaTenonVert() : base() {}

        public NcNode New_CNC()
        {
            try
            {
                NcNode pNcNode = CncBase.New_CNC();
                pNcNode.Name = "Tenon Vertical";

                NcNode pNcBase = new NcNode(pNcNode);
                pNcBase.Name = "Base";

                SolidBrick bsB = new SolidBrick(pNcBase, "SolidBrick", "5", "5", "5");
                // 2.5 is half the box's third size of 5, so the box is lifted by half that size.
                int iT1 = bsB.Movements.Add(new NcMovementTranslation("Pos", "0", "2.5"));
                pNcBase.Solids.Add(bsB);

                // The tenon form expression is "1/2*dBeam" only when dForm equals 1; every other
                // value gives "0".
                string form = "0";
                if (this.dForm == 1)
                    form = "1/2*dBeam";
                SolidTenon sbT = new SolidTenon(pNcBase, "SolidTenon", "LOC_X-1.5", "LOC_Y+dWidth", "dBeam", form);
                int iT4 = sbT.Movements.Add(new NcMovementTranslation("Pos", "0", "LOC_Z"));
                sbT.BooleanOperation = eBooleanOperation.eUnion;
                pNcBase.Solids.Add(sbT);

                // RL and dTenLength go in under the names dBeam and dLength; dBeam is the name
                // that the tenon size and form expressions read.
                int iPara = pNcNode.Parameter.Add(new NcPara("dBeam", this.RL));
                iPara = pNcNode.Parameter.Add(new NcPara("dWidth", this.dWidth));
                iPara = pNcNode.Parameter.Add(new NcPara("dDepth", this.dDepth));
                iPara = pNcNode.Parameter.Add(new NcPara("dLength", this.dTenLength));
                iPara = pNcNode.Parameter.Add(new NcPara("dBackCut", this.dBackCut));
                iPara = pNcNode.Parameter.Add(new NcPara("dAngle", this.dAngle));
                iPara = pNcNode.Parameter.Add(new NcPara("dForm", this.dForm));
                iPara = pNcNode.Parameter.Add(new NcPara("iChamfered", this.iChamfered));

                pNcNode.Typ = 501;

                pNcNode.RefPageTyp = refPage;

                iPara = pNcBase.Parameter.Add(new NcPara("LOC_X", 0, "mm"));
                iPara = pNcBase.Parameter.Add(new NcPara("LOC_Y", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("LOC_Z", 0, "kgm/s"));
                iPara = pNcBase.Parameter.Add(new NcPara("dSurface", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dBeam", 0, "mm"));
                iPara = pNcBase.Parameter.Add(new NcPara("dOffset", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dWidth", 0, "kgm/s"));
                int iNc = 0;
                // Base movements are appended in this order: a shift by LocalPos, two rotations
                // with all-zero angles, a mirror named AlignMirrow, then a shift of LOC_Z in the
                // second component.
                iNc = pNcBase.Movements.Add(new NcMovementTranslation("LocalPos", "0", "0"));
                pNcBase.Movements.Add(new NcMovementRotationGRAD("0", "0", "0"));
                pNcBase.Movements.Add(new NcMovementRotationGRAD("0", "0", "0"));
                pNcBase.Movements.Add(new NcMovementMirrow("AlignMirrow", "0", "0"));
                iNc = pNcBase.Movements.Add(new NcMovementTranslation("0", "LOC_Z", "0"));
                pNcBase.BooleanOperation = eBooleanOperation.eUnion;
                pNcNode.Clients.Add(pNcBase);
                return pNcNode;
            }
            catch (Exception ) { };
            return null;
        }

    }
}
