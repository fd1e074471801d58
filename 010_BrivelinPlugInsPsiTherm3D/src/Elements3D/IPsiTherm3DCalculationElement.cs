/*
 * Describes an internal element that takes part in a calculation. It exposes its boundary type and
 * colour, solids, parent detail and mesh boundary surfaces. Its face directions and boundary
 * entries can be read by index or all at once. It also builds scene nodes from visibility,
 * materials and a scale.
 */
using System.Collections.Generic;
using System.Drawing;

using Brivelin.CySolid.Collections;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.MeltaBex.Public;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo.Collections;



namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    internal interface IPsiTherm3DCalculationElement
    {
        BaseList<MacroSolidSurface> MeshBoundaryList { get; set; }
        BoundaryType BoundType { get; }
        SolidCollList Solids { get; }
        Color BoundColor { get; }
        PsiDetail3DElement ParentDetail { get; }
        int CntFacesDirections { get; }
        object GetFaceDirection(int index);
        Boundary4108Entry GetBoundaryEntry(int index);
        Boundary4108Entry[] GetBoundaryEntries();
        List<FaceDirection> GetFaceDirections();
        List<ISceneNode> CreateSceneNodes(bool visible, IMaterialList materials, double scale);
    }
}
