/*
 * Builds the NC node for a blind birdmouth along the same path as ParaBirdmouth, but with more
 * parameters and a solid whose movements depend on field values. New_CNC writes nine parameters,
 * type 210 and the reference page. It then builds a brick solid with three fixed movements, extra
 * translations chosen by dDepth and RL, and a closing mirror. Any exception returns null.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using Brivelin.CyNcStruct.Solids;

    public class ParaBlindBrdMth : ParaBaseBirdmouth
    {
        /// <summary>
        /// dAngle, dDepth and dReturn have defaults; dBmthDpthX and iLocation start at 0.
        /// </summary>
        public double dAngle = 38.0;
        public double dDepth = 0.03;
        public double dBmthDpthX;
        public double dReturn = 0.03;
        public int iLocation;

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(188329);
                int index = node.Parameter.Add(new NcPara(A.SL.L(199787), (double)this.RL, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200640), this.dAngle, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200633), this.dDepth, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207544), this.dBmthDpthX, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207107), this.purlinWidth, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200558), (double)this.withDill, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207551), this.dReturn, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200647), (double)this.iLocation, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(199804), (double)this.splinterFree, null));
                node.Typ = 210;
                node.RefPageTyp = this.refPage;
                SolidBrick solid = new SolidBrick(node, A.SL.L(199820), A.SL.L(207114), A.SL.L(199831), A.SL.L(199831));
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(207157), A.SL.L(199122), A.SL.L(201230)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(202718), A.SL.L(199122)));
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(201071)));
                // A depth below 1E-05 counts as none and adds one more translation before the
                // side-dependent moves. For example, dDepth 0.0 or 0.000005 adds it, while the
                // default 0.03 does not.
                if (this.dDepth < 1E-05)
                {
                    index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(207558)));
                }
                // RL chooses between two pairs of translations. A value of 0 takes the first pair;
                // any other value, including a negative one, takes the second. Both branches add
                // exactly two movements.
                if (this.RL == 0)
                {
                    index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207575), A.SL.L(199122)));
                    index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207648), A.SL.L(199122)));
                }
                else
                {
                    index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207723), A.SL.L(199122)));
                    index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207796), A.SL.L(199122)));
                }
                // This line is reached on every path, so the mirror is always the last movement on
                // the solid.
                index = solid.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));
                index = node.Solids.Add(solid);
                return node;
            }
            catch
            {
                return null;
            }
        }
    }
}
