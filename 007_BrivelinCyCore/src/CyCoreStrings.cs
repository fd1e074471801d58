// stand-in: the core's text names of another version (013's stair texts read them); each member gives its own name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	public static class CyCoreStrings
	{
		public const string Wall = "Wall";
		public const string Walls = "Walls";
	}
}
