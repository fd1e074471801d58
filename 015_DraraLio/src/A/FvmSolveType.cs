namespace A
{
    /// <summary>
    /// The FVM solve types, valued as eIFvmHeat2DSolveType: explicit steps to the steady state,
    /// one explicit step, steady ADI sweeps with tridiagonal lines, transient ADI.
    /// </summary>
    enum FvmSolveType
    {
        SteadyIterative = 1,
        UnsteadyIterative = 2,
        SteadyTriDiagonal = 3,
        UnsteadyTriDiagonal = 4,
    }
}
