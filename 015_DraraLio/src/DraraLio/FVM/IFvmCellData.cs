/*
 * Exposes the read-only fill colour of a finite-volume cell's data.
 */
using System.Drawing;

namespace DraraLio.FVM
{
    public interface IFvmCellData
    {
        Color FillColor { get; }
    }
}
