using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Mesh;
using DraraLio;
using DraraLio.FVM;

namespace A
{
    /// <summary>
    /// The calculation of a detail on a mesh of its own kind: the detail fills the zones (Modules)
    /// and boundary lines (Boundaries for the psi value, SubBoundaries for the f value) as for any
    /// mesh; meshing takes the zones as material stores and lets the task lay out its cells, and the
    /// solver the detail asks for is the task's.
    /// </summary>
    internal abstract class ConductionTask : Mesh2D
    {
        internal List<MaterialInfoStore> MaterialInfos = new List<MaterialInfoStore>();

        protected ConductionTask(PsiDetailElement detail)
            : base(detail)
        {
        }

        internal IView ActView
        {
            get { return view; }
            set { view = value; }
        }

        internal PsiDetailElement This
        {
            get { return psidetail; }
        }

        internal List<BoundaryLine> HorizontalLines
        {
            get { return Boundaries; }
        }

        internal List<BoundaryLine> VerticalLines
        {
            get { return SubBoundaries; }
        }

        protected void WriteLine(string title, string text)
        {
            SendMeshInfo(title, text);
        }

        public override bool Mesh()
        {
            MaterialInfos.Clear();
            foreach (MeshZone zone in Modules)
            {
                MaterialInfos.Add(new MaterialInfoStore(zone.ZoneProperties, zone.Polygons));
            }
            return Generate();
        }

        public abstract bool Generate();

        public abstract HeatConduction2D CreateSolver2D2Mats(SolverValue side);

        public abstract HeatConduction2D CreateSolver2D2Mats(SolverValue side, bool checkOnly, out List<MeshEdge> errMsgs);

        public abstract IFvmHeat2D CreateFVMSolver(SolverValue side);

        public override IFvmHeat2D CreateFvmHeat(SolverValue side)
        {
            return CreateFVMSolver(side);
        }

        public override HeatConduction2D CreateHeatConduction(SolverValue side)
        {
            return CreateSolver2D2Mats(side);
        }
    }
}
