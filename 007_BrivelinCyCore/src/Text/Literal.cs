// stand-in: the literal names of the text labels (serialization keys, argument names); returns each name as text.
namespace Brivelin.CyCore.Text
{
	/// <summary>
	/// stand-in for the missing literal class: each member gives its own name as text.
	/// </summary>
	internal static class Literal
	{
		internal const string ChildTextLabelProperties = "ChildTextLabelProperties";
		internal const string GetPoints = "GetPoints";
		internal const string fillProps = "fillProps";
		internal const string flags = "flags";
		internal const string itemDescription = "itemDescription";
		internal const string itemText = "itemText";
		internal const string labelType = "labelType";
		internal const string lineProps = "lineProps";
		internal const string separator = "separator";
	}
}
