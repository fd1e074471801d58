/*
 * Builds a compound housing node. A base node gets RL, house length, angle, two bevels and the
 * splinter-free flag as named parameters, plus type code 306, the chosen reference page and one
 * brick solid moved into place. Unlike the beam end lap, no width or depth parameter is added,
 * although those fields are inherited. A failure anywhere returns null rather than a partly built
 * node.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaCompoundHousing : ParaBaseHouseLapJoints
    {
        /// <summary>
        /// The bevel and angle values are copied into parameters unchanged; no unit conversion
        /// happens in this class.
        /// </summary>
        public double dBevel1 = 30;//Degree
        public double dBevel2 = 30;
        public double dAngle = 60;

        public ParaCompoundHousing()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(188579);// "Compound Housing"
                int iRL = cnc.Parameter.Add(new NcPara(A.SL.L(199787), RL));//"RL"
                int lidHouseLenght = cnc.Parameter.Add(new NcPara(A.SL.L(200555), dHouseLength));// "House Length"
                int lidAngle = cnc.Parameter.Add(new NcPara(A.SL.L(199084), dAngle));// "Angle"
                int lidBevel1 = cnc.Parameter.Add(new NcPara(A.SL.L(200640), dBevel1));// "Bevel 1"
                int lidBevel2 = cnc.Parameter.Add(new NcPara(A.SL.L(204737), dBevel2));// "Bevel 2"
                int ilSplinterLight = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"
                cnc.Typ = 306;
                cnc.RefPageTyp = refPage;

                SolidBrick b1 = new SolidBrick(cnc, A.SL.L(199820), A.SL.L(200586), A.SL.L(199208), A.SL.L(199831));// "House", "Marriage Length", "Width", Height"
                // After this translation come three separate NcMovementRotationGRAD steps. Their
                // keys differ from 199122 only in the second, then the first, then the third
                // argument, so each step turns about one component. A translation and a mirror
                // follow. Keeping each rotation as its own movement fixes the order in which they
                // are stored.
                int ilMTLenHWtD = b1.Movements.Add(new NcMovementTranslation(A.SL.L(201554), A.SL.L(201096), A.SL.L(200776)));// "House Length - Marriage Length , Width , Depth"
                int ilMRLenAn = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(204750), A.SL.L(199122)));// "0"
                int lid2 = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(204771), A.SL.L(199122), A.SL.L(199122)));// "0"
                int ilM3 = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(203742)));// "0, 0, 0"
                int ilM4 = b1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(199122)));// "0, Width, 0"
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
