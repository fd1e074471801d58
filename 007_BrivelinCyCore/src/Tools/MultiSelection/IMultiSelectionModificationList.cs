using System.Collections;

namespace Brivelin.CyCore.Tools.MultiSelection
{
	/// <summary>
	/// Represents a non-generic collection of objects that can be individually 
	/// accessed by index.
	/// </summary>
	public interface IMultiSelectionModificationList : IMultiSelectionModificationCollection
	{
		/// <summary>
		/// Gets a value indicating whether the <see cref="IList"/> has a fixed size.
		/// </summary>
		bool IsFixedSize 
		{
			// When true, Add, Insert, Remove and RemoveAt cannot change Count, though the indexer
			// setter may still replace elements.
			get;
		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="IList"/> is read-only.
		/// </summary>
		bool IsReadOnly 
		{
			// When true, neither the contents nor the size may change.
			get;
		}

		/// <summary>
		/// Gets or sets the element at the specified index. In C#, this property is the indexer for the <see cref="IList"/> class.
		/// </summary>
		MultiSelectionModification this [ int index ]
		{
			get;
			set;
		}


		/// <summary>
		/// Adds an item to the <see cref="IList"/>.
		/// </summary>
		int Add(MultiSelectionModification value);

		/// <summary>
		/// Removes all items from the <see cref="IList"/>.
		/// </summary>
		void Clear();

		/// <summary>
		/// Determines whether the <see cref="IList"/> contains a specific value.
		/// </summary>
		bool Contains(MultiSelectionModification value);

		/// <summary>
		/// Determines the index of a specific item in the <see cref="IList"/>.
		/// </summary>
		int IndexOf(MultiSelectionModification value);

		/// <summary>
		/// Inserts an item to the <see cref="IList"/> at the specified index.
		/// </summary>
		void Insert(int index, MultiSelectionModification value);

		/// <summary>
		/// Removes the first occurrence of a specific object from the <see cref="IList"/>.
		/// </summary>
		void Remove(MultiSelectionModification value);

		/// <summary>
		/// Removes the <see cref="IList"/> item at the specified index.
		/// </summary>
		void RemoveAt(int index);

	}
}
