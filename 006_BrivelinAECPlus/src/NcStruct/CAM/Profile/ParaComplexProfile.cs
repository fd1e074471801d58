/*
 * Builds a machining node for a complex profile cut with a single blade from the public fields.
 * Each field is copied into a named node parameter, and the node is tagged with its machining type
 * and reference page. One complex-profile solid is then attached; its size and depths are given as
 * strings naming those parameters, and three queued movements place it. Each call returns a fresh
 * node, or null if any step throws.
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

namespace Brivelin.AECPlus.NcStruct.CAM.Profile
{
    public class ParaComplexProfile : ParaBaseProfile
    {
        // Complex Profile Parameters
        public double dAngle = 120.0;
        /// <summary>
        /// Default depths handed to the solid by name: 0.02 at the start, bounds of 0.01 and 0.04,
        /// and 0.03 over a closing length of 0.25.
        /// </summary>
        public double dStrtngDepth = 0.02;
        public double dMaxDepth = 0.04;
        public double dMinDepth = 0.01;
        public double dEndDepth = 0.03;
        public double dEndDepthLength = 0.25;
        public int iPreMill;
        public int splinterFree;
        public int iDevide;
        public ParaComplexProfile()
            : base()
        {
            
        }

        public NcNode New_CNC()
        {
            try
            {

                // The base builder supplies the node and every later step mutates it, so an
                // exception anywhere discards the whole node and the catch returns null.
                NcNode node = CncBase.New_CNC();
                // Name
                node.Name = "AECPlus Complex Profile with single Blade";

                // Set Parameters
                node.Parameter.Add(new NcPara("ParaRL", (double)RL));
                node.Parameter.Add(new NcPara("dAngle", dAngle));
                node.Parameter.Add(new NcPara("dStrtngDepth", dStrtngDepth));
                node.Parameter.Add(new NcPara("dMaxDepth", dMaxDepth));
                node.Parameter.Add(new NcPara("dMinDepth", dMinDepth));
                node.Parameter.Add(new NcPara("dEndDepth", dEndDepth));
                node.Parameter.Add(new NcPara("dEndDepthLength", dEndDepthLength));
                node.Parameter.Add(new NcPara("iPreMill", (double)iPreMill));
                node.Parameter.Add(new NcPara("ParaSplinterFree", (double)splinterFree));
                node.Parameter.Add(new NcPara("iDevide", (double)iDevide));

                // Set Node Properties
                node.Typ = (int)eMachLib.ComplexProfileOneBlade;
                // The solid below reads dMinDepth, dStrtngDepth, dMaxDepth, dEndDepth and
                // dEndDepthLength through these exact strings, so renaming a parameter above means
                // renaming it in the solid's arguments too.
                node.RefPageTyp = refPage;

                // Create Solids and define.
                SolidComplexProfile solid = new SolidComplexProfile(node, "AECPlus Complex Profile with single Blade Solid", "VxR", "VxR", "dMinDepth", "dStrtngDepth", "dMaxDepth", "ZR", "dEndDepth", "dEndDepthLength");

                // Rotates 90 degrees about X, then shifts along Z by ZR, then mirrors in the XZ
                // plane. A rotation about X and a Z shift do not commute, so swapping the first
                // two entries places the solid elsewhere.
                solid.Movements.Add(new NcMovementRotationGRAD("90.0", "0.0", "0.0"));
                solid.Movements.Add(new NcMovementTranslation( "0.0", "0.0", "ZR"));
                int Id_Reflect = solid.Movements.Add(new NcMovementMirrow("Plan_XZ", "0.0", "0.0"));

                // DEFAULT suboperation
                solid.BooleanOperation = eBooleanOperation.eAddNode;

                int Id_Solid = node.Solids.Add(solid); 

                return node;
            }
            catch
            {
                return null;
            }
        }
    }
}
