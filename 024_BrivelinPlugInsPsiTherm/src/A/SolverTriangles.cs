namespace A
{
    /// <summary>The numbers of the solver triangles an element was handed on as (one or two).</summary>
    internal class SolverTriangles
    {
        public int[] Triangles;

        public SolverTriangles(int triangle)
        {
            Triangles = new[] { triangle };
        }

        public SolverTriangles(int first, int second)
        {
            Triangles = new[] { first, second };
        }
    }
}
