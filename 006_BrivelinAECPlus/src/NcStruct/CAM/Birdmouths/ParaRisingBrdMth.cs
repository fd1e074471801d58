/*
 * Builds the NC node for a rising birdmouth. New_CNC writes six parameters, type 205 and the
 * reference page, then attaches one brick solid moved by seven movements. It follows the same
 * get-node, add-parameters, add-solid order as the other birdmouth classes, and any exception
 * makes it return null.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using Brivelin.CyNcStruct.Solids;

    public class ParaRisingBrdMth : ParaBaseBirdmouth
    {
        public double dPartSlopeAngle = 30.0;
        public double dSawBevel = 28.02;
        public double dBaseAngleRight = 70.0;
        public double dSawAngle = 67.2;
        public double dBmthDpthPlb = 120.0;

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(190406);
                // The parameter order is RL, slope angle, base angle, depth, purlin width, then
                // withDill. RL and withDill are cast from int to double.
                int index = node.Parameter.Add(new NcPara(A.SL.L(199787), (double)this.RL, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207871), this.dPartSlopeAngle, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207394), this.dBaseAngleRight, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207408), this.dBmthDpthPlb, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207107), this.purlinWidth, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200558), (double)this.withDill, null));
                node.Typ = 205;
                node.RefPageTyp = this.refPage;
                SolidBrick solid = new SolidBrick(node, A.SL.L(199820), A.SL.L(199831), A.SL.L(207878), A.SL.L(199831));
                // The movement sequence is a translation, three rotations, a translation, one more
                // rotation and a final translation. Unlike ParaBirdmouth and ParaBlindBrdMth, no
                // mirror is added.
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(207925), A.SL.L(200776)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(207980), A.SL.L(199122)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(208055)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(208064), A.SL.L(199122)));
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(208079), A.SL.L(199122), A.SL.L(208114)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(208149)));
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(199221)));
                index = node.Solids.Add(solid);
                return node;
            }
            catch
            {
                // Callers must handle null, because any exception while building the node or solid
                // ends here.
                return null;
            }
        }
    }
}
