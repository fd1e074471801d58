/*
 * Builds one NC node for a birdmouth from this object's fields. New_CNC gets a fresh node from
 * CncBase and appends six parameters in a fixed order. It then sets type 200 and the reference
 * page, and attaches one brick solid with four movements. If any step throws, the method returns
 * null instead of a partly built node.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using Brivelin.CyNcStruct.Solids;

    public class ParaBirdmouth : ParaBaseBirdmouth
    {
        /// <summary>
        /// These defaults go straight into the second and third node parameters, with no range
        /// check.
        /// </summary>
        public double angle = 38.0;
        public double depth = 0.03;

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(188310);
                // The integer flags RL, withDill and splinterFree are stored as doubles, so a flag
                // of 1 becomes 1.0.
                int index = node.Parameter.Add(new NcPara(A.SL.L(199787), (double)this.RL, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200640), this.angle, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200633), this.depth, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(200558), (double)this.withDill, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(207107), this.purlinWidth, null));
                index = node.Parameter.Add(new NcPara(A.SL.L(199804), (double)this.splinterFree, null));
                node.Typ = 200;
                node.RefPageTyp = this.refPage;
                SolidBrick solid = new SolidBrick(node, A.SL.L(199820), A.SL.L(207114), A.SL.L(199831), A.SL.L(199831));
                // The movements are appended in this order: translation, rotation, translation,
                // and finally a mirror.
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(207157), A.SL.L(199122), A.SL.L(201230)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(202718), A.SL.L(199122)));
                index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(201071)));
                index = solid.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));
                index = node.Solids.Add(solid);
                return node;
            }
            catch
            {
                // Every exception from node, parameter or solid construction is swallowed here, so
                // callers must check the result for null.
                return null;
            }
        }
    }
}
