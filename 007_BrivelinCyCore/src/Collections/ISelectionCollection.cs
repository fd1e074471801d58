#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// ISelectionCollection defines size, enumerators, and synchronization
	/// methods for a collection of selections.
	/// </summary>
	public interface ISelectionCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		/// <summary>
		/// Copies each selection into the array, beginning at arrayIndex.
		/// </summary>
		void CopyTo(Selection[] array, int arrayIndex);
		ISelectionEnumerator GetEnumerator();
	}
}
