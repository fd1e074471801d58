using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    /// <summary>
    /// A boundary area: its mesh faces a heat-flow direction, their table entries and the list of
    /// its face sets.
    /// </summary>
    internal interface Boundary3D
    {
        int CntFacesDirections { get; }
        object GetFaces(int dir);
        Boundary4108Entry GetBoundaryEntry(int dir);
        List<Cross3DFaces> GetFacesList();
    }
}
