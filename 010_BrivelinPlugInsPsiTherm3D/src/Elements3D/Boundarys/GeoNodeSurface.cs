using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    /// <summary>
    /// The mesh faces of a boundary slab for one heat-flow direction and the table entry they
    /// carry.
    /// </summary>
    internal class GeoNodeSurface
    {
        public List<MacroSolidSurface> Surfaces = new List<MacroSolidSurface>();
        public Boundary4108Entry BoundaryEntry;
    }
}
