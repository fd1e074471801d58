using GarmeZo;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements.Roof;

namespace A
{
    /// <summary>
    /// The roof edges a beam axis ends at: StartEdge at its start, EndEdge at its end (either may be null).
    /// Kept as the Tag of a beam's axis (or of the purlin template on it), so the saw cuts at an
    /// edge find the beams that end there.
    /// </summary>
    internal class BeamEndEdges
    {
        public GarmeZoEdge StartEdge;

        public GarmeZoEdge EndEdge;

        public BeamEndEdges(GarmeZoEdge startEdge, GarmeZoEdge endEdge)
        {
            StartEdge = startEdge;
            EndEdge = endEdge;
        }

        /// <summary>
        /// The axis of the beam node (its Tag) and the edge pair on it; false if either is missing.
        /// </summary>
        public static bool FromNode(NcNode node, out RayXYZ axis, out BeamEndEdges edges)
        {
            axis = node == null ? null : node.Tag as RayXYZ;
            edges = null;
            if (axis == null)
            {
                return false;
            }
            edges = axis.Tag as BeamEndEdges;
            if (edges == null && axis.Tag is TemplatePurlin)
            {
                edges = (axis.Tag as TemplatePurlin).Tag as BeamEndEdges;
            }
            return edges != null;
        }

        public static BeamEndEdges FromNode(NcNode node)
        {
            RayXYZ axis;
            BeamEndEdges edges;
            FromNode(node, out axis, out edges);
            return edges;
        }
    }
}
