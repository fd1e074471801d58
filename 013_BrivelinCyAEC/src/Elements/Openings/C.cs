// stand-in: the name table the sill properties read (argument names, messages, material names); each member holds its own name.
namespace Brivelin.CyAEC.Elements.Openings
{
    /// <summary>
    /// stand-in: the name table the sill properties read; the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class C
    {
        internal static class Strings
        {
            public const string AEC_DEST_SILLDATA = "AEC_DEST_SILLDATA";
            public const string AEC_DEST_SILLTPROPERTIES = "AEC_DEST_SILLTPROPERTIES";
            public const string AEC_ELEMENTCONTOUR = "AEC_ELEMENTCONTOUR";
            public const string AEC_SOLIDS = "AEC_SOLIDS";
            public const string OPENING = "OPENING";
            public const string OPENINGPROPS = "OPENINGPROPS";
            public const string UTIL_DEST = "UTIL_DEST";
            public const string UTIL_SRC = "UTIL_SRC";
        }

        internal static class Names
        {
            public const string LIME_PUTTY = "LIME_PUTTY";
            public const string LIME_STUCCO = "LIME_STUCCO";
        }
    }
}
