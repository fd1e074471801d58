/*
 * Selects begin, end or both; begin is the zero default.
 */
namespace Brivelin.AECPlus.Elements.Drilling;

public enum ePostionType
{
    begin,
    end,
    both
}
