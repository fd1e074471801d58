// stand-in: the resource class of the roof guide's messages (its resx is not in the sources).
namespace Brivelin.PlugIns.PsiTherm3D.Language
{
    /// <summary>
    /// Stand-in for the Language resource class: each text gives its own name back.
    /// </summary>
    internal static class Language
    {
        internal static string WarningLinelengthIsToShort { get { return "WarningLinelengthIsToShort"; } }
        internal static string CreationOfNewObjectsNotYetImplemented { get { return "CreationOfNewObjectsNotYetImplemented"; } }
        internal static string CreationOfNewObjectsFailed { get { return "CreationOfNewObjectsFailed"; } }
    }
}
