// stand-in: the status texts of another version the temperature label tool names (no file holds the class).
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the message table: each text is its own name.
    /// </summary>
    internal static class Msg
    {
        internal const string SelectPointN = "SelectPointN";
        internal const string SelectPointPxPyPz = "SelectPointPxPyPz";
        internal const string WindowDormer = "WindowDormer";
        internal const string RightClickOptions = "RightClickOptions";
        internal const string PlacementPoint = "PlacementPoint";
        internal const string Text = "Text";
    }
}
