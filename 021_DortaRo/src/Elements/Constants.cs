// stand-in: the element library's resource key names (the class is in no file); each gives its own name.
namespace DortaRo.Elements
{
	/// <summary>
	/// stand-in for the missing key class: each member gives its own name as text.
	/// </summary>
	internal static class Constants
	{
		internal const string _EditBeams_Msg_ElementsMergedPartialHoles = "_EditBeams_Msg_ElementsMergedPartialHoles";
		internal const string _EditBeams_Msg_SelectElementsToCut = "_EditBeams_Msg_SelectElementsToCut";
		internal const string _EditBeams_Title_EditTrimCutProps = "_EditBeams_Title_EditTrimCutProps";
		internal const string _GENERIC_Msg_LeftClickFirstPoint = "_GENERIC_Msg_LeftClickFirstPoint";
		internal const string _GENERIC_Msg_LeftClickSecondPoint = "_GENERIC_Msg_LeftClickSecondPoint";
		internal const string _Trimcut_Name_Normal = "_Trimcut_Name_Normal";
	}
}
