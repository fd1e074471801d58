/*
 * Builds a scarf joint node from the inherited scarf fields. It registers them as named
 * parameters, sets the machining type and reference page, and adds one scarf solid that is rotated
 * 90 degrees about Z and mirrored in the YZ plane. When any step throws, it logs the exception's
 * stack trace and returns null.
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
    public class ParaScarfJoint : ParaBaseScarf
    {
        public ParaScarfJoint()
            : base()
        {

        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = "AECPlus Scarf Joint";

                // set parameter
                node.Parameter.Add(new NcPara("ParaRL", (double)RL));
                int id_dLapLength = node.Parameter.Add(new NcPara("dLapLength", dLapLength));
                node.Parameter.Add(new NcPara("dDepth", dDepth));
                int id_dDrillDia = node.Parameter.Add(new NcPara("dDrillDia", dDrillDia));
                node.Parameter.Add(new NcPara("ParaSplinterFree", (double)splinterFree));

                // Set Node Properties
                node.Typ = (int)eMachLib.ScarfJoint;
                node.RefPageTyp = refPage;

                // The solid's arguments are expression strings, and the last one is the literal
                // -0.006 rather than a parameter name.
                SolidScarfJoint solidScarfJoint = new SolidScarfJoint(node, "AECPlus Scarf Joint Solid", "VxR", "VxR", "ZDepth", "(-0.006)");

                // The Z rotation comes before the YZ mirror; since a mirror across YZ and a
                // quarter turn about Z do not commute, reordering them flips the solid
                // differently.
                int Id_Rotation = solidScarfJoint.Movements.Add(new NcMovementRotationGRAD("0.0", "0.0", "90.0"));
                int Id_Reflect = solidScarfJoint.Movements.Add(new NcMovementMirrow("Plan_YZ", "0.0", "0.0"));
                int Id_solidTenon = node.Solids.Add(solidScarfJoint);
                return node;
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }
    }
}
