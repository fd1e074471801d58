/*
 * Enumerator shape for object items: MoveNext advances, Reset rewinds and Current yields the item
 * as object.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IObjectEnumerator.
	/// </summary>
	public interface IObjectEnumerator
	{
		object Current { get; }
		bool MoveNext();
		void Reset();
	}
}
