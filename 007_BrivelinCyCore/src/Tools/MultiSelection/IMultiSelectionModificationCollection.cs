using System;
using System.Collections;

namespace Brivelin.CyCore.Tools.MultiSelection
{
	/// <summary>
	/// Defines size, enumerators, and synchronization methods for all nongeneric 
	/// collections.
	/// </summary>
	public interface IMultiSelectionModificationCollection 
	{
		/// <summary>
		/// Gets the number of elements contained in the <see cref="ICollection"/>.
		/// </summary>
		int Count 
		{
			// The count is the number of elements the enumerator returned by GetEnumerator yields,
			// and CopyTo writes exactly that many entries.
			get;
		}

		/// <summary>
		/// Gets a value indicating whether access to the <see cref="ICollection"/> is synchronized (thread safe).
		/// </summary>
		bool IsSynchronized 
		{
			// When false, callers sharing the collection across threads must lock on SyncRoot
			// themselves.
			get;
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the <see cref="ICollection"/>.
		/// </summary>
		object SyncRoot 
		{
			// Lock on this object rather than on the collection so all callers agree on one lock.
			get;
		}

		/// <summary>
		/// Copies the elements of the <see cref="ICollection"/> to 
		/// an <see cref="Array"/>, starting at a particular Array 
		/// index.
		/// </summary>
		void CopyTo(MultiSelectionModification[] array, int arrayIndex);


		/// <summary>
		/// Returns an enumerator that can iterate through a collection.
		/// </summary>
		/// <returns>
		/// An <see cref="IEnumerator"/> 
		/// that can be used to iterate through the collection.
		/// </returns>
		IMultiSelectionModificationEnumerator GetEnumerator();

	}
}
