// stand-in: the resource class of the material factory list's messages (not had); each text is its key.
namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// The class is static and holds only read-only string properties, so it is never instantiated.
	/// Each property returns a literal equal to the property's own name, so any text taken from
	/// here is that key itself.
	/// </summary>
	internal static class ResourceStrings
	{
		/// <summary>
		/// Each getter returns a string literal. The runtime interns literals, so repeated reads of
		/// one property give back the same string instance and allocate nothing new.
		/// </summary>
		internal static string S_queue1015_args0059 { get { return "S_queue1015_args0059"; } }
		internal static string S_queue1015_args0060 { get { return "S_queue1015_args0060"; } }
		internal static string S_queue1015_args0163 { get { return "S_queue1015_args0163"; } }
		/// <summary>
		/// Property names are unique within the class and each one returns its own name. As a
		/// result, no two properties here return equal text.
		/// </summary>
		internal static string S_queue1015_paraName_collection { get { return "S_queue1015_paraName_collection"; } }
		internal static string S_queue1015_paraName_index { get { return "S_queue1015_paraName_index"; } }
		internal static string S_queue1021_args0165 { get { return "S_queue1021_args0165"; } }
		internal static string S_queue1021_args0166 { get { return "S_queue1021_args0166"; } }
		internal static string S_queue1022_args0167 { get { return "S_queue1022_args0167"; } }
		internal static string S_queue1022_paraName_value { get { return "S_queue1022_paraName_value"; } }
		internal static string S_queue1023_args0160 { get { return "S_queue1023_args0160"; } }
		internal static string S_queue1023_args0161 { get { return "S_queue1023_args0161"; } }
		internal static string S_queue1032_args0164 { get { return "S_queue1032_args0164"; } }
		internal static string S_queue1032_args0168 { get { return "S_queue1032_args0168"; } }
		internal static string S_queue1032_paraName_count { get { return "S_queue1032_paraName_count"; } }
		internal static string S_queue1033_args0169 { get { return "S_queue1033_args0169"; } }
		internal static string S_queue1044_paraName_array { get { return "S_queue1044_paraName_array"; } }
		internal static string S_queue1044_paraName_capacity { get { return "S_queue1044_paraName_capacity"; } }
		internal static string S_queue1101_args0285 { get { return "S_queue1101_args0285"; } }
		internal static string S_queue1115_args0182 { get { return "S_queue1115_args0182"; } }
		internal static string S_queue1183_args0178 { get { return "S_queue1183_args0178"; } }
		internal static string S_queue1183_args0179 { get { return "S_queue1183_args0179"; } }
		internal static string S_queue1183_args0180 { get { return "S_queue1183_args0180"; } }
		internal static string S_queue1183_paraName_index { get { return "S_queue1183_paraName_index"; } }
		/// <summary>
		/// Like every entry above, this getter touches no state. Reads from several threads at once
		/// therefore need no lock.
		/// </summary>
		internal static string S_queue1277_args0287 { get { return "S_queue1277_args0287"; } }
	}
}
