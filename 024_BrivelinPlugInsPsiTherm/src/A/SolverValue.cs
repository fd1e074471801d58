namespace A
{
    /// <summary>
    /// What a solver of the detail is set up for: PsiValue the psi value, FValue the f value (fRsi).
    /// </summary>
    internal enum SolverValue
    {
        PsiValue,
        FValue
    }
}
