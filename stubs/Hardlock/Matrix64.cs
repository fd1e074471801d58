// Stand-in for the 64-bit Matrix dongle API: the same answers as the 32-bit one (Matrix32.cs): there is
// no dongle, so the count is 0 and every dongle call answers with the "no dongle" error.
namespace Start.Hardlock_Matrix_API
{
    public class Matrix64 : Matrix32
    {
    }
}
