/*
 * List contract for object items on top of IObjectCollection, with the same members as the
 * non-generic IList: indexer, Add, Clear, Contains, IndexOf, Insert and removal.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IObjectList : IObjectCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		object this[int index] { get; set; }
		int Add(object value);
		void Clear();
		bool Contains(object value);
		int IndexOf(object value);
		void Insert(int index, object value);
		void Remove(object value);
		void RemoveAt(int index);
	}
}
