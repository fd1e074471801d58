/*
 * Builds a parallelo housing node with type code 301. Its single solid is a SolidParallelo from
 * the AECPlus solids namespace rather than a brick. RL, house length, width, depth, angle, bevel
 * and the splinter-free flag become named parameters in that order, and the solid is rotated,
 * translated, rotated, translated and mirrored. Any failure returns null.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;



namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaParalleloHousing : ParaBaseHouseLapJoints
    {
        public double dBevel = 30;//Degree
        /// <summary>
        /// dBevel and dAngle default to 30 and 60 and are stored as parameters unchanged.
        /// </summary>
        public double dAngle = 60;

        public ParaParalleloHousing()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(190193);// "Parallelo Housing"
                int iRL = cnc.Parameter.Add(new NcPara(A.SL.L(199787), RL));// "RL"
                int lidHouseLenght = cnc.Parameter.Add(new NcPara(A.SL.L(200555), dHouseLength));// "House Lenght"
                cnc.Parameter.Add(new NcPara(A.SL.L(201546), dWidth));// "Width"
                int ildDepth = cnc.Parameter.Add(new NcPara(A.SL.L(1422), dDepth));// "Depth"
                int ildAngle = cnc.Parameter.Add(new NcPara(A.SL.L(199084), dAngle));// "Angle"
                int lidBevel = cnc.Parameter.Add(new NcPara(A.SL.L(200640), dBevel));// "Bevel"
                int ilSplinterFree = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"

                cnc.Typ = 301;
                cnc.RefPageTyp = refPage;

                // SolidParallelo takes five A.SL.L strings after the node, one more than
                // SolidBrick. Its first movement is a rotation whose second and third arguments
                // differ from the 199122 key, and it is added before the translation that follows.
                SolidParallelo codj1 = new SolidParallelo(cnc, A.SL.L(204825), A.SL.L(199831), A.SL.L(200586), A.SL.L(204685), A.SL.L(199228));
                // "Slant beam", "Height", "Marriage Length","Width", "Main beam"
                int ilMRBcAgA = codj1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199256), A.SL.L(199509)));
                int ilMTAFHl = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(200776)));//0, Width, HouseLength
                int ilMRAAn = codj1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(203385), A.SL.L(199122)));//0, Angle,0
                int ilMTBlkHd = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(200591)));// 0, 0., Marriage Length1 
                int ilMirrowAD = codj1.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));//Mirrow, Depth,0

                int l = cnc.Solids.Add(codj1);

                return cnc;
            }
            catch
            {
                return null;
            }


        }
    }
}
