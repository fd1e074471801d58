/*
 * Defines internal enums naming indices 0 to 3, 0 to 4 and 0 to 6, where each member's value
 * equals its index.
 */
namespace DraraLio
{
    internal enum eIdx4
    {
        Idx0 = 0,
        Idx1 = 1,
        Idx2 = 2,
        Idx3 = 3,
    }

    internal enum eIdx5
    {
        Idx0 = 0,
        Idx1 = 1,
        Idx2 = 2,
        Idx3 = 3,
        Idx4 = 4,
    }

    internal enum eIdx7
    {
        Idx0 = 0,
        Idx1 = 1,
        Idx2 = 2,
        Idx3 = 3,
        Idx4 = 4,
        Idx5 = 5,
        Idx6 = 6,
    }
}
