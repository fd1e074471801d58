/*
 * Builds a girt shoulder node in two levels. A child node named Parent holds a brick, a shoulder
 * solid and, when iMorTen is 1, a tenon solid marked for subtraction; the main node carries the
 * shoulder parameters. The child owns its own placement parameters, all starting at zero, and five
 * movements that lift, tilt, raise and turn everything it contains. The solids refer to parameters
 * such as ParaLength and ParaHeight through strings, so those names must stay in step with the
 * registration further down. Any exception returns null.
 */
using System;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;

using Brivelin.CyNcStruct.Solids;
using Brivelin.CyNcStruct.CAM;

using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.Shoulders
{
    public class ParaGirtShoulder : ParaBaseShoulder
    {
        public double dBraceHeigth = 0.18;

        public ParaGirtShoulder()
            : base()
        {

        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode node = CncBase.New_CNC();
                node.Name = "AECPlus Girt Shoulder";

                //Default Parent Coordinate system
                NcNode nodeLocate = new NcNode(node);
                nodeLocate.Name = "Parent";

                SolidBrick solidBrickCenter = new SolidBrick(nodeLocate, "NC Center", "ParaLength", "ParaLength", "ParaHeight");
                // For ParaLength 0.3 this shifts the brick by -0.15 along Z.
                solidBrickCenter.Movements.Add(new NcMovementTranslation("0.0", "0.0", "ParaLength / (-2.0)"));

                int Id_SolidBrickCenter = nodeLocate.Solids.Add(solidBrickCenter);

                //Origin is Center
                SolidShoulder solidShoulder = new SolidShoulder(nodeLocate, "AECPlus Girts Shoulder", "ParaLength", "ParaLength", "ParaHeight", "dDepth1", "dDepth2", "ParaSplinterFree", "0.0");

                // Rotate the solid along the axis Z.
                solidShoulder.Movements.Add(new NcMovementRotationGRAD("0.0", "0.0", "90.0"));

                // Move the solid to the center.
                int Id_solidShoulderTranslation = solidShoulder.Movements.Add(new NcMovementTranslation("-brace_heigth", "0.0", "0.0"));

                // Reflect across plane XZ
                solidShoulder.Movements.Add(new NcMovementMirrow("Plan_XZ", "0.0", "0.0"));

                // Set DEFAULT BooleanOperation define.
                solidShoulder.BooleanOperation = eBooleanOperation.eAddNode;

                // The shoulder is rotated about Z, shifted along X by -brace_heigth (-0.18 with
                // the default dBraceHeigth), then mirrored in XZ. A Z rotation and an X shift do
                // not commute, so swapping the first two movements moves the shoulder elsewhere.
                int Id_solidShoulder = nodeLocate.Solids.Add(solidShoulder);
                
                // Solid Tenon
                if (iMorTen == 1)
                {
                    // Reached only when iMorTen equals 1.
                    SolidTenon solidTenon = new SolidTenon(nodeLocate, "AECPlus Tenon Left", "ParaTenonWidth", "0.05", "Plan_XZ", "(-TenonWidth/2.0)");

                    // Move the solid along the axis Z.
                    int Id_solidTenonOffset = solidTenon.Movements.Add(new NcMovementTranslation("0.0", "0.0", "ParaTenonWidth / 2.0"));

                    // Rotate the solid 90 degrees along the axis Y.
                    int Id_solidTenonRotation = solidTenon.Movements.Add(new NcMovementRotationGRAD("0.0", "90.0", "0.0"));

                    // Move the solid to the center.
                    int Id_solidTenonTranslation = solidTenon.Movements.Add(new NcMovementTranslation("0.0", "0.0", "-ParaTenonWidth / 2.0"));

                    // With the three movements above, this brackets the 90-degree Y rotation
                    // between opposite Z shifts of half the tenon width and then undoes the
                    // rotation; a final X shift follows.
                    int Id_solidTenonRotation1 = solidTenon.Movements.Add(new NcMovementRotationGRAD("0.0", "-90.0", "0.0"));

                    // Move the solid to the center.
                    int Id_solidTenonTranslation1 = solidTenon.Movements.Add(new NcMovementTranslation("AECTenonDistance", "0.0", "0.0"));

                    // Set DEFAULT BooleanOperation define.
                    solidTenon.BooleanOperation = eBooleanOperation.eDifference;

                    // eDifference marks the tenon for subtraction, unlike the eAddNode used by the
                    // shoulder and the brick's parent node.
                    int Id_solidTenon = nodeLocate.Solids.Add(solidTenon);
                }

                // Set Parameters
                node.Parameter.Add(new NcPara("ParaRL", (double)RL));
                // Parameters are registered after the solids are built; the solids only received
                // names as strings, not values. Flags are stored as doubles, so an iMorTen of 1
                // becomes 1.0.
                int Id_dAngle = node.Parameter.Add(new NcPara("dAngle", dAngle));
                int Id_dDepth1 = node.Parameter.Add(new NcPara("dDepth1", dDepth1));
                int Id_dDepth2 = node.Parameter.Add(new NcPara("dDepth2", dDepth2));
                node.Parameter.Add(new NcPara("iMorTen", (double)iMorTen));
                int Id_dBraceHeigth = node.Parameter.Add(new NcPara("brace_heigth", dBraceHeigth));
                int Id_splinterFree = node.Parameter.Add(new NcPara("ParaSplinterFree", (double)splinterFree));

                // Set Node Properties
                node.Typ = (int)eMachLib.Shoulder;
                node.RefPageTyp = refPage;

                // Locate Paremeter node parameters
                int Id_crossheight = nodeLocate.Parameter.Add(new NcPara("height", 0.0, "serkemag v surac"));
                int Id_Y_Rotation = nodeLocate.Parameter.Add(new NcPara("YRotation", 0.0, "forgatas Y korul"));
                int Id_Z_Rotation = nodeLocate.Parameter.Add(new NcPara("ZRotation", 0.0, "forgatas Z korul"));
                int Id_X_Rotation = nodeLocate.Parameter.Add(new NcPara("XRotation", 0.0, "forgatas X korul"));
				int Id_Length = nodeLocate.Parameter.Add(new NcPara("ParaLength", 0.0, "hossz"));
                int Id_Height = nodeLocate.Parameter.Add(new NcPara("ParaHeight", 0.0, "magassag"));
                nodeLocate.Parameter.Add(new NcPara("ParaDepth", 0.0, "vastagsag"));
                // Placement chain for Parent: lift by half of ParaHeight, rotate by XRotation
                // about X, raise by height, then rotate about Y and then Z. For ParaHeight 0.2 and
                // height 0.5 the lifts are 0.1 and 0.5; they simply add to 0.6 when XRotation is
                // 0.
                int Id_locationTranslation = nodeLocate.Movements.Add(new NcMovementTranslation("0.0", "0.0", "ParaHeight / 2.0"));
                nodeLocate.Movements.Add(new NcMovementRotationGRAD("XRotation", "0.0", "0.0"));
                nodeLocate.Movements.Add(new NcMovementTranslation("0.0", "0.0", "height"));
                int Id_rotationY = nodeLocate.Movements.Add(new NcMovementRotationGRAD("0.0", "YRotation", "0.0"));
                int Id_rotationZ = nodeLocate.Movements.Add(new NcMovementRotationGRAD("0.0", "0.0", "ZRotation"));

                // Parent's Boolean Operation is that Child belongs to client!
                nodeLocate.BooleanOperation = eBooleanOperation.eAddNode;

                // Every solid of this builder lives on the child, so without this step the
                // returned node carries parameters only.
                node.Clients.Add(nodeLocate);

                return node;
            }
            catch (Exception ex)
            {
                // The exception is neither logged nor rethrown, so the caller sees only null.
                return null;
            }

        }
    }
}
