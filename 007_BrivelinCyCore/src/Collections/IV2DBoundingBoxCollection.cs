/*
 * Collection contract for V2DBoundingBox items: Count, IsSynchronized, SyncRoot, CopyTo into a
 * V2DBoundingBox array and an IV2DBoundingBoxEnumerator for iteration.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IV2DBoundingBoxCollection.
	/// </summary>
	public interface IV2DBoundingBoxCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(V2DBoundingBox[] array, int arrayIndex);
		IV2DBoundingBoxEnumerator GetEnumerator();
	}
}
