/*
 * Builds a lap joint node with type code 302. RL, house length, two depths, angle and the
 * splinter-free flag are added as parameters, and one brick solid is placed by a translation, a
 * rotation, a second translation and a mirror. Errors produce null rather than a partial node.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaLapJoint : ParaBaseHouseLapJoints
    {
        public double dDepth1 = 0.04;
        public double dDepth2 = 0.03;
        /// <summary>
        /// The default of 10 is smaller than the 60 used by the beam end lap, compound housing and
        /// parallelo housing. It is copied into the angle parameter unchanged.
        /// </summary>
        public double dAngle = 10;
        public ParaLapJoint()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(189552);// "Lap-Joint"
                int iRL = cnc.Parameter.Add(new NcPara(A.SL.L(199787), RL));//"RL"
                int lidHouseLenght = cnc.Parameter.Add(new NcPara(A.SL.L(200555), dHouseLength));// "House Length"
                int ildDepth1 = cnc.Parameter.Add(new NcPara(A.SL.L(199152), dDepth1));// "Depth 1"
                int ildDepth2 = cnc.Parameter.Add(new NcPara(A.SL.L(199157), dDepth2));// "Depth 2"
                int liAngle = cnc.Parameter.Add(new NcPara(A.SL.L(199084), dAngle));// "Angle"
                int ilSplinterFree = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"

                cnc.Typ = 302;
                cnc.RefPageTyp = refPage;

                SolidBrick b1 = new SolidBrick(cnc, A.SL.L(199820), A.SL.L(200586), A.SL.L(199208), A.SL.L(199831));// "House", "Marriage Length", "Width", Height"
                // This differs from the compound housing's first translation only in its middle
                // argument: it passes 199122 where that class passes 201096.
                int ilMTLenHWtD = b1.Movements.Add(new NcMovementTranslation(A.SL.L(201554), A.SL.L(199122), A.SL.L(200776)));// "House Length - Marriage Length , 0 , Depth"
                // The single rotation varies only the first argument, whereas the compound housing
                // rotates in three separate steps.
                int ilMRLenAngle = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(200521), A.SL.L(199122), A.SL.L(199122)));// "-Angle"
                int ilMRotation1 = b1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(204150), A.SL.L(199242)));// "0, -Depth2, 0"
                int ilMirrow = b1.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));// "Mirrow, Height, 0"
                cnc.Solids.Add(b1);
                return cnc;
            }
            catch
            {
                return null;
            }
        }
    }
}
