namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// How a drawing element is rendered.
    /// </summary>
    public enum eDrawingElementRepresentationMode { nothing, onlyOutline, replacementRepresentation, boundarys,adiabat,
 // names of another version 010 uses
 boundaryOnly = boundarys,
 mesh
 }
}
