/*
 * Builds a slotting node from ParaSlot. New_CNC copies the tool, mortise length, depth, width and
 * splinter-free flag into a node taken from CncBase.New_CNC. It then adds a single brick directly
 * to that node, with no tool child node. The brick's size and shift are given as texts naming
 * dMrtseLngth and rl_width instead of fixed numbers.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using SL = A.SL;
namespace Brivelin.AECPlus.NcStruct.CAM.Slot
{
    public class ParaSlot:CncBasePara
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
        /// Parameter splinterFree.
        /// </summary>
        public int splinterFree;
        /// <summary>
        /// mortise'length.
        /// </summary>
        public double dMrtseLngth = 0.1;
        /// <summary>
        /// Parameter dDepth.
        /// </summary>
        public double dDepth=40.0;//mm
        /// <summary>
        /// Parameter width.  槽宽。
        /// </summary>
        public double dWidth=20.0;//mm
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
        /// Parameters are added in the order tool, length, depth, width, splinter-free. With the
        /// defaults they receive 0.1 for length and 40.0 and 20.0 for depth and width. Any
        /// exception makes the method return null.
        /// </summary>
        public NcNode New_CNC()
        {
            try
            {
                NcNode a = CncBase.New_CNC();
                a.Name = SL.L("开槽");
                a.Parameter.Add(new NcPara(SL.L("刀具"), RL));
                a.Parameter.Add(new NcPara(SL.L("桦头长度"), dMrtseLngth));
                a.Parameter.Add(new NcPara(SL.L("深度"), dDepth));
                a.Parameter.Add(new NcPara(SL.L("宽度"), dWidth));
                a.Parameter.Add(new NcPara(SL.L("无木屑"), splinterFree));
                a.Typ = 800;
                a.RefPageTyp = this.refPage;

                //start刀具体
                SolidBrick b = new SolidBrick(a, SL.L("实体长方体"), SL.L("dMrtseLngth"), SL.L("20.0m"), SL.L("0.015m"));
                // The shift takes the text rl_width rather than a number, and the brick is then
                // mirrored along Y.
                b.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("rl_width"), SL.L("0.0m")));
                b.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                // The solid is attached straight to the parent node, unlike the profile and
                // planing builders, which put their solids in a child.
                a.Solids.Add(b);
                //end
                return a;
            }
            catch
            {
                return null;
            }
        }
    }
}
