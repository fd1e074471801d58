/*
 * Builds the machining tree for a log home joint from the public dimension fields. New_CNC creates
 * a root node and attaches a Base child holding four boxes: one added solid and three subtracted
 * ones for the wood removal and the top and bottom cuts. Box sizes and moves are text expressions
 * that name parameters such as dWidthTopBott, which are registered on the root with the field
 * values and on the Base node with zero. iShoulder picks where the two cuts sit along the first
 * axis. Any failure yields null.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.LogJoinery
{
    public class ParaLogHome : ParaBaseLogJoinery
    {
        /// <summary>
        /// Defaults for the values copied into the root parameters; iShoulder is expected to be 0,
        /// 1 or 2, and any other value leaves the top and bottom cuts with no translation at all.
        /// </summary>
        public double dWidthTopBott = 0.15;
        public double dTopDepth = 0.04;
        public double dBottDepth = 0.04;
        public double dSideWidth = 0.17;
        public double dHouseDepth = 0.015;
        public int iShoulder = 0;

        public ParaLogHome()
            : base()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode pNcNode = CncBase.New_CNC();
                pNcNode.Name = "Log Home";

                NcNode pNcBase = new NcNode(pNcNode);
                pNcBase.Name = "Base";

                //SolidBase
                SolidBrick bsB = new SolidBrick(pNcBase, "SolidBrick", "LOC_X", "dWidthTopBott", "dHouseDepth");
                // Lowers the base box by half its third size; with the default dHouseDepth of
                // 0.015 that is -0.0075.
                bsB.Movements.Add(new NcMovementTranslation("0", "0", "-dHouseDepth/2"));
                int iT1 = pNcBase.Solids.Add(bsB);

                //Wood Removal
                SolidBrick bsWood = new SolidBrick(pNcBase, "SolidBrick", "LOC_X", "dWidthTopBott", "dSideWidth");
                bsWood.BooleanOperation = eBooleanOperation.eDifference;
                iT1 = pNcBase.Solids.Add(bsWood);

                // The top cut uses dTopDepth as its size and the bottom cut uses dBottDepth.
                SolidBrick topSolid = new SolidBrick(pNcBase, "SolidBrick", "dTopDepth", "dWidthTopBott", "dSideWidth");
                // Shoulder 0 keeps the cut at 0 on the first axis, 1 moves it to LOC_X-dTopDepth
                // and 2 to -dTopDepth; the second offset is LOC_Y - 0.075 with the default width
                // of 0.15.
                if (iShoulder == 0)
                    topSolid.Movements.Add(new NcMovementTranslation("0", "LOC_Y - dWidthTopBott/2", "dHouseDepth"));
                else if (iShoulder == 1)
                    topSolid.Movements.Add(new NcMovementTranslation("LOC_X-dTopDepth", "LOC_Y - dWidthTopBott/2", "dHouseDepth"));
                else if (iShoulder == 2)
                    topSolid.Movements.Add(new NcMovementTranslation("-dTopDepth", "LOC_Y - dWidthTopBott/2", "dHouseDepth"));
                topSolid.BooleanOperation = eBooleanOperation.eDifference;
                iT1 = pNcBase.Solids.Add(topSolid);

                SolidBrick bottSolid = new SolidBrick(pNcBase, "SolidBrick", "dBottDepth", "dWidthTopBott", "dSideWidth");
                // Mirrors the top cut: shoulder 1 uses -dBottDepth and 2 uses LOC_X-dBottDepth, so
                // the two cuts swap ends between those cases, and the second offset is LOC_Y +
                // dWidthTopBott/2.
                if (iShoulder == 0)
                    bottSolid.Movements.Add(new NcMovementTranslation("0", "LOC_Y+dWidthTopBott/2", "dHouseDepth"));
                else if (iShoulder == 1)
                    bottSolid.Movements.Add(new NcMovementTranslation("-dBottDepth", "LOC_Y+dWidthTopBott/2", "dHouseDepth"));
                else if (iShoulder == 2)
                    bottSolid.Movements.Add(new NcMovementTranslation("LOC_X-dBottDepth", "LOC_Y+dWidthTopBott/2", "dHouseDepth"));
                bottSolid.BooleanOperation = eBooleanOperation.eDifference;
                iT1 = pNcBase.Solids.Add(bottSolid);

                int iPara = pNcNode.Parameter.Add(new NcPara("dWidthTopBott", this.dWidthTopBott));
                iPara = pNcNode.Parameter.Add(new NcPara("dTopDepth", this.dTopDepth));
                iPara = pNcNode.Parameter.Add(new NcPara("dBottDepth", this.dBottDepth));
                iPara = pNcNode.Parameter.Add(new NcPara("dSideWidth", this.dSideWidth));
                iPara = pNcNode.Parameter.Add(new NcPara("dHouseDepth", this.dHouseDepth));
                // The integer iShoulder is stored under the name dShoulder.
                iPara = pNcNode.Parameter.Add(new NcPara("dShoulder", this.iShoulder));
                pNcNode.Typ = 1600;
                pNcNode.RefPageTyp = refPage;

                iPara = pNcBase.Parameter.Add(new NcPara("LOC_X", 0, "mm"));
                iPara = pNcBase.Parameter.Add(new NcPara("LOC_Y", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dWidthTopBott", 0, "LOC_X"));
                iPara = pNcBase.Parameter.Add(new NcPara("dTopDepth", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dBottDepth", 0, "m"));
                iPara = pNcBase.Parameter.Add(new NcPara("dSideWidth", 0, "dTopDepth"));
                iPara = pNcBase.Parameter.Add(new NcPara("dHouseDepth", 0, "LOC_Y"));
                iPara = pNcBase.Parameter.Add(new NcPara("dShoulder", 0, "dWidthTopBott"));

                pNcBase.BooleanOperation = eBooleanOperation.eUnion;

                // Base is attached only after its solids and parameters are in place; the returned
                // index is not used.
                iPara = pNcNode.Clients.Add(pNcBase);
                return pNcNode;
            }
            catch (Exception ) { };
            return null;
        }
    }
}
