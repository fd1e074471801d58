namespace A
{
    /// <summary>
    /// What a solver of the detail is set up for: L the psi value, M the f value (fRsi).
    /// </summary>
    internal enum FE
    {
        L,
        M
    }
}
