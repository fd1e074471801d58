using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Drop to floor/ceiling modes when moving objects
	/// </summary>
	[ComVisible(true)]
	public enum DropMode
	{
		/// <summary>
		/// None is the first value, so it is also the default.
		/// </summary>
		None,
		Fixed,
		/// <summary>
		/// Floor and Ceiling decide which surface a moved object drops onto.
		/// </summary>
		Floor,
		Ceiling,
		/// <summary>
		/// Drops everywhere (the .cyg flag CYG_GEO_DROP_ALL).
		/// </summary>
		All,
		/// <summary>
		/// The node's own default: it is dropped once it has been selected.
		/// </summary>
		DropAfterSelection,
	}
}
