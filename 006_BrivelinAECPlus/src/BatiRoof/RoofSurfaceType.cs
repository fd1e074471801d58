namespace Brivelin.AECPlus.BatiRoof
{
    /// <summary>
    /// Which surfaces the roof surface list computes: the roof surfaces themselves, their parts
    /// inside the outline contours (reduced) or outside them (increased).
    /// </summary>
    internal enum RoofSurfaceType
    {
        BASE,
        REDUCED,
        INCREASED
    }
}
