namespace A
{
    /// <summary>The numbers of the solver triangles an element was handed on as (one or two).</summary>
    internal class VE
    {
        public int[] Triangles;

        public VE(int triangle)
        {
            Triangles = new[] { triangle };
        }

        public VE(int first, int second)
        {
            Triangles = new[] { first, second };
        }
    }
}
