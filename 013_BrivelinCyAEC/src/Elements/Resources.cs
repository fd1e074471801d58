// stand-in: the resource strings Brivelin.CyAEC.Elements reads (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Elements
{
	internal static class Resources
	{
		internal static string BaseProperties_CopyTypeException { get { return "BaseProperties_CopyTypeException"; } }
		internal static string Button_InsertWalls { get { return "Button_InsertWalls"; } }
		internal static string String_Wall { get { return "String_Wall"; } }
		internal static string String_Wall_Plural { get { return "String_Wall_Plural"; } }
	}
}
