/*
 * Builds an NC node tree for a horizontal end dovetail mortise. New_CNC takes a root from
 * CncBase.New_CNC and gives it a child node holding a translated SolidBrick followed by two
 * translated SolidDovetail solids, both set to eDifference. The root receives RL, dAngle, dWidth,
 * dBackCut, dCone, dAddDepth and dDepth as parameters. The child receives six zero-valued
 * parameters and a translation, two rotations, a translation and a mirror. The child is linked
 * into the root's clients last, and any exception makes the method return null.
 */
using Brivelin.AECPlus.NcStruct.Solids;
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using System;

namespace Brivelin.AECPlus.NcStruct.CAM.Dovetail
{
    public class ParaHorEndDTMortise : ParaBaseDovetail
    {
        // Fields
        public double dAddDepth = 0.0;
        /// <summary>
        /// dAngle defaults to 50 here, while the other dovetail builders default it to 60.
        /// </summary>
        public double dAngle = 50.0;
        public double dBackCut = 0.01;

        // Methods
        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(188812);
                NcNode node2 = new NcNode(node);
                node2.Name = A.SL.L(199170);

                // The cast to NcBaseNode only affects which constructor overload is chosen at
                // compile time; the same node2 object is passed.
                var solidBrick = new SolidBrick((NcBaseNode)node2, A.SL.L(199820), A.SL.L(199831), A.SL.L(199831), A.SL.L(199831));

                solidBrick.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(206778)));

                node2.Solids.Add(solidBrick);

                // The two dovetail solids share every constructor string except the fourth, and
                // their translations differ only in the third string.
                SolidDovetail solids = new SolidDovetail(node2, A.SL.L(206594), A.SL.L(201209),
                    A.SL.L(206070), A.SL.L(206070), A.SL.L(206087),
                    A.SL.L(206230), A.SL.L(206811));
                solids.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(206840)));
                // Both dovetail solids are explicitly set to eDifference, while the brick before
                // them keeps its default operation.
                solids.BooleanOperation = eBooleanOperation.eDifference;
                node2.Solids.Add(solids);

                SolidDovetail data = new SolidDovetail(node2, A.SL.L(206594), A.SL.L(201209),
                    A.SL.L(206070), A.SL.L(206213), A.SL.L(206087),
                    A.SL.L(206230), A.SL.L(206811));
                data.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(206243)));
                data.BooleanOperation = eBooleanOperation.eDifference;
                node2.Solids.Add(data);

                // A zero depth is replaced with 0.028 in the field, so the value persists for
                // later calls.
                if (this.dDepth == 0.0) this.dDepth = 0.028;
                string rl = A.SL.L(199787);
                double val = (double)this.RL;
                int iRL = node.Parameter.Add(new NcPara(rl, val));
                string angleName = A.SL.L(199084);
                int iAngle = node.Parameter.Add(new NcPara(angleName, this.dAngle));
                string widthName = A.SL.L(201546);
                int iWidth = node.Parameter.Add(new NcPara(widthName, this.dWidth));
                string backCutName = A.SL.L(201410);
                int iBackCut = node.Parameter.Add(new NcPara(backCutName, this.dBackCut));
                string coneName = A.SL.L(206269);
                int iCone = node.Parameter.Add(new NcPara(coneName, this.dCone));
                string addDepthName = A.SL.L(206276);
                // dAddDepth goes to the root with its field value; the child later gets a separate
                // parameter under the same key A.SL.L(206276), but with value zero.
                int iAddDepth = node.Parameter.Add(new NcPara(addDepthName, this.dAddDepth));
                string depthName = A.SL.L(200633);
                int iDepth = node.Parameter.Add(new NcPara(depthName, this.dDepth));

                // Type code 1704 distinguishes this builder from the others, which use 1700, 1701
                // and 1702.
                node.Typ = 1704;
                node.RefPageTyp = this.refPage;
                string Crp_Lg = A.SL.L(206283);
                double val2 = 0.0;
                string Cpt = A.SL.L(206298);
                int item_Crp_Lg = node2.Parameter.Add(new NcPara(Crp_Lg, val2, Cpt));
                string crossName = A.SL.L(206311);
                Cpt = A.SL.L(206326);
                int iCross = node2.Parameter.Add(new NcPara(crossName, 0.0, Cpt));
                string heightName = A.SL.L(206353);
                Cpt = A.SL.L(206364);
                int iHeight = node2.Parameter.Add(new NcPara(heightName, 0.0, Cpt));
                string gammaName = A.SL.L(206381);
                Cpt = A.SL.L(201071);
                int iGamma = node2.Parameter.Add(new NcPara(gammaName, 0.0, Cpt));
                string extraName = A.SL.L(201435);
                Cpt = A.SL.L(201448);
                int iExtra = node2.Parameter.Add(new NcPara(extraName, 0.0, Cpt));
                string addName = A.SL.L(206276);
                // This label string, A.SL.L(206527), is also the third argument of the first
                // translation below.
                Cpt = A.SL.L(206527);
                int t_Add = node2.Parameter.Add(new NcPara(addName, 0.0, Cpt));


                // Unlike ParaHorDovetail, the movement chain starts with a translation:
                // translation, rotation, rotation, translation, mirror.
                int iTranslate1 = node2.Movements.Add(new NcMovementTranslation(A.SL.L(206871), A.SL.L(199122), A.SL.L(206527)));
                int iRotate1 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199509), A.SL.L(199122)));
                int iRotate2 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(206906), A.SL.L(199122)));
                int iTranslate2 = node2.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(199122)));
                int iMirror = node2.Movements.Add(new NcMovementMirrow(A.SL.L(199770), A.SL.L(199122), A.SL.L(199122)));

                node2.BooleanOperation = eBooleanOperation.eIntersection;
                // node2 enters node.Clients only here, so an exception earlier yields null rather
                // than a root without its child.
                int iClient = node.Clients.Add(node2);
                return node;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
