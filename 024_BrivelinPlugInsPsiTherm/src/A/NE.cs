using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// A boundary line of the detail as the solvers take it: the line L, the condition kind go
    /// (1 fixed temperature gp, 2 adiabatic, 3 convection with the conductance gp = 1/Rs and the
    /// air temperature M, as 015's boundary table reads them), the element gs it comes from, the
    /// mesh edges gq found on it and the boundary number gr the solver gave it (-1: none).
    /// The grid solver reads the same values under its own names and keeps its boundary index.
    /// </summary>
    internal class NE
    {
        public Line2 L;
        public int go;
        public double gp;
        public double M;
        public object gs;
        public List<MeshEdge> gq = new List<MeshEdge>();
        public int gr = -1;

        public List<CellPair> BC_CellPairList = new List<CellPair>();
        public int BC_Index = -1;

        public NE(Line2 line, int type, double value1, double value2, object element)
        {
            L = line;
            go = type;
            gp = value1;
            M = value2;
            gs = element;
        }

        public Line2 myLine
        {
            get { return L; }
        }

        public int ToolIf
        {
            get { return go; }
        }

        public double MyAlpha
        {
            get { return gp; }
        }

        public double Thicknesss
        {
            get { return M; }
        }
    }
}
