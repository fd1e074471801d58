// stand-in: the hidden-string table of the sketches; decodes nothing.
namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Message lookup of the sketches. A lookup gives its id as text.
	/// </summary>
	internal sealed class Resx
	{
		private Resx()
		{
		}

		internal static string GetMessage(string id)
		{
			return id;
		}
	}
}
