namespace A
{
    /// <summary>
    /// The FVM solve types, valued as eIFvmHeat2DSolveType: explicit steps to the steady state (M),
    /// one explicit step (P), steady ADI sweeps with tridiagonal lines (T), transient ADI (H).
    /// </summary>
    enum TX
    {
        M = 1,
        P = 2,
        T = 3,
        H = 4,
    }
}
