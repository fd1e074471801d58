/*
 * Adds list editing for IBaseObject items on top of IIBaseObjectCollection, with the same member
 * set as the non-generic IList but typed to IBaseObject.
 */
#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IIBaseObjectList : IIBaseObjectCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		IBaseObject this[int index] { get; set; }
		int Add(IBaseObject value);
		void Clear();
		bool Contains(IBaseObject value);
		int IndexOf(IBaseObject value);
		void Insert(int index, IBaseObject value);
		void Remove(IBaseObject value);
		void RemoveAt(int index);
	}
}
