/*
 * Builds an NC node tree for a horizontal dovetail from this object's fields. New_CNC takes a root
 * from CncBase.New_CNC and gives it a child node whose solids are a translated SolidBrick and a
 * SolidDovetail marked eIntersection. It writes RL, dAngle, dBackCut, the base dimensions, dBevel
 * and dDepth as root parameters. The child gets five zero-valued parameters plus a chain of
 * rotations, translations and a mirror before it is linked as the root's client. Any exception
 * yields null.
 */
using Brivelin.AECPlus.NcStruct.Solids;
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using System;

namespace Brivelin.AECPlus.NcStruct.CAM.Dovetail
{
    public class ParaHorDovetail : ParaBaseDovetail
    {
        // Fields
        public double dAngle = 60.0;
        public double dBackCut = 0.01;
        /// <summary>
        /// dBevel is copied unchanged into the root's parameter list alongside the base dimensions.
        /// </summary>
        public double dBevel = 10.0;

        // Methods
        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(188789);
                NcNode node2 = new NcNode(node);
                node2.Name = A.SL.L(199170);

                // The brick is added first and keeps its default boolean operation; the dovetail
                // added after it is set to eIntersection.
                var solidBrick = new SolidBrick(node2, A.SL.L(199820), A.SL.L(199831), A.SL.L(199831), A.SL.L(199831));

                solidBrick.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(206555)));

                node2.Solids.Add(solidBrick);

                SolidDovetail data = new SolidDovetail(node2, A.SL.L(206594), A.SL.L(206611),
                    A.SL.L(206070), A.SL.L(206213), A.SL.L(206087), A.SL.L(206230), A.SL.L(199471));

                data.BooleanOperation = eBooleanOperation.eIntersection;
                node2.Solids.Add(data);
                // A zero depth becomes 0.028 in the field itself, so the change outlives this
                // call.
                if (this.dDepth == 0.0) this.dDepth = 0.028;
                string rl = A.SL.L(199787);
                // RL is an int and parameters take doubles, so it is converted; for example, RL =
                // 1 is stored as 1.0.
                double val = (double)this.RL;
                node.Parameter.Add(new NcPara(rl, val));
                string angleName = A.SL.L(199084);
                int iAngle = node.Parameter.Add(new NcPara(angleName, this.dAngle));
                string backCutName = A.SL.L(201410);
                int iBackCut = node.Parameter.Add(new NcPara(backCutName, this.dBackCut));

                string widthName = A.SL.L(201546);
                int iWidth = node.Parameter.Add(new NcPara(widthName, this.dWidth));
                string coneName = A.SL.L(206269);
                int iCone = node.Parameter.Add(new NcPara(coneName, this.dCone));
                // dTenLength is stored under A.SL.L(206674) here, whereas ParaAngledDTMortise uses
                // A.SL.L(200555) for the same field.
                string tenLengthName = A.SL.L(206674);
                int iTenLength = node.Parameter.Add(new NcPara(tenLengthName, this.dTenLength));
                string bevelName = A.SL.L(200640);
                int iBevel = node.Parameter.Add(new NcPara(bevelName, this.dBevel));
                string depthName = A.SL.L(200633);
                int iDepth = node.Parameter.Add(new NcPara(depthName, this.dDepth));

                // Type code 1700 distinguishes this builder from the angled (1702), vertical
                // (1701) and end mortise (1704) builders.
                node.Typ = 1700;
                node.RefPageTyp = this.refPage;
                string Crp_Lg = A.SL.L(206283);
                double val2 = 0.0;
                string Cpt = A.SL.L(206298);
                // The child's five parameters all start at 0.0, and each carries a third string
                // argument.
                int iLength = node2.Parameter.Add(new NcPara(Crp_Lg, val2, Cpt));
                string crossName = A.SL.L(206311);
                Cpt = A.SL.L(206326);
                int iCross = node2.Parameter.Add(new NcPara(crossName, 0.0, Cpt));
                string heightName = A.SL.L(206353);
                Cpt = A.SL.L(206364);
                int iHeight = node2.Parameter.Add(new NcPara(heightName, 0.0, Cpt));
                string betaName = A.SL.L(203121);
                Cpt = A.SL.L(206679);
                int iBeta = node2.Parameter.Add(new NcPara(betaName, 0.0, Cpt));
                string gammaName = A.SL.L(206381);
                Cpt = A.SL.L(206392);
                int iGamma = node2.Parameter.Add(new NcPara(gammaName, 0.0, Cpt));

                // Six movements are appended in this sequence: rotation, translation, rotation,
                // rotation, translation, mirror.
                int iRotate1 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199509), A.SL.L(199122)));
                int iTranslate1 = node2.Movements.Add(new NcMovementTranslation(A.SL.L(206686), A.SL.L(199122), A.SL.L(206707)));
                int iRotate2 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(200992)));
                int iRotate3 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(203742), A.SL.L(199122)));
                int iTranslate2 = node2.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(199122)));
                int iMirror = node2.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));

                node2.BooleanOperation = eBooleanOperation.eIntersection;
                // The client link is the last step before returning, so an exception anywhere
                // earlier returns null instead of a root without its child.
                int iClient = node.Clients.Add(node2);
                return node;
            }
            catch (Exception) { return null; }
        }
    }
}
