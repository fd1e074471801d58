/*
 * Declares internal enumerations with two, four and eight ordered states, and an interface for
 * types that expose a CalculationData.
 */
namespace Brivelin.PlugIns.PsiTherm3D
{
    internal enum eFourState
    {
        first,
        second,
        third,
        fourth
    }

    internal enum eEightState
    {
        first,
        second,
        third,
        fourth,
        fifth,
        sixth,
        seventh,
        eighth
    }

    internal enum eTwoState
    {
        first,
        second
    }

    internal interface ICalculationDataOwner
    {
        CalculationData CalculationData { get; }
    }
}
