/*
 * Ordered list of StringObjectPair entries on IStringObjectCollection: unlike the dictionary
 * contract, items are addressed by integer position, and Add, Contains, IndexOf and Remove take
 * whole pairs rather than keys.
 */
#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IStringObjectList.
	/// </summary>
	public interface IStringObjectList : IStringObjectCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		StringObjectPair this[int index] { get; set; }
		int Add(StringObjectPair entry);
		void Clear();
		bool Contains(StringObjectPair entry);
		int IndexOf(StringObjectPair entry);
		void Insert(int index, StringObjectPair entry);
		void Remove(StringObjectPair entry);
		void RemoveAt(int index);
	}
}
