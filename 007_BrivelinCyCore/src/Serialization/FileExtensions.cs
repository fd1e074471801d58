namespace Brivelin.CyCore.Serialization
{
	/// <summary>
	/// The file endings the core's loaders share with its writers. Each comes through the same
	/// hidden-string call as on the writer's side, so loader and writer always name the same ending.
	/// </summary>
	internal static class FileExtensions
	{
		/// <summary>The document ending, as the DocumentWriter registers it.</summary>
		internal static readonly string ExtensionCYP = A.UA.L(3054);
	}
}
