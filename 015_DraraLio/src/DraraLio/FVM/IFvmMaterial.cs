/*
 * Declares finite-volume material values: Lambda per axis, Cs, My and Ps, all readable and
 * writable, plus a write-only fill colour.
 */
using System.Drawing;


namespace DraraLio.FVM
{
    public interface IFvmMaterial
    {
        double LambdaX { get; set; }
        double LambdaY { get; set; }
        double LambdaZ { get; set; }
        double Cs { get; set; }
        double My { get; set; }
        double Ps { get; set; }
        Color FillColor { set; }
    }
}
