/*
 * Editable list contract for Selection items layered on ISelectionCollection, adding positional
 * access, insertion, value lookup and removal by value or index to the count, copy and enumeration
 * members.
 */
#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISelectionList.
	/// </summary>
	public interface ISelectionList : ISelectionCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		Selection this[int index] { get; set; }
		int Add(Selection value);
		void Clear();
		bool Contains(Selection value);
		int IndexOf(Selection value);
		void Insert(int index, Selection value);
		void Remove(Selection value);
		void RemoveAt(int index);
	}
}
