/*
 * Builds a plumb housing as a parent node with one child node. The child is created with the
 * parent passed to its constructor, gets a SolidParallelo with five translation or rotation
 * movements, its own parameters and two movements of its own, and is set to
 * eBooleanOperation.eDifference before it joins the parent's Clients. The parent holds height,
 * width, edge count, two angles, depth, cross-section form and splinter-free parameters plus the
 * type code and reference page. Any exception returns null.
 */
using System;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaPlumbHousing : ParaBaseHouseLapJoints
    {
        public double dHeight = 0.04;//House Height
        public double dAngle = 30;//Upper Angle
        public double dInnerAngle = 90;//Inner Angle
        /// <summary>
        /// iEdge and iForm are stored as int parameters exactly as set. No range check is made
        /// here, so a form value outside the four listed passes straight into the node.
        /// </summary>
        public int iEdge = 1;//Edge 갯수
        public int iForm = 0;//0 = Square; 1 = Sharp; 2 = Circle; 3 = Circle-Square
        public ParaPlumbHousing()
        {
        }
        public NcNode New_CNC()
        {
            try
            {
                NcNode cnc = CncBase.New_CNC();
                cnc.Name = A.SL.L(190307);// "Plumb Housing"

                // The child, with its solid and movements, is built before any parent parameter is
                // added. Clients.Add near the end is the step that places it in the parent's
                // client list.
                NcNode cncChild = new NcNode(cnc);
                cncChild.Name = A.SL.L(199170);// "Housing"
                SolidParallelo codj1 = new SolidParallelo(cncChild, A.SL.L(204825), A.SL.L(199208), A.SL.L(201549), A.SL.L(204834), A.SL.L(204839));// "Main beam", "Marriage Length", "Width", "Temp Depth", "Temp Angle"
                int ilMRBmMLMA1 = codj1.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199256), A.SL.L(199256)));
                int ilMTLenAFAA = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(204846), A.SL.L(204883), A.SL.L(204896)));// House Lenght, 0, 0(종료시 Height3)
                int ilMTWdHWt = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(204941), A.SL.L(199122), A.SL.L(199122)));//Width 값 변화 없음
                int ilMTHlHWt = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(204992), A.SL.L(205073), A.SL.L(199122)));
                int ilMRLenAn = codj1.Movements.Add(new NcMovementTranslation(A.SL.L(205096), A.SL.L(205147), A.SL.L(199122)));
                cncChild.Solids.Add(codj1);

                int ilH = cnc.Parameter.Add(new NcPara(A.SL.L(205170), dHeight));//House Height
                cnc.Parameter.Add(new NcPara(A.SL.L(201546), dWidth));//Width
                int ilEdge = cnc.Parameter.Add(new NcPara(A.SL.L(205173), iEdge));// Edge 갯수
                int ilUpperAngle = cnc.Parameter.Add(new NcPara(A.SL.L(205176), dAngle));// Upper Angle
                int ilInnerAngle = cnc.Parameter.Add(new NcPara(A.SL.L(205179), dInnerAngle));// Inner Angle
                cnc.Parameter.Add(new NcPara(A.SL.L(1422), dDepth));//Depth
                int ilForm = cnc.Parameter.Add(new NcPara(A.SL.L(205184), iForm));// Cross Section Form
                int ilSplinterFree = cnc.Parameter.Add(new NcPara(A.SL.L(199804), splinterFree));// "Splinter Free"
                cnc.Typ = 305;
                cnc.RefPageTyp = refPage;
                // 원본
                int ilHeight = cncChild.Parameter.Add(new NcPara(A.SL.L(205170), 0, A.SL.L(205187)));// Height
                // These child parameters, including the height one just above, all start at 0 and
                // take a third A.SL.L string, a constructor form the parent parameters do not use.
                // Each child parameter name also appears among the parent's parameters.
                cncChild.Parameter.Add(new NcPara(A.SL.L(201546), 0, A.SL.L(204685)));// Width
                cncChild.Parameter.Add(new NcPara(A.SL.L(1422), 0, A.SL.L(200591)));// Depth
                int ildMirrowHForm = cncChild.Parameter.Add(new NcPara(A.SL.L(205173), 0, A.SL.L(205222)));// Form Number (MirrowEdge)
                int ilUpperAngle2 = cncChild.Parameter.Add(new NcPara(A.SL.L(205179), 0, A.SL.L(204839)));// Inner Angle

                int ilMRBlkHwtaw1 = cncChild.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(205227)));
                int ilMTBmMlDHhAwa = cncChild.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(205234), A.SL.L(199122)));// "+(Main beam MargionLength/2)+(Height/2*Math::TAN((InnerAngle-90)*(dPi/180.0)*Mirrow Edge)", 0, 0

                // The operation is set before Clients.Add, so the child is already marked as a
                // difference when it joins the parent.
                cncChild.BooleanOperation = eBooleanOperation.eDifference;
                cnc.Clients.Add(cncChild);
                return cnc;
            }
            catch (Exception ex)
            {
                return null;
            }

        }
    }
}
