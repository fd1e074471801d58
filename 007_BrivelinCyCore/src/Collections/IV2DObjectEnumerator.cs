/*
 * Typed enumerator over V2DObject items: MoveNext advances, Reset rewinds and Current returns a
 * V2DObject.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DObjectEnumerator.
	/// </summary>
	public interface IV2DObjectEnumerator
	{
		V2DObject Current { get; }
		bool MoveNext();
		void Reset();
	}
}
