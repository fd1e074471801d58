// stand-in: the core's hidden constant texts (messages, file endings); returns each name as text, so no file ending is guessed.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class ConstStrings
	{
		internal const string AcadLightSymbolFileEnding = "AcadLightSymbolFileEnding";
		internal const string AcadOneLightSymbolFileEnding = "AcadOneLightSymbolFileEnding";
		internal const string AcadOneProfileFileEnding = "AcadOneProfileFileEnding";
		internal const string AcadOneSymbolFileEnding = "AcadOneSymbolFileEnding";
		internal const string AcadProfileFileEnding = "AcadProfileFileEnding";
		internal const string AcadSymbolFileEnding = "AcadSymbolFileEnding";
		internal const string BaseObjectRequired = "BaseObjectRequired";
	}
}
