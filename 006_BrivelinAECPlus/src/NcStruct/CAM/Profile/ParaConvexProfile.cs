/*
 * Builds a tenon node the same way as the concave profile but with a simpler tool: one brick
 * joined by union with one cylinder, inside a single child node added to the parent's Clients. The
 * base-class fields depth, back cut and radius are copied into the parent as parameters, and Typ
 * is set to 901 instead of 900.
 */
using System;

using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;//SolidZylinder
using SL = A.SL;


namespace Brivelin.AECPlus.NcStruct.CAM.Profile
{
    /// <summary>
    /// 凸榫
    /// </summary>
    public class ParaConvexProfile : ParaBaseProfile
    {
        /// <summary>
        /// Default Constructor.
        /// </summary>
        public ParaConvexProfile()
        {
        }

        /// <summary>
        /// Unlike the concave version, a failure writes the exception's stack trace to the error
        /// log before null is returned.
        /// </summary>
        public NcNode New_CNC()
        {
            try
            {
                NcNode nc = CncBase.New_CNC();
                nc.Name = SL.L("凸榫加工");//Tenon

                NcNode nd = new NcNode(nc);//刀具
                nd.Name = SL.L("钻头");//Tool.刀具

                //start 刀具
                //柱体1，加工区域体。
                SolidBrick gg0 = new SolidBrick(nd, SL.L("加工区域"), SL.L("0.015m;"), SL.L("0.015m;"), SL.L("0.015m;"));
                gg0.Movements.Add(new NcMovementTranslation(SL.L("2刀具长度偏置"), SL.L("0.0m;"), SL.L("0.015m;")));
                nd.Solids.Add(gg0);
                //柱体2，刀杆。
                SolidZylinder gg2 = new SolidZylinder(nd, SL.L("柱体1"), SL.L("0.015m;"), SL.L("0.5m;"), SL.L("0.015m;"));
                gg2.Movements.Add(new NcMovementRotationGRAD(SL.L("绕Z坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                // Only two solids make up this tool, and the cylinder is the only one with an
                // operation set.
                gg2.BooleanOperation = eBooleanOperation.eUnion;
                nd.Solids.Add(gg2);
                //end 刀具

                nc.Parameter.Add(new NcPara(SL.L("刀具修正号"), RL));
                nc.Parameter.Add(new NcPara(SL.L("半径"), dRadius));
                nc.Parameter.Add(new NcPara(SL.L("槽宽的一半"), dBackCut));
                nc.Parameter.Add(new NcPara(SL.L("槽深"), dDepth));
                nc.Typ = 901;
                nc.RefPageTyp = this.refPage;

                nd.Parameter.Add(new NcPara(SL.L("刀具方向偏置"), 0, SL.L("零点")));
                // The child's offset movement uses 0.005 as its second value, where the concave
                // tool uses 0.0度.
                nd.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体偏移"), SL.L("0.0"), SL.L("0.005")));
                nd.Movements.Add(new NcMovementMirrow(SL.L("沿X轴方向的镜像"), SL.L("0.00度"), SL.L("0.0度")));
                nd.BooleanOperation = eBooleanOperation.eUnion;
                nc.Clients.Add(nd);

                return nc;
            }
            catch (Exception e)
            {
                // Only the stack trace text is logged, not the exception message.
                Brivelin.PrilaZo.Logging.Log(this, e.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }


    }

}
