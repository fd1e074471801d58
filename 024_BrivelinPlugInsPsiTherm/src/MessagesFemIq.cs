// stand-in: the solver message names of the calculation protocol, whose table is in no file;
// each member is its own name (the solver's own texts are hidden strings, so none of these meets them).
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class MessagesFemIq
    {
        internal const string FemIqIterAnzeig = "FemIqIterAnzeig";
        internal const string FemIqIterCountColon = "FemIqIterCountColon";
        internal const string FemIqIterCountEnd = "FemIqIterCountEnd";
        internal const string FemIq_11_LSE_Name = "FemIq_11_LSE_Name";
        internal const string FemIq_1_LSE_Name = "FemIq_1_LSE_Name";
        internal const string FemIq_2_LSEName = "FemIq_2_LSEName";
        internal const string FemIq_AssembleSystem = "FemIq_AssembleSystem";
        internal const string FemIq_AssembleSystemName = "FemIq_AssembleSystemName";
        internal const string FemIq_CalcSoultion = "FemIq_CalcSoultion";
        internal const string FemIq_EliminateDirichletBoundary = "FemIq_EliminateDirichletBoundary";
        internal const string FemIq_EliminateNeumannDirichletBoundary = "FemIq_EliminateNeumannDirichletBoundary";
        internal const string FemIq_EquationSystemName = "FemIq_EquationSystemName";
        internal const string FemIq_Finalize = "FemIq_Finalize";
        internal const string FemIq_GenerateGrid = "FemIq_GenerateGrid";
        internal const string FemIq_GridInfo = "FemIq_GridInfo";
        internal const string FemIq_LSE_EndTime = "FemIq_LSE_EndTime";
        internal const string FemIq_LSE_IterCountColon = "FemIq_LSE_IterCountColon";
        internal const string FemIq_LSE_SLI_MatrixEvent = "FemIq_LSE_SLI_MatrixEvent";
        internal const string FemIq_MakeGrid = "FemIq_MakeGrid";
        internal const string FemIq_SLIasConjugatedGradientMethod = "FemIq_SLIasConjugatedGradientMethod";
        internal const string FemIq_SLIasGaussSeidel = "FemIq_SLIasGaussSeidel";
        internal const string FemIq_SolveLSE = "FemIq_SolveLSE";
        internal const string FemIq_SteadyStateFEM = "FemIq_SteadyStateFEM";
        internal const string Point = "Point";
    }
}
