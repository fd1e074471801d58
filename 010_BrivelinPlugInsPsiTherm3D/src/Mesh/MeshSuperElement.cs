using System;
using System.Collections.Generic;

using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// One solid of a super element as the mesh generator meshes it: its box, its faces, the part
    /// of the grid it covers and the grid cells inside it (PartList); Fixing and AnalyzeElements
    /// turn its macro elements into finite elements.
    /// </summary>
    public class MeshSuperElement
    {
        private readonly MeshGenerator3D generator;

        public ISuperElement3D SuperEleRef;
        public Solid SolidRef;
        public BBox3 SolidBox;
        public Poly3ExList tmpFaces;
        public GridRange GridRange;
        public List<MeshSuperElementItem> PartList;
        /// <summary>Points on the solid's edges drawn with the macro elements (none set).</summary>
        public List<Vector3> PointOnEdgeList;

        public MeshSuperElement(MeshGenerator3D generator, ISuperElement3D superEle, Solid solid)
        {
            this.generator = generator;
            SuperEleRef = superEle;
            SolidRef = solid;
            SolidBox = null;
            foreach (Poly3Ex face in solid.FacesPolys())
            {
                BBox3 box = face.GetBBox();
                if (SolidBox == null)
                    SolidBox = new BBox3(box);
                else
                    SolidBox.AddBounds(box);
            }
            if (SolidBox == null)
                SolidBox = new BBox3();
        }

        internal MeshGenerator3D Generator
        {
            get { return generator; }
        }

        public double GetVolume()
        {
            return Math.Abs(SolidRef.Volume());
        }

        /// <summary>
        /// Fills PartList with the grid cells of the solid's range: a cell the solid fills is a
        /// brick, a cell it fills in part keeps that part, an empty cell is left out.
        /// </summary>
        public void CreateFiniteSolidElements(bool drawMacroElementSolids)
        {
            GridRange.Update();
            GridLine[] x = generator.RefIndexer.XLines;
            GridLine[] y = generator.RefIndexer.YLines;
            GridLine[] z = generator.RefIndexer.ZLines;
            PartList = new List<MeshSuperElementItem>();
            for (int ix = GridRange.XStart; ix < GridRange.XEnd; ix++)
            {
                for (int iy = GridRange.YStart; iy < GridRange.YEnd; iy++)
                {
                    for (int iz = GridRange.ZStart; iz < GridRange.ZEnd; iz++)
                    {
                        Vector3 min = new Vector3(x[ix].Value, y[iy].Value, z[iz].Value);
                        Vector3 size = new Vector3(x[ix + 1].Value - min.x, y[iy + 1].Value - min.y, z[iz + 1].Value - min.z);
                        Solid cell = Solid.CreateBox(size).Translated(min);
                        double cellVolume = size.x * size.y * size.z;
                        Solid part = Solid.Intersection(SolidRef, cell);
                        double partVolume = part == null ? 0 : Math.Abs(part.Volume());
                        if (partVolume <= cellVolume * 1e-6)
                            continue;
                        MeshSuperElementItem item = new MeshSuperElementItem(this, ix, iy, iz);
                        if (partVolume >= cellVolume * (1 - 1e-6))
                        {
                            if (drawMacroElementSolids)
                                item.FEMMacroSolid = cell;
                        }
                        else
                        {
                            item.SubTetraeder = part;
                            item.FEMMacroSolid = part;
                        }
                        PartList.Add(item);
                    }
                }
            }
        }

        /// <summary>
        /// Turns the macro elements into finite elements (eight-node prisms where a brick is
        /// whole, tetrahedra elsewhere) and counts them.
        /// </summary>
        public void Fixing(ref int macroEleCount, ref int tetraederCount)
        {
            BaseList<MacroBaseEle> result = new BaseList<MacroBaseEle>();
            int cntTetraeder = 0, cntPrism8 = 0;
            foreach (MacroBaseEle ele in SuperEleRef.MeshMacroEleList)
                ele.CutUpToFEM(this, result, ref cntTetraeder, ref cntPrism8);
            SuperEleRef.MeshMacroEleList = result;
            macroEleCount += result.Count;
            tetraederCount += cntTetraeder;
        }

        /// <summary>
        /// Turns the macro elements into tetrahedra only.
        /// </summary>
        public void AnalyzeElements()
        {
            BaseList<MacroBaseEle> result = new BaseList<MacroBaseEle>();
            foreach (MacroBaseEle ele in SuperEleRef.MeshMacroEleList)
                ele.CutUpToTetraeder(this, result);
            SuperEleRef.MeshMacroEleList = result;
        }

        public static void ClearGCMemory()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
        }
    }
}
