#region Using directives
using Brivelin.CyCore.Collections;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Interface zur Verwaltung der Eigenschaften einer Liste.
	/// </summary>
	public interface ICustomTaskList : ICustomTaskCollection
	{
		/// <summary>
		/// When true, the list keeps its length, so Add, Insert, Remove and RemoveAt are not meant
		/// to be called.
		/// </summary>
		bool IsFixedSize { get; }

		/// <summary>
		/// Returns the value is ReadOnly.
		/// </summary>
		bool IsReadOnly { get; }

		/// <summary>
		/// Die Eigenschaft dient dem Zugriff auf die Elemente der Liste.
		/// </summary>
		CustomTask this[int index] { get; set; }

		/// <summary>
		/// Adds an item to the list.
		/// </summary>
		int Add(CustomTask value);
		/// <summary>
		/// Removes every task, leaving Count at zero.
		/// </summary>
		void Clear();
		bool Contains(CustomTask value);
		/// <summary>
		/// Gives the position of the first match, as a zero-based index.
		/// </summary>
		int IndexOf(CustomTask value);
		/// <summary>
		/// Inserting at an index pushes the item there and every later item up by one position.
		/// </summary>
		void Insert(int index, CustomTask value);
		void Remove(CustomTask value);
		/// <summary>
		/// Later items move down by one, so indexes taken before the call no longer point at the
		/// same task.
		/// </summary>
		void RemoveAt(int index);
	}
}
