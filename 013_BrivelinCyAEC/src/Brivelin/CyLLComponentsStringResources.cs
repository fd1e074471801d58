// stand-in: a resource-key name table of the collections; each member holds its own name.
namespace Brivelin
{
    /// <summary>
    /// stand-in: the collections' message keys; the table is in no file, so each member holds its
    /// own name.
    /// </summary>
    internal static class CyLLComponentsStringResources
    {
        public const string ExMessage_GreaterOrEqualsRequired = "ExMessage_GreaterOrEqualsRequired";
        public const string ExMessage_LessNumberRequired = "ExMessage_LessNumberRequired";
        public const string ExMessage_LessOrEqualsRequired = "ExMessage_LessOrEqualsRequired";
        public const string ExMessage_PositiveNumberRequired = "ExMessage_PositiveNumberRequired";
        public const string StrID0004 = "StrID0004";
        public const string StrID0005 = "StrID0005";
        public const string StrID0007 = "StrID0007";
        public const string StrID0008 = "StrID0008";
        public const string StrID0009 = "StrID0009";
        public const string StrID0010 = "StrID0010";
        public const string StrID0011 = "StrID0011";
        public const string StrID0012 = "StrID0012";
        public const string StrID0013 = "StrID0013";
        public const string StrID0014 = "StrID0014";
        public const string StrID0015 = "StrID0015";
        public const string StrID0083 = "StrID0083";
        public const string StrID0084 = "StrID0084";
    }
}
