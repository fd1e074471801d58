/*
 * Builds a simple scarf node. RL, lap length, two depths, drill count, drill diameter and the
 * splinter-free flag become named parameters, then a simple-scarf solid with three movements is
 * added. Integer fields are cast because every parameter holds a double, so the default iCntDrill
 * of 2 is stored as 2.0. On any exception the partly built node is dropped and null is returned
 * without logging.
 */
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;

using Brivelin.CyNcStruct.Solids;

using Brivelin.CyNcStruct.CAM;

using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.ScarfJointSimpleScarf
{
    public class ParaSimpleScarf : ParaBaseScarf
    {
        /// <summary>
        /// Defaults are two drills and depths of 0.02 and 0.03; the inherited dDepth is not written
        /// to this node, only dDepth1 and dDepth2.
        /// </summary>
        public int iCntDrill = 2;
        public double dDepth1 = 0.02;
        public double dDepth2 = 0.03;
        public ParaSimpleScarf()
            : base()
        {

        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();

                // Node Name
                node.Name = "AECPlus Simple Scarf";

                // set parameter
                node.Parameter.Add(new NcPara("ParaRL", (double)RL));
                node.Parameter.Add(new NcPara("dLapLength", dLapLength));
                node.Parameter.Add(new NcPara("dDepth1", dDepth1));
                int id_dDepth2 = node.Parameter.Add(new NcPara("dDepth2", dDepth2));
                node.Parameter.Add(new NcPara("iCntDrill", (double)iCntDrill));
                node.Parameter.Add(new NcPara("dDrillDia", dDrillDia));
                node.Parameter.Add(new NcPara("ParaSplinterFree", (double)splinterFree));

                // Set Node Properties
                node.Typ = (int)eMachLib.SimpleScarf;
                node.RefPageTyp = refPage;
                
                SolidSimpleScarf solidSimpleScarf = new SolidSimpleScarf(node, "AECPlus Simple Scarf Solid", "VxR", "VxR", "ZDepth", "ZR", "Surface");

                // A rotation about Z and a mirror across YZ both leave Z unchanged, so the lift
                // along Z by Surface comes out the same wherever it sits among these three
                // movements.
                int Id_Rotation = solidSimpleScarf.Movements.Add(new NcMovementRotationGRAD("0.0", "0.0", "90.0"));
                int Id_Translation = solidSimpleScarf.Movements.Add(new NcMovementTranslation("0.0", "0.0", "Surface"));
                int Id_Reflect = solidSimpleScarf.Movements.Add(new NcMovementMirrow("Plan_YZ", "0.0", "0.0"));


                int Id_solidTenon = node.Solids.Add(solidSimpleScarf);

                return node;
            }
            catch
            {
                return null;
            }

        }

    }
}
