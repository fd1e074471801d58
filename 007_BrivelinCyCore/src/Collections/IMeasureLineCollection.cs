/*
 * Collection contract for BMeasureLine items: count and synchronization members, CopyTo into a
 * BMeasureLine array, and a typed IMeasureLineEnumerator for iteration.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Measurement;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IMeasureLineCollection.
	/// </summary>
	public interface IMeasureLineCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(BMeasureLine[] array, int arrayIndex);
		IMeasureLineEnumerator GetEnumerator();
	}
}
