/*
 * Enumerates sixteen boundary kinds, such as inside, outside, adiabat, earth, cellar, attic,
 * inlet, outlet and notDefined.
 */
namespace Brivelin.PlugIns.PsiTherm3D
{
    public enum BoundaryType
    {
        inside,
        outside,
        free,
        adiabat,
        earth,
        insideFree,
        outsideFree,
        rsValue,
        outsidet,
        N,
        notDefined,
        interComp,
        cellar,
        attic,
        inlet,
        outlet
    }
}
