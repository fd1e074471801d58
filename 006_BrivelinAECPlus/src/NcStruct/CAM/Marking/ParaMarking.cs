/*
 * Turns marking settings into a CNC node tree. ParaMarking keeps a tool number, the spacing
 * between two marking lines and an angle, and New_CNC copies them into a node taken from
 * CncBase.New_CNC together with one or two line solids. ParaMarkingEvent only pairs two elements
 * with a placement type, so code that knows both elements can carry them together.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;
using Brivelin.AECPlus.Elements.Beams;
using SL = A.SL;


namespace Brivelin.AECPlus.NcStruct.CAM.Marking
{
    /// <summary>
    /// 划线 , atpMarking
    /// </summary>
    public class ParaMarking : CncBasePara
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
        /// Parameter dDouMarkDis.
        /// </summary>
        public double dDouMarkDis = 0.1;
        /// <summary>
        /// Parameter dAngle.
        /// </summary>
        public double dAngle = 20.0;
        /// <summary>
        /// Vector3d Length: x, . 已不用
        /// </summary>
        public double Length
        {
            get { return this.locPt.x; }
            set { this.locPt.x = value; }
        }
        /// <summary>
        /// Vector3d crossY: y . 已不用
        /// </summary>
        public double crossY
        {
            get { return this.locPt.y; }
            set { this.locPt.y = value; }
        }
        /// <summary>
        /// Vector3d crossZ : z.已不用
        /// </summary>
        public double crossZ
        {
            get { return this.locPt.z; }
            set { this.locPt.z = value; }
        }
        /// <summary>
        /// Parameters are added in the order tool, line spacing, angle, so any code that reads
        /// nc.Parameter by position depends on that order. Any exception while building makes the
        /// method return null instead of a node, so callers must check the result.
        /// </summary>
        public NcNode New_CNC()
        {
            try
            {
                NcNode nc = CncBase.New_CNC();
                nc.Name = SL.L("划轮廓线");
                nc.Parameter.Add(new NcPara(SL.L("刀具"), RL));
                nc.Parameter.Add(new NcPara(SL.L("线间距"), dDouMarkDis));
                nc.Parameter.Add(new NcPara(SL.L("角度"), dAngle));
                nc.Typ = 600;
                nc.RefPageTyp = this.refPage;

                //start 刀具
                SolidLine nd = new SolidLine(nc, SL.L("实体矩形"), SL.L("0.015m;"));
                nd.Movements.Add(new NcMovementRotationGRAD(SL.L("绕Z坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                nd.Movements.Add(new NcMovementRotationGRAD(SL.L("绕X坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                nd.Movements.Add(new NcMovementTranslation(SL.L("一个节点的实体平移"), SL.L("0.0cm;"), SL.L("0.10m;")));
                nd.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                nc.Solids.Add(nd);

                // The second line is added only for a spacing above 1e-5, so a zero or tiny
                // rounding value gives a single line. With the default 0.1 the node gets two
                // solids, and with 0.0 it gets one.
                if (this.dDouMarkDis > 1e-5)
                {
                    SolidLine kk = new SolidLine(nc, SL.L("实体矩形"), SL.L("0.015m;"));

                    kk.Movements.Add(new NcMovementRotationGRAD(SL.L("绕Z坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                    kk.Movements.Add(new NcMovementRotationGRAD(SL.L("绕X坐标轴旋转（度）"), SL.L("0.0度"), SL.L("0.0度")));
                    // Unlike the first line, this translation takes the text dDouMarkDis rather
                    // than a fixed length.
                    kk.Movements.Add(new NcMovementTranslation(SL.L("方向"), SL.L("dDouMarkDis"), SL.L("0.10m;")));
                    kk.Movements.Add(new NcMovementMirrow(SL.L("沿Y坐标轴方向的镜像"), SL.L("0.0度"), SL.L("0.0度")));
                    // This line is marked XOR, while the first line keeps whatever operation
                    // SolidLine starts with.
                    kk.BooleanOperation = eBooleanOperation.eXOR;
                    nc.Solids.Add(kk);
                }

                //end
                return nc;
            }
            catch
            {
                return null;
            }
        }
    }

    public class ParaMarkingEvent : CncParaEvents
    {
        public eMarkingPlaceType placeType;
        public AECNcNodeElement element1;
        public AECNcNodeElement element2;
        
        /// <summary>
        /// This constructor fixes the placement to purlin on tie piece, with the purlin always
        /// stored as element1 and the tie as element2; the second constructor lets the caller
        /// choose both order and type.
        /// </summary>
        public ParaMarkingEvent(BeamPurlin purlin, BeamTiePiece tie)
        {
            this.placeType = eMarkingPlaceType.ePurlinOnTiepiece;

            this.element1 = purlin;
            this.element2 = tie;
        }
        public ParaMarkingEvent(AECNcNodeElement e1, AECNcNodeElement e2, eMarkingPlaceType t)
        {
            this.element1 = e1;
            this.element2 = e2;
            this.placeType = t;
        }
    }


}
