// stand-in: the resource class of the collections and configuration texts; returns each key as text.
namespace Brivelin.PrilaZo
{
    /// <summary>
    /// Stand-in for the missing resource class: each member returns its own name as text.
    /// </summary>
    internal static class Resource
    {
        /// <summary>
        /// Each getter returns a fixed literal equal to its own property name; no lookup or file is
        /// read, so repeated calls give equal strings and a message built from one shows the key
        /// itself.
        /// </summary>
        public static string ColLib_exArgNull_Destination { get { return "ColLib_exArgNull_Destination"; } }
        public static string ColLib_exArgNull_Source { get { return "ColLib_exArgNull_Source"; } }
        /// <summary>
        /// The returned text has no format placeholders, so formatting it with arguments (for
        /// example through FormatInvar) leaves those arguments out of the resulting message.
        /// </summary>
        public static string ColLib_exArgOutOfRange_Capacity { get { return "ColLib_exArgOutOfRange_Capacity"; } }
        public static string ColLib_exDeepNotSupported { get { return "ColLib_exDeepNotSupported"; } }
        public static string ColLib_exNegativeValue { get { return "ColLib_exNegativeValue"; } }
        public static string ColLib_exUnableClone { get { return "ColLib_exUnableClone"; } }
        public static string ColLib_exUnableCopy { get { return "ColLib_exUnableCopy"; } }
        /// <summary>
        /// Because the value equals the property name, renaming this property also changes the text
        /// that any caller receives from it.
        /// </summary>
        public static string ColLib_key_Count { get { return "ColLib_key_Count"; } }
        public static string ColLib_key_DataVersion { get { return "ColLib_key_DataVersion"; } }
        public static string ColLib_logSerializationCtor { get { return "ColLib_logSerializationCtor"; } }
        /// <summary>
        /// The ConfLib entries follow the same rule as the ColLib ones: plain names with no
        /// placeholders and no culture-dependent text, so the result is the same under every
        /// culture.
        /// </summary>
        public static string ConfLib_exChooseDifName { get { return "ConfLib_exChooseDifName"; } }
        public static string ConfLib_exItemNameExists { get { return "ConfLib_exItemNameExists"; } }
        public static string ConfLib_exTitle { get { return "ConfLib_exTitle"; } }
        public static string ConfLib_exargumentNull_options { get { return "ConfLib_exargumentNull_options"; } }
        public static string ConfLib_logAdd { get { return "ConfLib_logAdd"; } }
        public static string ConfLib_logCopyFrom { get { return "ConfLib_logCopyFrom"; } }
        public static string ConfLib_logOnChanged { get { return "ConfLib_logOnChanged"; } }
    }
}
