using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    /// <summary>
    /// The mesh faces a boundary area covers.
    /// </summary>
    public class Cross3DFaces
    {
        public List<MacroSolidSurface> L = new List<MacroSolidSurface>();
    }
}
