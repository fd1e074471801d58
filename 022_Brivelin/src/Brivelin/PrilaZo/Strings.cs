// stand-in: the hidden-string table (Model, StringsArray) and the resource keys of this part; decodes nothing.
namespace Brivelin.PrilaZo
{
    /// <summary>
    /// Stand-in for the missing string class: the hidden-string lookups return the id as text
    /// ("#123"), every resource key returns its own name.
    /// </summary>
    internal static class Strings
    {
        /// <summary>
        /// The hidden-string table: L returns the id as text.
        /// </summary>
        public static class Model
        {
            public static string L(int id)
            {
                return "#" + id;
            }
        }

        /// <summary>
        /// The hidden-string array: each entry is its index as text.
        /// </summary>
        public sealed class Table
        {
            public string this[int id]
            {
                get { return "#" + id; }
            }
        }

        public static readonly Table StringsArray = new Table();

        public static string ArrayNotLargeEnough { get { return "ArrayNotLargeEnough"; } }
        public static string BadEnumOp { get { return "BadEnumOp"; } }
        public static string BadIndex { get { return "BadIndex"; } }
        public static string BothUniqueCheck { get { return "BothUniqueCheck"; } }
        public static string CapacityTooSmall { get { return "CapacityTooSmall"; } }
        public static string EnumAbandoned { get { return "EnumAbandoned"; } }
        public static string IndexMustBeLess { get { return "IndexMustBeLess"; } }
        public static string InsertOutOfBounds { get { return "InsertOutOfBounds"; } }
        public static string MultiDimNotSupported { get { return "MultiDimNotSupported"; } }
        public static string NonNegNumRequired { get { return "NonNegNumRequired"; } }
        public static string NonUniqueList { get { return "NonUniqueList"; } }
        public static string OffsetAndLengthOutOfBounds { get { return "OffsetAndLengthOutOfBounds"; } }
        public static string strArgErrInvalidStreamNull { get { return "strArgErrInvalidStreamNull"; } }
        public static string strArgErrNull { get { return "strArgErrNull"; } }
        public static string strFileCategoryFormat { get { return "strFileCategoryFormat"; } }
        public static string strFileName { get { return "strFileName"; } }
        public static string strInStream { get { return "strInStream"; } }
        public static string strReader { get { return "strReader"; } }
        public static string strSepNameValueFormat { get { return "strSepNameValueFormat"; } }
        public static string strUnexpectedFileOpenError { get { return "strUnexpectedFileOpenError"; } }
        public static string strUnexpectedFileSaveAsError { get { return "strUnexpectedFileSaveAsError"; } }
        public static string strUnexpectedOpenError { get { return "strUnexpectedOpenError"; } }
        public static string strUnexpectedReaderError { get { return "strUnexpectedReaderError"; } }
        public static string strUnexpectedSaveError { get { return "strUnexpectedSaveError"; } }
        public static string strUnexpectedWriterError { get { return "strUnexpectedWriterError"; } }
        public static string strUnspecified { get { return "strUnspecified"; } }
        public static string strWriter { get { return "strWriter"; } }
    }
}
