/*
 * Builds a two-level NC node for a hip rafter birdmouth. New_CNC gets a parent node from CncBase
 * and constructs a child node with that parent. The child receives two parallelepiped solids, the
 * second marked as a union. The field values become parameters on the parent. The child gets five
 * zero-valued parameters, seven movements of its own and a union operation, and is then added to
 * the parent's Clients. Any exception returns null, so the caller gets either the whole tree or
 * nothing.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.AECPlus.NcStruct.Solids;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;
    using System;

    public class ParaHipRafterBrdMth : ParaBaseBirdmouth
    {
        public int location;
        /// <summary>
        /// bevel is written under the same parameter name that ParaBirdmouth uses for its angle
        /// field, and angle under a different one.
        /// </summary>
        public double bevel = 30.0;
        public double angle = 45.0;
        public double purlinAngle = 90.0;
        public double hipHeight = 0.22;
        public double verticalDepth = 0.19;

        public NcNode New_CNC()
        {
            try
            {
                NcNode supNode = CncBase.New_CNC();
                supNode.Name = A.SL.L(188758);
                NcNode subNode = new NcNode(supNode);
                subNode.Name = A.SL.L(199170);
                // Both solids are created with subNode and added to subNode.Solids, so the parent
                // node holds no solid of its own.
                SolidParallelo solid = new SolidParallelo(subNode, A.SL.L(204825), A.SL.L(200586), A.SL.L(200586), A.SL.L(200586), A.SL.L(199228));
                int index = solid.Movements.Add(new NcMovementTranslation(A.SL.L(200704), A.SL.L(207212), A.SL.L(200704)));
                index = solid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199509), A.SL.L(207247)));
                index = subNode.Solids.Add(solid);
                // supSolid is the child's second solid. Its extra x translation and its union
                // operation set it apart from the first solid, whose operation is not set here.
                SolidParallelo supSolid = new SolidParallelo(subNode, A.SL.L(204825), A.SL.L(207268), A.SL.L(207291), A.SL.L(207291), A.SL.L(199228));
                index = supSolid.Movements.Add(new NcMovementTranslation(A.SL.L(207298), A.SL.L(207313), A.SL.L(207298)));
                index = supSolid.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199509), A.SL.L(207247)));
                index = supSolid.Movements.Add(new NcMovementTranslation(A.SL.L(207350), A.SL.L(199122), A.SL.L(199122)));
                supSolid.BooleanOperation = eBooleanOperation.eUnion;
                subNode.Solids.Add(supSolid);
                // Parent parameters pass the field value and null as the third argument. The
                // integer fields are cast, so a location of 2 is stored as 2.0.
                index = supNode.Parameter.Add(new NcPara(A.SL.L(199787), (double)this.RL, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207387), (double)this.location, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(200640), this.bevel, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207394), this.angle, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207401), this.hipHeight, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207408), this.verticalDepth, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207107), this.purlinWidth, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207415), this.purlinAngle, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(207422), (double)this.reliefCut, null));
                index = supNode.Parameter.Add(new NcPara(A.SL.L(199804), (double)this.splinterFree, null));
                supNode.Typ = 2031;
                supNode.RefPageTyp = this.refPage;
                // The child parameters do the reverse of the parent's: each has the number 0.0 and
                // a non-null third argument.
                index = subNode.Parameter.Add(new NcPara(A.SL.L(200555), 0.0, A.SL.L(199831)));
                index = subNode.Parameter.Add(new NcPara(A.SL.L(207429), 0.0, A.SL.L(207434)));
                index = subNode.Parameter.Add(new NcPara(A.SL.L(201546), 0.0, A.SL.L(207455)));
                index = subNode.Parameter.Add(new NcPara(A.SL.L(199084), 0.0, A.SL.L(207464)));
                index = subNode.Parameter.Add(new NcPara(A.SL.L(207394), 0.0, A.SL.L(207473)));
                // These movements belong to the child node and are separate from each solid's own
                // list. The order is translation, rotation, mirror, rotation, two mirrors using
                // different argument positions, and a final translation.
                index = subNode.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(199122), A.SL.L(207482)));
                index = subNode.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(199122), A.SL.L(207493)));
                index = subNode.Movements.Add(new NcMovementMirrow(A.SL.L(199122), A.SL.L(207520), A.SL.L(199122)));
                index = subNode.Movements.Add(new NcMovementRotationGRAD(A.SL.L(199122), A.SL.L(202718), A.SL.L(199122)));
                index = subNode.Movements.Add(new NcMovementMirrow(A.SL.L(199296), A.SL.L(199122), A.SL.L(199122)));
                index = subNode.Movements.Add(new NcMovementMirrow(A.SL.L(199122), A.SL.L(199296), A.SL.L(199122)));
                index = subNode.Movements.Add(new NcMovementTranslation(A.SL.L(199122), A.SL.L(201096), A.SL.L(207535)));
                // The child node itself is marked as a union, in addition to the union already set
                // on its second solid.
                subNode.BooleanOperation = eBooleanOperation.eUnion;
                supNode.Clients.Add(subNode);
                return supNode;
            }
            catch (Exception)
            {
                // Any failure while building either node discards both and returns null.
                return null;
            }
        }
    }
}
