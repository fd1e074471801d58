using System;

using Brivelin.PrilaZo.Collections;
using Brivelin.CySolid.Collections;
using Brivelin.CySolid;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{/// <summary>
    /// Interface for ChiValue-SuperelementData
    /// </summary>
    public interface ISuperElement3D
    {

        /// <summary>
        /// Interface for ChiValue-SuperelementData
        /// </summary>
        #region Properties
        SuperElement3DProperties SuperProps { get; }
        /// <summary>
        /// Eim 3D-Vector enthält alle Koordinaten der Eckpunkte des Konstrukts
        /// </summary>
        SolidCollList Solids { get; }
        /// <summary>
        /// The mesh lists below can be replaced through their setters as well as read.
        /// </summary>
        BaseList<MeshSuperElement> MeshRefList { get; set; }
        BaseList<MacroBaseEle> MeshMacroEleList { get; set; }
        BaseList<Solid> MeshFiniteMacroSolids { get; set; }
        BaseList<VisibleSurface> VisibleSurfaces { get; set; }
        PsiDetail3DElement ParentDetail { get; }
        /// <summary>
        /// Identifies this super element independently of its position in any list.
        /// </summary>
        Guid ObjectGuid { get; }
        #endregion Properties
    } // Ende des interfaces
}
