/*
 * Builds a concave-groove node. ParaConcaveProfile takes depth, back cut and radius from
 * ParaBaseProfile, with defaults 0.02, 0.03 and 0.1, and New_CNC writes them into a node taken
 * from CncBase.New_CNC. The tool shape lives in one child node made of three bricks and a cylinder
 * combined in the order they are added. That child is attached to the parent's Clients at the end.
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
    /// 凹槽
    /// </summary>
    public class ParaConcaveProfile : ParaBaseProfile
    {
        /// <summary>
        /// Default Constructor.
        /// </summary>
        public ParaConcaveProfile()
        {

        }
        /// <summary>
        /// Solids are built before the parent's parameters. The parameters still go in as tool,
        /// radius, half groove width from dBackCut, and depth. Any exception makes the method
        /// return null.
        /// </summary>
        public NcNode New_CNC()
        {
            try
            {
                NcNode nc = CncBase.New_CNC();
                nc.Name = SL.L("凹槽加工");//Concave.凹槽

                NcNode nd = new NcNode(nc);//刀具
                nd.Name = SL.L("钻头");//Tool.刀具

                //start 刀具
                //柱体1，加工区域体。
                SolidBrick gg0 = new SolidBrick(nd, SL.L("加工区域"), SL.L("0.015m;"), SL.L("0.015m;"), SL.L("0.015m;"));
                // The first brick is shifted by 0.015 and has no Boolean operation set. The second
                // brick is shifted by 0.0255 and joined to it by union.
                gg0.Movements.Add(new NcMovementTranslation(SL.L("2刀具长度偏置"), SL.L("0.0m;"), SL.L("0.015m;")));
                nd.Solids.Add(gg0);
                //柱体2，刀杆。
                SolidBrick gg2 = new SolidBrick(nd, SL.L("加工区域"), SL.L("0.015m;"), SL.L("0.015m;"), SL.L("0.015m;"));
                gg2.Movements.Add(new NcMovementTranslation(SL.L("2刀具长度偏置"), SL.L("0.0m;"), SL.L("0.0255m;")));
                gg2.Movements.Add(new NcMovementTranslation(SL.L("3刀具直径偏置"), SL.L("0.0m;"), SL.L("0.0m;")));
                gg2.BooleanOperation = eBooleanOperation.eUnion;
                nd.Solids.Add(gg2);
                SolidBrick gg3 = new SolidBrick(nd, SL.L("加工区域"), SL.L("0.015m;"), SL.L("0.015m;"), SL.L("0.015m;"));
                gg3.Movements.Add(new NcMovementTranslation(SL.L("2刀具长度偏置"), SL.L("0.0m;"), SL.L("0.0m;")));
                gg3.Movements.Add(new NcMovementTranslation(SL.L("3刀具直径偏置"), SL.L("0.0m;"), SL.L("0.0m;")));
                // The third brick and the cylinder are both XOR-ed in after the first two, in the
                // order they are added.
                gg3.BooleanOperation = eBooleanOperation.eXOR;
                nd.Solids.Add(gg3);
                SolidZylinder gg4 = new SolidZylinder(nd, SL.L("柱体1"), SL.L("0.015m;"), SL.L("0.5m;"), SL.L("0.015m;"));
                gg4.Movements.Add(new NcMovementRotationGRAD(SL.L("绕Z坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                gg4.Movements.Add(new NcMovementTranslation(SL.L("3刀具直径偏置"), SL.L("0.0m;"), SL.L("0.0m;")));
                gg4.BooleanOperation = eBooleanOperation.eXOR;
                nd.Solids.Add(gg4);
                //end 刀具

                nc.Parameter.Add(new NcPara(SL.L("刀具修正号"), RL));
                nc.Parameter.Add(new NcPara(SL.L("半径"), dRadius));
                nc.Parameter.Add(new NcPara(SL.L("槽宽的一半"), dBackCut));
                nc.Parameter.Add(new NcPara(SL.L("槽深"), dDepth));
                nc.Typ = 900;
                nc.RefPageTyp = this.refPage;

                // Unlike the convex version, the child here also gets a 刀具直径偏置 parameter, and its
                // offset movement uses 0.0度 as its second value.
                nd.Parameter.Add(new NcPara(SL.L("刀具方向偏置"), 0, SL.L("零点")));
                nd.Parameter.Add(new NcPara(SL.L("刀具直径偏置"), 0, SL.L("刀具直径偏置")));
                nd.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体偏移"), SL.L("0.0"), SL.L("0.0度")));
                nd.Movements.Add(new NcMovementMirrow(SL.L("沿X轴方向的镜像"), SL.L("0.00度"), SL.L("0.0度")));
                nd.BooleanOperation = eBooleanOperation.eUnion;
                nc.Clients.Add(nd);

                return nc;
            }
            catch (Exception e)
            {
                return null;
            }
        }
         
    }
}
