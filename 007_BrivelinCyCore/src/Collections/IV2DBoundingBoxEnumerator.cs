/*
 * Typed enumerator over V2DBoundingBox items; MoveNext advances, Reset rewinds and Current returns
 * a V2DBoundingBox.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DBoundingBoxEnumerator.
	/// </summary>
	public interface IV2DBoundingBoxEnumerator
	{
		V2DBoundingBox Current { get; }
		bool MoveNext();
		void Reset();
	}
}
