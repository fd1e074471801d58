/*
 * Collection contract for ToolConstraint items exposing a count, synchronization members, CopyTo
 * into a ToolConstraint array and an IToolConstraintEnumerator for walking them.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IToolConstraintCollection.
	/// </summary>
	public interface IToolConstraintCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(ToolConstraint[] array, int arrayIndex);
		IToolConstraintEnumerator GetEnumerator();
	}
}
