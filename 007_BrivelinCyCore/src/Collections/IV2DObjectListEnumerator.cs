/*
 * Typed enumerator whose Current returns a V2DObjectList; MoveNext advances and Reset rewinds.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DObjectListEnumerator.
	/// </summary>
	public interface IV2DObjectListEnumerator
	{
		V2DObjectList Current { get; }
		bool MoveNext();
		void Reset();
	}
}
