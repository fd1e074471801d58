/*
 * Builds a housing seat cut node with type code 300. The RL, house length, width, two depths,
 * bevel and splinter-free values become named parameters, and one brick solid is translated,
 * rotated, translated again and mirrored. Any exception yields null.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaHouseSeatCut : ParaBaseHouseLapJoints
    {
        public double dBevel = 30;
        /// <summary>
        /// dDepth1 and dDepth2 are kept apart from the inherited dDepth, which this class does not
        /// add as a parameter. By default the node gets 0.04 and 0.03 for the two depths.
        /// </summary>
        public double dDepth1 = 0.04;
        public double dDepth2 = 0.03;

        public ParaHouseSeatCut()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                // Each call starts from a new CncBase.New_CNC result and copies the current field
                // values, so calling again after changing a field gives a node with the new
                // values.
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(188891);// "Housings"
                int iRL = cnc.Parameter.Add(new NcPara(A.SL.L(199787), RL));//"RL"
                int lidHouseLenght = cnc.Parameter.Add(new NcPara(A.SL.L(200555), dHouseLength));// "House Length"
                int ildWidth = cnc.Parameter.Add(new NcPara(A.SL.L(201546), dWidth));// "Width"
                int ildDepth1 = cnc.Parameter.Add(new NcPara(A.SL.L(199152), dDepth1));// "Depth 1"
                int ildDepth2 = cnc.Parameter.Add(new NcPara(A.SL.L(199157), dDepth2));// "Depth 2"
                int lidBevel = cnc.Parameter.Add(new NcPara(A.SL.L(200640), dBevel));// "Bevel"
                int ilSplinterLight = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"

                cnc.Typ = 300;
                cnc.RefPageTyp = refPage;

                SolidBrick b1 = new SolidBrick(cnc, A.SL.L(199820), A.SL.L(200586), A.SL.L(204786), A.SL.L(199831));// "House", "Marriage Length", "Depth - Depth 2", "Height"
                int ilMTLenHtDH = b1.Movements.Add(new NcMovementTranslation(A.SL.L(201554), A.SL.L(201096), A.SL.L(200776)));// ("House Length - Marriage Length, Width, Depth - Depth 2" or "-Depth2")
                // Only one rotation sits between the two translations, so the brick is turned
                // about a single component before the shift along the third argument.
                int ilMTBInvert = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(203385), A.SL.L(199122)));// "0, -Bevel, 0"
                b1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(199235)));// "0, 0, Depth 2"
                b1.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));// "Mirrow, Height, 0"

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
