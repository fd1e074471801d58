/*
 * Builds the NC node for a vertical dovetail mortise from inherited dovetail fields and its own.
 * New_CNC creates a parent node and a child node constructed with it. The child gets a dovetail
 * solid and a second dovetail subtracted from it. Six parameters go on the parent and five
 * zero-valued parameters and three movements go on the child, which is then marked as a union and
 * added to the parent's Clients. The call can also rewrite dDepth on this object. Any exception
 * returns null.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Dovetail
{
    using Brivelin.AECPlus.NcStruct.CAM;
    using Brivelin.AECPlus.NcStruct.Solids;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using System;

    public class ParaVertDTMortise : ParaBaseDovetail
    {
        public double dAddDepth;
        public double dBackCut = 0.01;
        public bool bXin = true;

        public NcNode New_CNC()
        {
            try
            {
                NcNode cncNode = CncBase.New_CNC();
                cncNode.Name = A.SL.L(198990);
                NcNode childNode = new NcNode(cncNode);
                childNode.Name = A.SL.L(199170);
                SolidDovetail solid = new SolidDovetail(childNode, A.SL.L(206594), A.SL.L(199208), A.SL.L(206070), A.SL.L(206070), A.SL.L(206087), A.SL.L(199208), A.SL.L(206811));
                int index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(207025)));
                childNode.Solids.Add(solid);
                // This solid differs from the first in its fourth and sixth constructor arguments
                // and in its z translation.
                SolidDovetail subSolid = new SolidDovetail(childNode, A.SL.L(206594), A.SL.L(199208), A.SL.L(206070), A.SL.L(206213), A.SL.L(206087), A.SL.L(206230), A.SL.L(206811));
                index = subSolid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(206243)));
                // With eDifference, this second dovetail is removed from the child's shape instead
                // of added to it.
                subSolid.BooleanOperation = eBooleanOperation.eDifference;
                index = childNode.Solids.Add(subSolid);
                // A dDepth of exactly 0.0 is replaced by 0.028, and the new value stays on the
                // object, so a later call sees 0.028. A tiny nonzero value such as 1E-9 is kept.
                // The replacement happens after the solids are built but before the depth
                // parameter is written.
                if (this.dDepth == 0.0)
                {
                    this.dDepth = 0.028;
                }
                // bXin is inverted when written: true, the default, stores 0.0, and false stores
                // 1.0.
                int xinFlag = 1;
                if (this.bXin)
                {
                    xinFlag = 0;
                }
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(200647), (double)xinFlag, null));
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(201410), this.dBackCut, null));
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(201546), this.dWidth, null));
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(206269), this.dCone, null));
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(206276), this.dAddDepth, null));
                index = cncNode.Parameter.Add(new NcPara(A.SL.L(200633), this.dDepth, null));
                cncNode.Typ = 1703;
                cncNode.RefPageTyp = this.refPage;
                // As in ParaHipRafterBrdMth, the child parameters carry 0.0 with a non-null third
                // argument, while the parent's carry field values with null.
                index = childNode.Parameter.Add(new NcPara(A.SL.L(206283), 0.0, A.SL.L(206298)));
                index = childNode.Parameter.Add(new NcPara(A.SL.L(206311), 0.0, A.SL.L(206326)));
                index = childNode.Parameter.Add(new NcPara(A.SL.L(206353), 0.0, A.SL.L(206364)));
                index = childNode.Parameter.Add(new NcPara(A.SL.L(206381), 0.0, A.SL.L(201071)));
                index = childNode.Parameter.Add(new NcPara(A.SL.L(201435), 0.0, A.SL.L(201448)));
                index = childNode.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(199256)));
                index = childNode.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207060), A.SL.L(206527)));
                index = childNode.Movements.Add(new NcMovementMirrow(A.SL.L(199122), A.SL.L(201085), A.SL.L(199122)));
                // The child node as a whole is a union, whereas its second solid is a difference.
                childNode.BooleanOperation = eBooleanOperation.eUnion;
                cncNode.Clients.Add(childNode);
                return cncNode;
            }
            catch (Exception)
            {
                // Any exception while building either node returns null. dDepth may already have
                // been changed by then.
                return null;
            }
        }
    }
}
