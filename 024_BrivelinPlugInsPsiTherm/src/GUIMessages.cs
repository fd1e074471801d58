// stand-in: the message-key table the legend files name, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name (the resource key it is looked up by).</summary>
    internal static class GUIMessages
    {
        internal const string MESSAGE_ANOTHER_EXISTS_ALREADY = "MESSAGE_ANOTHER_EXISTS_ALREADY";
        internal const string MESSAGE_CANT_CAST_TO = "MESSAGE_CANT_CAST_TO";
        internal const string MESSAGE_SINGLE_VALUE_DESTINATION = "MESSAGE_SINGLE_VALUE_DESTINATION";
    }
}
