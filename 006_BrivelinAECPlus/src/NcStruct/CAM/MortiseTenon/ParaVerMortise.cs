/*
 * Builds a mortise housing as a single node with no Base child. New_CNC registers the joint values
 * on the root first, then adds one tenon solid whose movement list depends on whether dDepth is
 * above a small threshold. Any exception gives null.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.MortiseTenon
{
    public class ParaVerMortise : ParaBaseTenon 
    {
        /// <summary>
        /// dBevel is stored on the root under the name dSchraegFase; it has no initializer, so it
        /// starts at 0.
        /// </summary>
        public double dBevel;
        public double dAngle = 60;

        public ParaVerMortise() : base() { }

        public NcNode New_CNC()
        {
            try
            {
                NcNode CNC = CncBase.New_CNC();
                CNC.Name = "Mortise Housing";

                //Parameter
                int iPara = CNC.Parameter.Add(new NcPara("dBeam", this.RL));
                iPara = CNC.Parameter.Add(new NcPara("dLength", this.dTenLength));
                iPara = CNC.Parameter.Add(new NcPara("dDepth", this.dDepth));
                iPara = CNC.Parameter.Add(new NcPara("dWidth", this.dWidth));
                iPara = CNC.Parameter.Add(new NcPara("dAngle", this.dAngle));
                iPara = CNC.Parameter.Add(new NcPara("dForm", this.dForm));
                iPara = CNC.Parameter.Add(new NcPara("dSchraegFase", this.dBevel));

                CNC.Typ = 503;

                CNC.RefPageTyp = refPage;

                string dForm = "0";
                if (this.dForm == 1)
                    dForm = "1/2*dBeam";

                SolidTenon solidTenon;
                solidTenon = new SolidTenon(CNC, "SolidTenon", "LOC_X", "LOC_Y", "dBeam", dForm);
                int iSolidIndex = solidTenon.Movements.Add(new NcMovementRotationGRAD("0", "0", "0"));
                // Depths of 0.00001 or less count as zero and skip the two z shifts by plus and
                // minus 0.5 * dSurface * tan(dAngle / 2).
                if (this.dDepth > 0.00001)
                {
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementTranslation("0", "0", "0.5 * dSurface * tan(dAngle / 2)"));
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementTranslation("0", "0", "-0.5 * dSurface * tan(dAngle / 2)"));
                    // In both branches the chain, after the leading zero rotation, ends with a
                    // rotation whose first angle is -dAngle and a shift of LOC_Z in the second
                    // component.
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementRotationGRAD("-dAngle", "0", "0"));
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementTranslation("0", "LOC_Z", "0"));
                }
                else
                {
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementRotationGRAD("-dAngle", "0", "0"));
                    iSolidIndex = solidTenon.Movements.Add(new NcMovementTranslation("0", "LOC_Z", "0"));
                }
                iPara = CNC.Solids.Add(solidTenon);
                return CNC;
            }
            catch { }
            return null;
        }
    }
}
