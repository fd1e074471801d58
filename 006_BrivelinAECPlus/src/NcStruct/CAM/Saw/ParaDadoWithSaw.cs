/*
 * Builds a saw-cut node whose public fields become named parameters on the main node. A child node
 * called Parent carries a brick-shaped tool solid. The tool is shifted to the end measurement
 * point and turned by dBevel about Z; only when iMeasurement is 0 is it also pulled back by half
 * of crossY along Z. The child gets its own zeroed placement parameters and a Y translation, and
 * is attached to the main node as a client. Any exception yields null.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.NcStruct.CAM.Saw
{
    public class ParaDadoWithSaw : CyNcStruct.CAM.CncSaws.ParaBaseSaw
    {
        // Cubic Parameters
        public int iMeasurement;
        public double dBevel = 10;
        public double dDepth = 0.08;
        public eRefPageTyp refPage = eRefPageTyp.Plan_XZ;
        public int iSawBladeLoc;
        public int iOffcut;
        public double dEndXMeas = 0.12;
        public double dEndLenMeas = 0.1;

        /// <summary>
        /// Length and crossY read and write the inherited locPt, so setting them moves the location
        /// point itself; they are written out as dLength and crossY.
        /// </summary>
        public double Length
        {
            get
            {
                return locPt.x;
            }
            set
            {
                locPt.x = value;
            }
        }
        public double crossY
        {
            get
            {
                return locPt.y;
            }
            set
            {
                locPt.y = value;
            }
        }

        public ParaDadoWithSaw()
            : base()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = "AECPlus Saw Cut";

                // set parameter
                node.Parameter.Add(new NcPara("iMeasurement", (double)iMeasurement));
                node.Parameter.Add(new NcPara("dDepth", dDepth));
                node.Parameter.Add(new NcPara("dBevel", dBevel));
                node.Parameter.Add(new NcPara("iSawBladeLoc", (double)iSawBladeLoc));
                node.Parameter.Add(new NcPara("dEndXMeas", dEndXMeas));
                node.Parameter.Add(new NcPara("dEndLenMeas", dEndLenMeas));
                node.Parameter.Add(new NcPara("crossY", crossY));
                node.Parameter.Add(new NcPara("dLength", Length));
                node.Parameter.Add(new NcPara("iOffcut", (double)iOffcut));
                node.Typ = (int)eMachLib.SawCut;
                node.RefPageTyp = refPage;

                // create a Locate node and a tool
                NcNode nodeLocate = new NcNode(node);
                nodeLocate.Name = "Parent";

                // The brick's dimensions are expression strings that mix parameter names with the
                // literal -100.0.
                CyNcStruct.Solids.SolidBrick solidRefTool = new CyNcStruct.Solids.SolidBrick(nodeLocate, "Tool", "iMeasurement", "dDepth", "-100.0");
                // Example: with crossY 0.2 and iMeasurement 0, the extra step moves the tool to Z
                // -0.1, since neither the first shift nor the Z rotation changes Z. With any other
                // iMeasurement the tool stays at Z 0.
                if (iMeasurement == 0)
                {

                    // Move the solid in the up-lower right corner.
                    solidRefTool.Movements.Add(new CyNcStruct.NcMovementTranslation("dEndXMeas-iSawBladeLoc/2", "dEndLenMeas", "0.0"));
                    // Rotate the solid bevel degrees along the axis Z.
                    solidRefTool.Movements.Add(new CyNcStruct.NcMovementRotationGRAD("0.0", "0.0", "dBevel"));

                    // Move the solid the half of ParaCrossY distance
                    int idFromRefPoint = solidRefTool.Movements.Add(new CyNcStruct.NcMovementTranslation("0.0", "0.0", "-crossY/2.0"));
                }
                else
                {
                    // Same shift and bevel rotation as the first branch, without the half-crossY
                    // offset along Z.
                    int idFromRefPoint = solidRefTool.Movements.Add(new CyNcStruct.NcMovementTranslation("dEndXMeas-iSawBladeLoc/2", "dEndLenMeas", "0.0"));
                    int idFromRefPointRot = solidRefTool.Movements.Add(new CyNcStruct.NcMovementRotationGRAD("0.0", "0.0", "dBevel"));
                }
                int id = nodeLocate.Solids.Add(solidRefTool);


                // Locate Paremeter node parameters
                int Id_crossheight = nodeLocate.Parameter.Add(new CyNcStruct.NcPara("CrossHeight", 0.0, "serkemag v surac"));
                // All Parent parameters start at 0.0. CrossHeight drives the child's Y translation
                // below, so by default that translation is zero.
                int Id_Y_Rotation = nodeLocate.Parameter.Add(new CyNcStruct.NcPara("YRotation", 0.0, "forgatas Y korul"));
                nodeLocate.Parameter.Add(new CyNcStruct.NcPara("DLength", 0.0, "hossz"));
                int Id_Height = nodeLocate.Parameter.Add(new CyNcStruct.NcPara("DHeight", 0.0, "magassag"));
                int Id_Depth = nodeLocate.Parameter.Add(new CyNcStruct.NcPara("DDepth", 0.0, "vastagsag"));
                // Locate node Movements
                nodeLocate.Movements.Add(new CyNcStruct.NcMovementTranslation("0.0", "CrossHeight", "0.0"));


                // Parent's Boolean Operation is that Child belongs to client!
                nodeLocate.BooleanOperation = eBooleanOperation.eAddNode;

                // This is the only link between the tool and the main node; without it the
                // returned node carries parameters but no solid.
                node.Clients.Add(nodeLocate);

                return node;
            }
            catch
            {
                return null;
            }
        }
    }
}
