/*
 * Builds an NC node tree for an angled dovetail mortise from this object's fields. New_CNC takes a
 * root node from CncBase.New_CNC and gives it a child node holding two SolidDovetail solids. It
 * copies the fields into the root's parameter list, and gives the child zero-valued parameters and
 * a rotate, translate, rotate movement chain. The child is then linked as the root's client.
 * Fields are read once per call, and dDepth is overwritten in place when it is zero.
 */
using Brivelin.AECPlus.NcStruct.Solids;
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using System;

namespace Brivelin.AECPlus.NcStruct.CAM.Dovetail
{
    public class ParaAngledDTMortise : ParaBaseDovetail
    {
        // Fields
        public double dAddDepth;
        /// <summary>
        /// dAngle and dXMeas are written unchanged as root parameters, while bXin is first turned
        /// into 0 or 1.
        /// </summary>
        public double dAngle = 60.0;
        public double dXMeas = 11.0;
        public bool bXin = true;

        // Methods
        public NcNode New_CNC()
        {
            // Any exception while building the tree is swallowed and null is returned, so callers
            // must check for null rather than catch.
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = A.SL.L(188196);
                // node2 is constructed with node as its argument, but it only joins node.Clients
                // at the very end.
                NcNode node2 = new NcNode(node);
                node2.Name = A.SL.L(199170);

                // This first dovetail solid keeps whatever boolean operation SolidDovetail starts
                // with, unlike the second one below, which is set explicitly.
                SolidDovetail solids = new SolidDovetail(node2, A.SL.L(206006), A.SL.L(206015), A.SL.L(206070), A.SL.L(206070), A.SL.L(206087), A.SL.L(199208), A.SL.L(199471), A.SL.L(205845), A.SL.L(206100));
                solids.Movements.Add(new NcMovementTranslation(A.SL.L(206135), A.SL.L(199122), A.SL.L(200776)));
                int iSolid = node2.Solids.Add(solids);

                SolidDovetail data = new SolidDovetail(node2, A.SL.L(206204), A.SL.L(206015), A.SL.L(206070), A.SL.L(206213), A.SL.L(206087), A.SL.L(206230), A.SL.L(199471), A.SL.L(205845));
                data.Movements.Add(new NcMovementTranslation(A.SL.L(206135), A.SL.L(199122), A.SL.L(206243)));
                data.BooleanOperation = eBooleanOperation.eDifference;
                int iData = node2.Solids.Add(data);

                // A zero depth is replaced with 0.028 in the field itself, so the fallback
                // persists for later calls and feeds the depth parameter written below.
                if (this.dDepth == 0.0) this.dDepth = 0.028;
                int index = 1;
                // bXin maps to the flip parameter as 0 when true and 1 when false; the default
                // true therefore yields 0.0.
                if (this.bXin)
                    index = 0;

                string flip = A.SL.L(200647);
                int iFlip = node.Parameter.Add(new NcPara(flip, (double)index));
                string xMeasName = A.SL.L(206264);
                int iXMeas = node.Parameter.Add(new NcPara(xMeasName, this.dXMeas));
                string widthName = A.SL.L(201546);
                int iWidth = node.Parameter.Add(new NcPara(widthName, this.dWidth));
                string coneName = A.SL.L(206269);
                int iCone = node.Parameter.Add(new NcPara(coneName, this.dCone));
                string tenLengthName = A.SL.L(200555);
                int iTenLength = node.Parameter.Add(new NcPara(tenLengthName, this.dTenLength));
                string angleName = A.SL.L(199084);
                int iAngle = node.Parameter.Add(new NcPara(angleName, this.dAngle));
                string addDepthName = A.SL.L(206276);
                int iAddDepth = node.Parameter.Add(new NcPara(addDepthName, this.dAddDepth));
                string depthName = A.SL.L(200633);
                int iDepth = node.Parameter.Add(new NcPara(depthName, this.dDepth));

                // Type code 1702 sets this builder apart from the other dovetail builders, which
                // use 1700, 1701 and 1704.
                node.Typ = 1702;

                // refPage comes from ParaBaseDovetail and defaults to eRefPageTyp.Face.
                node.RefPageTyp = this.refPage;

                string lengthName = A.SL.L(206283);
                double val = 0;
                string Cpt = A.SL.L(206298);
                // Child parameters all start at zero and each takes a third string argument,
                // unlike the root parameters, which are built from fields.
                int iLength = node2.Parameter.Add(new NcPara(lengthName, val, Cpt));
                string crossName = A.SL.L(206311);
                Cpt = A.SL.L(206326);
                int iCross = node2.Parameter.Add(new NcPara(crossName, 0.0, Cpt));
                string heightName = A.SL.L(206353);
                Cpt = A.SL.L(206364);
                int iHeight = node2.Parameter.Add(new NcPara(heightName, 0.0, Cpt));
                string gammaName = A.SL.L(206381);
                Cpt = A.SL.L(206392);
                int iGamma = node2.Parameter.Add(new NcPara(gammaName, 0.0, Cpt));
                string betaName = A.SL.L(203121);
                Cpt = A.SL.L(200586);
                int iBeta = node2.Parameter.Add(new NcPara(betaName, 0.0, Cpt));
                string extraName = A.SL.L(205416);
                Cpt = A.SL.L(206433);
                int iExtra = node2.Parameter.Add(new NcPara(extraName, 0.0, Cpt));
                // Movements are appended to node2 in the order rotation, translation, rotation.
                int iRotate1 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(203742)));
                int iTranslate = node2.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(206502), A.SL.L(206527)));
                int iRotate2 = node2.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(206536)));

                node2.BooleanOperation = eBooleanOperation.eIntersection;

                // Until this Add, node2 is not in node.Clients; an exception anywhere earlier
                // makes the method return null, so callers never receive a root without its
                // client.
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
