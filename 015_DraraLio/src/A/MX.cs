namespace A
{
    /// <summary>
    /// Kind of an FVM boundary: adiabatic (L), fixed temperature (M), imposed heat flux (P) or
    /// convection through a surface resistance (T).
    /// </summary>
    enum MX
    {
        L = 0,
        M = 1,
        P = 2,
        T = 3,
    }
}
