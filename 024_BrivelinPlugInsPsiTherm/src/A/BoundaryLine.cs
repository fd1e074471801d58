using System.Collections.Generic;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// A boundary line of the detail as the solvers take it: the line Line, the condition kind Type
    /// (1 fixed temperature Value1, 2 adiabatic, 3 convection with the conductance Value1 = 1/Rs and the
    /// air temperature Value2, as 015's boundary table reads them), the element Element it comes from, the
    /// mesh edges MeshEdges found on it and the boundary number BoundaryNumber the solver gave it (-1: none).
    /// The grid solver reads the same values under its own names and keeps its boundary index.
    /// </summary>
    internal class BoundaryLine
    {
        public Line2 Line;
        public int Type;
        public double Value1;
        public double Value2;
        public object Element;
        public List<MeshEdge> MeshEdges = new List<MeshEdge>();
        public int BoundaryNumber = -1;

        public List<CellPair> BC_CellPairList = new List<CellPair>();
        public int BC_Index = -1;

        public BoundaryLine(Line2 line, int type, double value1, double value2, object element)
        {
            Line = line;
            Type = type;
            Value1 = value1;
            Value2 = value2;
            Element = element;
        }

        public Line2 myLine
        {
            get { return Line; }
        }

        public int ToolIf
        {
            get { return Type; }
        }

        public double MyAlpha
        {
            get { return Value1; }
        }

        public double Thicknesss
        {
            get { return Value2; }
        }
    }
}
