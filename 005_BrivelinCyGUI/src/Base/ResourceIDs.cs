namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Names of the string resources of a dialog object.
	/// </summary>
	internal sealed class ResourceIDs
	{
		private ResourceIDs()
		{
		}

		public const string DlgTitle = "DlgTitle";
		public const string TypeNameSingular = "TypeNameSingular";
		public const string TypeNamePlural = "TypeNamePlural";
		public const string TypeNameGenitive = "TypeNameGenitive";
	}
}
