using System;
using System.Collections;

using GarmeZo;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Roof.C00.RoofComponents;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// Steps of the timber structure that its callers (the roof shape, the crease and the files of
    /// this class) name but no file held.
    /// </summary>
    public partial class RoofStaticalStructure
    {
        // name stand-ins of another version: each its own name (nothing sets the joint type yet)
        internal const string NC_ATTRIBUTNAME_JOINT_TYPE = "NC_ATTRIBUTNAME_JOINT_TYPE";
        internal const string ITEMNO_JOINT_TYPE_PURLIN_IN_HEAD = "ITEMNO_JOINT_TYPE_PURLIN_IN_HEAD";

        /// <summary>
        /// The purlins (axes, members, clipping, joint and edge saws), then the hips, valleys and
        /// valley boards on the roof edges. The rafters follow per crease in CalculateCrease.
        /// </summary>
        internal void CalculateAll(Brivelin.CyGUI.CyProgressDialog progress)
        {
            this.CreateStructure();
            this.PrepareAngleAndValley(progress);
        }

        /// <summary>
        /// One crease: its solids, purlins, battens and rafters, then the rafter ends cut at the
        /// roof edges.
        /// </summary>
        internal void CalculateCrease(BaseRoofCrease crease)
        {
            crease.ConstructSolidGeometry();
            this.ApplyRafterEdgeCuts(crease);
        }

        /// <summary>
        /// Last step: the hips and valleys are linked again to the edges of the rebuilt surfaces.
        /// </summary>
        internal void FinishCalculation()
        {
            this.AngelAndValleySetReferences();
        }

        /// <summary>
        /// Keeps the crease's rafters that stand on one of the given axes (the rafters of the
        /// roof converted from, world coordinates); the others are removed unless edited by hand.
        /// True when at least one rafter was kept.
        /// </summary>
        internal bool FixToExistJoints(BaseRoofCrease crease, RayXYZArray axes)
        {
            bool kept = false;
            try
            {
                foreach (BeamRafter rafter in crease.FindChildren(typeof(BeamRafter), true))
                {
                    Matrix34 matrix = rafter.Bough.ComputeGlobalMatrix();
                    RayXYZ axis = new RayXYZ(false, matrix.Origin, matrix.MultNormalNotNormalize(new Vector3(1.0, 0.0, 0.0)));
                    if (this.FindCollinearRay(axis, axes, 0.01) != null)
                    {
                        kept = true;
                    }
                    else if (!rafter.IsManuel(ComponentManuelFlags.geometrical))
                    {
                        (rafter.Parent as AECElement).RemoveChildElement(rafter, false);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            return kept;
        }

        /// <summary>
        /// The rafters' axes in the crease's frame, each tagged with its rafter, so rafters on one
        /// line can be found.
        /// </summary>
        internal RayXYZArray ComputeMergedRoofRafter(BaseRoofCrease crease, BaseObjectCollList rafters)
        {
            return this.GetRafterRays(crease, rafters);
        }

        /// <summary>
        /// The trimmer joints of the crease follow the trimmer axes by position: joint i takes the
        /// node of axis i, axes beyond the list get new joints (bound to their opening), and the
        /// joints left over are removed. An axis on the node of a joint edited by hand only
        /// rebuilds that joint.
        /// </summary>
        internal static void DeleteUnUsedRafters(BaseRoofCrease crease, RayXYZArray trimmerAxes, BaseObjectCollList trimmerJoints)
        {
            BaseObjectCollList allJoints = crease.FindChildren(typeof(BeamTrimmerJoint), true);
            int used = 0;
            for (int i = 0; i < trimmerAxes.Count; i++)
            {
                A.TrimmerPlacement data = trimmerAxes.Item(i).Tag as A.TrimmerPlacement;
                if (data == null || data.Node == null)
                {
                    continue;
                }
                BeamTrimmerJoint joint = null;
                foreach (BeamTrimmerJoint candidate in allJoints)
                {
                    if (candidate.IsManuel(ComponentManuelFlags.geometrical) && object.ReferenceEquals(candidate.Bough, data.Node))
                    {
                        joint = candidate;
                    }
                }
                if (joint != null)
                {
                    joint.ConstructSolidGeometry();
                }
                else if (used < trimmerJoints.Count)
                {
                    joint = trimmerJoints[used++] as BeamTrimmerJoint;
                    joint.Bough = new NcTree().Root.AddClient(data.Node);
                    joint.ConstructSolidGeometry();
                }
                else
                {
                    BaseNcBeamProperties properties = new BaseNcBeamProperties(BeamTrimmerJoint.GetDefaultProperties(crease, data.Location), data.Node);
                    joint = new BeamTrimmerJoint(crease.Document, properties);
                    AECElement opening = data.Element;
                    if (opening == null && ((C1Poly3W)data.TrimmerSurface).Tag is RoofHoleTag)
                    {
                        opening = (((C1Poly3W)data.TrimmerSurface).Tag as RoofHoleTag).Element;
                    }
                    if (opening != null)
                    {
                        joint.ADD_ASOC_REF_ELE(opening);
                    }
                    crease.AddChildElement(joint, false);
                    joint.ConstructSolidGeometry();
                }
            }
            for (int i = used; i < trimmerJoints.Count; i++)
            {
                AECElement joint = trimmerJoints[i] as AECElement;
                AECElement parent = joint.Parent as AECElement;
                if (parent != null)
                {
                    parent.RemoveChildElement(joint, false);
                }
            }
        }

        /// <summary>
        /// The tie piece trimmers of one crease from their axes: a joint the axis was made for is
        /// rebuilt on the axis's node (one edited by hand keeps its own) and taken out of the list, any other axis gets a new joint
        /// of its tie piece layer, bound to its opening.
        /// </summary>
        private void TrimmerCreateTiePieces(BaseRoofCrease roofCrease, RayXYZArray trimmerAxes, ref BaseObjectCollList existTrimmers)
        {
            foreach (RayXYZ axis in trimmerAxes.Rays)
            {
                A.TrimmerPlacement tag = axis.Tag as A.TrimmerPlacement;
                if (tag == null || tag.Node == null)
                {
                    continue;
                }
                BeamTrimmerJoint joint = tag.Joint;
                if (joint != null)
                {
                    // a joint edited by hand keeps its own node (the axis carries it)
                    if (!joint.IsManuel(ComponentManuelFlags.geometrical))
                    {
                        joint.Bough = new NcTree().Root.AddClient(tag.Node);
                    }
                    joint.ConstructSolidGeometry();
                    if (existTrimmers.Contains(joint))
                    {
                        existTrimmers.Remove(joint);
                    }
                    continue;
                }
                BaseNcBeamProperties properties = new BaseNcBeamProperties(BeamTrimmerJoint.GetDefaultProperties(roofCrease, tag.Location), tag.Node);
                joint = new BeamTrimmerJoint(this.roof.Document, properties);
                joint.TiePieceLayerIndex = tag.JointIndex;
                if (tag.Element != null)
                {
                    joint.ADD_ASOC_REF_ELE(tag.Element);
                }
                roofCrease.AddChildElement(joint, false);
                joint.ConstructSolidGeometry();
            }
        }

        /// <summary>
        /// The tie pieces of a region: those of the crease its first rafter lies in.
        /// </summary>
        private IEnumerable GetTiePieces(A.TiePieceRegion region)
        {
            if (region.FirstRafters.Count > 0)
            {
                A.RafterPlacement rafter = region.FirstRafters.Item(0).Tag as A.RafterPlacement;
                if (rafter != null && rafter.Crease != null)
                {
                    return rafter.Crease.CreaseProperties.Data.GetTiePieces();
                }
            }
            return new object[0];
        }

        /// <summary>
        /// The trimmers meeting the roof edge are cut square to it by a vertical plane through the
        /// edge, at the end that meets it.
        /// </summary>
        private void SetWasserab(Crease crease, GarmeZoEdge edge, NcBaseObjCollection trimmers, double depth, bool addCut)
        {
            Vector3 direction = edge.P2 - (Vector3)edge;
            PlanePN plane = new PlanePN(new Vector3((Vector3)edge), Vector3.Normalize(new Vector3(-direction.y, direction.x, 0.0)));
            foreach (NcNode trimmer in trimmers)
            {
                RayXYZ ray = trimmer.Tag as RayXYZ;
                A.RafterPlacement data = ray.Tag as A.RafterPlacement;
                Vector3 outside;
                if (edge.Equals(data.Union.StartEdge))
                {
                    outside = ray.Org - Vector3.Normalize(ray.Dir) * 10.0;
                }
                else
                {
                    outside = ray.End + Vector3.Normalize(ray.Dir) * 10.0;
                }
                CncSaws.CNC_PlaceSaw(trimmer, outside, plane, null, depth, addCut);
            }
        }

        /// <summary>
        /// A node edited by hand takes its movements and parameters again; true when it could.
        /// </summary>
        private bool ApplyGeometricalNodes(NcNode node, NcNode parent)
        {
            if (node == null)
            {
                return false;
            }
            return node.ComputeMovementsAndParameter();
        }

        /// <summary>
        /// The edge on the other side of the roof line (the neighbour surface's), or null.
        /// </summary>
        internal static GarmeZoEdge GetOppositeEdge(GarmeZoEdge edge)
        {
            if (edge == null || edge.Info == null)
            {
                return null;
            }
            return edge.Info.NeighbourEdge;
        }
    }
}
