// stand-in: the resource class of the plug-in's messages (its resx is not in the sources).
namespace Brivelin.PlugIns.PsiTherm3D.Language
{
    /// <summary>
    /// Stand-in for the Messages resource class: each text gives its own name back.
    /// </summary>
    internal static class Messages
    {
        internal static string Message_DefaultFontType { get { return "Message_DefaultFontType"; } }
        internal static string Message_PsiCalc_Result_Format { get { return "Message_PsiCalc_Result_Format"; } }
        internal static string Message_PsiCalc_CalcNotAvailable { get { return "Message_PsiCalc_CalcNotAvailable"; } }
    }
}
