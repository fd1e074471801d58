/*
 * Builds a planing node from ParaPlaning's settings. New_CNC copies the tool, side code, overhang
 * length and sizing flag into a node taken from CncBase.New_CNC, then makes one tool child that
 * holds up to four bricks. The side code iSides decides which bricks are made, and each brick sits
 * at its own fixed offset. The child is added to the parent's Clients only after all its solids
 * and parameters are set.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using SL = A.SL;


namespace Brivelin.AECPlus.NcStruct.CAM.Planing
{/// <summary>
    /// 包括了刨槽，atpPlaningGrooveMortise
    /// </summary>
    public class ParaPlaning : CncBasePara
    {
        /// <summary>
        /// Parameter refPage.
        /// </summary>
        public eRefPageTyp refPage = eRefPageTyp.eFirstPlane;
        /// <summary>
        /// Parameter RL.
        /// </summary>
        public int RL;
        /// <summary>
        /// Parameter. 面类型
        /// </summary>
        public int iSides = 1;
        /// <summary>
        /// Parameter. 伸出部分长度.
        /// </summary>
        public double dPlaningLength = 0.5;//m
        /// <summary>
        /// Parameter. 定木方，否。
        /// </summary>
        public int iTimberSizing;

        /// <summary>
        /// Vector3d Length: x, .
        /// </summary>
        public double Length
        {
            get { return this.locPt.x; }
            set { this.locPt.x = value; }
        }
        /// <summary>
        /// Vector3d crossY: y .
        /// </summary>
        public double crossY
        {
            get { return this.locPt.y; }
            set { this.locPt.y = value; }
        }
        /// <summary>
        /// Vector3d crossZ : z.
        /// </summary>
        public double crossZ
        {
            get { return this.locPt.z; }
            set { this.locPt.z = value; }
        }

        /// <summary>
        /// Parent parameters are added in a fixed order, ending with a constant 0.002 that is not
        /// taken from any field. Any exception makes the method return null.
        /// </summary>
        public NcNode New_CNC()
        {
            try
            {
                NcNode nc = CncBase.New_CNC();
                nc.Name = SL.L("刨木工艺");
                nc.Parameter.Add(new NcPara(SL.L("刀具"), RL));
                nc.Parameter.Add(new NcPara(SL.L("面类型"), iSides));//面类型.
                nc.Parameter.Add(new NcPara(SL.L("伸出"), dPlaningLength));
                nc.Parameter.Add(new NcPara(SL.L("定木方"), iTimberSizing));
                nc.Parameter.Add(new NcPara(SL.L("刀具直径偏置"), 0.002));
                nc.Typ = 1400;
                nc.RefPageTyp = this.refPage;

                NcNode nd = new NcNode(nc);
                nd.Name = SL.L("钻头");

                // Each of the four switches lists the codes that skip its brick, and every other
                // value, including values listed nowhere, adds the brick. This switch handles the
                // brick at 0.215. With the default iSides = 1, this brick is made and the next
                // three are skipped, giving one brick. A value of 13 gives this brick and the one
                // at 0.465. Values such as 1234 or 0 appear in no list and give all four bricks.
                switch (this.iSides)
                {
                    case 2:
                    case 3:
                    case 4:
                    case 23:
                    case 24:
                    case 34:
                    case 234:
                        break;
                    // The codes that skip this brick are all made of digits other than 1.
                    default:
                        // The first brick gets no Boolean operation here, unlike the three later
                        // bricks, which are marked XOR.
                        SolidBrick nf1 = new SolidBrick(nd,SL.L("实体长方体"),SL.L("dPlaningLength;"),SL.L("0.02m;"), SL.L("0.0m;"));
                        nf1.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("0.0m;"), SL.L("0.215m;")));
                        nf1.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                        nd.Solids.Add(nf1);
                        break;
                }
                // The brick at 0.465 is skipped for the listed codes, which are all made of digits
                // other than 3.
                switch (this.iSides)
                {
                    case 1:
                    case 2:
                    case 4:
                    case 12:
                    case 14:
                    case 24:
                    case 124:
                        break;
                    default:
                        SolidBrick nf2 = new SolidBrick(nd,SL.L("实体长方体"),SL.L("dPlaningLength;"), SL.L("0.02m;"), SL.L("0.0m;"));
                        nf2.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("0.0m;"), SL.L("0.465m;")));
                        nf2.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                        nf2.BooleanOperation = eBooleanOperation.eXOR;
                        nd.Solids.Add(nf2);
                        break;
                }
                // The brick at 0.715 is skipped for the listed codes, which are all made of digits
                // other than 4.
                switch (this.iSides)
                {
                    case 3:
                    case 1:
                    case 2:
                    case 13:
                    case 12:
                    case 23:
                    case 123:
                        break;
                    default:
                        SolidBrick nf3 = new SolidBrick(nd,SL.L("实体长方体"),SL.L("dPlaningLength;"), SL.L("0.02m;"), SL.L("0.0m;"));
                        nf3.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("0.0m;"), SL.L("0.715m;")));
                        nf3.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                        nf3.BooleanOperation = eBooleanOperation.eXOR;
                        nd.Solids.Add(nf3);
                        break;
                }
                // The brick at 0.965 is skipped for the listed codes, which are all made of digits
                // other than 2. Across the four bricks the offsets step by 0.25.
                switch (this.iSides)
                {
                    case 1:
                    case 3:
                    case 4:
                    case 13:
                    case 14:
                    case 34:
                    case 134:
                        break;
                    default:
                        SolidBrick nf4 = new SolidBrick(nd, SL.L("实体长方体"), SL.L("dPlaningLength;"), SL.L("0.02m;"), SL.L("0.0m;"));
                        
                        nf4.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("0.0m;"), SL.L("0.965m;")));
                        nf4.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                        nf4.BooleanOperation = eBooleanOperation.eXOR;
                        nd.Solids.Add(nf4);
                        break;
                }

                // Child parameters all start at 0.0. Four of their texts repeat names of the
                // parent's parameters, and 零点 takes the same text as 刀具直径偏置.
                nd.Parameter.Add(new NcPara(SL.L("刀具方向偏置"), 0.0, SL.L("0.115m;")));
                nd.Parameter.Add(new NcPara(SL.L("面类型"), 0.0, SL.L("面类型")));
                nd.Parameter.Add(new NcPara(SL.L("伸出"), 0.0, SL.L("伸出")));
                nd.Parameter.Add(new NcPara(SL.L("刀具直径偏置"), 0.0, SL.L("刀具直径偏置")));
                nd.Parameter.Add(new NcPara(SL.L("定木方"), 0.0, SL.L("定木方;")));
                nd.Parameter.Add(new NcPara(SL.L("零点"), 0.0, SL.L("刀具直径偏置")));
                nd.Parameter.Add(new NcPara(SL.L("刀具长度偏置"), 0.0, SL.L("0.015m;")));

                // The child's own operation is set to XOR after its solids and parameters and
                // before it is added to nc.Clients.
                nd.BooleanOperation = eBooleanOperation.eXOR;
                nc.Clients.Add(nd);

                return nc;
            }
            catch
            {
                return null;
            }
        }
    }
}
