/*
 * Builds a beam end lap node from the field values. It starts from a fresh CncBase.New_CNC result,
 * records each field as a named parameter, sets the type code and reference page, and attaches one
 * brick solid placed by five movements. Any exception while building makes New_CNC return null
 * instead of a node, so callers must check for null.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaBeamEndLap : ParaBaseHouseLapJoints
    {
        public double dAngle = 60;
        public int iTool = 0;
        public int reliefCut = 0;
        
        public ParaBeamEndLap()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(188258);// "Beam End Lap"
                // Parameters are added in this order. Each NcPara receives a copy of the numeric
                // field, because ints and doubles are value types, so changing a field later does
                // not alter a node already returned.
                int iRL = cnc.Parameter.Add(new NcPara(A.SL.L(199787), RL));//"RL"
                int ildHouseLength = cnc.Parameter.Add(new NcPara(A.SL.L(200555), dHouseLength));// "House Length"
                int ildWidth = cnc.Parameter.Add(new NcPara(A.SL.L(201546), dWidth));// "Width"
                int ildDepth = cnc.Parameter.Add(new NcPara(A.SL.L(1422), dDepth));// "Depth"
                int ildAngle = cnc.Parameter.Add(new NcPara(A.SL.L(199084), dAngle));// "Angle"
                int ilSplinterFree = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"
                int ilReliefCut = cnc.Parameter.Add(new NcPara(A.SL.L(204627), reliefCut));// "Relief Cut"

                cnc.Typ = 304;
                cnc.RefPageTyp = refPage;

                // The brick gets four A.SL.L strings after the node. Its movements are appended in
                // order: two translations, a rotation, a translation, then a mirror. Reordering
                // them changes the stored sequence.
                SolidBrick b1 = new SolidBrick(cnc, A.SL.L(199820), A.SL.L(199208), A.SL.L(204636), A.SL.L(204685));// "House", "Marriage Length", "Width", "Depth"
                int ilMTBlkHs = b1.Movements.Add(new NcMovementTranslation(A.SL.L(204308), A.SL.L(199122), A.SL.L(199122)));// "House Length, 0, 0"
                int ilMrBlkHs = b1.Movements.Add(new NcMovementTranslation(A.SL.L(200591), A.SL.L(199122), A.SL.L(199122)));// "Marriage Length, 0, 0"
                int ilMRBlkHwtv = b1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(204720)));// "0, 0, 90"
                b1.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(199122)));// "0, Width, 0"
                b1.Movements.Add(new NcMovementMirrow(A.SL.L(199770), A.SL.L(199122), A.SL.L(199122)));// "Mirrow, Depth, 0"

                int ilBlkB = cnc.Solids.Add(b1);
                return cnc;
            }
            catch
            {
                return null;
            }
        }
    }
}
