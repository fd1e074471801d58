// stand-in: the hidden message names of BaseTerrainElementList (its Strings); each member holds its own name.
namespace Brivelin.CyAEC.Collections
{
    /// <summary>
    /// stand-in: the message names BaseTerrainElementList reads; the table is in no file, so each
    /// member holds its own name.
    /// </summary>
    internal static class BaseTerrainElementListStrings
    {
        internal const string Z2690 = "Z2690";
        internal const string Z6151 = "Z6151";
        internal const string Z8242 = "Z8242";
        internal const string Z11260 = "Z11260";
        internal const string Z12240 = "Z12240";
        internal const string Z12271 = "Z12271";
        internal const string Z12318 = "Z12318";
        internal const string Z18133 = "Z18133";
        internal const string Z18162 = "Z18162";
        internal const string Z18357 = "Z18357";
        internal const string Z20564 = "Z20564";
        internal const string Z25657 = "Z25657";
        internal const string Z26036 = "Z26036";
        internal const string Z32491 = "Z32491";
        internal const string Z33114 = "Z33114";
        internal const string Z33791 = "Z33791";
        internal const string Z34575 = "Z34575";
        internal const string Z38559 = "Z38559";
        internal const string Z38982 = "Z38982";
    }
}
