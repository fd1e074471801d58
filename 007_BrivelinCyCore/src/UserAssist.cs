// stand-in: the part's user-assist texts (not in the sources); each text is its key.
namespace Brivelin.CyCore
{
    /// <summary>
    /// stand-in: names of the status-bar hints the tools show; each value is its own name, which
    /// ResourceHelper gives back as text.
    /// </summary>
    internal static class UserAssist
    {
        internal const string AngleDeg = "AngleDeg";
        internal const string FirstViewMustBe2D = "FirstViewMustBe2D";
        internal const string SetMaterial1 = "SetMaterial1";
        internal const string SetMaterial2 = "SetMaterial2";
        internal const string SetParameter = "SetParameter";
        internal const string SetTexture1 = "SetTexture1";
        internal const string SetTexture2 = "SetTexture2";
        internal const string ToolSetRotationCenter = "ToolSetRotationCenter";
    }
}
