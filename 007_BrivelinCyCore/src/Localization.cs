// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in: the hidden-string table of the document manager; each id gives itself as text.
	/// </summary>
	internal static class Localization
	{
		/// <summary>
		/// Each value is "#" plus the digits of its name, with leading zeros kept. StrID_00071
		/// gives "#00071", not "#71", so an id seen in shown text matches its constant's name.
		/// </summary>
		internal const string StrID_00071 = "#00071";
		internal const string StrID_10388 = "#10388";
		internal const string StrID_10394 = "#10394";
		internal const string StrID_10399 = "#10399";
		internal const string StrID_10420 = "#10420";
		internal const string StrID_10432 = "#10432";
		internal const string StrID_10511 = "#10511";
		internal const string StrID_10527 = "#10527";
		internal const string StrID_10562 = "#10562";
		internal const string StrID_10582 = "#10582";
		internal const string StrID_10607 = "#10607";
		internal const string StrID_10655 = "#10655";
		internal const string StrID_10678 = "#10678";
		internal const string StrID_10713 = "#10713";
		internal const string StrID_10748 = "#10748";
		internal const string StrID_10765 = "#10765";
		internal const string StrID_11015 = "#11015";
		internal const string StrID_11035 = "#11035";
		internal const string StrID_11058 = "#11058";
		internal const string StrID_11149 = "#11149";
		/// <summary>
		/// Being const, these values are compiled into every place that uses them. A change here
		/// takes effect there only after that code is rebuilt.
		/// </summary>
		internal const string StrID_11215 = "#11215";
	}
}
